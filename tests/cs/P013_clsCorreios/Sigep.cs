using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;

namespace Tests.P013
{
    /// <summary>
    /// A one-address SOAP host on 127.0.0.1 for the tests: it keeps the last request body and
    /// answers every call with the body (or fault) the test gives it, or that Responder gives for the request.
    /// </summary>
    sealed class SoapHost : IDisposable
    {
        readonly HttpListener _listener = new HttpListener();
        public string Url { get; }
        public string LastRequest { get; private set; }
        public string Reply = "";
        public Func<string, string> Responder;
        public int Status = 200;

        public SoapHost()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            Url = "http://127.0.0.1:" + port + "/AtendeCliente/";
            _listener.Prefixes.Add(Url);
            _listener.Start();
            Task.Run(Serve);
        }

        async Task Serve()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = await _listener.GetContextAsync(); } catch { return; }
                using (var reader = new StreamReader(ctx.Request.InputStream, Encoding.UTF8))
                    LastRequest = reader.ReadToEnd();
                var body = Encoding.UTF8.GetBytes(
                    "<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>"
                    + (Responder == null ? Reply : Responder(LastRequest)) + "</soap:Body></soap:Envelope>");
                ctx.Response.StatusCode = Status;
                ctx.Response.ContentType = "text/xml; charset=utf-8";
                ctx.Response.ContentLength64 = body.Length;
                ctx.Response.OutputStream.Write(body, 0, body.Length);
                ctx.Response.Close();
            }
        }

        public void Dispose() { _listener.Close(); }
    }
}
