// Stand-in for Microsoft SQL Server, which can't be had on these machines: a small TDS server on
// loopback for SqlClient, handing the SQL to SQLite.
//   dotnet stubs/SqlServer/bin/SqlServer.dll 127.0.0.1,14330 [--init FILE.sql ...] [--data DIR]
// LOGIN7 with SQL authentication is accepted whatever the user and password (it stands in for the
// database server, not for a sign-in service); Windows authentication is refused.
using System.Net;
using System.Net.Sockets;
using System.Text;
using SqlServerStandIn;

string address = args.Length > 0 ? args[0] : "127.0.0.1,14330";
var inits = new List<string>();
string folder = null;
for (int i = 1; i + 1 < args.Length; i += 2)
{
    if (args[i] == "--init") inits.Add(args[i + 1]);
    else if (args[i] == "--data") folder = args[i + 1];
}
folder ??= Directory.CreateTempSubdirectory("sqlserver-standin-").FullName;
Directory.CreateDirectory(folder);

using (var engine = new SqlEngine(folder))
    foreach (var file in inits)
        foreach (var batch in System.Text.RegularExpressions.Regex.Split(File.ReadAllText(file), @"^\s*GO\s*$",
                     System.Text.RegularExpressions.RegexOptions.Multiline | System.Text.RegularExpressions.RegexOptions.IgnoreCase))
            foreach (var _ in engine.Run(batch)) { }

var parts = address.Split(',');
var listener = new TcpListener(IPAddress.Parse(parts[0]), parts.Length > 1 ? int.Parse(parts[1]) : 1433);
listener.Start();
Console.WriteLine("SQL Server stand-in listening on " + address + " (data in " + folder + ")");
while (true)
{
    var client = listener.AcceptTcpClient();
    new Thread(() => Session.Run(client, folder)) { IsBackground = true }.Start();
}

static class Session
{
    private static long lastDescriptor;

    public static void Run(TcpClient client, string folder)
    {
        using (client)
        using (var engine = new SqlEngine(folder))
        {
            var tds = new TdsStream(client.GetStream());
            ulong descriptor = 0;
            try
            {
                while (tds.ReadMessage() is var (type, data))
                {
                    var reply = new TokenWriter();
                    switch (type)
                    {
                        case PacketType.PreLogin:
                            reply.PreLoginReply();
                            break;
                        case PacketType.Login7:
                            if (!Login(new TdsReader(data), reply, tds)) { tds.WriteMessage(PacketType.Reply, reply.ToArray()); return; }
                            break;
                        case PacketType.SqlBatch:
                        {
                            var reader = new TdsReader(data);
                            reader.AllHeaders();
                            string sql = Encoding.Unicode.GetString(data, reader.Pos, data.Length - reader.Pos);
                            Execute(engine, sql, null, reply, 0xFD);
                            break;
                        }
                        case PacketType.Rpc:
                            Rpc(engine, new TdsReader(data), reply);
                            break;
                        case PacketType.TransactionManager:
                        {
                            var reader = new TdsReader(data);
                            reader.AllHeaders();
                            switch (reader.UShort())
                            {
                                case 5:
                                    engine.Begin();
                                    descriptor = (ulong)Interlocked.Increment(ref lastDescriptor);
                                    reply.EnvTransaction(8, descriptor);
                                    break;
                                case 7:
                                    engine.Commit();
                                    reply.EnvTransaction(9, descriptor);
                                    break;
                                case 8:
                                    engine.Rollback();
                                    reply.EnvTransaction(10, descriptor);
                                    break;
                                default:
                                    reply.Error(8509, "This transaction manager request is not supported by the stand-in.");
                                    reply.Done(TokenWriter.DoneError, 0);
                                    continue;
                            }
                            reply.Done(0, 0);
                            break;
                        }
                        case PacketType.Attention:
                            reply.Done(TokenWriter.DoneAttention, 0);
                            break;
                        default:
                            reply.Error(4002, "The stand-in does not handle TDS message type " + type + ".", 20);
                            reply.Done(TokenWriter.DoneError, 0);
                            break;
                    }
                    tds.WriteMessage(PacketType.Reply, reply.ToArray());
                }
            }
            catch (IOException)
            {
                // The client closed the connection.
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex);
            }
        }
    }

    private static bool Login(TdsReader login, TokenWriter reply, TdsStream tds)
    {
        int packetSize = BitConverter.ToInt32(login.Data, 8);
        if ((login.Data[25] & 0x80) != 0)
        {
            reply.Error(18452, "Login failed. The login is from an untrusted domain and cannot be used with Integrated authentication.", 14);
            reply.Done(TokenWriter.DoneError, 0);
            return false;
        }
        login.Pos = 68;
        int offset = login.UShort(), length = login.UShort();
        login.Pos = offset;
        // Any database name is accepted and echoed back as the new catalog without checking that
        // it exists, whereas SQL Server refuses a login to a database it does not have.
        string database = length > 0 ? login.Unicode(length) : "master";
        reply.EnvString(1, database, "master");
        reply.EnvCollation();
        reply.LoginAck();
        reply.EnvString(4, packetSize.ToString(), "4096");
        reply.Done(0, 0);
        tds.PacketSize = packetSize;
        return true;
    }

    private static void Rpc(SqlEngine engine, TdsReader rpc, TokenWriter reply)
    {
        rpc.AllHeaders();
        int nameLength = rpc.UShort();
        string name = nameLength == 0xFFFF ? (rpc.UShort() == 10 ? "sp_executesql" : "?") : rpc.Unicode(nameLength);
        rpc.UShort();
        var values = new List<(string Name, object Value)>();
        while (!rpc.AtEnd && rpc.Data[rpc.Pos] != 0xFF && rpc.Data[rpc.Pos] != 0x80)
        {
            string parameter = rpc.BVarChar();
            // The parameter status byte is read and dropped, so OUTPUT parameters never come back
            // in RETURNVALUE tokens as they do from SQL Server.
            rpc.Byte();
            values.Add((parameter, rpc.Value()));
        }
        // Only sp_executesql, named or given as procedure id 10, is run. Other procedures that SQL
        // Server would run, such as sp_prepare or stored procedures, get error 2812 here.
        if (!name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) || values.Count == 0)
        {
            reply.Error(2812, "Could not find stored procedure '" + name + "'.");
            reply.Done(TokenWriter.DoneError, 0, 0xFE);
            return;
        }
        // The declaration string in the second argument is skipped, so values keep the types they
        // arrived with rather than being converted to the declared types as SQL Server does.
        var parameters = values.Skip(2).ToDictionary(v => v.Name, v => v.Value);
        if (Execute(engine, values[0].Value.ToString(), parameters, reply, 0xFF))
        {
            reply.ReturnStatus(0);
            reply.Done(0, 0, 0xFE);
        }
    }

    /// <summary>Writes each statement's result and its DONE; an error ends the batch with SQLite's message.</summary>
    private static bool Execute(SqlEngine engine, string sql, IDictionary<string, object> parameters, TokenWriter reply, byte doneToken)
    {
        var results = new List<StatementResult>();
        try
        {
            foreach (var result in engine.Run(sql, parameters)) results.Add(result);
        }
        catch (Exception ex)
        {
            Write(results, reply, doneToken, true);
            // Errors carry 50000 for SQLite or 102 otherwise, with the exception's text instead of
            // SQL Server's number and message. The batch stops at the first error, though SQL
            // Server carries on after many statement errors.
            reply.Error(ex is Microsoft.Data.Sqlite.SqliteException ? 50000 : 102, ex.Message);
            reply.Done(TokenWriter.DoneError, 0, doneToken == 0xFF ? (byte)0xFE : doneToken);
            return false;
        }
        Write(results, reply, doneToken, doneToken == 0xFF);
        return true;
    }

    private static void Write(List<StatementResult> results, TokenWriter reply, byte doneToken, bool moreFollows)
    {
        if (results.Count == 0 && !moreFollows) reply.Done(0, 0, doneToken);
        for (int i = 0; i < results.Count; i++)
        {
            ushort more = i < results.Count - 1 || moreFollows ? TokenWriter.DoneMore : (ushort)0;
            var r = results[i];
            if (r.Result != null)
            {
                reply.ResultSet(r.Result);
                reply.Done((ushort)(more | TokenWriter.DoneCount), r.Result.Rows.Count, doneToken);
            }
            else if (r.RowsAffected >= 0)
                reply.Done((ushort)(more | TokenWriter.DoneCount), r.RowsAffected, doneToken, 0xC3);
            else
                reply.Done(more, 0, doneToken);
        }
    }
}
