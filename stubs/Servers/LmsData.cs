// Part of the stand-in servers (see Program.cs): the shared state of the learning-management-system
// stand-ins (LmsServices.cs, LmsEncodedServices.cs). Its data is the <Lms> section of the data file:
//   <Lms moodleKey="...">                      moodleKey: base64 AES key the Moodle client encrypts
//                                              the user name and password with (the code's own key)
//     <Teacher user="..." password="..." id="..." firstName="..." lastName="..." />
//     <Institution id="..." name="..." />
//     <Course id="..." name="..." teacher="user" institution="id">
//       <Student id="..." user="..." firstName="..." lastName="..." device="..." sis="..." />
//       <GradeColumn id="..." name="..." max="...">   existing grade columns, with their scores
//         <Score student="id" value="..." />
//       </GradeColumn>
//       <Test id="..." eventId="..." name="..." subject="id" grade="id" />   Performance Matters tests
//     </Course>
//     <Subject id="..." name="..." />  <GradeLevel id="..." name="..." sequence="..." />   (PM)
//   </Lms>
// Uploaded grade columns and scores are added to this in-memory copy, sent mails and uploaded test
// results are kept under <Mail> and <TestResults>; the host records every call in the record file,
// and after each change the whole <Lms> state is written to StateFile (Program: <record file>.lms.xml).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace Servers
{
    public class LmsData
    {
        public readonly XElement Data;
        public readonly object Sync = new object();
        // The host's address (set by Program once the host is made): some services hand it back as
        // the address of a further service.
        public string BaseUrl = "";
        public string StateFile;
        int nextId = 9000;

        public LmsData(XElement data) { Data = data; }

        public static string A(XElement e, string name) => (string)e?.Attribute(name) ?? "";

        public XElement Teacher(string user) =>
            Data.Elements("Teacher").FirstOrDefault(t => string.Equals(A(t, "user"), user, StringComparison.OrdinalIgnoreCase));

        // The teacher when user and password fit, else null.
        public XElement SignIn(string user, string password)
        {
            XElement t = Teacher(user);
            return t != null && A(t, "password") == password ? t : null;
        }

        public IEnumerable<XElement> Courses(string user, string institution = null) =>
            Data.Elements("Course").Where(c => string.Equals(A(c, "teacher"), user, StringComparison.OrdinalIgnoreCase)
                && (institution == null || A(c, "institution") == "" || A(c, "institution") == institution));

        public XElement Course(string id) =>
            Data.Elements("Course").FirstOrDefault(c => A(c, "id") == id || A(c, "name") == id);

        public IEnumerable<XElement> Students(XElement course) => course?.Elements("Student") ?? Enumerable.Empty<XElement>();

        public XElement Student(XElement course, string key) =>
            Students(course).FirstOrDefault(s => A(s, "id") == key || A(s, "user") == key || A(s, "device") == key || A(s, "sis") == key);

        public XElement Column(XElement course, string idOrName) =>
            course?.Elements("GradeColumn").FirstOrDefault(g => A(g, "id") == idOrName
                || string.Equals(A(g, "name").Trim(), (idOrName ?? "").Trim(), StringComparison.OrdinalIgnoreCase));

        public string NewId() { lock (Sync) return (nextId++).ToString(CultureInfo.InvariantCulture); }

        public XElement AddColumn(XElement course, string name, string max)
        {
            var column = new XElement("GradeColumn", new XAttribute("id", NewId()), new XAttribute("name", name), new XAttribute("max", max));
            lock (Sync) { course.Add(column); Save(); }
            return column;
        }

        public void SetScore(XElement column, string studentId, string value)
        {
            lock (Sync)
            {
                column.Elements("Score").Where(s => A(s, "student") == studentId).Remove();
                column.Add(new XElement("Score", new XAttribute("student", studentId), new XAttribute("value", value)));
                Save();
            }
        }

        public void Keep(XElement item) { lock (Sync) { Data.Add(item); Save(); } }

        public void Save() { if (StateFile != null) Data.Save(StateFile); }
    }
}
