/*
 * Declares small shared types for the calendar namespace. AuthResult pulls an authorization code
 * or an error out of a redirect URI's query string. The event-argument classes and delegates pass
 * a CalendarDay or CalendarItem to event handlers, and in the cancel variant a handler can stop
 * the action through the inherited Cancel flag.
 */
namespace System.Windows.Forms.Calendar
{
    using System;
    using System.Windows.Forms;


    #region Public structural types 

    public class AuthResult
    {
        /// <summary>
        /// Splits the query on '&amp;' and each pair on '=', keeping the text after the first '='.
        /// Unknown keys are skipped, and a repeated key keeps its last value. Only
        /// error_description is URL-unescaped. A known key with no '=' makes kv[1] throw. An empty
        /// query sets nothing, so all three properties stay null.
        /// </summary>
        public AuthResult(Uri resultUri)
        {
            var args = resultUri.Query.TrimStart('?').Split('&');
            foreach (var arg in args)
            {
                var kv = arg.Split('=');
                switch (kv[0])
                {
                    case "code":
                        AuthorizeCode = kv[1]; break;
                    case "error":
                        ErrorCode = kv[1]; break;
                    case "error_description":
                        ErrorDescription = Uri.UnescapeDataString(kv[1]); break;
                }
            }
        }

        public string AuthorizeCode { get; private set; }
        public string ErrorCode { get; private set; }
        public string ErrorDescription { get; private set; }
    }

    #endregion


    #region EventArgs

    public class CalendarDayEventArgs : EventArgs
    {
        private CalendarDay _calendarDay;
        public CalendarDayEventArgs(CalendarDay day)
        {
            _calendarDay = day;
        }

        public CalendarDay CalendarDay
        {
            get
            {
                return _calendarDay;
            }
        }
    }

    public class CalendarItemEventArgs : EventArgs
    {
        public CalendarItemEventArgs(CalendarItem item)
        {
            Item = item;
        }

        public CalendarItem Item { get; private set; }
    }

    public class CalendarItemCancelEventArgs : System.ComponentModel.CancelEventArgs
    {
        public CalendarItemCancelEventArgs(CalendarItem item)
        {
            Item = item;
        }

        public CalendarItem Item { get; private set; }
    }

    public delegate void CalendarItemEventHandler(object sender, CalendarItemEventArgs e);
    public delegate void CalendarItemCancelEventHandler(object sender, CalendarItemCancelEventArgs e);
    #endregion


}
