// Part of the stand-in servers (see Program.cs): stands in for the update service
// (ttupdates/requestupdate.asmx) that 014's TPUpdater.RequestUpdate client calls. Its data is the
// <Updates> section of the data file, the newest release of each product:
//   <Updates>
//     <Update product="TurningPoint" version="1.2.0.0" date="..." file="setup.exe" parameters="..."
//             releaseNotes="..." source="path of the installer file this server hands out" />
//   </Updates>
// CallRequestUpdate(Product, Version) answers, when the product's release is newer than Version, its
// seven fields: Version, Date, Size (of the source file), DownloadPath (BaseUrl/updates/<file>),
// Filename, Parameters, ReleaseNotesPath; for the same or an older version it answers none. The
// download is the source file, served by GET.
using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace Servers
{
    public class UpdateService : SoapService
    {
        readonly XElement data;

        public override string Path => "requestupdate.asmx";
        public override XNamespace Ns => "http://tempuri.org/";

        public UpdateService(XElement data)
        {
            this.data = data;
            Operations["CallRequestUpdate"] = call =>
            {
                XElement update = data.Elements("Update").FirstOrDefault(u =>
                    string.Equals((string)u.Attribute("product"), Arg(call, "Product"), StringComparison.OrdinalIgnoreCase));
                if (update == null || !Version.TryParse(Arg(call, "Version"), out Version current)
                    || Version.Parse((string)update.Attribute("version")) <= current)
                    return null;
                long size = new FileInfo((string)update.Attribute("source")).Length;
                return new[]
                {
                    (string)update.Attribute("version"), (string)update.Attribute("date"),
                    (size / 1024.0 / 1024.0).ToString("0.00", System.Globalization.CultureInfo.InvariantCulture) + " MB",
                    BaseUrl + "updates/" + (string)update.Attribute("file"), (string)update.Attribute("file"),
                    (string)update.Attribute("parameters") ?? "", (string)update.Attribute("releaseNotes") ?? ""
                };
            };
        }

        public override byte[] Get(string path)
        {
            XElement update = data.Elements("Update").FirstOrDefault(u => path == "updates/" + (string)u.Attribute("file"));
            return update == null ? null : File.ReadAllBytes((string)update.Attribute("source"));
        }
    }
}
