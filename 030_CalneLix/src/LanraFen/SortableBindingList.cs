/*
 * Binding list that adds sorting by a property and searching by a property value for UI data
 * binding. Sort and Find look up a PropertyDescriptor by name and pass it to ApplySortCore and
 * FindCore. ApplySortCore reorders Items in place and records the property, direction and sorted
 * flag, which the SortPropertyCore, SortDirectionCore and IsSortedCore overrides report back to
 * BindingList. A Reset ListChanged event then tells bound controls to reload the whole list.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.ComponentModel;
using System.Reflection;

namespace LanraFen
{
    public class SortableBindingList<T> : BindingList<T>
    {
        /// <summary>
        /// Set once a sort succeeds; nothing in this class sets it back to false.
        /// </summary>
        private bool isSortedValue;

        private ListSortDirection sortDirectionValue;
        private PropertyDescriptor sortPropertyValue;

        public SortableBindingList()
        {
        }

        public void Sort(string propertyName, ListSortDirection direction)
        {
            // The collection's string indexer matches the name with case, unlike Find below, which
            // ignores case.
            ApplySortCore(TypeDescriptor.GetProperties(typeof(T))[propertyName], direction);
        }

        /// <summary>
        /// Copies each item in with Add, so later changes to the source list are not seen here.
        /// </summary>
        public SortableBindingList(IList<T> list)
        {
            foreach (object o in list)
            {
                Add((T)o);
            }
        }

        public int Find(string property, object key)
        {
            PropertyDescriptorCollection props = TypeDescriptor.GetProperties(typeof(T));
            // Matches the name ignoring case; an unknown name gives -1 instead of throwing.
            PropertyDescriptor prop = props.Find(property, true);
            if (prop == null)
                return -1;
            return FindCore(prop, key);
        }

        protected override void ApplySortCore(PropertyDescriptor prop,
                                              ListSortDirection direction)
        {
            // A type is sortable if it implements non-generic IComparable; for Nullable<X> the
            // check falls back to X, since Nullable itself does not implement it.
            Type interfaceType = prop.PropertyType.GetInterface("IComparable");
            if (interfaceType == null && prop.PropertyType.IsValueType)
            {
                var underlyingType = Nullable.GetUnderlyingType(prop.PropertyType);
                if (underlyingType != null)
                {
                    interfaceType = underlyingType.GetInterface("IComparable");
                }
            }

            if (interfaceType != null)
            {
                sortPropertyValue = prop;
                sortDirectionValue = direction;

                IEnumerable<T> enumerableList = Items;

                // Added special case to sort column as integer
                if (direction == ListSortDirection.Ascending)
                {
                    // A property named size, in any letter case, is ordered as an integer: the
                    // values 10, 9 and "" sort ascending as 0, 9, 10, where string order would put
                    // 10 before 9. Text that is not a whole number makes int.Parse throw
                    // FormatException during the loop below.
                    if (prop.Name.ToLower() == "size")
                        enumerableList = enumerableList.OrderBy(i => int.Parse((prop.GetValue(i).ToString() != "") ? prop.GetValue(i).ToString() : "0"));
                    else
                        enumerableList = enumerableList.OrderBy(i => prop.GetValue(i));
                }
                else
                {
                    if (prop.Name.ToLower() == "size")
                        enumerableList = enumerableList.OrderByDescending(i => int.Parse((prop.GetValue(i).ToString() != "") ? prop.GetValue(i).ToString() : "0"));
                    else
                        enumerableList = enumerableList.OrderByDescending(i => prop.GetValue(i));
                }

                // Re-order the list
                int listIter = 0;
                // OrderBy reads every item before yielding the first, so writing back into Items
                // by position here does not disturb the sorted order; these writes raise no
                // per-item events, so the Reset below covers them.
                foreach (object item in enumerableList)
                {
                    Items[listIter] = (T)item;
                    listIter++;
                }

                isSortedValue = true;
                OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, -1));
            }
            else
            {
                throw new NotSupportedException("Cannot sort by " + prop.Name +
                                                ". This" + prop.PropertyType.ToString() +
                                                " does not implement IComparable");
            }
        }

        protected override PropertyDescriptor SortPropertyCore
        {
            get { return sortPropertyValue; }
        }

        protected override ListSortDirection SortDirectionCore
        {
            get { return sortDirectionValue; }
        }

        protected override bool SupportsSortingCore
        {
            get { return true; }
        }

        protected override bool IsSortedCore
        {
            get { return isSortedValue; }
        }

        /// <summary>
        /// Linear search returning the first index whose property value Equals key, or -1 when key
        /// is null or nothing matches; items with a null value never match.
        /// </summary>
        protected override int FindCore(PropertyDescriptor prop, object key)
        {
            PropertyInfo propInfo = typeof(T).GetProperty(prop.Name);
            if (key != null)
            {
                T item;
                for (int i = 0; i < Count; i++)
                {
                    item = Items[i];
                    object value = propInfo.GetValue(item, null);
                    if (value != null && value.Equals(key))
                        return i;
                }
            }
            return -1;
        }
    }
}
