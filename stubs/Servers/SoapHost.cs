// Part of the stand-in servers (see Program.cs): the HTTP side. Listens on 127.0.0.1, hands each SOAP
// POST to the service whose path ends the request's URL, writes the SOAP response or fault, answers
// GET with a file a service serves there, else with 200 (alive checks), and appends every call to the
// record file.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Xml.Linq;

namespace Servers
{
    public class SoapHost
    {
        static readonly XNamespace Soap11 = "http://schemas.xmlsoap.org/soap/envelope/";
        static readonly XNamespace Soap12 = "http://www.w3.org/2003/05/soap-envelope";

        readonly HttpListener listener = new HttpListener();
        readonly SoapService[] services;
        readonly string recordFile;
        readonly object recordLock = new object();

        public string BaseUrl { get; }

        public SoapHost(int port, string recordFile, params SoapService[] services)
        {
            this.services = services;
            this.recordFile = recordFile;
            BaseUrl = "http://127.0.0.1:" + port + "/";
            listener.Prefixes.Add(BaseUrl);
            foreach (SoapService s in services) s.BaseUrl = BaseUrl;
        }

        public void Start()
        {
            listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext context;
                try { context = listener.GetContext(); }
                catch (Exception) { return; }
                try { Handle(context); }
                catch (Exception ex) { Console.Error.WriteLine(ex); }
                finally { context.Response.Close(); }
            }
        }

        void Handle(HttpListenerContext context)
        {
            string path = context.Request.Url.AbsolutePath;
            SoapService service = services.FirstOrDefault(s => path.EndsWith("/" + s.Path, StringComparison.OrdinalIgnoreCase));

            byte[] file = context.Request.HttpMethod == "GET" ? services.Select(s => s.Get(path.TrimStart('/'))).FirstOrDefault(f => f != null) : null;
            if (file != null)
            {
                context.Response.ContentLength64 = file.Length;
                context.Response.OutputStream.Write(file, 0, file.Length);
                return;
            }
            if (context.Request.HttpMethod != "POST")
            {
                Write(context.Response, 200, "text/plain",
                    "Stand-in servers: " + string.Join(", ", services.Select(s => s.Path)));
                return;
            }
            if (service == null)
            {
                Write(context.Response, 404, "text/plain", "No service at " + path);
                return;
            }

            XDocument request;
            using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
                request = XDocument.Load(reader);
            XNamespace env = request.Root.Name.Namespace == Soap12 ? Soap12 : Soap11;
            XElement call = request.Root.Element(env + "Body").Elements().First();

            Record(service.Path, call);
            XElement body;
            int status = 200;
            try
            {
                body = service.Invoke(call);
            }
            catch (SoapFault fault)
            {
                status = 500;
                body = new XElement(env + "Fault",
                    new XElement("faultcode", "soap:" + fault.Code),
                    new XElement("faultstring", fault.Message));
            }
            var response = new XDocument(new XDeclaration("1.0", "utf-8", null),
                new XElement(env + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", env),
                    new XElement(env + "Body", body)));
            Write(context.Response, status, env == Soap12 ? "application/soap+xml; charset=utf-8" : "text/xml; charset=utf-8",
                response.Declaration + response.ToString(SaveOptions.DisableFormatting));
        }

        static void Write(HttpListenerResponse response, int status, string contentType, string text)
        {
            byte[] bytes = new UTF8Encoding(false).GetBytes(text);
            response.StatusCode = status;
            response.ContentType = contentType;
            response.ContentLength64 = bytes.Length;
            response.OutputStream.Write(bytes, 0, bytes.Length);
        }

        // One line per call: <call time service op> with the sent parameters, namespaces left out.
        void Record(string servicePath, XElement call)
        {
            var line = new XElement("call",
                new XAttribute("time", DateTime.Now.ToString("s")),
                new XAttribute("service", servicePath),
                new XAttribute("op", call.Name.LocalName),
                call.Elements().Select(Plain));
            lock (recordLock)
                File.AppendAllText(recordFile, line.ToString(SaveOptions.DisableFormatting) + Environment.NewLine);
        }

        static XElement Plain(XElement e) =>
            new XElement(e.Name.LocalName, e.HasElements ? (object)e.Elements().Select(Plain) : e.Value);
    }
}
