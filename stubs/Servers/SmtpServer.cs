// Stand-in for the mail (SMTP) server that 014's Send Session and feedback form send through
// (System.Net.Mail.SmtpClient to the server set in Tools > Change SMTP Server). Listens on 127.0.0.1 at the
// port given at start, takes each message (EHLO/HELO, MAIL FROM, RCPT TO, DATA, QUIT) and writes it into the
// mail folder given at start: N.eml (the message as received) and N-<name> for each attachment (decoded).
// Started by Program.cs with -smtp PORT -mail FOLDER.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

namespace Servers
{
    public class SmtpServer
    {
        readonly TcpListener listener;
        readonly string folder;
        int count;

        public SmtpServer(int port, string folder)
        {
            listener = new TcpListener(IPAddress.Loopback, port);
            this.folder = folder;
        }

        public void Start()
        {
            Directory.CreateDirectory(folder);
            listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        public void Stop() => listener.Stop();

        void Serve()
        {
            while (true)
            {
                TcpClient client;
                try { client = listener.AcceptTcpClient(); }
                catch (Exception) { return; }
                new Thread(() => { using (client) Session(client.GetStream()); }) { IsBackground = true }.Start();
            }
        }

        void Session(NetworkStream stream)
        {
            var reader = new StreamReader(stream, Encoding.ASCII);
            var writer = new StreamWriter(stream, Encoding.ASCII) { NewLine = "\r\n", AutoFlush = true };
            writer.WriteLine("220 127.0.0.1 SMTP stand-in ready");
            string line;
            while ((line = reader.ReadLine()) != null)
            {
                string verb = line.Split(' ')[0].ToUpperInvariant();
                switch (verb)
                {
                    case "EHLO": writer.WriteLine("250-127.0.0.1"); writer.WriteLine("250 8BITMIME"); break;
                    case "DATA":
                        writer.WriteLine("354 End data with <CR><LF>.<CR><LF>");
                        var message = new StringBuilder();
                        while ((line = reader.ReadLine()) != null && line != ".")
                            message.Append(line.StartsWith("..") ? line.Substring(1) : line).Append("\r\n");
                        Save(message.ToString());
                        writer.WriteLine("250 OK message accepted");
                        break;
                    case "QUIT": writer.WriteLine("221 Bye"); return;
                    case "HELO": case "MAIL": case "RCPT": case "RSET": case "NOOP": writer.WriteLine("250 OK"); break;
                    default: writer.WriteLine("502 Command not implemented"); break;
                }
            }
        }

        /// <summary>Writes the message and the decoded attachments of a multipart message.</summary>
        void Save(string message)
        {
            int n = Interlocked.Increment(ref count);
            string name = Path.Combine(folder, n.ToString());
            var boundary = Regex.Match(message.Substring(0, Math.Max(0, message.IndexOf("\r\n\r\n"))), "boundary=\"?([^\";\r\n]+)\"?", RegexOptions.IgnoreCase);
            if (boundary.Success)
            {
                foreach (string part in message.Split(new[] { "--" + boundary.Groups[1].Value }, StringSplitOptions.None))
                {
                    int body = part.IndexOf("\r\n\r\n");
                    if (body < 0) continue;
                    string headers = part.Substring(0, body);
                    var file = Regex.Match(headers, "(?:file)?name=\"?([^\";\r\n]+)\"?", RegexOptions.IgnoreCase);
                    if (!file.Success || !Regex.IsMatch(headers, "Content-Transfer-Encoding:\\s*base64", RegexOptions.IgnoreCase)) continue;
                    File.WriteAllBytes(name + "-" + Path.GetFileName(file.Groups[1].Value), Convert.FromBase64String(part.Substring(body).Trim()));
                }
            }
            File.WriteAllText(name + ".eml", message);
        }
    }
}
