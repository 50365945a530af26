// Stand-in for SQL Server, written from this project's callers (System.Data.SqlClient in the
// programs) and the public MS-TDS protocol description. It listens on 127.0.0.1, speaks TDS and
// runs the T-SQL it gets on SQLite: one SQLite file per database name in the data folder.
//   dotnet run --project stubs/SqlServer -- --port 14330 --data <folder> --init database
//   [--user sa] [--password <password>]
// With --init, an empty data folder first gets one database per script <Name>.sql in that folder,
// made by running the script (batches separated by GO lines).
using System.Net;
using System.Net.Sockets;

namespace SqlServerStandIn;

static class Program
{
    static int Main(string[] args)
    {
        var opt = new Options();
        for (int i = 0; i + 1 < args.Length; i += 2)
        {
            switch (args[i])
            {
                case "--port": opt.Port = int.Parse(args[i + 1]); break;
                case "--data": opt.DataDir = args[i + 1]; break;
                case "--init": opt.InitDir = args[i + 1]; break;
                case "--user": opt.User = args[i + 1]; break;
                case "--password": opt.Password = args[i + 1]; break;
                default: Console.Error.WriteLine($"Unknown option {args[i]}"); return 2;
            }
        }
        Directory.CreateDirectory(opt.DataDir);
        if (opt.InitDir != null && Directory.GetFiles(opt.DataDir, "*.db").Length == 0)
        {
            try { Init(opt); }
            catch (TSqlError e) { Console.Error.WriteLine($"Init failed: {e.Message}"); return 1; }
        }
        var listener = new TcpListener(IPAddress.Loopback, opt.Port);
        listener.Start();
        Console.WriteLine($"SQL Server stand-in listening on 127.0.0.1:{opt.Port}, data in {Path.GetFullPath(opt.DataDir)}");
        while (true)
        {
            var client = listener.AcceptTcpClient();
            client.NoDelay = true;
            new Thread(() => new TdsConnection(client, opt).Run()) { IsBackground = true }.Start();
        }
    }

    /// <summary>Creates one database per script and runs the script in it.</summary>
    static void Init(Options opt)
    {
        var scripts = Directory.GetFiles(opt.InitDir, "*.sql").OrderBy(f => f, StringComparer.Ordinal).ToList();
        foreach (var f in scripts) Session.Create(opt, Path.GetFileNameWithoutExtension(f));
        foreach (var f in scripts)
        {
            string db = Path.GetFileNameWithoutExtension(f);
            using var s = new Session(opt, db);
            var sink = new ConsoleSink();
            var ex = new Executor(s, sink);
            foreach (var batch in TSqlParser.Batches(File.ReadAllText(f)))
            {
                if (string.IsNullOrWhiteSpace(batch)) continue;
                try { ex.RunBatch(batch); }
                catch (TSqlError e) { throw new TSqlError(e.Number, $"{Path.GetFileName(f)}: {e.Message}"); }
            }
            Console.WriteLine($"Database {db} made from {Path.GetFileName(f)}");
        }
    }

    sealed class ConsoleSink : ISink
    {
        public int ProcDepth { get; set; }
        public void Result(List<ColumnInfo> cols, List<object[]> rows) { }
        public void Done(ushort curCmd, long count, bool hasCount) { }
        public void Info(int number, string message) => Console.WriteLine(message);
        public void DatabaseChanged(string oldDb, string newDb) { }
        public void Transaction(byte envType) { }
    }
}
