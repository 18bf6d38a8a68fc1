// SQL Server stand-in for TransactionServer: a small TDS server on loopback that keeps each
// database (DataDB, VisDB, master) in one SQLite file and answers the SQL Browser request (UDP 1434)
// for its instance, so that connection strings such as "server=.\SQLEXPRESS;uid=sa;pwd=...;
// database=DataDB" reach it unchanged. A new database is created from <schema dir>/<name>.sql.
// Prints "READY <port>" once listening; stops on SIGTERM or SIGINT (and on end of input with --stdin).
using System.Net;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Text;

static class Program
{
    const string Usage = "usage: sqlserver --password PWD [--user sa] [--listen 127.0.0.1] [--port 14330] [--instance SQLEXPRESS]\n" +
                         "                 [--no-browser] [--data DIR] [--schema DIR] [--stdin] [--log]";

    static int Main(string[] args)
    {
        var opt = new Dictionary<string, string> { ["listen"] = "127.0.0.1", ["port"] = "14330", ["instance"] = "SQLEXPRESS", ["user"] = "sa", ["data"] = "sqldata", ["schema"] = "." };
        var flags = new HashSet<string>();
        for (int i = 0; i < args.Length; i++)
        {
            string a = args[i].StartsWith("--") ? args[i][2..] : null;
            if (a is "no-browser" or "stdin" or "log") flags.Add(a);
            else if (a != null && opt.ContainsKey(a) | a == "password" && i + 1 < args.Length) opt[a] = args[++i];
            else { Console.Error.WriteLine(Usage); return 2; }
        }
        if (!opt.ContainsKey("password")) { Console.Error.WriteLine(Usage); return 2; }
        SQLitePCL.Batteries_V2.Init();
        Engine.DataDir = Path.GetFullPath(opt["data"]);
        Engine.SchemaDir = Path.GetFullPath(opt["schema"]);
        Engine.Instance = opt["instance"];
        Engine.User = opt["user"];
        Engine.Password = opt["password"];
        Engine.Log = flags.Contains("log");

        TcpListener listener; UdpClient browser = null; int port;
        try
        {
            var address = IPAddress.Parse(opt["listen"]);
            listener = new TcpListener(address, int.Parse(opt["port"]));
            listener.Start();
            port = ((IPEndPoint)listener.LocalEndpoint).Port;
            if (!flags.Contains("no-browser")) browser = new UdpClient(new IPEndPoint(address, 1434));
        }
        catch (Exception e) when (e is SocketException or FormatException)
        {
            Console.Error.WriteLine($"sqlserver: cannot listen: {e.Message}");
            return 1;
        }
        if (browser != null) new Thread(() => Browser(browser, port)) { IsBackground = true }.Start();
        new Thread(() =>
        {
            while (true)
            {
                TcpClient c;
                try { c = listener.AcceptTcpClient(); } catch { return; }
                new Thread(new Session(c).Run) { IsBackground = true }.Start();
            }
        }) { IsBackground = true }.Start();

        var stop = new ManualResetEventSlim();
        using var term = PosixSignalRegistration.Create(PosixSignal.SIGTERM, c => { c.Cancel = true; stop.Set(); });
        using var intr = PosixSignalRegistration.Create(PosixSignal.SIGINT, c => { c.Cancel = true; stop.Set(); });
        if (flags.Contains("stdin")) new Thread(() => { while (Console.In.Read() >= 0) { } stop.Set(); }) { IsBackground = true }.Start();
        Console.WriteLine($"READY {port}");
        Console.Out.Flush();
        stop.Wait();
        listener.Stop();
        browser?.Close();
        Engine.Shutdown();
        return 0;
    }

    // SQL Server Resolution Protocol: answer CLNT_BCAST_EX / CLNT_UCAST_EX (2, 3) and
    // CLNT_UCAST_INST (4) for our instance with its TCP port.
    static void Browser(UdpClient u, int port)
    {
        var reply = Encoding.ASCII.GetBytes($"ServerName;{Environment.MachineName};InstanceName;{Engine.Instance};IsClustered;No;Version;{Engine.ProductVersion};tcp;{port};;");
        var packet = new byte[] { 5, (byte)reply.Length, (byte)(reply.Length >> 8) }.Concat(reply).ToArray();
        while (true)
        {
            var from = new IPEndPoint(IPAddress.Any, 0);
            byte[] q;
            try { q = u.Receive(ref from); } catch (SocketException e) when (e.SocketErrorCode == SocketError.ConnectionReset) { continue; } catch { return; }
            bool ours = q.Length > 0 && (q[0] is 2 or 3 || q[0] == 4 && Encoding.ASCII.GetString(q, 1, q.Length - 1).TrimEnd('\0').Equals(Engine.Instance, StringComparison.OrdinalIgnoreCase));
            if (ours) try { u.Send(packet, packet.Length, from); } catch (SocketException) { }
        }
    }
}
