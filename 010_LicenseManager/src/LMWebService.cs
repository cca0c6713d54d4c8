using System;   
using System.Text;
using System.Net;
using System.Xml;
using System.Xml.Serialization;
using System.Security.Cryptography;
using LicenseManager.LMWS;

namespace LicenseManager
{
    /// <summary>
    /// Summary description for LMWebService.
    /// </summary>
    public class LMWebService
    {
        
        private const string c_strPrivateKey  = "PLACEHOLDER_PRIVATE_KEY";  //must be the same on the server/client
        private bool m_SetCredentials;
        private string m_strFaculty;

        //License Manager Web Service Client
        public LMWebService()
        {
            m_SetCredentials = false;
        }

        //Helper Function to encrypt the key
        private string ComputeAccess (string strValue)
        {
            MD5CryptoServiceProvider md5 = new MD5CryptoServiceProvider();
            byte[] bytes = Encoding.UTF8.GetBytes(c_strPrivateKey + strValue);
            byte[] hash = md5.ComputeHash(bytes);
            return BitConverter.ToString(hash).Replace("-","").ToLower();
        }

        public bool UseClientCredentials
        {
            get
            {
                return m_SetCredentials;
            }
            set
            {
                m_SetCredentials = value;
            }
        }

        /// <summary>
        /// Validate the faculty inside of CalnoTra.
        /// </summary>
        /// <param name="UserID">faculty userid</param>
        /// <param name="Password">faculty password</param>
        /// <param name="URL">URL to CalnoTra</param>
        /// <returns>bool based on valid connection</returns>
        public bool ConnectionSettings(string UserID, string Password, string URL)
        {
            try
            {
                g_URL = URL;
                tpemws oWS = new tpemws();
                string sHashPassword = ComputeAccess(Password);
                if(m_SetCredentials)
                {
                    oWS.Credentials = System.Net.CredentialCache.DefaultCredentials;
                }

                oWS.Url = g_URL;
                m_strFaculty = UserID;

                // First try the newer encryption method. If fail
                // use old one because an older client is using
                // this client API.
                try
                {
                    return oWS.ValidateFaculty2(ComputeAccess(UserID + Password), UserID, Password);
                }
                catch
                {
                    return oWS.ValidateFaculty(UserID, ComputeAccess(Password));
                }
            }
            catch(Exception)
            {
                return false;
            }
        }


        /// <summary>
        /// Determines if there is an active license in CalnoTra
        /// </summary>
        /// <returns>bool based on valid status</returns>
        public bool LicenseValid()
        {
            tpemws oWS = new tpemws();
            oWS.Url = g_URL;
            if(m_SetCredentials)
            {
                oWS.Credentials = System.Net.CredentialCache.DefaultCredentials;
            }
            return oWS.ValidateLicense(ComputeAccess(""));
        }

        /// <summary>
        /// Send DeviceIDs to CalnoTra that the faculty has viewed in their zTouch Summary. If the device already
        /// exists then them adding an additional class code allows the faculty to send the complete roster in
        /// zTouch back to CalnoTra to review with CalnoTra's administrator or faculty user
        /// </summary>
        /// <param name="DeviceIDs">Device IDs that need to be sent to CalnoTra</param>
        /// <param name="ClassCode">4 digit class code assoicated with this particular class</param>
        /// <returns></returns>
        public bool SendDeviceIDs(string[] DeviceIDs, string ClassCode)
        {
            tpemws oWS = new tpemws();
            oWS.Url = g_URL;
            if(m_SetCredentials)
            {
                oWS.Credentials = System.Net.CredentialCache.DefaultCredentials;
            }
            string sTmpDevices = ClassCode;

            for(int Count = 0; Count < DeviceIDs.GetLength(0); Count++)
            {
                sTmpDevices = sTmpDevices + DeviceIDs[Count];
            }
            return oWS.RegisterDeviceIDs(ComputeAccess(sTmpDevices), DeviceIDs, ClassCode);
        }

        
        /// <summary>
        /// Verify the Device IDs to see if they exist in CalnoTra
        /// </summary>
        /// <param name="DeviceIDs">Device IDs</param>
        /// <returns>Verified Device IDs</returns>
        public string[] VerifyDeviceIDs(string[] DeviceIDs)
        {
            tpemws oWS = new tpemws();
            oWS.Url = g_URL;
            if(m_SetCredentials)
            {
                oWS.Credentials = System.Net.CredentialCache.DefaultCredentials;
            }
            string sTmpDevices = "";

            for(int Count = 0; Count < DeviceIDs.GetLength(0); Count++)
            {
                sTmpDevices = sTmpDevices + DeviceIDs[Count];
            }

            return oWS.VerifyDeviceIDs(ComputeAccess(sTmpDevices), DeviceIDs);
        }

        /// <summary>
        /// Get the Roster for a class that was submitted from zTouch
        /// </summary>
        /// <param name="ClassCode">4 digit Class Code</param>
        /// <returns>XML representation of the roster</returns>
        public string GetRoster(string ClassCode)
        {
            tpemws oWS = new tpemws();

            if(m_SetCredentials)
            {
                oWS.Credentials = System.Net.CredentialCache.DefaultCredentials;
            }

            oWS.Url = g_URL;

            RosterItem[]  oItems = oWS.GetRoster(ComputeAccess(ClassCode), ClassCode);

            XmlDocument oXMLDoc = new XmlDocument();
            XmlNode oRootNode = oXMLDoc.CreateNode(XmlNodeType.Element, "Roster", "");
            oXMLDoc.AppendChild(oRootNode);

            for(int Count = 0; Count < oItems.GetLength(0); Count++)
            {
                XmlNode oStudentNode = oXMLDoc.CreateNode(XmlNodeType.Element, "Student", "");
                XmlNode oDeviceIDNode = oXMLDoc.CreateNode(XmlNodeType.Element, "Device", "");
                XmlNode oDeviceFirstName = oXMLDoc.CreateNode(XmlNodeType.Element, "FirstName", "");
                XmlNode oDeviceLastName = oXMLDoc.CreateNode(XmlNodeType.Element, "LastName", "");
                XmlNode oDeviceEmail = oXMLDoc.CreateNode(XmlNodeType.Element, "Email", "");
                XmlNode oStudentId = oXMLDoc.CreateNode(XmlNodeType.Element, "StudentId", "");
                
                oDeviceFirstName.InnerText = oItems[Count].FirstName;
                oDeviceLastName.InnerText = oItems[Count].LastName;
                oDeviceEmail.InnerText = oItems[Count].EmailAddress;
                oStudentId.InnerText = oItems[Count].StudentId;
                oDeviceIDNode.InnerText = oItems[Count].DeviceId;
                
                oStudentNode.AppendChild(oDeviceIDNode);
                oStudentNode.AppendChild(oDeviceFirstName);
                oStudentNode.AppendChild(oDeviceLastName);
                oStudentNode.AppendChild(oDeviceEmail);
                oStudentNode.AppendChild(oStudentId);

                oRootNode.AppendChild(oStudentNode);
            }

            return oXMLDoc.InnerXml;
        }

        public FacultyClass[] GetFacultyClasses()
        {
            FacultyClass[] oClasses;
            LMClass[] classCodes;
            tpemws oWS = new tpemws();
            oWS.Url = g_URL;
            if(m_SetCredentials)
            {
                oWS.Credentials = System.Net.CredentialCache.DefaultCredentials;
            }

            classCodes = oWS.GetFacultyClasses(ComputeAccess(""), m_strFaculty);
            oClasses = new FacultyClass[classCodes.GetLength(0)];

            for (int count = 0; count < classCodes.GetLength(0); count++)
            {
                FacultyClass oClass = new FacultyClass();
                oClass.m_ClassCode = classCodes[count].ClassCode;
                oClass.m_ClassName = classCodes[count].ClassName;
                oClasses[count] = oClass;
            }
            return oClasses;
        }


        /// <summary>
        /// Get the class codes from the faculty that is logged in
        /// </summary>
        /// <returns></returns>
        public string[] GetClassCodes()
        {
            tpemws oWS = new tpemws();
            oWS.Url = g_URL;
            if(m_SetCredentials)
            {
                oWS.Credentials = System.Net.CredentialCache.DefaultCredentials;
            }

            return oWS.GetClassCodes(ComputeAccess(""));
        }

        private static string g_URL = "http://localhost/tplicmanws/tplicman.asmx";
    }
}
