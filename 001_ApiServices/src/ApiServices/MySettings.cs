/*
 * Holds the service's settings in one in-memory object and moves it to and from an XML file in the
 * application's startup folder. CConfigMng owns one CConfigDO, which starts with the defaults set
 * in its field initializers. LoadConfig replaces that object with one read from the file when the
 * file exists, and SaveConfig writes the current object back. Callers read and change values
 * through Config, so LoadConfig must run before reading for the file to take effect, and changes
 * last only after SaveConfig.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Xml.Serialization;


namespace ApiServices
{

    public static class MySettings
    {
        /// <summary>
        /// XmlSerializer reads and writes the public read/write properties below. An element
        /// missing from the file leaves the field initializer's default in place.
        /// </summary>
        [Serializable()]
        public class CConfigDO
        {
            private bool m_IsDebug = false;

            public bool IsDebug
            {
                get { return m_IsDebug; }
                set { m_IsDebug = value; }
            }

            //Must always be true in SOLUTION COnfigurations release!!!
            private bool m_IsProduction = true;

            public bool IsProduction
            {
                get { return m_IsProduction; }
                set { m_IsProduction = value; }
            }

            private string m_SFPApiDevBaseUrl = "https://dev.fileportal.example/sfpapi/api/";
            public string SFPApiDevBaseUrl
            {
                get { return m_SFPApiDevBaseUrl; }
                set { m_SFPApiDevBaseUrl = value; }
            }

            private string m_SFPApiDevLocalHostBaseUrl = "http://localhost:61372/api/";
            public string SFPApiDevLocalHostBaseUrl
            {
                get { return m_SFPApiDevLocalHostBaseUrl; }
                set { m_SFPApiDevLocalHostBaseUrl = value; }
            }

            private string m_SFPApiProdBaseUrl = "https://fileportal.example/sfpapi/api/";
            public string SFPApiProdBaseUrl
            {
                get { return m_SFPApiProdBaseUrl; }
                set { m_SFPApiProdBaseUrl = value; }
            }

            
        }

        public class CConfigMng
        {
            #region "members"

            /// <summary>
            /// Fixed when the manager is constructed: the startup folder with a backslash and the
            /// file name appended.
            /// </summary>
            private string m_sConfigFileName = Application.StartupPath + @"\APIServices_settings.xml";
            private CConfigDO m_oConfig = new CConfigDO();

            #endregion

            #region "properties"

            public MySettings.CConfigDO Config
            {
                get { return m_oConfig; }
                set { m_oConfig = value; }
            }

            #endregion

            #region "methods"
            /// <summary>
            /// A missing file leaves the current object untouched; otherwise the whole object is
            /// swapped, so edits made through Config before this call are lost.
            /// </summary>
            public void LoadConfig()
            {
                if (File.Exists(m_sConfigFileName))
                {
                    StreamReader oStreamReader = File.OpenText(m_sConfigFileName);
                    // The serializer is built from the runtime type of the held object, and the
                    // cast below expects that type to be CConfigDO.
                    Type objType = m_oConfig.GetType();
                    System.Xml.Serialization.XmlSerializer oXmlSerializer = new System.Xml.Serialization.XmlSerializer(objType);
                    object oDeserialized = oXmlSerializer.Deserialize(oStreamReader);
                    m_oConfig = (CConfigDO)oDeserialized;
                    oStreamReader.Close();
                }
            }

            public void SaveConfig()
            {
                // File.CreateText creates the file, or empties an existing one, before the
                // serializable check runs. CConfigDO passes that check through its Serializable
                // attribute.
                StreamWriter oStreamWriter = File.CreateText(m_sConfigFileName);
                Type objType = m_oConfig.GetType();
                if (objType.IsSerializable)
                {
                    System.Xml.Serialization.XmlSerializer oXmlSerializer = new System.Xml.Serialization.XmlSerializer(objType);
                    oXmlSerializer.Serialize(oStreamWriter, m_oConfig);
                    oStreamWriter.Close();
                }
            }

            #endregion
        }
    }
}
