using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using System.Xml.Linq;
using Xunit;

namespace LicenseManager.Tests
{
    // Starts the stand-in server (stubs/Servers) on a free port with data written here, and stops it.
    public class ServerFixture : IDisposable
    {
        const string Data = @"<Servers>
  <LicenseManager privateKey=""PLACEHOLDER_PRIVATE_KEY"">
    <Faculty id=""jsmith"" password=""teach123"" />
    <Faculty id=""mbrown"" password=""chem456"" />
    <Class code=""1001"" name=""Biology 101"" faculty=""jsmith"">
      <Student device=""1A2B3C"" firstName=""Ann"" lastName=""Lee"" email=""alee@example.edu"" studentId=""S1001"" />
      <Student device=""1A2B3D"" firstName=""Ben"" lastName=""Ortiz"" email=""bortiz@example.edu"" studentId=""S1002"" />
    </Class>
    <Class code=""1002"" name=""Biology 201"" faculty=""jsmith"">
      <Student device=""2B3C4D"" firstName=""Dan"" lastName=""Kim"" email=""dkim@example.edu"" studentId=""S2001"" />
      <Student device=""2B3C4E"" firstName=""Eve"" lastName=""Novak"" email=""enovak@example.edu"" studentId=""S2002"" />
      <Student device=""2B3C4F"" firstName=""Gus"" lastName=""Roy"" email=""groy@example.edu"" studentId=""S2003"" />
    </Class>
    <Class code=""2001"" name=""Chemistry 110"" faculty=""mbrown"">
      <Student device=""3C4D5E"" firstName=""Finn"" lastName=""Berg"" email=""fberg@example.edu"" studentId=""S3001"" />
    </Class>
  </LicenseManager>
</Servers>";

        readonly string dir = Path.Combine(Path.GetTempPath(), "lmtests-" + Guid.NewGuid().ToString("N"));
        readonly Process server;
        public readonly string Url;
        public readonly string RecordFile;

        public ServerFixture()
        {
            Directory.CreateDirectory(dir);
            string dataFile = Path.Combine(dir, "data.xml");
            RecordFile = Path.Combine(dir, "record.log");
            File.WriteAllText(dataFile, Data);
            int port = FreePort();
            string exe = typeof(Servers.Program).Assembly.Location;
            server = Process.Start(new ProcessStartInfo("mono",
                $"\"{exe}\" -port {port} -data \"{dataFile}\" -record \"{RecordFile}\"")
            { UseShellExecute = false, RedirectStandardOutput = true });
            Task<string> ready = server.StandardOutput.ReadLineAsync();
            if (!ready.Wait(30000) || ready.Result == null || !ready.Result.StartsWith("Listening"))
                throw new InvalidOperationException("The stand-in server did not start");
            Url = $"http://127.0.0.1:{port}/tplicman.asmx";
        }

        public static int FreePort()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        // The calls the server recorded with the given operation name.
        public XElement[] Calls(string op) =>
            File.ReadAllLines(RecordFile).Select(XElement.Parse).Where(c => (string)c.Attribute("op") == op).ToArray();

        public void Dispose()
        {
            try { server.Kill(); server.WaitForExit(5000); } catch { }
            try { Directory.Delete(dir, true); } catch { }
        }
    }

    public class LMWebServiceTests : IClassFixture<ServerFixture>
    {
        readonly ServerFixture server;
        public LMWebServiceTests(ServerFixture server) { this.server = server; }

        // Logged in as frmEntMan does it: credentials are switched on after ConnectionSettings succeeds.
        LMWebService LogIn()
        {
            var ws = new LMWebService();
            Assert.True(ws.ConnectionSettings("jsmith", "teach123", server.Url));
            ws.UseClientCredentials = true;
            return ws;
        }

        [Fact]
        public void ConnectionSettings_AcceptsFacultyAndRefusesWrongPasswordOrServer()
        {
            var ws = new LMWebService();
            Assert.True(ws.ConnectionSettings("jsmith", "teach123", server.Url));
            Assert.False(ws.ConnectionSettings("jsmith", "wrong", server.Url));
            Assert.False(ws.ConnectionSettings("nobody", "teach123", server.Url));
            Assert.False(ws.ConnectionSettings("jsmith", "teach123", $"http://127.0.0.1:{ServerFixture.FreePort()}/tplicman.asmx"));
            Assert.Contains(server.Calls("ValidateFaculty2"),
                c => (string)c.Element("userID") == "jsmith" && (string)c.Element("password") == "wrong");
        }

        [Fact]
        public void GetFacultyClasses_AndGetClassCodes_ReturnTheClassesHeld()
        {
            var ws = LogIn();
            FacultyClass[] classes = ws.GetFacultyClasses();
            Assert.Equal(new[] { "1001 Biology 101", "1002 Biology 201" },
                classes.Select(c => c.ClassCode + " " + c.ClassName).ToArray());
            Assert.Equal(new[] { "1001", "1002", "2001" }, ws.GetClassCodes());
        }

        [Fact]
        public void GetRoster_BuildsTheRosterXmlOfTheClass()
        {
            var ws = LogIn();
            string xml = ws.GetRoster("1002");
            Assert.StartsWith("<Roster><Student><Device>2B3C4D</Device><FirstName>Dan</FirstName><LastName>Kim</LastName>" +
                "<Email>dkim@example.edu</Email><StudentId>S2001</StudentId></Student>", xml);
            Assert.Equal(3, XElement.Parse(xml).Elements("Student").Count());
            Assert.Equal("<Roster />", ws.GetRoster("9999"));
        }

        [Fact]
        public void SendDeviceIDs_RegistersIdsThatVerifyDeviceIDsThenFinds()
        {
            var ws = LogIn();
            Assert.Equal(new[] { "1A2B3C" }, ws.VerifyDeviceIDs(new[] { "77AA01", "1A2B3C" }));
            Assert.True(ws.SendDeviceIDs(new[] { "77AA01", "77AA02" }, "1001"));
            Assert.False(ws.SendDeviceIDs(new[] { "77AA03" }, "9999"));
            Assert.Equal(new[] { "77AA01", "77AA02" }, ws.VerifyDeviceIDs(new[] { "77AA01", "77AA02", "77AA03" }));
            XElement sent = server.Calls("RegisterDeviceIDs").First(c => (string)c.Element("classCode") == "1001");
            Assert.Equal(new[] { "77AA01", "77AA02" }, sent.Element("deviceIDs").Elements().Select(e => e.Value).ToArray());
        }

        [Fact]
        public void LicenseValid_IsRefused()
        {
            var ws = LogIn();
            Assert.False(ws.LicenseValid());
            Assert.NotEmpty(server.Calls("ValidateLicense"));
        }
    }
}
