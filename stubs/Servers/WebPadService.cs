// Part of the stand-in servers (see Program.cs): stands in for the web-polling (ResponseWare) service
// (webpadhost.asmx) that 014's WebPadHost calls through its WebPadService.WebPadHost client, and for
// the participants' side of it. Its data is the optional <WebPad> section of the data file:
//   <WebPad>
//     <Host user="..." password="..." firstName="..." lastName="..." basicMode="false" labEnabled="false" />
//     <Event code="..." />                     event codes a presenter may sign in with
//   </WebPad>
// With no <Host> listed, any non-empty user name and password sign in (a plain sign-in stand-in).
// Sessions, devices, responses and messages are kept in memory for the run; every call is recorded by
// the host.
// Presenter operations: Login, GenerateSession, EndSession, ResetSession, ChangeSessionFlags,
//   UploadParticipantList, GetData, AcceptDevice, RejectDevice, ShowMessage, SetQuestionData,
//   StartPolling, EndPolling, ShowClosed, ShowResults.
// Participant operations (what a participant's browser or phone would send):
//   JoinSession(SessionID, DeviceID, FirstName, LastName, UserID) -> "Joined" or an error,
//   SendResponse(SessionID, DeviceID, Response) -> "Success", "PollClosed", "NotAccepted"...,
//   SendQuestion(SessionID, DeviceID, Question), LeaveSession(SessionID, DeviceID),
//   GetScreen(SessionID, DeviceID) -> lines telling what the participant sees (state, question,
//   answers, results, messages).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace Servers
{
    public class WebPadService : SoapService
    {
        const long MustLogin = 4;

        class Device
        {
            public string Id, FirstName, LastName, UserId;
            public bool Accepted, Rejected, Reported;
            public string RejectMessage = "";
        }

        class Session
        {
            public string Id, Ticket;
            public long Flags;
            public bool Enforce;
            public HashSet<string> Listed = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            public Dictionary<string, Device> Devices = new Dictionary<string, Device>(StringComparer.OrdinalIgnoreCase);
            public List<XElement> NewDevices = new List<XElement>(), Responses = new List<XElement>(), Feedback = new List<XElement>();
            public List<string> Removed = new List<string>();
            public bool Open, Ended;
            public DateTime PollStart;
            public int PollMode, NumResponses, Low, High;
            public bool ZeroBased;
            public string Question = "", Results = "";
            public string[] Answers = new string[0];
            public List<string> Messages = new List<string>();
        }

        readonly XElement data;
        readonly object sync = new object();
        readonly Dictionary<string, XElement> tickets = new Dictionary<string, XElement>();
        readonly Dictionary<string, Session> sessions = new Dictionary<string, Session>(StringComparer.OrdinalIgnoreCase);
        readonly Random random = new Random();

        public override string Path => "webpadhost.asmx";
        public override XNamespace Ns => "http://alvatra.com/webservices/";

        public WebPadService(XElement data)
        {
            this.data = data;
            Op("Login", Login);
            Op("GenerateSession", call =>
            {
                if (!tickets.TryGetValue(Arg(call, "UserTicket"), out _))
                    return Fields(("Failure", "ERR_LOGIN_INVALID"));
                var s = new Session { Id = NewId(6), Ticket = NewId(16), Flags = long.Parse("0" + Arg(call, "SessionFlags")) };
                sessions[s.Id] = s;
                return Fields(("SessionID", s.Id), ("SessionTicket", s.Ticket), ("SessionFlags", s.Flags.ToString()));
            });
            Op("EndSession", call => { var s = Presenter(call); s.Ended = true; s.Open = false; return "Success"; });
            Op("ResetSession", call =>
            {
                var s = Presenter(call);
                s.Devices.Clear(); s.NewDevices.Clear(); s.Responses.Clear(); s.Feedback.Clear(); s.Removed.Clear();
                s.Messages.Clear(); s.Open = false; s.Results = "";
                return "Success";
            });
            Op("ChangeSessionFlags", call => { Presenter(call).Flags = long.Parse("0" + Arg(call, "SessionFlags")); return "Success"; });
            Op("UploadParticipantList", call =>
            {
                var s = Presenter(call);
                s.Enforce = Arg(call, "EnforceList") == "true";
                s.Listed.Clear();
                foreach (var p in Items(call, "Participants"))
                    s.Listed.Add(Field(p, "DeviceID"));
                return "Success";
            });
            Op("GetData", call => Data(Presenter(call)));
            Op("EndPolling", call => { var s = Presenter(call); s.Open = false; return Data(s); });
            Op("AcceptDevice", call =>
            {
                var d = Find(Presenter(call), Arg(call, "DeviceID"));
                d.Accepted = true; d.Rejected = false;
                return "Success";
            });
            Op("RejectDevice", call =>
            {
                var d = Find(Presenter(call), Arg(call, "DeviceID"));
                d.Accepted = false; d.Rejected = true; d.RejectMessage = Arg(call, "Message");
                return "Success";
            });
            Op("ShowMessage", call =>
            {
                var s = Presenter(call);
                string to = Arg(call, "DeviceID");
                s.Messages.Add((to == "" ? "*" : to) + "|" + Arg(call, "Message"));
                return "Success";
            });
            Op("SetQuestionData", call =>
            {
                var s = Presenter(call);
                s.Question = Arg(call, "Question");
                s.Answers = Args(call, "Answers");
                return "Success";
            });
            Op("StartPolling", call =>
            {
                var s = Presenter(call);
                s.PollMode = int.Parse("0" + Arg(call, "PollMode"));
                s.NumResponses = int.Parse("0" + Arg(call, "NumResponses"));
                s.ZeroBased = Arg(call, "ZeroBased") == "true";
                s.Low = int.Parse("0" + Arg(call, "LowAnswer"));
                s.High = int.Parse("0" + Arg(call, "HighAnswer"));
                s.Open = true; s.Results = ""; s.PollStart = DateTime.Now;
                return "Success";
            });
            Op("ShowClosed", call => { Presenter(call).Open = false; return "Success"; });
            Op("ShowResults", call =>
            {
                var s = Presenter(call);
                string[] answers = Args(call, "Answers");
                string[] values = Args(call, "Values");
                s.Results = string.Join("; ", values.Select((v, i) => (i < answers.Length ? answers[i] : (i + 1).ToString()) + "=" + v))
                    + " (" + Arg(call, "TotalResponses") + ")";
                return "Success";
            });

            // The participants' side.
            Op("JoinSession", call =>
            {
                if (!sessions.TryGetValue(Arg(call, "SessionID"), out var s) || s.Ended) return "ERR_SESSION";
                string id = Arg(call, "DeviceID").ToUpperInvariant(), user = Arg(call, "UserID");
                if (id == "") return "ERR_DEVICE";
                if ((s.Flags & MustLogin) != 0 && user == "") return "ERR_LOGIN_REQUIRED";
                if (s.Enforce && s.Listed.Count > 0 && !s.Listed.Contains(id)) return "ERR_NOT_LISTED";
                var d = new Device { Id = id, FirstName = Arg(call, "FirstName"), LastName = Arg(call, "LastName"), UserId = user };
                bool known = s.Devices.ContainsKey(id);
                s.Devices[id] = d;
                s.NewDevices.Add(DeviceElement(d, known ? "UpdateDevices" : "NewDevices"));
                return "Joined";
            });
            Op("SendResponse", call =>
            {
                if (!sessions.TryGetValue(Arg(call, "SessionID"), out var s) || s.Ended) return "ERR_SESSION";
                if (!s.Devices.TryGetValue(Arg(call, "DeviceID"), out var d) || !d.Accepted) return "NotAccepted";
                if (!s.Open) return "PollClosed";
                s.Responses.Add(Response(d.Id, Arg(call, "Response"), (int)(DateTime.Now - s.PollStart).TotalMilliseconds));
                return "Success";
            });
            Op("SendQuestion", call =>
            {
                if (!sessions.TryGetValue(Arg(call, "SessionID"), out var s) || s.Ended) return "ERR_SESSION";
                if (!s.Devices.TryGetValue(Arg(call, "DeviceID"), out var d) || !d.Accepted) return "NotAccepted";
                s.Feedback.Add(Response(d.Id, Arg(call, "Question"), 0));
                return "Success";
            });
            Op("LeaveSession", call =>
            {
                if (!sessions.TryGetValue(Arg(call, "SessionID"), out var s)) return "ERR_SESSION";
                string id = Arg(call, "DeviceID").ToUpperInvariant();
                if (s.Devices.Remove(id)) s.Removed.Add(id);
                return "Success";
            });
            Op("GetScreen", call =>
            {
                if (!sessions.TryGetValue(Arg(call, "SessionID"), out var s)) return new[] { "State: no session" };
                if (s.Ended) return new[] { "State: session ended" };
                s.Devices.TryGetValue(Arg(call, "DeviceID"), out var d);
                var lines = new List<string>();
                if (d == null) lines.Add("State: not joined");
                else if (d.Rejected) lines.Add("State: rejected: " + d.RejectMessage);
                else if (!d.Accepted) lines.Add("State: waiting to be accepted");
                else lines.Add("State: " + (s.Open ? "polling open, mode " + s.PollMode + ", answers " +
                    (s.ZeroBased ? s.Low - 1 : s.Low) + "-" + (s.ZeroBased ? s.High - 1 : s.High) + ", up to " + s.NumResponses : "polling closed"));
                lines.Add("Question: " + s.Question);
                lines.AddRange(s.Answers.Select((a, i) => "Answer " + (i + 1) + ": " + a));
                if (s.Results != "") lines.Add("Results: " + s.Results);
                foreach (string m in s.Messages)
                {
                    int bar = m.IndexOf('|');
                    string to = m.Substring(0, bar);
                    if (to == "*" || (d != null && string.Equals(to, d.Id, StringComparison.OrdinalIgnoreCase)))
                        lines.Add("Message: " + m.Substring(bar + 1));
                }
                return lines;
            });
        }

        // Every operation runs under one lock: the presenter's timer and participants call at once.
        void Op(string name, Func<XElement, object> handler) => Operations[name] = call => { lock (sync) return handler(call); };

        object Login(XElement call)
        {
            string user = Arg(call, "UserName"), password = Arg(call, "Password"), code = Arg(call, "EventCode");
            var hosts = data.Elements("Host").ToList();
            XElement host = hosts.FirstOrDefault(h => string.Equals((string)h.Attribute("user"), user, StringComparison.OrdinalIgnoreCase));
            if (user == "" || password == "" || (hosts.Count > 0 && (host == null || (string)host.Attribute("password") != password)))
                return Fields(("Failure", "ERR_LOGIN_INVALID"));
            if (code != "" && data.Elements("Event").Any() && !data.Elements("Event").Any(e => (string)e.Attribute("code") == code))
                return Fields(("Failure", "ERR_EV_INVALID"));
            host = host ?? new XElement("Host", new XAttribute("user", user));
            string ticket = NewId(16);
            tickets[ticket] = host;
            return Fields(("FirstName", (string)host.Attribute("firstName") ?? user), ("LastName", (string)host.Attribute("lastName") ?? ""),
                ("LabEnabled", (string)host.Attribute("labEnabled") ?? "false"), ("AllowOverages", "false"),
                ("OnlyBasicMode", (string)host.Attribute("basicMode") ?? "false"), ("UserTicket", ticket));
        }

        Session Presenter(XElement call)
        {
            if (!sessions.TryGetValue(Arg(call, "SessionID"), out var s) || s.Ticket != Arg(call, "SessionTicket"))
                throw new SoapFault("Client", "Unknown session");
            return s;
        }

        static Device Find(Session s, string id)
        {
            if (!s.Devices.TryGetValue(id, out var d)) throw new SoapFault("Client", "Unknown device " + id);
            return d;
        }

        // What the presenter has not read yet; reading empties it.
        IEnumerable<XElement> Data(Session s)
        {
            var result = new List<XElement> { new XElement(Ns + "Result", s.Ended ? "SessionEnded" : "Success"),
                new XElement(Ns + "Encrypted", "false"), new XElement(Ns + "EncryptionIndex", "0") };
            result.Add(new XElement(Ns + "Responses", s.Responses));
            result.Add(new XElement(Ns + "Feedback", s.Feedback));
            result.Add(new XElement(Ns + "NewDevices", s.NewDevices.Where(e => e.Name.LocalName == "NewDevices").Elements()));
            result.Add(new XElement(Ns + "UpdateDevices", s.NewDevices.Where(e => e.Name.LocalName == "UpdateDevices").Elements()));
            result.Add(new XElement(Ns + "RemovedDevices", s.Removed.Select(id => new XElement(Ns + "string", id))));
            result.Add(new XElement(Ns + "WebBasedCapacity", s.Devices.Count.ToString()));
            s.Responses.Clear(); s.Feedback.Clear(); s.NewDevices.Clear(); s.Removed.Clear();
            return result;
        }

        // A device's data as the client reads it: "licensed|first name|last name|user ID".
        XElement DeviceElement(Device d, string list) =>
            new XElement(list, new XElement(Ns + "DeviceData", new XElement(Ns + "DeviceID", d.Id),
                new XElement(Ns + "EncryptedData", (d.UserId != "" ? "True" : "False") + "|" + d.FirstName + "|" + d.LastName + "|" + d.UserId)));

        XElement Response(string id, string text, int time) =>
            new XElement(Ns + "ResponseStruct", new XElement(Ns + "DeviceID", id), new XElement(Ns + "Response", text),
                new XElement(Ns + "Time", time.ToString(CultureInfo.InvariantCulture)));

        IEnumerable<XElement> Fields(params (string name, string value)[] fields) =>
            fields.Select(f => new XElement(Ns + f.name, f.value));

        static IEnumerable<XElement> Items(XElement call, string name) =>
            call.Elements().Where(e => e.Name.LocalName == name).Elements();

        static string Field(XElement e, string name) =>
            e.Elements().FirstOrDefault(x => x.Name.LocalName == name)?.Value ?? "";

        string NewId(int length)
        {
            const string chars = "ABCDEFGHJKLMNPQRSTUVWXYZ23456789";
            return new string(Enumerable.Range(0, length).Select(_ => chars[random.Next(chars.Length)]).ToArray());
        }
    }
}
