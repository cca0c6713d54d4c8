// Part of the stand-in servers (see Program.cs): stands in for the rpc/encoded (Axis-style) LMS web
// services, over the shared LmsData (LmsData.cs):
//   webct/axis/Context, Calendar, GradeBook, Mail      WebCT Vista SDK (the WebCT_6V adapter)
//   webapps/trat-Blackboard-TurningPoint-bb_bb60/services/bbtp   the Blackboard building block
// WebCT: a student's device ID is the detail of a calendar entry whose summary starts "TurningPoint06".
// Grade columns and values are added to the course in LmsData; mails (WebCT deliverMail, Blackboard
// Email elements) are kept as <Mail> entries.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace Servers
{
    public abstract class EncodedSoapService : SoapService
    {
        protected static readonly XNamespace Xsi = "http://www.w3.org/2001/XMLSchema-instance",
            Xsd = "http://www.w3.org/2001/XMLSchema", Enc = "http://schemas.xmlsoap.org/soap/encoding/";
        protected readonly Dictionary<string, Func<XElement, object>> Rpc = new Dictionary<string, Func<XElement, object>>();

        // A value object: its SOAP type name (in this service's namespace) and its fields.
        protected class Vo
        {
            public string Type;
            public XNamespace TypeNs;   // null: the service's namespace
            public (string name, object value)[] Fields;
            public Vo(string type, params (string, object)[] fields) { Type = type; Fields = fields; }
            public Vo(XNamespace typeNs, string type, params (string, object)[] fields) : this(type, fields) { TypeNs = typeNs; }
        }

        public override XElement Invoke(XElement call)
        {
            string op = call.Name.LocalName;
            if (!Rpc.TryGetValue(op, out var handler))
                throw new SoapFault("Client", "Unknown operation " + op);
            object result = handler(call);
            var response = new XElement(Ns + (op + "Response"),
                new XAttribute(XNamespace.Xmlns + "tns", Ns), new XAttribute(XNamespace.Xmlns + "xsi", Xsi),
                new XAttribute(XNamespace.Xmlns + "xsd", Xsd), new XAttribute(XNamespace.Xmlns + "soapenc", Enc));
            if (result != null)
                response.Add(Value(op + "Return", result));
            return response;
        }

        XElement Value(string name, object value)
        {
            switch (value)
            {
                case string s: return new XElement(name, new XAttribute(Xsi + "type", "xsd:string"), s);
                case long l: return new XElement(name, new XAttribute(Xsi + "type", "xsd:long"), l);
                case int i: return new XElement(name, new XAttribute(Xsi + "type", "xsd:int"), i);
                case double d: return new XElement(name, new XAttribute(Xsi + "type", "xsd:double"), d.ToString(CultureInfo.InvariantCulture));
                case bool b: return new XElement(name, new XAttribute(Xsi + "type", "xsd:boolean"), b ? "true" : "false");
                case DateTime t: return new XElement(name, new XAttribute(Xsi + "type", "xsd:dateTime"), t.ToString("s"));
                case Vo vo: return new XElement(name, new XAttribute(Xsi + "type", (vo.TypeNs == null ? "tns:" : "vo:") + vo.Type),
                    vo.TypeNs == null ? null : new XAttribute(XNamespace.Xmlns + "vo", vo.TypeNs),
                    vo.Fields.Where(f => f.value != null).Select(f => Value(f.name, f.value)));
                case System.Collections.IEnumerable list:
                    object[] items = list.Cast<object>().ToArray();
                    Vo first = items.OfType<Vo>().FirstOrDefault();
                    string itemType = value is long[] ? "xsd:long" : value is string[] ? "xsd:string"
                        : first != null ? (first.TypeNs == null ? "tns:" : "vo:") + first.Type : "xsd:anyType";
                    return new XElement(name, new XAttribute(Xsi + "type", "soapenc:Array"),
                        first?.TypeNs == null ? null : new XAttribute(XNamespace.Xmlns + "vo", first.TypeNs),
                        new XAttribute(Enc + "arrayType", itemType + "[" + items.Length + "]"), items.Select(x => Value("item", x)));
                default: throw new InvalidOperationException("Cannot encode " + value.GetType());
            }
        }

        // A parameter of the call, with href="#id" references followed to the multi-ref element.
        protected static XElement Param(XElement call, string name)
        {
            XElement e = call.Elements().FirstOrDefault(x => x.Name.LocalName == name);
            return Deref(call, e);
        }

        static XElement Deref(XElement call, XElement e)
        {
            string href = (string)e?.Attribute("href");
            if (href == null || !href.StartsWith("#")) return e;
            return call.Document.Descendants().FirstOrDefault(x => (string)x.Attribute("id") == href.Substring(1));
        }

        protected static string Text(XElement call, string name) => Param(call, name)?.Value ?? "";

        protected static string Field(XElement call, XElement e, string name) =>
            Deref(call, e?.Elements().FirstOrDefault(x => x.Name.LocalName == name))?.Value ?? "";

        protected static IEnumerable<XElement> Items(XElement call, XElement array) =>
            (array?.Elements() ?? Enumerable.Empty<XElement>()).Select(x => Deref(call, x));
    }

    public class WebCTService : EncodedSoapService
    {
        readonly LmsData lms;
        readonly string path;
        readonly XNamespace ns;
        static readonly XNamespace ContextNs = "http://www.webct.com/vista/sdk/contextv1p0";
        public override string Path => path;
        public override XNamespace Ns => ns;

        public WebCTService(LmsData lms, string service)
        {
            this.lms = lms;
            path = "webct/axis/" + service;
            ns = "http://www.webct.com/vista/sdk/" + service.ToLowerInvariant() + "v1p0";
            switch (service)
            {
                case "Context":
                    Rpc["login"] = call =>
                    {
                        if (Param(call, "authenticationModule") != null)
                            throw new SoapFault("Client", "Unknown authentication module " + Text(call, "authenticationModule"));
                        XElement t = lms.SignIn(Text(call, "user"), Text(call, "password"));
                        if (t == null) throw new SoapFault("Client", "Invalid user name or password");
                        return new Vo("SessionVO", ("loginInsID", Text(call, "institutionId")), ("subject", new Vo("SubjectVO",
                            ("personID", long.Parse(LmsData.A(t, "id"))), ("webctID", LmsData.A(t, "user")),
                            ("firstName", LmsData.A(t, "firstName")), ("lastName", LmsData.A(t, "lastName")))));
                    };
                    Rpc["getLearningContextList"] = call => lms.Data.Elements("Institution").Select(i =>
                        new Vo("LearningCtxtVO", ("glcID", long.Parse(LmsData.A(i, "id"))), ("name", LmsData.A(i, "name")), ("label", "Institution"))).ToArray();
                    Rpc["getLearningContextIDs"] = call => Courses(call).Select(c => long.Parse(LmsData.A(c, "id"))).ToArray();
                    Rpc["getLearningContext"] = call =>
                    {
                        XElement c = lms.Course(Text(call, "learningContextId"));
                        return c == null ? null : new Vo("LearningCtxtVO", ("glcID", long.Parse(LmsData.A(c, "id"))), ("name", LmsData.A(c, "name")), ("label", "Section"));
                    };
                    Rpc["getRoleIDs"] = call => Courses(call).Any(c => LmsData.A(c, "id") == Text(call, "learningContextId")) ? new[] { "SINS" } : new string[0];
                    break;
                case "Calendar":
                    Rpc["getEntriesForUser"] = call =>
                    {
                        XElement s = lms.Data.Elements("Course").Elements("Student").FirstOrDefault(x => LmsData.A(x, "id") == Text(call, "personId"));
                        return s == null || LmsData.A(s, "device") == "" ? new Vo[0] : new[] { new Vo("CalendarEntryVO",
                            ("summary", "TurningPoint06 device ID"), ("detail", LmsData.A(s, "device")),
                            ("startDateTime", new DateTime(1985, 5, 25, 1, 0, 0)), ("endDateTime", new DateTime(1985, 5, 25, 2, 0, 0))) };
                    };
                    break;
                case "GradeBook":
                    Rpc["getSectionStudentIDs"] = call => lms.Students(Section(call)).Select(s => long.Parse(LmsData.A(s, "id"))).ToArray();
                    Rpc["getMemberDescriptions"] = call => Items(call, Param(call, "memberIds"))
                        .Select(i => lms.Data.Elements("Course").Elements("Student").FirstOrDefault(s => LmsData.A(s, "id") == i.Value))
                        .Where(s => s != null).Select(s => new Vo(ContextNs, "SubjectVO", ("personID", long.Parse(LmsData.A(s, "id"))),
                            ("webctID", LmsData.A(s, "user")), ("firstName", LmsData.A(s, "firstName")), ("lastName", LmsData.A(s, "lastName")))).ToArray();
                    Rpc["createColumn"] = call =>
                    {
                        XElement column = Param(call, "column");
                        XElement c = lms.AddColumn(Section(call), Field(call, column, "label"), Field(call, column, "maxValue"));
                        return new Vo("SectionColumnVO", ("id", long.Parse(LmsData.A(c, "id"))), ("label", LmsData.A(c, "name")),
                            ("maxValue", double.Parse(LmsData.A(c, "max"), CultureInfo.InvariantCulture)), ("type", Field(call, column, "type")));
                    };
                    Rpc["setMemberValues"] = call =>
                    {
                        XElement course = Section(call);
                        foreach (XElement v in Items(call, Param(call, "values")))
                        {
                            XElement c = lms.Column(course, Field(call, v, "sectionColumnId"));
                            if (c == null) throw new SoapFault("Client", "Unknown column " + Field(call, v, "sectionColumnId"));
                            lms.SetScore(c, Field(call, v, "memberId"), Field(call, v, "value"));
                        }
                        return null;
                    };
                    break;
                case "Mail":
                    Rpc["getMembers"] = call => lms.Students(lms.Course(Text(call, "learningContextId"))).Select(s =>
                        new Vo("PersonData", ("personId", long.Parse(LmsData.A(s, "id"))), ("userName", LmsData.A(s, "user")))).ToArray();
                    Rpc["create"] = call =>
                    {
                        XElement m = Param(call, "message");
                        string id = lms.NewId();
                        lms.Keep(new XElement("Mail", new XAttribute("receipt", id), new XAttribute("delivered", "false"),
                            new XAttribute("course", Field(call, m, "learningContextId")),
                            new XAttribute("to", string.Join(",", Items(call, Param(call, "targets")).Select(t => Field(call, t, "name")))),
                            new XAttribute("subject", Field(call, m, "subject")), Field(call, m, "content")));
                        return new Vo("MessageData", ("receipt", new Vo("MessageReceipt", ("receiptId", long.Parse(id)))));
                    };
                    Rpc["deliverMail"] = call =>
                    {
                        XElement mail = lms.Data.Elements("Mail").FirstOrDefault(x => LmsData.A(x, "receipt") == Text(call, "receiptId"));
                        if (mail == null) throw new SoapFault("Client", "Unknown receipt");
                        lock (lms.Sync) { mail.SetAttributeValue("delivered", "true"); lms.Save(); }
                        return null;
                    };
                    break;
            }
        }

        // The signed-in teacher's courses (the session names the teacher).
        IEnumerable<XElement> Courses(XElement call)
        {
            XElement session = Param(call, "session");
            string user = Field(call, Deref2(call, session, "subject"), "webctID");
            if (lms.Teacher(user) == null) throw new SoapFault("Client", "Not signed in");
            return lms.Courses(user);
        }

        static XElement Deref2(XElement call, XElement e, string name)
        {
            XElement child = e?.Elements().FirstOrDefault(x => x.Name.LocalName == name);
            string href = (string)child?.Attribute("href");
            return href != null ? call.Document.Descendants().FirstOrDefault(x => (string)x.Attribute("id") == href.Substring(1)) : child;
        }

        XElement Section(XElement call)
        {
            XElement c = lms.Course(Text(call, "sectionId"));
            if (c == null) throw new SoapFault("Client", "Unknown section " + Text(call, "sectionId"));
            return c;
        }
    }

    public class BlackboardService : EncodedSoapService
    {
        public override string Path => "webapps/trat-Blackboard-TurningPoint-bb_bb60/services/bbtp";
        public override XNamespace Ns => "urn:bbtp";

        public BlackboardService(LmsData lms)
        {
            Func<string, string> bb = inner => "<TurningPoint_BB version=\"1.0\">" + inner + "</TurningPoint_BB>";
            Rpc["getInstitutionsList"] = call => bb("<BB_Institutions>" + string.Concat(lms.Data.Elements("Institution")
                .Select(i => new XElement("Institution", LmsData.A(i, "name")).ToString())) + "</BB_Institutions>");
            Rpc["validateUser"] = call => bb("<ValidUser>" + (lms.SignIn(Text(call, "in2"), Text(call, "in3")) != null ? "true" : "false") + "</ValidUser>");
            Rpc["getCourseList"] = call => bb("<BB_Courses>" + string.Concat(lms.Courses(Text(call, "in2")).Select(c =>
                new XElement("Course", new XAttribute("batch_uid", LmsData.A(c, "id")), new XAttribute("role", "INSTRUCTOR"), LmsData.A(c, "name")).ToString())) + "</BB_Courses>");
            Rpc["importParticipantList"] = call =>
            {
                var users = new List<XElement>();
                foreach (XElement name in Items(call, Param(call, "in3")))
                {
                    XElement course = lms.Courses(Text(call, "in2")).FirstOrDefault(c => LmsData.A(c, "name") == name.Value);
                    users.AddRange(lms.Students(course).Select(s => new XElement("BB_User",
                        new XElement("First_Name", LmsData.A(s, "firstName")), new XElement("Last_Name", LmsData.A(s, "lastName")),
                        new XElement("Device_Id", LmsData.A(s, "device") == "" ? "N/A" : LmsData.A(s, "device")),
                        new XElement("BB_User_Id", LmsData.A(s, "user")),
                        new XElement("BB_Course", new XAttribute("role", "STUDENT"), LmsData.A(course, "name")))));
                }
                return bb("<BB_Users>" + string.Concat(users.Select(u => u.ToString(SaveOptions.DisableFormatting))) + "</BB_Users>");
            };
            Rpc["exportGrades"] = call =>
            {
                XElement doc = XElement.Parse(Text(call, "in0"));
                XElement course = lms.Course(LmsData.A(doc.Element("BB_Course"), "batch_uid"));
                if (course == null) return bb("<BB_Error>Unknown course</BB_Error>");
                foreach (XElement u in doc.Element("BB_Users")?.Elements("BB_User") ?? Enumerable.Empty<XElement>())
                {
                    XElement student = lms.Student(course, (string)u.Element("BB_User_Id"));
                    if (student == null) return bb("<BB_Error>Unknown user " + (string)u.Element("BB_User_Id") + "</BB_Error>");
                    string header = (string)u.Element("Gradebook_Header");
                    if (!string.IsNullOrEmpty(header))
                        lms.SetScore(lms.Column(course, header) ?? lms.AddColumn(course, header, (string)u.Element("Max_Value") ?? ""),
                            LmsData.A(student, "id"), (string)u.Element("Score") ?? "");
                    XElement email = u.Element("Email");
                    if (!string.IsNullOrEmpty((string)email?.Element("Content")))
                        lms.Keep(new XElement("Mail", new XAttribute("course", LmsData.A(course, "id")), new XAttribute("to", LmsData.A(student, "user")),
                            new XAttribute("from", (string)email.Element("From") ?? ""), new XAttribute("subject", (string)email.Element("Subject") ?? ""),
                            new XAttribute("delivered", "true"), (string)email.Element("Content")));
                }
                return bb("<BB_Success />");
            };
        }
    }
}
