// Part of the stand-in servers (see Program.cs): stands in for the learning-management-system web
// services that 014's LMS adapters call (document/literal SOAP), over the shared LmsData (LmsData.cs):
//   download.asmx                                   AlvaTra Web Registration roster (SolvaLinWS.Download)
//   mod/garbeno/soap/functionalCapabilityService.php, coursesService.php, gradesService.php   Moodle
//   ws/turning/login.cfc, menuSelections.cfc, tests.cfc                                      Performance Matters
//   d2l/AuthenticationTokenService.asmx, d2lws/UserManagementService-v1.asmx,
//   d2lws/GradesManagementService-v1.asmx, response/services/registration                    Desire2Learn
// Sign-in is checked against the <Teacher> entries; a wrong password is refused the way each service
// answers it (FAILURE text, a fault, returnValue 0, InvalidCredentials).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Xml.Linq;

namespace Servers
{
    // AlvaTra Web Registration: "user|password" blocks, text answers.
    public class RegistrationRosterService : SoapService
    {
        readonly LmsData lms;
        public override string Path => "download.asmx";
        public override XNamespace Ns => "http://tempuri.org/";

        public RegistrationRosterService(LmsData lms)
        {
            this.lms = lms;
            Operations["Login"] = call => Teacher(call) != null ? "SUCCESS" : "FAILURE";
            Operations["RosterList"] = call =>
            {
                XElement t = Teacher(call);
                if (t == null) return "FAILURE";
                return "SUCCESS\n" + string.Join("\n", lms.Courses(LmsData.A(t, "user")).Select(c => LmsData.A(c, "id") + "|" + LmsData.A(c, "name")));
            };
            Operations["Roster"] = call =>
            {
                XElement t = Teacher(call);
                XElement course = lms.Course(Arg(call, "courseId"));
                if (t == null || course == null) return "FAILURE";
                return "SUCCESS\n" + string.Join("\n", lms.Students(course).Select(s =>
                    string.Join("|", LmsData.A(s, "device"), LmsData.A(s, "firstName"), LmsData.A(s, "lastName"), LmsData.A(s, "id"))));
            };
        }

        XElement Teacher(XElement call)
        {
            string[] block = Arg(call, "authenticationBlock").Split(new[] { '|' }, 2);
            return block.Length == 2 ? lms.SignIn(block[0], block[1]) : null;
        }
    }

    // Moodle: the three module services; user name and password arrive AES-encrypted (ECB, base64)
    // with the key the client uses, so the stand-in encrypts its own accounts the same way and compares.
    public class MoodleService : SoapService
    {
        readonly LmsData lms;
        readonly string path;
        public override string Path => path;
        public override XNamespace Ns => "urn:garbeno";

        public MoodleService(LmsData lms, string script)
        {
            this.lms = lms;
            path = "mod/garbeno/soap/" + script;
            Operations["getFunctionalCapabilities"] = call =>
            {
                Teacher(call);
                return new[] { new XElement(Ns + "functionalCapabilityDto") };
            };
            Operations["getTaughtCourses"] = call => lms.Courses(LmsData.A(Teacher(call), "user")).Select(c =>
                new XElement(Ns + "courseSiteView", new XElement(Ns + "id", LmsData.A(c, "id")), new XElement(Ns + "title", LmsData.A(c, "name"))));
            Operations["getClassRoster"] = call =>
            {
                Teacher(call);
                return lms.Students(lms.Course(Arg(call, "courseId"))).Select(s => new XElement(Ns + "courseParticipantDto",
                    new XElement(Ns + "userId", LmsData.A(s, "id")), new XElement(Ns + "loginId", LmsData.A(s, "user")),
                    new XElement(Ns + "deviceId", LmsData.A(s, "device")), new XElement(Ns + "firstName", LmsData.A(s, "firstName")),
                    new XElement(Ns + "lastName", LmsData.A(s, "lastName"))));
            };
            Operations["listGradebookItems"] = call =>
            {
                Teacher(call);
                XElement course = lms.Course(Arg(call, "courseId"));
                return course?.Elements("GradeColumn").Select(g => new XElement(Ns + "gradebookItemView",
                    new XElement(Ns + "itemTitle", LmsData.A(g, "name")), new XElement(Ns + "points", LmsData.A(g, "max")))).ToArray();
            };
            Operations["createGradebookItem"] = call =>
            {
                Teacher(call);
                XElement course = lms.Course(Arg(call, "courseId"));
                if (course == null) return Error("", "Unknown course " + Arg(call, "courseId")).Elements();
                if (lms.Column(course, Arg(call, "itemTitle")) != null)
                    return Error("", "A gradebook item named " + Arg(call, "itemTitle") + " already exists").Elements();
                lms.AddColumn(course, Arg(call, "itemTitle"), Arg(call, "points"));
                return null;
            };
            Operations["postScores"] = call => Post(call);
            Operations["postScoresOverrideAll"] = call => Post(call);
        }

        XElement[] Post(XElement call)
        {
            Teacher(call);
            XElement course = lms.Course(Arg(call, "courseId"));
            var errors = new List<XElement>();
            foreach (XElement grade in call.Elements().Where(e => e.Name.LocalName == "scores").Elements())
            {
                string device = Field(grade, "deviceId");
                XElement column = lms.Column(course, Field(grade, "itemTitle"));
                XElement student = lms.Students(course).FirstOrDefault(s => string.Equals(LmsData.A(s, "device"), device, StringComparison.OrdinalIgnoreCase));
                if (column == null || student == null)
                    errors.Add(Error(device, "Could not find existing gradebook item for device " + device));
                else
                    lms.SetScore(column, LmsData.A(student, "id"), Field(grade, "pointsEarned"));
            }
            return errors.Count == 0 ? null : errors.ToArray();
        }

        XElement Error(string device, string message) =>
            new XElement(Ns + "gradingErrorDto", new XElement(Ns + "deviceId", device), new XElement(Ns + "errorMessage", message));

        static string Field(XElement e, string name) => e.Elements().FirstOrDefault(x => x.Name.LocalName == name)?.Value ?? "";

        XElement Teacher(XElement call)
        {
            string key = LmsData.A(lms.Data, "moodleKey");
            XElement t = lms.Data.Elements("Teacher").FirstOrDefault(x =>
                Encrypt(key, LmsData.A(x, "user")) == Arg(call, "username") && Encrypt(key, LmsData.A(x, "password")) == Arg(call, "password"));
            if (t == null) throw new SoapFault("Client", "Invalid username or password");
            return t;
        }

        static string Encrypt(string key, string text)
        {
            using (var aes = new RijndaelManaged { Mode = CipherMode.ECB, Key = Convert.FromBase64String(key), IV = new byte[16] })
            using (ICryptoTransform t = aes.CreateEncryptor())
            {
                byte[] input = Encoding.UTF8.GetBytes(text);
                return Convert.ToBase64String(t.TransformFinalBlock(input, 0, input.Length));
            }
        }
    }

    // Performance Matters: every answer is a key/value map (returnValue, message, errorCode, pmdoc).
    public class PerformanceMattersService : SoapService
    {
        readonly LmsData lms;
        readonly string path;
        static readonly Dictionary<string, XElement> sessions = new Dictionary<string, XElement>();
        public override string Path => path;
        public override XNamespace Ns => "http://turning.ws";

        public PerformanceMattersService(LmsData lms, string component)
        {
            this.lms = lms;
            path = "ws/turning/" + component;
            Operations["GetAuthentication"] = call =>
            {
                XElement t = lms.SignIn(Arg(call, "username"), Arg(call, "password"));
                if (t == null) return Map(("returnValue", "0"), ("message", "Invalid username or password."));
                string code = Guid.NewGuid().ToString("N");
                lock (sessions) sessions[code] = t;
                return Ok(new XElement("pmDoc", new XElement("sessionCode", code), new XElement("PMUserId", LmsData.A(t, "id")),
                    new XElement("PMDistrictId", "1"), new XElement("serviceURL", lms.BaseUrl), new XElement("validLogin", "true")));
            };
            Operations["GetBuildings"] = call => Signed(call, t => Ok(new XElement("pmDoc", new XElement("buildings",
                lms.Data.Elements("Institution").Select(i => new XElement("building", new XElement("buildingId", LmsData.A(i, "id")),
                    new XElement("buildingName", LmsData.A(i, "name")), new XElement("buildingType", "School")))))));
            Operations["GetBuildingTeacherClasses"] = call => Signed(call, t => Ok(new XElement("pmDoc", new XElement("classes",
                lms.Courses(LmsData.A(t, "user"), Arg(call, "buildingId")).Select(c => new XElement("class",
                    new XElement("classId", LmsData.A(c, "id")), new XElement("buildingId", LmsData.A(c, "institution")),
                    new XElement("className", LmsData.A(c, "name")), new XElement("studentCount", lms.Students(c).Count())))))));
            Operations["GetClassStudents"] = call => Signed(call, t => Ok(new XElement("pmDoc", new XElement("students",
                lms.Students(lms.Course(Arg(call, "classId"))).Select(s => new XElement("student",
                    new XElement("PMStudentId", LmsData.A(s, "id")), new XElement("SISStudentId", LmsData.A(s, "sis")),
                    new XElement("lastName", LmsData.A(s, "lastName")), new XElement("firstName", LmsData.A(s, "firstName")),
                    new XElement("device_id", LmsData.A(s, "device"))))))));
            Operations["GetClassTests"] = call => Signed(call, t => Tests(lms.Course(Arg(call, "classId"))?.Elements("Test")));
            Operations["GetSubjectGradeTests"] = call => Signed(call, t =>
            {
                string[] grades = Arg(call, "gradeLevelIds").Split(',');
                return Tests(lms.Courses(LmsData.A(t, "user")).Elements("Test")
                    .Where(x => LmsData.A(x, "subject") == Arg(call, "subjectId") && grades.Contains(LmsData.A(x, "grade"))));
            });
            Operations["GetGradeLevels"] = call => Signed(call, t => Ok(new XElement("pmDoc", new XElement("grades",
                lms.Data.Elements("GradeLevel").Select(g => new XElement("grade", new XElement("gradeLevelId", LmsData.A(g, "id")),
                    new XElement("gradeMoniker", LmsData.A(g, "name")), new XElement("gradeSequence", LmsData.A(g, "sequence"))))))));
            Operations["GetCourseSubjects"] = call => Signed(call, t => Ok(new XElement("pmDoc", new XElement("subjects",
                lms.Data.Elements("Subject").Select(s => new XElement("subject", new XElement("subjectId", LmsData.A(s, "id")),
                    new XElement("subjectName", LmsData.A(s, "name"))))))));
            Operations["GetTestExistance"] = call => Signed(call, t => Ok(new XElement("pmDoc", new XElement("testCount",
                lms.Courses(LmsData.A(t, "user")).Elements("Test").Concat(lms.Data.Elements("TestResults"))
                    .Count(x => string.Equals(LmsData.A(x, "name"), Arg(call, "testName"), StringComparison.OrdinalIgnoreCase))))));
            Operations["AddStudentTestResults"] = call => Signed(call, t =>
            {
                XDocument doc = XDocument.Parse(Arg(call, "testResults"));
                XElement root = doc.Root;
                var kept = new XElement("TestResults", new XAttribute("name", (string)root.Element("test")?.Element("testName") ?? ""),
                    new XAttribute("teacher", LmsData.A(t, "user")),
                    root.Element("students")?.Elements("student").Select(s =>
                    {
                        string code = (string)s.Element("studentCode");
                        double points = root.Element("responses")?.Elements("response")
                            .Where(r => (string)r.Element("responseStudentCode") == code)
                            .Sum(r => double.Parse((string)r.Element("pointsEarned") ?? "0", CultureInfo.InvariantCulture)) ?? 0;
                        return new XElement("Student", new XAttribute("sis", code ?? ""), new XAttribute("points", points));
                    }));
                lms.Keep(kept);
                return Map(("returnValue", "1"), ("message", "Test results saved."));
            });
        }

        object Signed(XElement call, Func<XElement, object> answer)
        {
            XElement t;
            lock (sessions) sessions.TryGetValue(Arg(call, "sessionCode"), out t);
            return t == null ? Map(("returnValue", "0"), ("message", "Session expired; please sign in again.")) : answer(t);
        }

        object Tests(IEnumerable<XElement> tests) => Ok(new XElement("pmDoc", new XElement("tests",
            (tests ?? Enumerable.Empty<XElement>()).Select(x => new XElement("test", new XElement("testId", LmsData.A(x, "id")),
                new XElement("testEventId", LmsData.A(x, "eventId")), new XElement("testName", LmsData.A(x, "name")),
                new XElement("testSubject", LmsData.A(lms.Data.Elements("Subject").FirstOrDefault(s => LmsData.A(s, "id") == LmsData.A(x, "subject")), "name")))))));

        object Ok(XElement pmDoc) => Map(("returnValue", "1"), ("message", ""), ("pmdoc", pmDoc.ToString(SaveOptions.DisableFormatting)));

        XElement[] Map(params (string key, string val)[] items) =>
            items.Select(i => new XElement(Ns + "item", new XElement(Ns + "key", i.key), new XElement(Ns + "val", i.val))).ToArray();
    }
}
