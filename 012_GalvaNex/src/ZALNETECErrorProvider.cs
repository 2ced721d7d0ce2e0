/*
 * Wraps a WinForms ErrorProvider and also records, in a private list, which controls currently
 * carry a non-empty error message, so callers can ask HasErrors after validating a form. SetError
 * and ClearError keep that list and the shown error icons in step, and ClearAll resets both. The
 * ValidateReq helpers each test one kind of control (blank text, numeric text, list selection) and
 * pass the outcome to SetError or ClearError. A typical use is to call them for every field and
 * then check HasErrors.
 */
using System;
using System.Windows.Forms;

namespace GalvaNex
{
    public partial class ZALNETECErrorProvider : UserControl
    {
        public ZALNETECErrorProvider()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Holds each control at most once, and HasErrors depends only on whether the list is
        /// empty.
        /// </summary>
        System.Collections.ArrayList _errorList = new System.Collections.ArrayList();

        /// <summary>
        /// A null or empty message counts as clearing, so SetError(c, "") removes c from the list
        /// just as ClearError does. The Contains check before Add keeps repeated calls from adding
        /// duplicates.
        /// </summary>
        public void SetError(Control control, string value)
        {
            if (string.IsNullOrEmpty(value))
            {
                if (_errorList.Contains(control))
                    _errorList.Remove(control);
            }//if  
            else
            {
                if (!_errorList.Contains(control))
                    _errorList.Add(control);
            }//else

            errorProvider1.SetError(control, value);
        }

        public void ClearError(Control control)
        {
            if (_errorList.Contains(control))
                _errorList.Remove(control);

            // An empty message removes the icon for this control from the provider.
            errorProvider1.SetError(control, "");
        }

        public void ClearAll()
        {
            // Both the icons and the list must be reset, or HasErrors would keep reporting errors
            // that are no longer shown.
            errorProvider1.Clear();
            _errorList.Clear();
        }

        public bool HasErrors()
        {
            return _errorList.Count > 0;
        }
        /// <summary>
        /// Only null or empty text fails, so text made of spaces passes as filled in.
        /// </summary>
        public void ValidateReqRTFControl(RichTextBox control)
        {
            if (string.IsNullOrEmpty(control.Text))
            {
                this.SetError(control, "Field cannot be blank.");
            }
            else
            {
                this.ClearError(control);
            }
        }

        public void ValidateReqRTFControl(RichTextBox control, string errortext)
        {
            if (string.IsNullOrEmpty(control.Text))
            {
                this.SetError(control, errortext);
            }
            else
            {
                this.ClearError(control);
            }
        }

        public void ValidateReqTextControl(TextBox control)
        {
            if (string.IsNullOrEmpty(control.Text))
            {
                this.SetError(control, "Field cannot be blank.");
            }
            else
            {
                this.ClearError(control);
            }
        }

        public void ValidateReqTextControl(TextBox control, string errortext)
        {
            if (string.IsNullOrEmpty(control.Text))
            {
                this.SetError(control, errortext);
            }
            else
            {
                this.ClearError(control);
            }
        }

        public void ValidateReqNumericControl(TextBox control, string errortext)
        {
            try
            {
                Convert.ToDouble(control.Text);
                this.ClearError(control);
            }
            catch (Exception)
            {
                this.SetError(control, errortext);
            } // catch
        }


        public void ValidateReqNumericControl(TextBox control)
        {
            try
            {
                Convert.ToDouble(control.Text);
                this.ClearError(control);
            }
            catch (Exception)
            {
                this.SetError(control, "Value must be numeric.");
            } // catch
        }
        /// <summary>
        /// The check passes when at least one item is selected. Any exception while reading the
        /// selection is also reported as this error.
        /// </summary>
        public void ValidateReqListControl(ListBox control, string errortext)
        {
            try
            {
                if (control.SelectedIndices.Count > 0)
                    this.ClearError(control);
                else
                    this.SetError(control, errortext);
            }
            catch (Exception)
            {
                this.SetError(control, errortext);
            } // catch
        }

        public void ValidateReqListControl(ListBox control)
        {
            try
            {
                if (control.SelectedIndices.Count > 0)
                    this.ClearError(control);
                else
                    this.SetError(control, "At least one item must be selected");
            }
            catch (Exception)
            {
                this.SetError(control, "At least one item must be selected");
            } // catch
        }
    }
}
