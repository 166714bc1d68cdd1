// Stand-in of the web server that runs DotNetNuke (xsp4 does not start on Debian 12): serves the
// site folder through ASP.NET on http://127.0.0.1:PORT/. Usage: mono Host.exe PORT
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Threading;
using System.Web;
using System.Web.Hosting;

public class Host : MarshalByRefObject
{
	public static void Main(string[] args)
	{
		string site = Path.GetFullPath(AppDomain.CurrentDomain.BaseDirectory + "..");
		var host = (Host)ApplicationHost.CreateApplicationHost(typeof(Host), "/", site);
		var listener = new HttpListener();
		listener.Prefixes.Add("http://127.0.0.1:" + args[0] + "/");
		listener.Start();
		Console.WriteLine("Serving " + site + " on http://127.0.0.1:" + args[0] + "/Default.aspx");
		// Requests are served one at a time on this thread, and an exception from any of them ends
		// the host.
		while (true)
		{
			var context = listener.GetContext();
			var body = new MemoryStream();
			context.Request.InputStream.CopyTo(body);
			var answer = host.Process(context.Request.HttpMethod, context.Request.Url, context.Request.Headers, body.ToArray());
			var response = context.Response;
			response.StatusCode = answer.Status;
			// Headers come as name, value pairs; the length headers are dropped because the
			// listener sets its own length from the buffered body.
			for (int i = 0; i < answer.Headers.Count; i += 2)
				if (answer.Headers[i] != "Content-Length" && answer.Headers[i] != "Transfer-Encoding")
					response.AppendHeader(answer.Headers[i], answer.Headers[i + 1]);
			response.ContentLength64 = answer.Body.Length;
			response.OutputStream.Write(answer.Body, 0, answer.Body.Length);
			response.Close();
		}
	}

	// Runs in the site's application domain; the answer goes back as a copy.
	public Answer Process(string verb, Uri url, NameValueCollection headers, byte[] body)
	{
		var worker = new Worker(verb, url.AbsolutePath == "/" ? "Default.aspx" : url.AbsolutePath.Substring(1), url.Query.TrimStart('?'), headers, body);
		HttpRuntime.ProcessRequest(worker);
		// Waits for EndOfRequest, which may run on another thread, before reading the answer.
		worker.Done.WaitOne();
		return worker.Answer;
	}
}

[Serializable]
public class Answer
{
	public int Status = 200;
	public List<string> Headers = new List<string>();
	public byte[] Body;
}

class Worker : SimpleWorkerRequest
{
	private readonly string verb;
	private readonly NameValueCollection headers;
	private readonly byte[] body;
	private readonly MemoryStream output = new MemoryStream();
	public readonly Answer Answer = new Answer();
	public readonly ManualResetEvent Done = new ManualResetEvent(false);

	public Worker(string verb, string page, string query, NameValueCollection headers, byte[] body) : base(page, query, null)
	{
		this.verb = verb;
		this.headers = headers;
		this.body = body;
	}

	public override string GetHttpVerbName() { return verb; }
	public override string GetKnownRequestHeader(int index) { return headers[GetKnownRequestHeaderName(index)]; }
	public override string GetUnknownRequestHeader(string name) { return headers[name]; }
	public override byte[] GetPreloadedEntityBody() { return body; }
	public override bool IsEntireEntityBodyIsPreloaded() { return true; }
	public override void SendStatus(int statusCode, string statusDescription) { Answer.Status = statusCode; }
	public override void SendKnownResponseHeader(int index, string value) { SendUnknownResponseHeader(GetKnownResponseHeaderName(index), value); }
	public override void SendUnknownResponseHeader(string name, string value) { Answer.Headers.AddRange(new[] { name, value }); }
	public override void SendResponseFromMemory(byte[] data, int length) { output.Write(data, 0, length); }

	public override void EndOfRequest()
	{
		Answer.Body = output.ToArray();
		Done.Set();
	}
}
