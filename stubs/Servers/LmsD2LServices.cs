// Part of the stand-in servers (see Program.cs): stands in for the Desire2Learn web services the D2L
// adapter calls, over the shared LmsData (LmsData.cs). They are document/literal "bare" services: the
// request body is the XxxRequest element, the answer the XxxResponse element (namespaces as the
// client's types declare them).
//   d2l/AuthenticationTokenService.asmx   Authenticate -> token (InvalidCredentials for a wrong password)
//   d2lws/UserManagementService-v1.asmx   GetUserByUserName, GetProfileByUser (HomePage = the device
//                                         registration service below), GetActiveCourseOfferings(Ex)
//   d2lws/GradesManagementService-v1.asmx GetGradeObjectsByOrgUnit, GetNumericGradeItem,
//                                         CreateNumericGradeItem, SetNumericGradeValue
//   response/services/registration        getRegisteredDevicesForCourse: rows device|last|first|user|id
// The user and grade services need the token Authenticate gave (RequestHeader/AuthenticationToken).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Servers
{
    public abstract class BareSoapService : SoapService
    {
        protected readonly Dictionary<string, Func<XElement, XElement>> Bare = new Dictionary<string, Func<XElement, XElement>>();

        public override XElement Invoke(XElement call)
        {
            if (!Bare.TryGetValue(call.Name.LocalName, out var handler))
                throw new SoapFault("Client", "Unknown operation " + call.Name.LocalName);
            return handler(call);
        }

        protected static string Get(XElement e, params string[] path)
        {
            foreach (string name in path)
                e = e?.Elements().FirstOrDefault(x => x.Name.LocalName == name);
            return e?.Value ?? "";
        }
    }

    static class D2L
    {
        public static readonly XNamespace Common = "http://www.desire2learn.com/services/common/xsd/common-v1_0",
            Users10 = "http://www.desire2learn.com/services/ums/xsd/users-v1_0",
            Users11 = "http://www.desire2learn.com/services/ums/xsd/users-v1_1",
            Orgs = "http://www.desire2learn.com/services/oums/xsd/orgunits-v1_0",
            Ums10 = "http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_0",
            Ums12 = "http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_2",
            Ums13 = "http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_3",
            Ums16 = "http://www.desire2learn.com/services/ums/wsdl/UserManagementService-v1_6",
            Gms = "http://www.desire2learn.com/services/gms/wsdl/GradesManagementService-v1_0",
            Grades = "http://www.desire2learn.com/services/gms/xsd/grades-v1_0",
            Auth = "http://www.desire2learn.com/services/AuthenticationTokenService";
        public static readonly HashSet<string> Tokens = new HashSet<string>();

        public static XElement Id(XName name, string id) =>
            new XElement(name, new XElement(Common + "Id", id), new XElement(Common + "Source", "Desire2Learn"));

        public static void CheckToken(XElement call)
        {
            string token = call.Document?.Root?.Elements().FirstOrDefault(e => e.Name.LocalName == "Header")?
                .Descendants().FirstOrDefault(e => e.Name.LocalName == "AuthenticationToken")?.Value ?? "";
            lock (Tokens)
                if (!Tokens.Contains(token)) throw new SoapFault("Client", "Invalid or missing authentication token");
        }
    }

    public class D2LAuthenticationService : BareSoapService
    {
        public override string Path => "d2l/AuthenticationTokenService.asmx";
        public override XNamespace Ns => D2L.Auth;

        public D2LAuthenticationService(LmsData lms)
        {
            Bare["AuthenticateRequest"] = call =>
            {
                XElement t = lms.SignIn(Get(call, "username"), Get(call, "password"));
                string token = t == null ? "" : Guid.NewGuid().ToString("N");
                if (t != null) lock (D2L.Tokens) D2L.Tokens.Add(token);
                return new XElement(Ns + "AuthenticateResponse",
                    new XElement(Ns + "status", t == null ? "InvalidCredentials" : "Success"), new XElement(Ns + "token", token));
            };
        }
    }

    public class D2LUserService : BareSoapService
    {
        public override string Path => "d2lws/UserManagementService-v1.asmx";
        public override XNamespace Ns => D2L.Ums10;

        public D2LUserService(LmsData lms)
        {
            Bare["GetUserByUserNameRequest"] = call =>
            {
                D2L.CheckToken(call);
                string name = Get(call, "UserName");
                XElement t = lms.Teacher(name);
                var response = new XElement(Ns + "GetUserResponse");
                // tt.registration is the account whose profile names the device registration service.
                if (t != null || name == "tt.registration")
                    response.Add(new XElement(Ns + "User", D2L.Id(D2L.Users10 + "UserId", t == null ? name : LmsData.A(t, "id")),
                        new XElement(D2L.Users10 + "OrgDefinedId", t == null ? name : LmsData.A(t, "user"))));
                return response;
            };
            Bare["GetProfileByUserRequest"] = call =>
            {
                D2L.CheckToken(call);
                XNamespace v16 = D2L.Ums16;
                return new XElement(v16 + "GetProfileByUserResponse", new XElement(v16 + "UserProfile",
                    new XElement(D2L.Users11 + "Fields", new XElement(D2L.Users11 + "Name", "HomePage"),
                        new XElement(D2L.Users11 + "DisplayName", "Home Page"),
                        new XElement(D2L.Users11 + "Item", lms.BaseUrl + "/response/services/registration")),
                    D2L.Id(D2L.Users11 + "UserId", Get(call, "UserId", "Id"))));
            };
            // The adapter lists the offerings of the Ex call that the plain call (the open courses) does not name.
            Bare["GetActiveCourseOfferingsRequest"] = call => Offerings(call, D2L.Ums12, "GetActiveCourseOfferingsResponse", Enumerable.Empty<XElement>());
            Bare["GetActiveCourseOfferingsExRequest"] = call =>
            {
                XElement t = lms.Data.Elements("Teacher").FirstOrDefault(x => LmsData.A(x, "id") == Get(call, "UserId", "Id"));
                return Offerings(call, D2L.Ums13, "GetActiveCourseOfferingsExResponse", lms.Courses(LmsData.A(t, "user")));
            };
        }

        XElement Offerings(XElement call, XNamespace ns, string name, IEnumerable<XElement> courses)
        {
            D2L.CheckToken(call);
            return new XElement(ns + name, new XElement(ns + "CourseOfferings", courses.Select(c => new XElement(ns + "CourseOfferingInfo",
                D2L.Id(D2L.Orgs + "OrgUnitId", LmsData.A(c, "id")), new XElement(D2L.Orgs + "Name", LmsData.A(c, "name"))))));
        }
    }

    public class D2LGradeService : BareSoapService
    {
        public override string Path => "d2lws/GradesManagementService-v1.asmx";
        public override XNamespace Ns => D2L.Gms;

        public D2LGradeService(LmsData lms)
        {
            XNamespace g = D2L.Grades;
            Func<XElement, XElement> item = c => new XElement(g + "x", D2L.Id(g + "GradeObjectId", LmsData.A(c, "id")),
                new XElement(g + "Name", LmsData.A(c, "name")));
            Bare["GetGradeObjectsByOrgUnitRequest"] = call =>
            {
                D2L.CheckToken(call);
                XElement course = lms.Course(Get(call, "OrgUnitId", "Id"));
                return new XElement(Ns + "GetGradeObjectsByOrgUnitResponse", new XElement(Ns + "GradeObjects",
                    (course?.Elements("GradeColumn") ?? Enumerable.Empty<XElement>()).Select(c =>
                        new XElement(Ns + "GradeObjectInfo", item(c).Elements(), new XElement(g + "GradeObjectType", "Numeric")))));
            };
            Bare["GetNumericGradeItemRequest"] = call =>
            {
                D2L.CheckToken(call);
                XElement c = lms.Column(lms.Course(Get(call, "OrgUnitId", "Id")), Get(call, "GradeObjectId", "Id"));
                if (c == null) throw new SoapFault("Client", "Unknown grade item");
                return new XElement(Ns + "GetNumericGradeItemResponse",
                    new XElement(Ns + "NumericGradeItem", item(c).Elements(), new XElement(g + "MaxPoints", LmsData.A(c, "max"))));
            };
            Bare["CreateNumericGradeItemRequest"] = call =>
            {
                D2L.CheckToken(call);
                XElement course = lms.Course(Get(call, "OrgUnitId", "Id"));
                if (course == null) throw new SoapFault("Client", "Unknown org unit");
                XElement c = lms.AddColumn(course, Get(call, "Name"), Get(call, "MaxPoints"));
                return new XElement(Ns + "CreateNumericGradeItemResponse",
                    new XElement(Ns + "NumericItem", item(c).Elements(), new XElement(g + "MaxPoints", LmsData.A(c, "max"))));
            };
            Bare["SetNumericGradeValueRequest"] = call =>
            {
                D2L.CheckToken(call);
                XElement course = lms.Course(Get(call, "OrgUnitId", "Id"));
                XElement c = lms.Column(course, Get(call, "GradeObjectId", "Id"));
                XElement student = lms.Student(course, Get(call, "UserId", "Id"));
                var response = new XElement(Ns + "SetGradeValueResponse");
                if (c == null || student == null)
                    response.Add(new XElement(D2L.Common + "BusinessErrors", new XElement(D2L.Common + "BaseErrorInfo",
                        new XElement(D2L.Common + "Message", "Unknown grade item or user"))));
                else
                    lms.SetScore(c, LmsData.A(student, "id"), Get(call, "PointsNumerator"));
                return response;
            };
        }
    }

    // The device registration service the tt.registration profile points at (wrapped, unqualified).
    public class D2LRegistrationService : SoapService
    {
        readonly LmsData lms;
        public override string Path => "response/services/registration";
        public override XNamespace Ns => "http://registration.devicevendor.example/";

        public D2LRegistrationService(LmsData lms) { this.lms = lms; }

        public override XElement Invoke(XElement call)
        {
            if (call.Name.LocalName != "getRegisteredDevicesForCourse")
                throw new SoapFault("Client", "Unknown operation " + call.Name.LocalName);
            return new XElement(Ns + "getRegisteredDevicesForCourseResponse",
                lms.Students(lms.Course(Arg(call, "courseId"))).Select(s => new XElement("getRegisteredDevicesForCourseResult",
                    new[] { "device", "lastName", "firstName", "user", "id" }.Select(a => new XElement("item", LmsData.A(s, a))))));
        }
    }
}
