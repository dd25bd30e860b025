// Stand-in for the sync web service (SOAP 1.1, document/literal, Sync/Service1 at
// /wettersync/wetter.asmx): the real server can't be had, so this one hosts itself on
// 127.0.0.1 and answers the calls that the suite makes from its own small data files.
//
//   mono wettersync.exe [--port N] [--key KEY]
//
// The key request (getComID) is the product's licence activation and is always refused. The
// data calls answer only for the key given with --key, which only tests and tries pass.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace wettersync
{
    public class Program
    {
        public static void Main(string[] args)
        {
            int port = 80;
            string key = null;
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                if (args[i] == "--port") port = int.Parse(args[i + 1]);
                else if (args[i] == "--key") key = args[i + 1];
            }
            Service1 service = new Service1(
                Path.Combine(Path.GetDirectoryName(typeof(Program).Assembly.Location), "data"), key);

            TcpListener listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("wettersync listening on 127.0.0.1:" + port);
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                new Thread(() => Handle(client, service)).Start();
            }
        }

        // One request a connection: a GET of the .asmx answers a page, a POST a SOAP call.
        private static void Handle(TcpClient client, Service1 service)
        {
            using (client)
            using (NetworkStream stream = client.GetStream())
            {
                try
                {
                    string[] request = ReadLine(stream).Split(' ');
                    int length = 0;
                    bool expectContinue = false;
                    string line;
                    while ((line = ReadLine(stream)) != "")
                    {
                        int colon = line.IndexOf(':');
                        string name = line.Substring(0, colon).Trim().ToLowerInvariant();
                        string value = line.Substring(colon + 1).Trim();
                        if (name == "content-length") length = int.Parse(value);
                        if (name == "expect" && value.ToLowerInvariant() == "100-continue") expectContinue = true;
                    }
                    if (!request[1].ToLowerInvariant().EndsWith("/wettersync/wetter.asmx"))
                    {
                        Answer(stream, "404 Not Found", "text/plain", "not found");
                        return;
                    }
                    if (request[0] == "GET")
                    {
                        Answer(stream, "200 OK", "text/html; charset=utf-8", "<html><body>Service1</body></html>");
                        return;
                    }
                    if (expectContinue)
                        Write(stream, "HTTP/1.1 100 Continue\r\n\r\n");
                    byte[] body = new byte[length];
                    for (int read = 0; read < length; )
                        read += stream.Read(body, read, length - read);

                    string status = "200 OK";
                    string answer;
                    try
                    {
                        answer = service.Call(Encoding.UTF8.GetString(body));
                    }
                    catch (Exception ex)
                    {
                        status = "500 Internal Server Error";
                        answer = Service1.Fault(ex.Message);
                    }
                    Answer(stream, status, "text/xml; charset=utf-8", answer);
                }
                catch (Exception ex)
                {
                    Console.Error.WriteLine("wettersync: " + ex.Message);
                }
            }
        }

        private static string ReadLine(Stream stream)
        {
            StringBuilder s = new StringBuilder();
            int b;
            while ((b = stream.ReadByte()) != -1 && b != '\n')
                if (b != '\r') s.Append((char)b);
            return s.ToString();
        }

        private static void Answer(Stream stream, string status, string type, string text)
        {
            byte[] body = Encoding.UTF8.GetBytes(text);
            Write(stream, "HTTP/1.1 " + status + "\r\nContent-Type: " + type + "\r\nContent-Length: " + body.Length
                + "\r\nConnection: close\r\n\r\n");
            stream.Write(body, 0, body.Length);
        }

        private static void Write(Stream stream, string text)
        {
            byte[] bytes = Encoding.ASCII.GetBytes(text);
            stream.Write(bytes, 0, bytes.Length);
        }
    }
}
