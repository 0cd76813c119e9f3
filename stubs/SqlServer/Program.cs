// Stand-in for SQL Server (stubs/SqlServer): listens on 127.0.0.1 and serves each client in its own thread.
// Usage: SqlServerStandIn.exe [port] [PostgreSQL connection string] [path to the store model .ssdl]
using System;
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
            string pg = args.Length > 1 ? args[1] : "Host=127.0.0.1;Port=5432;Username=postgres;Database=postgres";
            string ssdl = args.Length > 2 ? args[2] : null;
            // Each client session holds its own PostgreSQL connection and closes it when the client goes (no pool).
            var builder = new Npgsql.NpgsqlConnectionStringBuilder(pg) { SearchPath = "dbo,ext,compat,public", Pooling = false };
            Schema.Prepare(builder.ConnectionString, ssdl);
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("SQL Server stand-in listening on 127.0.0.1," + port);
            while (true)
            {
                var client = listener.AcceptTcpClient();
                client.NoDelay = true;
                new Thread(new Session(client, builder.ConnectionString).Run) { IsBackground = true }.Start();
            }
        }
    }
}
