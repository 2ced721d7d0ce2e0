namespace LanraFen.Properties
{
    /// <summary>The images of Resources.resx.</summary>
    internal class Resources
    {
        private static System.Resources.ResourceManager resourceMan;
        private static System.Globalization.CultureInfo resourceCulture;

        internal static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new System.Resources.ResourceManager("LanraFen.Properties.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }

        internal static System.Globalization.CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static System.Drawing.Bitmap ClientNotFound
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("ClientNotFound", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Guest_Exchange1x11
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Guest_Exchange1x11", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Help_ClientEditMenu
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Help_ClientEditMenu", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Help_ConnectPayment
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Help_ConnectPayment", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Help_ConnectProfile
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Help_ConnectProfile", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Help_ConnectQuestionnaire
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Help_ConnectQuestionnaire", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Help_ConnectSignatures
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Help_ConnectSignatures", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Help_Icon
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Help_Icon", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Help_Notifications2
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Help_Notifications2", resourceCulture); }
        }

        internal static System.Drawing.Bitmap Notification_Icon_Large
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Notification_Icon_Large", resourceCulture); }
        }

        internal static System.Drawing.Bitmap arrowdown
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("arrowdown", resourceCulture); }
        }

        internal static System.Drawing.Bitmap arrowup
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("arrowup", resourceCulture); }
        }

        internal static System.Drawing.Bitmap gear1
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("gear1", resourceCulture); }
        }

        internal static System.Drawing.Bitmap sfpSignupnew
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("sfpSignupnew", resourceCulture); }
        }

        internal static System.Drawing.Bitmap tabdelete
        {
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("tabdelete", resourceCulture); }
        }

        internal static System.Drawing.Icon NotificationTabFlag
        {
            get { return (System.Drawing.Icon)ResourceManager.GetObject("NotificationTabFlag", resourceCulture); }
        }
    }
}
