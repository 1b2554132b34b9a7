// Stand-in for xsp4, the web server of Debian's mono-xsp4: that package (4.2) no longer loads under
// Mono 6.8 (its Mono.Security has no Protocol.Tls). Same command line (--address, --port, --root,
// --nonstop): serves the ASP.NET application of the root folder over HTTP through System.Web,
// one HttpListener request at a time handed to the application's domain.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Web;
using System.Web.Hosting;

namespace Xsp4
{
    public class Program
    {
        public static int Main(string[] args)
        {
            string address = "0.0.0.0", port = "8080", root = ".";
            for (int i = 0; i + 1 < args.Length; i++)
            {
                if (args[i] == "--address") address = args[++i];
                else if (args[i] == "--port") port = args[++i];
                else if (args[i] == "--root") root = args[++i];
            }
            root = Path.GetFullPath(root);
            var host = (Host)ApplicationHost.CreateApplicationHost(typeof(Host), "/", root);
            var listener = new HttpListener();
            listener.Prefixes.Add("http://" + address + ":" + port + "/");
            listener.Start();
            Console.WriteLine("Listening on address: " + address + " port: " + port + " root: " + root);
            while (true)
            {
                HttpListenerContext ctx = listener.GetContext();
                try
                {
                    var names = new List<string>();
                    var values = new List<string>();
                    foreach (string name in ctx.Request.Headers.AllKeys)
                    {
                        names.Add(name);
                        values.Add(ctx.Request.Headers[name]);
                    }
                    var body = new MemoryStream();
                    ctx.Request.InputStream.CopyTo(body);
                    var answer = host.Process(ctx.Request.HttpMethod, ctx.Request.Url.AbsolutePath, ctx.Request.Url.Query.TrimStart('?'),
                        names.ToArray(), values.ToArray(), body.ToArray(), ctx.Request.RemoteEndPoint.Address.ToString());
                    ctx.Response.StatusCode = answer.Status;
                    for (int k = 0; k < answer.HeaderNames.Length; k++)
                        if (!string.Equals(answer.HeaderNames[k], "Content-Length", StringComparison.OrdinalIgnoreCase))
                            ctx.Response.AddHeader(answer.HeaderNames[k], answer.HeaderValues[k]);
                    ctx.Response.OutputStream.Write(answer.Body, 0, answer.Body.Length);
                }
                catch (Exception ex)
                {
                    Console.Error.WriteLine(ex);
                    ctx.Response.StatusCode = 500;
                }
                ctx.Response.Close();
            }
        }
    }

    [Serializable]
    public class Answer
    {
        public int Status = 200;
        public string[] HeaderNames;
        public string[] HeaderValues;
        public byte[] Body;
    }

    /// <summary>The application's side: runs one request through HttpRuntime.</summary>
    public class Host : MarshalByRefObject
    {
        public override object InitializeLifetimeService() { return null; }

        public Answer Process(string verb, string path, string query, string[] names, string[] values, byte[] body, string remote)
        {
            var wr = new WorkerRequest(verb, path.TrimStart('/'), query, names, values, body, remote);
            HttpRuntime.ProcessRequest(wr);
            wr.Done.WaitOne();
            return new Answer { Status = wr.Status, HeaderNames = wr.OutNames.ToArray(), HeaderValues = wr.OutValues.ToArray(), Body = wr.Output.ToArray() };
        }
    }

    public class WorkerRequest : SimpleWorkerRequest
    {
        private readonly string verb;
        private readonly string[] names, values;
        private readonly byte[] body;
        private readonly string remote;
        public int Status = 200;
        public readonly List<string> OutNames = new List<string>(), OutValues = new List<string>();
        public readonly MemoryStream Output = new MemoryStream();
        public readonly System.Threading.ManualResetEvent Done = new System.Threading.ManualResetEvent(false);

        public WorkerRequest(string verb, string page, string query, string[] names, string[] values, byte[] body, string remote)
            : base(page, query, TextWriter.Null)
        {
            this.verb = verb; this.names = names; this.values = values; this.body = body; this.remote = remote;
        }

        public override string GetHttpVerbName() { return verb; }
        public override string GetRemoteAddress() { return remote; }
        public override byte[] GetPreloadedEntityBody() { return body; }
        public override bool IsEntireEntityBodyIsPreloaded() { return true; }
        public override int ReadEntityBody(byte[] buffer, int size) { return 0; }

        private string Header(string name)
        {
            for (int i = 0; i < names.Length; i++)
                if (string.Equals(names[i], name, StringComparison.OrdinalIgnoreCase)) return values[i];
            return null;
        }

        public override string GetKnownRequestHeader(int index) { return Header(GetKnownRequestHeaderName(index)); }
        public override string GetUnknownRequestHeader(string name) { return Header(name); }
        public override string[][] GetUnknownRequestHeaders()
        {
            var list = new List<string[]>();
            for (int i = 0; i < names.Length; i++)
                if (GetKnownRequestHeaderIndex(names[i]) < 0) list.Add(new[] { names[i], values[i] });
            return list.ToArray();
        }

        public override void SendStatus(int statusCode, string statusDescription) { Status = statusCode; }
        public override void SendKnownResponseHeader(int index, string value) { OutNames.Add(GetKnownResponseHeaderName(index)); OutValues.Add(value); }
        public override void SendUnknownResponseHeader(string name, string value) { OutNames.Add(name); OutValues.Add(value); }
        public override void SendResponseFromMemory(byte[] data, int length) { Output.Write(data, 0, length); }
        public override void SendResponseFromFile(string filename, long offset, long length)
        {
            using (var f = File.OpenRead(filename)) { f.Seek(offset, SeekOrigin.Begin); var b = new byte[length]; f.Read(b, 0, b.Length); Output.Write(b, 0, b.Length); }
        }
        public override void EndOfRequest() { Done.Set(); }
    }
}
