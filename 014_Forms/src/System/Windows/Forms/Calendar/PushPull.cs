using FileHelpers;
using Google.Apis.Auth.OAuth2;
using Google.Apis.Calendar.v3;
using Google.Apis.Services;
using InteropOutlook = Microsoft.Office.Interop.Outlook;
using System.Net.Http;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;

namespace System.Windows.Forms.Calendar
{
    /// <summary>
    /// Class to hold CollectionEquals comparer for deleted appointments via IEqualityComparer method.
    /// </summary>
    public class DeletedApptsComparer : System.Collections.Generic.IEqualityComparer<PushPull>
    {
        // This method tests Object x and Object y for equality in the IEqualityComparer for the Class type.
        public bool Equals(PushPull x, PushPull y)
        {
            // Two items match only by eventId, so duplicates of one event collapse to one entry
            // when this comparer is used. A null x or y throws before the ids are compared.
            return object.Equals(x.eventId, y.eventId);
        }
        /* This method gets the Hash Code for the Object obj so the CollectionEquals can use it in the IEqualityComparer
         * for the Class type.
         */
        public int GetHashCode(PushPull obj)
        {
            // Return the Hash Code for eventId property.
            return obj.eventId.GetHashCode();
        }
    }
    /// <summary>
    /// Delete Objects for Push and Pull objects.
    /// </summary>
    public class DeleteObjects
    {
        /// <summary>
        /// Event id of the item to delete, the same key DeletedApptsComparer matches on.
        /// </summary>
        public string eventid { get; set; }
        public int recordnumber { get; set; }
    }
    /// <summary>
    /// Arguments for pushing or pulling appointments.
    /// </summary>
    public class PushPullArgs
    {
        /// <summary>
        /// Direction and product are plain ints, so no range is checked here; readers must reject
        /// unknown values.
        /// </summary>
        public int direction;
        public int product;
        public string location;
        public string userName;
        /// <summary>
        /// Password is held as plain text for as long as this object lives.
        /// </summary>
        public string password;
        public string loggedInUser;
        public string googleCalendarId;
        /// <summary>
        /// FileInfo only names the file; it may not exist when read.
        /// </summary>
        public FileInfo colorsFile;
        public int nameOrder;
        public Color groupApptColor;
    }
}
