// STAND-IN for the licence server and the client-address lookup that 008's licence check
// (ACLicenseManager) calls over HTTP. It listens on this machine only and ALWAYS refuses:
// every licence request gets "0". A request for /ip gets the caller's address, as the lookup
// service answers. Point 008 at it with its settings file (see the README).
//   mono LicenseServer.exe [port]      (default 8765)
using System;
using System.Net;
using System.Text;

namespace LicenseServer
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8765;
            HttpListener listener = new HttpListener();
            listener.Prefixes.Add("http://localhost:" + port + "/");
            listener.Start();
            Console.WriteLine("[licence server] listening on http://localhost:" + port + "/ (refuses every licence)");
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                string answer = context.Request.Url.AbsolutePath == "/ip"
                    ? context.Request.RemoteEndPoint.Address.ToString()
                    : "0";
                Console.WriteLine("[licence server] " + context.Request.Url.PathAndQuery + " -> " + answer);
                byte[] body = Encoding.UTF8.GetBytes(answer);
                context.Response.ContentType = "text/plain";
                context.Response.OutputStream.Write(body, 0, body.Length);
                context.Response.Close();
            }
        }
    }
}
