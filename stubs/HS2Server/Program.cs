// Stand-in for the Handshake-2 (HS2) access-control server, which cannot be had here. It listens on
// the [Server] Host and Port of G7PATH/Ini/HS2Server.ini (127.0.0.1:5200 by default), keeps the
// permissions of each data carrier in memory with the transactions it served on them (encodes,
// blocks, unblocks, cancels, usages) and answers the XML sessions that GHandShake sends: one
// <StartSession> document per connection, answered by one <Answer> document. It has no gates: the
// counters it answers are those of each data carrier (its usages). A gate's passage is a
// <Usage Coding UTID UPID [Date]/> element: the permission is used from then on.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml;

namespace HS2Server
{
    public class Program
    {
        public static int Main(string[] args)
        {
            var settings = ReadSettings();
            var server = new Server(settings["IssuerID"]);
            server.Start(settings["Host"], int.Parse(settings["Port"], CultureInfo.InvariantCulture));
            Console.WriteLine("HS2 stand-in listening on " + settings["Host"] + ":" + settings["Port"]);
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }

        private static Dictionary<string, string> ReadSettings()
        {
            var s = new Dictionary<string, string> { { "Host", "127.0.0.1" }, { "Port", "5200" }, { "IssuerID", "1" } };
            var path = Path.Combine(Path.Combine(Environment.GetEnvironmentVariable("G7PATH") ?? ".", "Ini"), "HS2Server.ini");
            if (File.Exists(path))
                foreach (var line in File.ReadAllLines(path))
                {
                    var i = line.IndexOf('=');
                    if (i > 0) s[line.Substring(0, i).Trim()] = line.Substring(i + 1).Trim();
                }
            return s;
        }
    }

    public class Permission
    {
        public string UPID;
        public bool Blocked;
        public bool Cancelled;
        public bool Used;
        public List<XmlElement> Properties = new List<XmlElement>();
        public List<Transaction> Transactions = new List<Transaction>();
    }

    /// <summary>One request served on a permission; a usage is a passage (its quantity used).</summary>
    public class Transaction
    {
        public int Id;
        public DateTime Date;
        public string Kind;
        public int UsedValue;
        public int CurrentValue = -1;

        public bool IsUsage { get { return Kind == "Usage"; } }
    }

    public class Carrier
    {
        public string Coding;
        public string UTID;
        public bool Blocked;
        public DateTime Expire;
        public List<Permission> Permissions = new List<Permission>();
    }

    public class Server
    {
        private const string DateFormat = "yyyy-MM-ddTHH:mm:ss";
        private static readonly string[] QuantityTypes = { "DAYS", "POINTS", "TIMETICKETPERIOD" };
        private readonly string _issuer;
        private readonly Dictionary<string, Carrier> _carriers = new Dictionary<string, Carrier>();
        private readonly List<Carrier> _served = new List<Carrier>();
        private int _lastTransaction;
        private readonly XmlDocument _store = new XmlDocument();
        private TcpListener _listener;

        public Server(string issuer)
        {
            _issuer = issuer;
        }

        public int Port { get { return ((IPEndPoint)_listener.LocalEndpoint).Port; } }

        public void Start(string host, int port)
        {
            _listener = new TcpListener(IPAddress.Parse(host), port);
            _listener.Start();
            new Thread(Accept) { IsBackground = true }.Start();
        }

        public void Stop()
        {
            _listener.Stop();
        }

        private void Accept()
        {
            while (true)
            {
                TcpClient client;
                try { client = _listener.AcceptTcpClient(); }
                catch (Exception) { return; }
                using (client)
                {
                    var stream = client.GetStream();
                    var request = new StreamReader(stream, Encoding.UTF8).ReadToEnd();
                    string answer;
                    lock (_carriers) answer = Answer(request);
                    var data = Encoding.UTF8.GetBytes(answer);
                    stream.Write(data, 0, data.Length);
                }
            }
        }

        /// <summary>Status 0 OK, 1 some parts failed, 2 unknown issuer, 3 a record could not be stored.</summary>
        public string Answer(string request)
        {
            var doc = new XmlDocument();
            var answer = doc.AppendChild(doc.CreateElement("Answer")) as XmlElement;
            answer.SetAttribute("v", "1.0");
            int status = 0;
            var errors = new List<string>();
            var req = new XmlDocument();
            try { req.LoadXml(request); }
            catch (XmlException ex) { return Finish(answer, 1, new List<string> { "Invalid request: " + ex.Message }); }

            var user = req.DocumentElement.SelectSingleNode("UserData") as XmlElement;
            bool isAlive = req.DocumentElement.SelectSingleNode("IsAlive") != null;
            if (!isAlive && (user == null || user.GetAttribute("IssuerID") != _issuer))
                return Finish(answer, 2, new List<string> { "Unknown issuer" });

            foreach (XmlNode node in req.DocumentElement.ChildNodes)
            {
                var e = node as XmlElement;
                if (e == null) continue;
                string error = null;
                int failStatus = 1;
                switch (e.Name)
                {
                    case "Inquiry": Inquiry(answer, e); break;
                    case "InquiryCounter": Counters(answer); break;
                    case "WhiteListRecord": error = WhiteList(e); failStatus = 3; break;
                    case "Block": error = SetBlocked(e, true); break;
                    case "Unblock": error = SetBlocked(e, false); break;
                    case "Cancel": error = Cancel(e); break;
                    case "Recycle": error = Recycle(e); break;
                    case "Usage": error = Use(e); break;
                }
                if (error != null)
                {
                    errors.Add(error);
                    status = Math.Max(status, failStatus);
                }
            }
            return Finish(answer, status, errors);
        }

        private static string Finish(XmlElement answer, int status, List<string> errors)
        {
            answer.SetAttribute("Status", status.ToString(CultureInfo.InvariantCulture));
            if (errors.Count > 0) answer.SetAttribute("Error", string.Join("; ", errors));
            return answer.OwnerDocument.OuterXml;
        }

        private static string Key(XmlElement e)
        {
            return e.GetAttribute("Coding") + "|" + e.GetAttribute("UTID");
        }

        private Carrier Find(XmlElement e)
        {
            Carrier c;
            _carriers.TryGetValue(Key(e), out c);
            return c;
        }

        private void Inquiry(XmlElement answer, XmlElement e)
        {
            var inquiry = Append(answer, "Inquiry");
            inquiry.SetAttribute("Type", e.GetAttribute("Type"));
            var c = Find(e);
            if (c == null) return;
            var ticket = Append(inquiry, "Ticket");
            ticket.SetAttribute("Coding", c.Coding);
            ticket.SetAttribute("UTID", c.UTID);
            ticket.SetAttribute("Blocked", c.Blocked ? "1" : "0");
            var wanted = e.GetAttribute("PermissionStatus");
            var upid = e.GetAttribute("UPID");
            bool transactions = e.GetAttribute("Type") == "eInquiryTransaction";
            int options;
            int.TryParse(e.GetAttribute("Options"), out options);
            DateTime from = ReadDate(e, "From", DateTime.MinValue), to = ReadDate(e, "To", DateTime.MaxValue);
            foreach (var p in c.Permissions)
            {
                if (upid != "" && p.UPID != upid) continue;
                if (wanted == "eValid" && (p.Blocked || p.Cancelled || c.Blocked)) continue;
                if (wanted == "eBlocked" && !(p.Blocked || c.Blocked)) continue;
                if (wanted == "eCancelled" && !p.Cancelled) continue;
                var pe = Append(ticket, "Permission");
                pe.SetAttribute("UPID", p.UPID);
                pe.SetAttribute("Blocked", p.Blocked ? "1" : "0");
                pe.SetAttribute("Used", p.Used ? "1" : "0");
                foreach (var prop in p.Properties)
                    pe.AppendChild(answer.OwnerDocument.ImportNode(prop, true));
                if (!transactions) continue;
                // Options: 0x08 leaves out the good transactions, 0x10 the access passes (usages).
                DateTime lastEntry = DateTime.MinValue;
                foreach (var t in p.Transactions)
                {
                    bool firstEntry = t.IsUsage && lastEntry == DateTime.MinValue, firstDayEntry = t.IsUsage && lastEntry.Date != t.Date.Date;
                    if (t.IsUsage) lastEntry = t.Date;
                    if (t.Date < from || t.Date > to || (options & (t.IsUsage ? 0x10 : 0x08)) != 0) continue;
                    var te = Append(pe, "Transaction");
                    te.SetAttribute("Id", t.Id.ToString(CultureInfo.InvariantCulture));
                    te.SetAttribute("Date", t.Date.ToString(DateFormat, CultureInfo.InvariantCulture));
                    te.SetAttribute("Kind", t.Kind);
                    te.SetAttribute("Entry", t.IsUsage ? "1" : "0");
                    te.SetAttribute("FirstEntry", firstEntry ? "1" : "0");
                    te.SetAttribute("FirstDayEntry", firstDayEntry ? "1" : "0");
                    te.SetAttribute("UsedValue", t.UsedValue.ToString(CultureInfo.InvariantCulture));
                    te.SetAttribute("CurrentValue", t.CurrentValue.ToString(CultureInfo.InvariantCulture));
                    te.SetAttribute("Status", "0");
                }
            }
        }

        /// <summary>A counter per data carrier served: its usages as entries, locked while it is blocked.</summary>
        private void Counters(XmlElement answer)
        {
            for (int i = 0; i < _served.Count; i++)
            {
                var c = _served[i];
                if (!_carriers.ContainsValue(c)) continue;
                var ce = Append(answer, "Counter");
                ce.SetAttribute("Id", (i + 1).ToString(CultureInfo.InvariantCulture));
                ce.SetAttribute("Name", c.UTID);
                ce.SetAttribute("Type", "Cash");
                ce.SetAttribute("Entries", c.Permissions.Sum(p => p.Transactions.Count(t => t.IsUsage)).ToString(CultureInfo.InvariantCulture));
                ce.SetAttribute("Exits", "0");
                ce.SetAttribute("Locked", c.Blocked ? "1" : "0");
            }
        }

        /// <summary>Records a transaction on the permission; CurrentValue is its quantity, if it has one.</summary>
        private void Record(Permission p, string kind, int usedValue, DateTime? when = null)
        {
            var t = new Transaction { Id = ++_lastTransaction, Date = when ?? DateTime.Now, Kind = kind, UsedValue = usedValue };
            var quantity = p.Properties.Find(q => Array.IndexOf(QuantityTypes, q.GetAttribute("Type")) >= 0);
            if (quantity != null) t.CurrentValue = int.Parse(quantity.GetAttribute("Id"), CultureInfo.InvariantCulture);
            p.Transactions.Add(t);
            p.Transactions.Sort((a, b) => a.Date.CompareTo(b.Date));
        }

        private static DateTime ReadDate(XmlElement e, string name, DateTime missing)
        {
            DateTime d;
            return DateTime.TryParseExact(e.GetAttribute(name), DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, out d) ? d : missing;
        }

        private string WhiteList(XmlElement e)
        {
            var c = Find(e);
            if (e.GetAttribute("Action") == "INCREASE_PERMISSION")
            {
                if (c == null)
                {
                    c = new Carrier { Coding = e.GetAttribute("Coding"), UTID = e.GetAttribute("UTID") };
                    _carriers[Key(e)] = c;
                    _served.Add(c);
                }
                if (c.Blocked) return "Data carrier " + c.UTID + " is blocked";
                foreach (XmlElement pe in e.SelectNodes("Permission"))
                {
                    var upid = pe.GetAttribute("UPID");
                    if (c.Permissions.Exists(p => p.UPID == upid)) return "Permission " + upid + " already exists";
                    var perm = new Permission { UPID = upid };
                    foreach (XmlElement prop in pe.SelectNodes("Property"))
                        perm.Properties.Add((XmlElement)_store.ImportNode(prop, true));
                    c.Permissions.Add(perm);
                    Record(perm, "Encode", 0);
                }
            }
            else
            {
                if (c == null) return "Unknown data carrier " + e.GetAttribute("UTID");
                foreach (XmlElement pe in e.SelectNodes("Permission"))
                {
                    var upid = pe.GetAttribute("UPID");
                    var perm = c.Permissions.Find(p => p.UPID == upid);
                    if (perm == null) return "Unknown permission " + upid;
                    int used = 0;
                    foreach (XmlElement delta in pe.SelectNodes("Property"))
                    {
                        var prop = perm.Properties.Find(p => p.GetAttribute("Type") == delta.GetAttribute("Type"));
                        if (prop == null || Array.IndexOf(QuantityTypes, delta.GetAttribute("Type")) < 0) continue;
                        var change = int.Parse(delta.GetAttribute("Id"), NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture);
                        var value = int.Parse(prop.GetAttribute("Id"), CultureInfo.InvariantCulture) + change;
                        prop.SetAttribute("Id", value.ToString(CultureInfo.InvariantCulture));
                        used -= change;
                    }
                    Record(perm, "Usage", used);
                }
            }
            DateTime expire;
            if (DateTime.TryParseExact(e.GetAttribute("Expire"), DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, out expire) && expire > c.Expire)
                c.Expire = expire;
            return null;
        }

        private string SetBlocked(XmlElement e, bool blocked)
        {
            var c = Find(e);
            if (c == null) return "Unknown data carrier " + e.GetAttribute("UTID");
            var upid = e.GetAttribute("UPID");
            if (upid == "")
            {
                c.Blocked = blocked;
                foreach (var p in c.Permissions)
                    Record(p, blocked ? "Block" : "Unblock", 0);
                return null;
            }
            var perm = c.Permissions.Find(p => p.UPID == upid);
            if (perm == null) return "Unknown permission " + upid;
            perm.Blocked = blocked;
            Record(perm, blocked ? "Block" : "Unblock", 0);
            return null;
        }

        /// <summary>A cancelled permission ends at the given date (its VALIDITY end moves there).</summary>
        private string Cancel(XmlElement e)
        {
            var c = Find(e);
            var upid = e.GetAttribute("UPID");
            var perm = c == null ? null : c.Permissions.Find(p => p.UPID == upid);
            if (perm == null) return "Unknown permission " + upid;
            perm.Cancelled = true;
            Record(perm, "Cancel", 0);
            var validity = perm.Properties.Find(p => p.GetAttribute("Type") == "VALIDITY");
            if (validity != null && e.HasAttribute("To")) validity.SetAttribute("To", e.GetAttribute("To"));
            return null;
        }

        private string Use(XmlElement e)
        {
            var c = Find(e);
            var upid = e.GetAttribute("UPID");
            var perm = c == null ? null : c.Permissions.Find(p => p.UPID == upid);
            if (perm == null) return "Unknown permission " + upid;
            perm.Used = true;
            DateTime when;
            if (!DateTime.TryParseExact(e.GetAttribute("Date"), DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, out when)) when = DateTime.Now;
            Record(perm, "Usage", 1, when);
            return null;
        }

        private string Recycle(XmlElement e)
        {
            if (!_carriers.Remove(Key(e))) return "Unknown data carrier " + e.GetAttribute("UTID");
            return null;
        }

        private static XmlElement Append(XmlElement parent, string name)
        {
            return (XmlElement)parent.AppendChild(parent.OwnerDocument.CreateElement(name));
        }
    }
}
