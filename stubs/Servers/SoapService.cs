// Part of the stand-in servers (see Program.cs): base of one hosted SOAP service. A subclass names its
// path (the end of the URL, e.g. "tplicman.asmx"), its XML namespace and its operations; each operation
// reads the request element and returns the result, which is written as <OpResponse><OpResult>.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Servers
{
    public class SoapFault : Exception
    {
        public string Code { get; }
        public SoapFault(string code, string message) : base(message) { Code = code; }
    }

    public abstract class SoapService
    {
        public abstract string Path { get; }
        public abstract XNamespace Ns { get; }
        // The server's address (http://127.0.0.1:PORT/), set by the host: a service's answers may name
        // a file it serves there.
        public string BaseUrl { get; set; }
        protected readonly Dictionary<string, Func<XElement, object>> Operations =
            new Dictionary<string, Func<XElement, object>>(StringComparer.Ordinal);

        public virtual XElement Invoke(XElement call)
        {
            string op = call.Name.LocalName;
            if (!Operations.TryGetValue(op, out var handler))
                throw new SoapFault("Client", "Unknown operation " + op);
            object result = handler(call);
            var response = new XElement(Ns + (op + "Response"));
            if (result != null)
                response.Add(new XElement(Ns + (op + "Result"), Content(result)));
            return response;
        }

        object Content(object value)
        {
            switch (value)
            {
                case bool b: return b ? "true" : "false";
                case string s: return s;
                case IEnumerable<string> list: return list.Select(s => new XElement(Ns + "string", s)).ToArray();
                case IEnumerable<XElement> elements: return elements.ToArray();
                default: return Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture);
            }
        }

        // The file this service serves by GET at BaseUrl + path, or null when it has none there.
        public virtual byte[] Get(string path) => null;

        // The text of a request parameter ("" when it was not sent).
        protected static string Arg(XElement call, string name) =>
            call.Elements().FirstOrDefault(e => e.Name.LocalName == name)?.Value ?? "";

        // The items of an array parameter.
        protected static string[] Args(XElement call, string name) =>
            call.Elements().Where(e => e.Name.LocalName == name).Elements().Select(e => e.Value).ToArray();
    }
}
