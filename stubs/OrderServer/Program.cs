// Stand-in for the order data-centre HTTP server that the polling client (part 004) pulls orders
// from and posts its responses to (HTTP/CLEARREQUESTURL or HTTP/SECURESERVICEURL).
//   GET  ?reqtype=05&...&orderid=<id>  -> the file Order<id>.xml from the orders folder
//   POST ?reqtype=04&...               -> the body is kept as Posted<n>.xml in the same folder
// Usage: mono OrderServer.exe <port> <orders folder>
using System;
using System.IO;
using System.Net;
using System.Text;

namespace OrderServer
{
    static class Program
    {
        static int Main(string[] args)
        {
            if (args.Length < 2)
            {
                Console.Error.WriteLine("usage: OrderServer.exe <port> <orders folder>");
                return 2;
            }
            string folder = Path.GetFullPath(args[1]);
            Directory.CreateDirectory(folder);
            var listener = new HttpListener();
            listener.Prefixes.Add(string.Format("http://127.0.0.1:{0}/", args[0]));
            listener.Start();
            Console.WriteLine("Order server listening on http://127.0.0.1:{0}/ serving {1}", args[0], folder);
            int posted = 0;
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                HttpListenerRequest request = context.Request;
                string reqType = request.QueryString["reqtype"];
                int status = 200;
                string reply = "";
                if (request.HttpMethod == "POST" && reqType == "04")
                {
                    string body;
                    using (var reader = new StreamReader(request.InputStream, Encoding.UTF8))
                        body = reader.ReadToEnd();
                    posted++;
                    File.WriteAllText(Path.Combine(folder, "Posted" + posted + ".xml"), body);
                    Console.WriteLine("POST kept as Posted{0}.xml ({1} bytes)", posted, body.Length);
                }
                else if (request.HttpMethod == "GET" && reqType == "05")
                {
                    string orderId = request.QueryString["orderid"] ?? "";
                    string file = Path.Combine(folder, "Order" + orderId + ".xml");
                    if (orderId.IndexOfAny(Path.GetInvalidFileNameChars()) < 0 && File.Exists(file))
                        reply = File.ReadAllText(file);
                    else
                        reply = "<SVRRESPONSE><ERROR>Order " + System.Security.SecurityElement.Escape(orderId) + " Not Found</ERROR></SVRRESPONSE>";
                    Console.WriteLine("GET order {0}: {1} bytes", orderId, reply.Length);
                }
                else
                {
                    status = 400;
                    reply = "<SVRRESPONSE><ERROR>Request Not Supported</ERROR></SVRRESPONSE>";
                    Console.WriteLine("{0} {1}: not supported", request.HttpMethod, request.Url.Query);
                }
                byte[] bytes = Encoding.UTF8.GetBytes(reply);
                context.Response.StatusCode = status;
                context.Response.ContentType = "application/xml; charset=utf-8";
                context.Response.ContentLength64 = bytes.Length;
                context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                context.Response.Close();
            }
        }
    }
}
