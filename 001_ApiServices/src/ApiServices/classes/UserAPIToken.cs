/*
 * Keeps a per-Windows-user list of API tokens in a binary file under the roaming application-data
 * folder, keyed by account number plus TaxUserID. Saving, removing and looking up each read the
 * whole list through ReadAPITokenFile, using a binder that admits only the record type and a list
 * of it. Saves and removals edit that list in memory and write all of it back inside a static
 * lock. LoadAPITokenFile is the setup call that makes the folder and file exist. Update, remove
 * and lookup show failures in a MessageBox instead of throwing.
 */
using ObroLin;
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;

namespace ApiServices.classes
{
    public class UserAPIToken
    {

        /// <summary>
        /// BinaryFormatter stores the four internal backing fields by name. Renaming them or the
        /// type makes old files fail to load, and ReadAPITokenFile then returns an empty list.
        /// </summary>
        [Serializable]
        public class UserAPIData
        {
            public UserAPIData(string AccountNumberIn, string UserIDIn, string TaxUserIDIn, string APITokenIn = "")
            {
                this.AccountNumber = AccountNumberIn;
                this.UserID = UserIDIn;
                this.TaxUserID = TaxUserIDIn;
                this.APIToken = APITokenIn;
            }

            public UserAPIData()
            {
            }

            public string UserID { get => _UserID; set => _UserID = value; }
            public string TaxUserID { get => _TaxUserID; set => _TaxUserID = value; }
            public string APIToken { get => _APIToken; set => _APIToken = value; }
            public string AccountNumber { get => _AccountNumber; set => _AccountNumber = value; }


            internal string _UserID;
            internal string _TaxUserID;
            internal string _APIToken;
            internal string _AccountNumber;

        }

        /// <summary>
        /// Limits what deserialization may build from the file. The record's exact name maps to
        /// UserAPIData, a List name built on it maps to List&lt;UserAPIData&gt;, and any other name
        /// throws, which ReadAPITokenFile turns into an empty list. The assembly name is not
        /// checked.
        /// </summary>
        private sealed class UserAPIDataBinder : SerializationBinder
        {
            public override Type BindToType(string assemblyName, string typeName)
            {
                string dataTypeName = typeof(UserAPIData).FullName;
                if (typeName == dataTypeName)
                    return typeof(UserAPIData);
                // A list arrives named like List`1[[ApiServices.classes.UserAPIToken+UserAPIData,
                // assembly...]]. Ending the prefix at the comma keeps a longer type name that
                // merely starts the same way from matching.
                if (typeName != null && typeName.StartsWith(typeof(List<>).FullName + "[[" + dataTypeName + ",", StringComparison.Ordinal))
                    return typeof(List<UserAPIData>);
                throw new SerializationException("Unexpected type in user API file: " + typeName);
            }
        }

        /// <summary>
        /// When the file is missing, CreateAPITokenFile reaches UpdateAPITokenFile. Its
        /// ReadAPITokenFile call opens the path with OpenOrCreate, leaving a zero-length file, and
        /// the empty account number then skips the write, so the file starts with no records.
        /// </summary>
        public void LoadAPITokenFile()
        {
            if (!Directory.Exists(CFGFOLDER_PATH))
                Directory.CreateDirectory(CFGFOLDER_PATH);

            if (!File.Exists(CFGFILE_PATH))
                this.CreateAPITokenFile();
        }

        private void CreateAPITokenFile()
        {
            SaveAPITokenFile("", "", "", "");
        }

        /// <summary>
        /// Returns the whole stored list. It returns an empty list when the file is zero-length or
        /// anything fails, so callers never get an exception from here.
        /// </summary>
        private static List<UserAPIData> ReadAPITokenFile()
        {
            var oUserConfigList = new List<UserAPIData>();

            // Deserialize list of UserAPIData objects
            try
            {
                using (Stream stream = File.Open(CFGFILE_PATH, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite))
                {
                    var bformatter = new BinaryFormatter();
                    bformatter.Binder = new UserAPIDataBinder();
                    if (stream.Length != 0)
                    {
                        oUserConfigList = (List<UserAPIData>)bformatter.Deserialize(stream);
                        stream.Flush();
                        stream.Close();
                        stream.Dispose();
                    }

                }
                return oUserConfigList;
            }
            catch (Exception ex)
            {
                // This matches on the message text. When part of the path is missing, the folder
                // is recreated for the next call, and this call still returns an empty list.
                if (ex.Message.ToLower().Contains("could not find a part of the path"))
                {
                    if (!Directory.Exists(CFGFOLDER_PATH))
                        Directory.CreateDirectory(CFGFOLDER_PATH);
                }
                return oUserConfigList;
            }
        }

        /// <summary>
        /// The token becomes APIToken and loggedInPreparer becomes TaxUserID, which with
        /// AccountNumber forms the lookup key. An empty AccountNumber or UserID turns the save into
        /// a no-op.
        /// </summary>
        public static void SaveAPITokenFile(string AccountNumber, string UserID, string token, string loggedInPreparer)
        {
            if (!Directory.Exists(CFGFOLDER_PATH))
                Directory.CreateDirectory(CFGFOLDER_PATH);

            UserAPIData oUserAPIData = new UserAPIData();
            oUserAPIData.AccountNumber = AccountNumber;
            oUserAPIData.UserID = UserID;
            oUserAPIData.TaxUserID = loggedInPreparer;
            oUserAPIData.APIToken = token;

            UpdateAPITokenFile(oUserAPIData);


        }

        private string[] CFG_STR_DELIM = new string[] { " = " };

        /// <summary>
        /// Shared by all instances. It covers only the writes, not the reads that come before them.
        /// </summary>
        private static readonly object locker = new object();

        private static readonly string APPDATA_PATH = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
        private static readonly string CFGFOLDER_PATH = Path.Combine(APPDATA_PATH, "BelritecAPI");
        private static readonly string CFGFILE_PATH = Path.Combine(CFGFOLDER_PATH, "userAPI.txt");

        /// <summary>
        /// Replaces records by key. Example: from (A1,T1,old),(A1,T2,x), saving (A1,T1,new) writes
        /// back (A1,T2,x),(A1,T1,new).
        /// </summary>
        private static void UpdateAPITokenFile(UserAPIData oUserAPIData)
        {
            try
            {
                List<UserAPIData> oUserConfigList = ReadAPITokenFile();
                // Only "" is rejected, and null passes. UserID is not part of the match that
                // follows.
                if (oUserAPIData.AccountNumber == "" || oUserAPIData.UserID == "")
                {
                    return;
                }
                

                List<UserAPIData> oExisting = oUserConfigList.FindAll(c => c.AccountNumber == oUserAPIData.AccountNumber && c.TaxUserID == oUserAPIData.TaxUserID);
                // Delete any existing user data, so it can be replaced
                foreach (UserAPIData ex in oExisting)
                {
                    oUserConfigList.Remove(ex);
                }

                // Add data for new user, then save to file
                oUserConfigList.Add(oUserAPIData);

                lock (locker)
                {
                    using (Stream stream = File.Open(CFGFILE_PATH, FileMode.Open, FileAccess.Write, FileShare.ReadWrite))
                    {
                        var formatter = new BinaryFormatter();
                        formatter.Serialize(stream, oUserConfigList);
                        stream.Flush();
                        stream.Close();
                        stream.Dispose();
                    }
                }

            }
            catch (Exception Ex)
            {
                if (Ex.InnerException != null)
                {
                    MessageBox.Show("Something happened:" + Ex.Message + " " + Ex.InnerException.Message);
                }
                else
                {
                    var strMessage = Ex.Message;
                    MessageBox.Show(strMessage, "User data - UpdateAPITokenFile", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
        }


        /// <summary>
        /// Deletes every record with this TaxUserID across all account numbers, and rewrites the
        /// file even when none matched.
        /// </summary>
        public static void RemoveAPIUser(string TaxUserID)
        {
            try

            {
                List<UserAPIData> oUserConfigList = ReadAPITokenFile();

                List<UserAPIData> oExisting = oUserConfigList.FindAll(c => c.TaxUserID == TaxUserID);
                // Delete any existing user data
                foreach (UserAPIData ex in oExisting)
                {
                    oUserConfigList.Remove(ex);
                }

                lock (locker)
                {
                    using (Stream stream = File.Open(CFGFILE_PATH, FileMode.Open, FileAccess.Write, FileShare.ReadWrite))
                    {
                        var formatter = new BinaryFormatter();
                        formatter.Serialize(stream, oUserConfigList);
                        stream.Flush();
                        stream.Close();
                        stream.Dispose();
                    }
                }

            }
            catch (Exception Ex)
            {
                if (Ex.InnerException != null)
                {
                    MessageBox.Show("Something happened:" + Ex.Message + " " + Ex.InnerException.Message);
                }
                else
                {
                    var strMessage = Ex.Message;
                    MessageBox.Show(strMessage, "User data - UpdateAPITokenFile", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
        }

        /// <summary>
        /// Returns the first record matching the argument's AccountNumber and TaxUserID, ignoring
        /// its other fields, or null when none matches. Since ReadAPITokenFile never throws, the
        /// catch mainly covers a null argument, which throws only when the list is non-empty.
        /// </summary>
        public UserAPIData GetAPITokenForUser(UserAPIData oUserAPIDataIn)
        {
            try
            {
                List<UserAPIData> oUserConfigList = ReadAPITokenFile();
                UserAPIData getData = oUserConfigList.Find(c => c.AccountNumber == oUserAPIDataIn.AccountNumber && c.TaxUserID == oUserAPIDataIn.TaxUserID);
                return getData;

            }
            catch (Exception Ex)
            {
                if (Ex.InnerException != null)
                {
                    MessageBox.Show("Something happened:" + Ex.Message + " " + Ex.InnerException.Message);
                }
                else
                {
                    var strMessage = Ex.Message;
                    MessageBox.Show(strMessage, "User data - GetAPITokenForUser", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                return null;
            }
        }
    }
}
