// Part of the stand-in servers (see Program.cs): stands in for the standards download service
// (standardsdownload.asmx) that 014's WSStandards.StandardsDownload client calls. Its data is the
// <Standards> section of the data file, one <Set> per standards file of a state (or country):
//   <Standards>
//     <Set state="CA" file="CA_Science.xml"> <the file's root element/> </Set>
//   </Standards>
// AvailableStandards lists the states that have a set; DownloadPath(StateCode) answers the address
// of that state's zip (BaseUrl/standards/<state>.zip, "" for a state without a set), and the zip,
// served by GET, holds each of the state's files, written from its <Set>.
using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Xml.Linq;

namespace Servers
{
    public class StandardsService : SoapService
    {
        readonly XElement data;

        public override string Path => "standardsdownload.asmx";
        public override XNamespace Ns => "http://tempuri.org/";

        public StandardsService(XElement data)
        {
            this.data = data;
            Operations["AvailableStandards"] = call =>
                data.Elements("Set").Select(s => ((string)s.Attribute("state")).ToUpperInvariant()).Distinct()
                    .Select(code => new XElement(Ns + "TTStandardInfo", new XElement(Ns + "StateCode", code)));
            Operations["DownloadPath"] = call =>
            {
                string code = Arg(call, "StateCode").ToUpperInvariant();
                return Sets(code).Any() ? BaseUrl + "standards/" + code + ".zip" : "";
            };
        }

        System.Collections.Generic.IEnumerable<XElement> Sets(string code) =>
            data.Elements("Set").Where(s => string.Equals((string)s.Attribute("state"), code, StringComparison.OrdinalIgnoreCase));

        public override byte[] Get(string path)
        {
            if (!path.StartsWith("standards/", StringComparison.OrdinalIgnoreCase) || !path.EndsWith(".zip", StringComparison.OrdinalIgnoreCase))
                return null;
            var sets = Sets(path.Substring(10, path.Length - 14)).ToList();
            if (sets.Count == 0)
                return null;
            var zip = new MemoryStream();
            using (var archive = new ZipArchive(zip, ZipArchiveMode.Create, true))
                foreach (XElement set in sets)
                    using (var writer = new StreamWriter(archive.CreateEntry((string)set.Attribute("file")).Open()))
                        writer.Write(new XDocument(set.Elements().First()).ToString());
            return zip.ToArray();
        }
    }
}
