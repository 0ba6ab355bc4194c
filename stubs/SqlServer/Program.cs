// Stand-in for Microsoft SQL Server, for this project's tests and runs: listens on 127.0.0.1
// (port from the command line, default 1433) and keeps each database in a SQLite file of the
// data folder (second argument, default "data" beside the program).
//   dotnet SqlServer.dll [port] [datafolder]
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace SqlServerStandIn
{
    static class Program
    {
        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 1433;
            Db.Folder = Path.GetFullPath(args.Length > 1 ? args[1] : Path.Combine(AppContext.BaseDirectory, "data"));
            Directory.CreateDirectory(Db.Folder);
            SQLitePCL.Batteries_V2.Init();
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" + ((IPEndPoint)listener.LocalEndpoint).Port + ", data in " + Db.Folder);
            while (true)
            {
                var client = listener.AcceptTcpClient();
                client.NoDelay = true;
                new Thread(() => new TdsConnection(client).Run()) { IsBackground = true }.Start();
            }
        }
    }
}
