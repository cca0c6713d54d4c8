// Web service client of the licence/roster web service (tplicman.asmx), in the form of a generated
// SOAP 1.1 proxy: only the web methods and data types that LMWebService calls.
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace LicenseManager.LMWS
{
    [WebServiceBinding(Name = "tpemwsSoap", Namespace = "http://tempuri.org/")]
    public class tpemws : SoapHttpClientProtocol
    {
        public tpemws()
        {
            this.Url = "http://localhost/tplicmanws/tplicman.asmx";
        }

        [SoapDocumentMethod("http://tempuri.org/ValidateFaculty", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool ValidateFaculty(string userID, string access)
        {
            object[] results = this.Invoke("ValidateFaculty", new object[] { userID, access });
            return (bool)results[0];
        }

        [SoapDocumentMethod("http://tempuri.org/ValidateFaculty2", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool ValidateFaculty2(string access, string userID, string password)
        {
            object[] results = this.Invoke("ValidateFaculty2", new object[] { access, userID, password });
            return (bool)results[0];
        }

        [SoapDocumentMethod("http://tempuri.org/ValidateLicense", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool ValidateLicense(string access)
        {
            object[] results = this.Invoke("ValidateLicense", new object[] { access });
            return (bool)results[0];
        }

        [SoapDocumentMethod("http://tempuri.org/RegisterDeviceIDs", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public bool RegisterDeviceIDs(string access, string[] deviceIDs, string classCode)
        {
            object[] results = this.Invoke("RegisterDeviceIDs", new object[] { access, deviceIDs, classCode });
            return (bool)results[0];
        }

        [SoapDocumentMethod("http://tempuri.org/VerifyDeviceIDs", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] VerifyDeviceIDs(string access, string[] deviceIDs)
        {
            object[] results = this.Invoke("VerifyDeviceIDs", new object[] { access, deviceIDs });
            return (string[])results[0];
        }

        [SoapDocumentMethod("http://tempuri.org/GetRoster", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public RosterItem[] GetRoster(string access, string classCode)
        {
            object[] results = this.Invoke("GetRoster", new object[] { access, classCode });
            return (RosterItem[])results[0];
        }

        [SoapDocumentMethod("http://tempuri.org/GetFacultyClasses", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public LMClass[] GetFacultyClasses(string access, string facultyID)
        {
            object[] results = this.Invoke("GetFacultyClasses", new object[] { access, facultyID });
            return (LMClass[])results[0];
        }

        [SoapDocumentMethod("http://tempuri.org/GetClassCodes", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string[] GetClassCodes(string access)
        {
            object[] results = this.Invoke("GetClassCodes", new object[] { access });
            return (string[])results[0];
        }
    }

    [XmlType(Namespace = "http://tempuri.org/")]
    public class RosterItem
    {
        public string DeviceId;
        public string FirstName;
        public string LastName;
        public string EmailAddress;
        public string StudentId;
    }

    [XmlType(Namespace = "http://tempuri.org/")]
    public class LMClass
    {
        public string ClassCode;
        public string ClassName;
    }
}
