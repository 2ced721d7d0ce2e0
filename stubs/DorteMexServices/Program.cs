// Stand-in for the outside DorteMex services, which can't be had: one SOAP 1.1 responder on
// 127.0.0.1 (basicHttpBinding, no security) for both contracts the DorteMex dialogs call.
//  - DorteMexAuthorize (GetGWAuthData, GetGWAuthDataEncoded): signs in the one known account
//    (--account, --password, the password encoded as each operation takes it) and hands out the
//    PrimaryServices user and password.
//  - PrimaryServices: keeps jobs per client with their states, takes submitted zips, counts
//    tokens and the dollar balance, completes a job after --process-seconds and, when it is
//    downloaded, returns a result zip built from the submitted documents (the PDFs, and for a
//    Populate job a data file listing them and the Social Security Numbers in their text). A
//    second job for a client with an open job gets the service's duplicate error (308).
// Usage: mono DorteMexServices.exe [--port 8795] [--account 12345] [--password ""]
//        [--tokens 20] [--balance 50] [--process-seconds 2]
// The state lives in memory until the program stops.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml.Linq;

namespace DorteMexServices
{
    internal class Job
    {
        public string Id, ClientId, ClientName, FirmName, Type, Email, User;
        public string Status = "Submitted";
        public DateTime Submitted, Completed;
        public int TokensCost, TokensPaid;
        public decimal DollarCost;
        public bool Held;
        public List<KeyValuePair<string, byte[]>> Documents = new List<KeyValuePair<string, byte[]>>();
    }

    internal class Services
    {
        public const string Ns = "http://wsserver.primaryservices.dortemex.copanion.com/";
        private const string AuthNs = "http://tempuri.org/";
        private const string DcNs = "http://schemas.datacontract.org/2004/07/DorteMexAuthorize";
        private static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        private const decimal LitePrice = 5m;

        public int Account = 12345;
        public string Password = "";
        public string ServiceUser = "gwuser";
        public string ServicePassword = "gwpass";
        public int Tokens = 20, Spent, OnHold;
        public decimal Balance = 50m;
        public int ProcessSeconds = 2;
        private readonly List<Job> jobs = new List<Job>();
        private int nextId = 1000;

        /// <summary>Answers one SOAP request body; the reply envelope's XML.</summary>
        public string Handle(string requestXml)
        {
            XElement op = XDocument.Parse(requestXml).Root.Element(Soap + "Body").Elements().First();
            lock (jobs)
            {
                XElement reply;
                switch (op.Name.LocalName)
                {
                    case "GetGWAuthData":
                    case "GetGWAuthDataEncoded":
                        reply = Authorize(op); break;
                    case "submitJob": reply = Wrap(op, SubmitJob(op)); break;
                    case "getJobStatus": reply = Wrap(op, JobStatus(op)); break;
                    case "downloadResult": reply = Wrap(op, Download(op)); break;
                    case "markJobDownloaded": reply = Wrap(op, MarkDownloaded(op)); break;
                    case "getTokenInfo": reply = Wrap(op, TokenInfo()); break;
                    case "getBalance": reply = Wrap(op, Ok().Concat(new[] { E("available", Balance) })); break;
                    case "echo": reply = new XElement(XName.Get("echoResponse", Ns), E("return", (string)op.Element("words"))); break;
                    default: return Fault("Unknown operation " + op.Name.LocalName);
                }
                return new XDocument(new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "s", Soap), new XElement(Soap + "Body", reply))).ToString(SaveOptions.DisableFormatting);
            }
        }

        public static string Fault(string message)
        {
            return new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "s", Soap), new XElement(Soap + "Body",
                new XElement(Soap + "Fault", new XElement("faultcode", "s:Client"), new XElement("faultstring", message)))).ToString(SaveOptions.DisableFormatting);
        }

        private static XElement E(string name, object value)
        {
            if (value is bool) value = (bool)value ? "true" : "false";
            else if (value is DateTime) value = ((DateTime)value).ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture);
            else if (value is decimal) value = ((decimal)value).ToString(CultureInfo.InvariantCulture);
            return new XElement(name, value);
        }

        private static XElement Wrap(XElement op, IEnumerable<XElement> returnContent)
        {
            return new XElement(XName.Get(op.Name.LocalName + "Response", Ns), new XElement("return", returnContent));
        }

        private static IEnumerable<XElement> Ok() { return Error(false, 0, null, null); }

        private static IEnumerable<XElement> Error(bool error, int code, string summary, string details)
        {
            yield return E("error", error);
            yield return E("errorCode", code);
            if (details != null) yield return E("errorDetails", details);
            if (summary != null) yield return E("errorSummary", summary);
        }

        private XElement Authorize(XElement op)
        {
            string pw = (string)op.Element(XName.Get("pw", AuthNs)) ?? "";
            // GetGWAuthDataEncoded takes the password in Base64; GetGWAuthData takes it with each byte
            // above 32 XORed with its 1-based position.
            bool ok = (int?)op.Element(XName.Get("acct", AuthNs)) == Account &&
                (op.Name.LocalName == "GetGWAuthDataEncoded" ? Encoding.ASCII.GetString(Convert.FromBase64String(pw)) == Password : pw == Xor(Password));
            XNamespace a = DcNs;
            var result = new XElement(XName.Get(op.Name.LocalName + "Result", AuthNs), new XAttribute(XNamespace.Xmlns + "a", DcNs));
            if (ok)
                result.Add(new XElement(a + "GWAuthData", new XElement(a + "GWLite", "false"), new XElement(a + "Password", ServicePassword), new XElement(a + "UserID", ServiceUser)));
            result.Add(new XElement(a + "Status", new XElement(a + "Code", ok ? 0 : 401), new XElement(a + "Message", ok ? "OK" : "Unknown account or password")));
            return new XElement(XName.Get(op.Name.LocalName + "Response", AuthNs), result);
        }

        private static string Xor(string text)
        {
            byte[] b = Encoding.ASCII.GetBytes(text);
            for (int i = 0; i < b.Length; i++)
                if (b[i] > 32) b[i] = (byte)(b[i] ^ (i + 1));
            return Encoding.ASCII.GetString(b);
        }

        private IEnumerable<XElement> SubmitJob(XElement op)
        {
            XElement j = op.Element("job");
            string clientId = (string)j.Element("clientId") ?? "";
            if (jobs.Any(x => x.ClientId == clientId && x.Status != "DownloadStarted" && x.Status != "Cancelled" && x.Status != "Failed"))
                return Error(true, 308, "Already submitted", "A job for client " + clientId + " has already been submitted.");
            var job = new Job
            {
                Id = (nextId++).ToString(CultureInfo.InvariantCulture),
                ClientId = clientId,
                ClientName = (string)j.Element("clientName") ?? "",
                FirmName = (string)j.Element("firmName") ?? "",
                Type = (string)j.Element("type") ?? "ORGANIZE",
                User = (string)j.Element("user") ?? "",
                Email = (string)op.Element("preferenceTemplate")?.Element("email") ?? "",
                Submitted = DateTime.Now,
            };
            foreach (XElement doc in op.Elements("attachedFiles"))
                job.Documents.Add(new KeyValuePair<string, byte[]>((string)doc.Element("id") ?? "document", Convert.FromBase64String((string)doc.Element("document") ?? "")));
            if (job.Type == "ORGANIZE_LITE")
            {
                job.DollarCost = LitePrice;
                Balance -= LitePrice;
            }
            else
            {
                job.TokensCost = (job.Type.StartsWith("POPULATE") ? 2 : 1) + (job.Type.EndsWith("_TRADES") ? 1 : 0);
                job.TokensPaid = Math.Min(job.TokensCost, Tokens);
                Tokens -= job.TokensPaid;
                Spent += job.TokensPaid;
                job.Held = job.TokensPaid < job.TokensCost;
                if (job.Held) OnHold += job.TokensCost - job.TokensPaid;
            }
            jobs.Add(job);
            return Ok().Concat(new[] { JobXml(job) });
        }

        private void Process()
        {
            foreach (Job job in jobs.Where(x => x.Status == "Submitted" && !x.Held && (DateTime.Now - x.Submitted).TotalSeconds >= ProcessSeconds))
            {
                job.Status = "Completed";
                job.Completed = DateTime.Now;
            }
        }

        private IEnumerable<XElement> JobStatus(XElement op)
        {
            Process();
            XElement c = op.Element("jobQueryCriteria");
            string id = (string)c?.Element("jobId"), client = (string)c?.Element("clientId"), status = (string)c?.Element("jobStatus");
            var found = jobs.Where(x => (string.IsNullOrEmpty(id) || x.Id == id) && (string.IsNullOrEmpty(client) || x.ClientId == client) && (string.IsNullOrEmpty(status) || x.Status == status));
            return Ok().Concat(found.Select(x => JobXml(x, "jobs")));
        }

        private XElement JobXml(Job j, string name = "job")
        {
            var x = new XElement(name, E("clientId", j.ClientId), E("clientName", j.ClientName));
            if (j.Completed != default(DateTime)) x.Add(E("completedTime", j.Completed));
            x.Add(E("erroCode", 0), E("firmName", j.FirmName), E("id", j.Id), E("receivedTime", j.Submitted), E("status", j.Status),
                E("submittedTime", j.Submitted), E("type", j.Type), E("user", j.User),
                new XElement("tokenUsageData", E("status", j.Held ? "HELD" : "PAID"), E("tokensCost", j.TokensCost), E("tokensPaid", j.TokensPaid)),
                new XElement("dollarUsageData", E("cost", j.DollarCost), E("costFinal", j.TokensCost == 0 && j.Status != "Submitted")));
            return x;
        }

        private IEnumerable<XElement> Download(XElement op)
        {
            Process();
            string id = (string)op.Element("job")?.Element("id");
            Job job = jobs.FirstOrDefault(x => x.Id == id);
            if (job == null) return Error(true, 404, "Unknown job", "There is no job " + id + ".");
            if (job.Status == "Submitted") return Error(true, 409, "Not finished", "Job " + id + " is still being processed.");
            job.Status = "DownloadStarted";
            return Ok().Concat(new[] { new XElement("completedJob", E("clientId", job.ClientId), E("date", job.Completed),
                E("document", Convert.ToBase64String(ResultZip(job))), E("id", job.Id), E("tokensUsed", job.TokensPaid), E("dollarsSpent", job.DollarCost)) });
        }

        /// <summary>The result: every PDF of the submitted zips, and for a Populate job a data file listing them and their SSNs.</summary>
        private static byte[] ResultZip(Job job)
        {
            var names = new List<string>();
            var ssns = new List<string>(); // Social Security Numbers written in the documents' text
            using (var ms = new MemoryStream())
            {
                using (var result = new ZipArchive(ms, ZipArchiveMode.Create, true))
                {
                    foreach (var doc in job.Documents)
                    {
                        using (var submitted = new ZipArchive(new MemoryStream(doc.Value), ZipArchiveMode.Read))
                            foreach (ZipArchiveEntry entry in submitted.Entries.Where(e => e.Name.EndsWith(".pdf", StringComparison.OrdinalIgnoreCase)))
                            {
                                names.Add(entry.Name);
                                var pdf = new MemoryStream();
                                using (Stream from = entry.Open()) from.CopyTo(pdf);
                                ssns.AddRange(System.Text.RegularExpressions.Regex.Matches(Encoding.ASCII.GetString(pdf.GetBuffer(), 0, (int)pdf.Length), @"\b\d{3}-\d{2}-\d{4}\b").Cast<System.Text.RegularExpressions.Match>().Select(m => m.Value));
                                pdf.Position = 0;
                                using (Stream to = result.CreateEntry(entry.Name).Open()) pdf.CopyTo(to);
                            }
                    }
                    if (job.Type.StartsWith("POPULATE"))
                    {
                        var data = new XElement("DorteMexData", new XAttribute("clientId", job.ClientId), new XAttribute("clientName", job.ClientName),
                            names.Select(n => new XElement("Document", n)),
                            ssns.Distinct().Select(n => new XElement("field", E("dataType", "Social Security Number"), E("data", n))));
                        using (var w = new StreamWriter(result.CreateEntry(job.ClientId + ".xml").Open())) w.Write(data.ToString());
                    }
                }
                return ms.ToArray();
            }
        }

        private IEnumerable<XElement> MarkDownloaded(XElement op)
        {
            string id = (string)op.Element("job")?.Element("id");
            Job job = jobs.FirstOrDefault(x => x.Id == id);
            if (job == null) return Error(true, 404, "Unknown job", "There is no job " + id + ".");
            job.Status = "DownloadStarted";
            return Ok();
        }

        private IEnumerable<XElement> TokenInfo()
        {
            return Ok().Concat(new[] { new XElement("tokenInventory", E("balance", Tokens), E("bought", Tokens + Spent), E("officeId", Account.ToString(CultureInfo.InvariantCulture)), E("onHold", OnHold), E("spent", Spent)) });
        }
    }

    internal static class Program
    {
        private static int Main(string[] args)
        {
            var services = new Services();
            int port = 8795;
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                string v = args[i + 1];
                switch (args[i])
                {
                    case "--port": port = int.Parse(v, CultureInfo.InvariantCulture); break;
                    case "--account": services.Account = int.Parse(v, CultureInfo.InvariantCulture); break;
                    case "--password": services.Password = v; break;
                    case "--tokens": services.Tokens = int.Parse(v, CultureInfo.InvariantCulture); break;
                    case "--balance": services.Balance = decimal.Parse(v, CultureInfo.InvariantCulture); break;
                    case "--process-seconds": services.ProcessSeconds = int.Parse(v, CultureInfo.InvariantCulture); break;
                    default: Console.Error.WriteLine("Unknown option " + args[i]); return 2;
                }
            }
            // A plain HTTP/1.1 server: each connection stays open for the client's next request (the
            // clients reuse their connections) on its own thread.
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("DorteMex services stand-in on http://127.0.0.1:" + port + "/ (PrimaryServices, DorteMexAuthorize)");
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                new Thread(() => Serve(services, client)) { IsBackground = true }.Start();
            }
        }

        /// <summary>Answers the SOAP requests of one connection until the client closes it.</summary>
        private static void Serve(Services services, TcpClient client)
        {
            try
            {
                using (client)
                using (NetworkStream stream = client.GetStream())
                {
                    while (true)
                    {
                        var headers = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                        string line = ReadLine(stream);
                        if (string.IsNullOrEmpty(line)) return;
                        while (!string.IsNullOrEmpty(line = ReadLine(stream)))
                        {
                            int colon = line.IndexOf(':');
                            if (colon > 0) headers[line.Substring(0, colon).Trim()] = line.Substring(colon + 1).Trim();
                        }
                        if (headers.ContainsKey("Expect")) Write(stream, Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue\r\n\r\n"));
                        string length;
                        var request = new byte[headers.TryGetValue("Content-Length", out length) ? int.Parse(length, CultureInfo.InvariantCulture) : 0];
                        for (int read = 0, n; read < request.Length; read += n)
                            if ((n = stream.Read(request, read, request.Length - read)) == 0) return;
                        string status = "200 OK", reply;
                        try
                        {
                            reply = services.Handle(Encoding.UTF8.GetString(request));
                        }
                        catch (Exception ex)
                        {
                            status = "500 Internal Server Error";
                            reply = Services.Fault(ex.Message);
                        }
                        byte[] body = Encoding.UTF8.GetBytes(reply);
                        Write(stream, Encoding.ASCII.GetBytes("HTTP/1.1 " + status + "\r\nContent-Type: text/xml; charset=utf-8\r\nContent-Length: " + body.Length + "\r\n\r\n"));
                        Write(stream, body);
                    }
                }
            }
            catch (IOException)
            {
                // The client went away.
            }
        }

        private static string ReadLine(Stream stream)
        {
            var line = new StringBuilder();
            int b;
            while ((b = stream.ReadByte()) >= 0 && b != '\n')
                if (b != '\r') line.Append((char)b);
            return b < 0 && line.Length == 0 ? null : line.ToString();
        }

        private static void Write(Stream stream, byte[] bytes)
        {
            stream.Write(bytes, 0, bytes.Length);
        }
    }
}
