// Part of the stand-in servers (see Program.cs): stands in for the licence/roster web service
// (tplicman.asmx) that 010_LicenseManager's tpemws proxy calls. Its state is the <LicenseManager>
// section of the data file:
//   <LicenseManager privateKey="...">            key the client hashes each call's access value with
//     <Faculty id="..." password="..." />
//     <Class code="..." name="..." faculty="...">
//       <Student device="..." firstName="..." lastName="..." email="..." studentId="..." />
//     </Class>
//     <Device id="..." class="..." />            device IDs registered for a class
//   </LicenseManager>
// Registered device IDs are kept in memory for the run (and written to the record by the host).
// ValidateLicense always answers false: this stand-in licenses nothing.
using System;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Xml.Linq;

namespace Servers
{
    public class LicenseManagerService : SoapService
    {
        readonly XElement data;

        public override string Path => "tplicman.asmx";
        public override XNamespace Ns => "http://tempuri.org/";

        public LicenseManagerService(XElement data)
        {
            this.data = data;
            Operations["ValidateFaculty2"] = call =>
            {
                string user = Arg(call, "userID"), password = Arg(call, "password");
                CheckAccess(call, user + password);
                return FindFaculty(user)?.Attribute("password")?.Value == password;
            };
            Operations["ValidateFaculty"] = call =>
            {
                XElement faculty = FindFaculty(Arg(call, "userID"));
                return faculty != null && Hash((string)faculty.Attribute("password") ?? "") == Arg(call, "access");
            };
            Operations["ValidateLicense"] = call =>
            {
                CheckAccess(call, "");
                return false;
            };
            Operations["GetFacultyClasses"] = call =>
            {
                CheckAccess(call, "");
                string faculty = Arg(call, "facultyID");
                return data.Elements("Class")
                    .Where(c => string.Equals((string)c.Attribute("faculty"), faculty, StringComparison.OrdinalIgnoreCase))
                    .Select(c => new XElement(Ns + "LMClass",
                        new XElement(Ns + "ClassCode", (string)c.Attribute("code")),
                        new XElement(Ns + "ClassName", (string)c.Attribute("name"))));
            };
            Operations["GetClassCodes"] = call =>
            {
                CheckAccess(call, "");
                return data.Elements("Class").Select(c => (string)c.Attribute("code"));
            };
            Operations["GetRoster"] = call =>
            {
                string code = Arg(call, "classCode");
                CheckAccess(call, code);
                return Classes(code).Elements("Student").Select(s => new XElement(Ns + "RosterItem",
                    new XElement(Ns + "DeviceId", (string)s.Attribute("device")),
                    new XElement(Ns + "FirstName", (string)s.Attribute("firstName")),
                    new XElement(Ns + "LastName", (string)s.Attribute("lastName")),
                    new XElement(Ns + "EmailAddress", (string)s.Attribute("email")),
                    new XElement(Ns + "StudentId", (string)s.Attribute("studentId"))));
            };
            Operations["RegisterDeviceIDs"] = call =>
            {
                string code = Arg(call, "classCode");
                string[] ids = Args(call, "deviceIDs");
                CheckAccess(call, code + string.Concat(ids));
                if (!Classes(code).Any())
                    return false;
                foreach (string id in ids)
                {
                    bool known = data.Elements("Device").Any(d =>
                        Same((string)d.Attribute("id"), id) && (string)d.Attribute("class") == code);
                    if (!known)
                        data.Add(new XElement("Device", new XAttribute("id", id), new XAttribute("class", code)));
                }
                return true;
            };
            Operations["VerifyDeviceIDs"] = call =>
            {
                string[] ids = Args(call, "deviceIDs");
                CheckAccess(call, string.Concat(ids));
                var held = data.Elements("Device").Attributes("id")
                    .Concat(data.Elements("Class").Elements("Student").Attributes("device"))
                    .Select(a => a.Value).ToList();
                return ids.Where(id => held.Any(h => Same(h, id))).ToArray();
            };
        }

        XElement FindFaculty(string id) =>
            data.Elements("Faculty").FirstOrDefault(f => string.Equals((string)f.Attribute("id"), id, StringComparison.OrdinalIgnoreCase));

        System.Collections.Generic.IEnumerable<XElement> Classes(string code) =>
            data.Elements("Class").Where(c => (string)c.Attribute("code") == code);

        static bool Same(string a, string b) => string.Equals(a, b, StringComparison.OrdinalIgnoreCase);

        // Each call carries MD5(privateKey + value) of its own parameters, lower-case hex.
        string Hash(string value)
        {
            using (var md5 = MD5.Create())
            {
                byte[] hash = md5.ComputeHash(Encoding.UTF8.GetBytes(((string)data.Attribute("privateKey") ?? "") + value));
                return BitConverter.ToString(hash).Replace("-", "").ToLower();
            }
        }

        void CheckAccess(XElement call, string value)
        {
            if (Arg(call, "access") != Hash(value))
                throw new SoapFault("Client", "Access denied");
        }
    }
}
