// Stand-in for the outside web servers the product talks to (they can't be had): one console program
// that listens on 127.0.0.1 and answers SOAP requests for each service it hosts, keeping its state from
// a data file (ServerData.xml, one section per service) and appending every call a client sends to a
// record file. Services hosted now:
//   tplicman.asmx  - the licence/roster web service of 010_LicenseManager (LicenseManagerService.cs)
//   webpadhost.asmx - the web-polling service of 014's WebPadHost (WebPadService.cs)
//   the learning-management-system services of 014's LMS adapters (LmsData.cs and Lms*Services.cs)
//   standardsdownload.asmx - the standards download service of 014's Standards editor (StandardsService.cs)
//   requestupdate.asmx - the update service of 014's Check for Update (UpdateService.cs)
// More services are added by writing a SoapService subclass and listing it below.
//
// Start: mono Servers.exe [-port 8090] [-data ServerData.xml] [-record ServerRecord.log]
// Defaults come from Servers.exe.config (the default data file is the one beside Servers.exe). It prints
// "Listening on http://127.0.0.1:PORT/" when ready and runs until it is stopped.
using System;
using System.Configuration;
using System.Threading;
using System.Xml.Linq;

namespace Servers
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            string port = ConfigurationManager.AppSettings["Port"] ?? "8090";
            string dataFile = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings["DataFile"] ?? "ServerData.xml");
            string recordFile = ConfigurationManager.AppSettings["RecordFile"] ?? "ServerRecord.log";
            string smtpPort = null, mailFolder = "Mail";
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                switch (args[i].TrimStart('-', '/').ToLowerInvariant())
                {
                    case "port": port = args[i + 1]; break;
                    case "data": dataFile = args[i + 1]; break;
                    case "record": recordFile = args[i + 1]; break;
                    case "smtp": smtpPort = args[i + 1]; break;
                    case "mail": mailFolder = args[i + 1]; break;
                    default:
                        Console.Error.WriteLine("Usage: Servers.exe [-port N] [-data file.xml] [-record file.log]");
                        return 2;
                }
            }

            XElement data = XDocument.Load(dataFile).Root;
            var lms = new LmsData(data.Element("Lms") ?? new XElement("Lms"));
            var host = new SoapHost(int.Parse(port), recordFile,
                new LicenseManagerService(data.Element("LicenseManager") ?? new XElement("LicenseManager")),
                new WebPadService(data.Element("WebPad") ?? new XElement("WebPad")),
                new RegistrationRosterService(lms),
                new MoodleService(lms, "functionalCapabilityService.php"), new MoodleService(lms, "coursesService.php"),
                new MoodleService(lms, "gradesService.php"),
                new PerformanceMattersService(lms, "login.cfc"), new PerformanceMattersService(lms, "menuSelections.cfc"),
                new PerformanceMattersService(lms, "tests.cfc"),
                new D2LAuthenticationService(lms), new D2LUserService(lms), new D2LGradeService(lms), new D2LRegistrationService(lms),
                new WebCTService(lms, "Context"), new WebCTService(lms, "Calendar"), new WebCTService(lms, "GradeBook"),
                new WebCTService(lms, "Mail"), new BlackboardService(lms),
                new StandardsService(data.Element("Standards") ?? new XElement("Standards")),
                new UpdateService(data.Element("Updates") ?? new XElement("Updates")));
            lms.BaseUrl = host.BaseUrl.TrimEnd('/');
            lms.StateFile = recordFile + ".lms.xml";
            host.Start();
            if (smtpPort != null) new SmtpServer(int.Parse(smtpPort), mailFolder).Start();
            Console.WriteLine("Listening on " + host.BaseUrl);
            Console.Out.Flush();
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }
    }
}
