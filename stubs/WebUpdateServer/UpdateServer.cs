// Stand-in for the vendor's update server, which can't be had. WebUpdate asks it for the update notice of
// its edition (the file that the URL in ConnectToServer names) with a plain HTTP GET. Here the request comes
// through the proxy that the WebUpdate proxy settings name (HKCU "VS2013\Proxy": ConfigurationType 0,
// Address "http://127.0.0.1", Port as printed at start), which is this server: it answers with the file of
// that name from the folder it is given, or 404 where there is none.
// Run: WebUpdateServer.exe <folder>; it prints its port and serves until its standard input closes.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace WebUpdateServer
{
    public sealed class UpdateServer : IDisposable
    {
        private readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
        private readonly string folder;

        public UpdateServer(string folder)
        {
            this.folder = folder;
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            new Thread(Serve) { IsBackground = true }.Start();
        }

        public int Port { get; }

        private void Serve()
        {
            while (true)
            {
                TcpClient client;
                try { client = listener.AcceptTcpClient(); }
                catch (Exception) { return; }
                try { using (client) Answer(client); }
                catch (IOException) { }
            }
        }

        private void Answer(TcpClient client)
        {
            client.ReceiveTimeout = client.SendTimeout = 5000;
            NetworkStream stream = client.GetStream();
            var reader = new StreamReader(stream, Encoding.ASCII);
            string[] request = (reader.ReadLine() ?? "").Split(' ');
            while (!string.IsNullOrEmpty(reader.ReadLine())) { }

            // A proxy gets the whole URL ("GET http://host/CS12.upd HTTP/1.1"), a server only its path.
            string target = request.Length > 1 ? request[1] : "/";
            Uri url;
            if (Uri.TryCreate(target, UriKind.Absolute, out url))
                target = url.AbsolutePath;
            string name = Path.GetFileName(Uri.UnescapeDataString(target));
            string file = Path.Combine(folder, name);

            bool found = request[0] == "GET" && name.Length > 0 && File.Exists(file);
            byte[] body = found ? File.ReadAllBytes(file) : Encoding.ASCII.GetBytes("Not found: " + name);
            string head = "HTTP/1.1 " + (found ? "200 OK" : "404 Not Found") + "\r\n" +
                          "Content-Type: text/plain\r\nContent-Length: " + body.Length + "\r\nConnection: close\r\n\r\n";
            byte[] headBytes = Encoding.ASCII.GetBytes(head);
            stream.Write(headBytes, 0, headBytes.Length);
            stream.Write(body, 0, body.Length);
        }

        public void Dispose()
        {
            listener.Stop();
        }

        public static void Main(string[] args)
        {
            using (var server = new UpdateServer(args.Length > 0 ? args[0] : "."))
            {
                Console.WriteLine(server.Port);
                Console.In.ReadToEnd();
            }
        }
    }
}
