// Stand-in for the desktop-database engine behind the ODBC DSN ZalleviaMES (no driver for it exists here):
// a loopback TCP relay between the MariaDB ODBC driver and MariaDB. It speaks the MySQL client/server
// protocol, turns SSL and compression off in the server greeting, and rewrites the SQL text of every
// COM_QUERY and COM_STMT_PREPARE from the Access dialect into MariaDB's (AccessSql.cs).
// Usage: AccessDb.exe <listen port> <MariaDB port> "<ODBC connection string to MariaDB for the catalog>" [-v]
using System;
using System.Collections.Generic;
using System.Data.Odbc;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace AccessDb
{
    static class Relay
    {
        const byte ComQuery = 0x03, ComStmtPrepare = 0x16;
        const int MaxPayload = 0xFFFFFF;
        static int serverPort;
        static string catalogConnection;
        static bool verbose;
        static readonly Dictionary<string, List<string>> columnCache = new Dictionary<string, List<string>>(StringComparer.OrdinalIgnoreCase);

        static int Main(string[] args)
        {
            if (args.Length < 3)
            {
                Console.Error.WriteLine("usage: AccessDb.exe <listen port> <MariaDB port> <catalog ODBC connection string> [-v]");
                return 2;
            }
            int listenPort = int.Parse(args[0]);
            serverPort = int.Parse(args[1]);
            catalogConnection = args[2];
            verbose = args.Length > 3 && args[3] == "-v";
            var listener = new TcpListener(IPAddress.Loopback, listenPort);
            listener.Start();
            Console.WriteLine("AccessDb relay on 127.0.0.1:" + listenPort + " -> 127.0.0.1:" + serverPort);
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                new Thread(() => Serve(client)) { IsBackground = true }.Start();
            }
        }

        static void Serve(TcpClient client)
        {
            try
            {
                using (client)
                using (var server = new TcpClient())
                {
                    server.NoDelay = client.NoDelay = true;
                    server.Connect(IPAddress.Loopback, serverPort);
                    Stream c = client.GetStream(), s = server.GetStream();
                    var down = new Thread(() => ServerToClient(s, c, client, server)) { IsBackground = true };
                    down.Start();
                    ClientToServer(c, s);
                    server.Close();
                    down.Join();
                }
            }
            catch (Exception ex)
            {
                if (verbose) Console.Error.WriteLine(ex.Message);
            }
        }

        static byte[] ReadPacket(Stream st, out int seq)
        {
            seq = 0;
            byte[] head = ReadExactly(st, 4);
            if (head == null) return null;
            seq = head[3];
            return ReadExactly(st, head[0] | head[1] << 8 | head[2] << 16);
        }

        static void WritePacket(Stream st, byte[] payload, int seq)
        {
            var buf = new byte[payload.Length + 4];
            buf[0] = (byte)payload.Length; buf[1] = (byte)(payload.Length >> 8); buf[2] = (byte)(payload.Length >> 16); buf[3] = (byte)seq;
            Buffer.BlockCopy(payload, 0, buf, 4, payload.Length);
            st.Write(buf, 0, buf.Length);
            st.Flush();
        }

        static byte[] ReadExactly(Stream st, int n)
        {
            var buf = new byte[n];
            for (int got = 0; got < n;)
            {
                int r = st.Read(buf, got, n - got);
                if (r <= 0) return null;
                got += r;
            }
            return buf;
        }

        // The greeting goes through with CLIENT_SSL (0x0800) and CLIENT_COMPRESS (0x0020) cleared, so the
        // driver talks plain packets; everything after it is copied as it comes.
        static void ServerToClient(Stream s, Stream c, TcpClient client, TcpClient server)
        {
            try
            {
                byte[] greeting = ReadPacket(s, out int seq);
                if (greeting == null) return;
                if (greeting.Length > 0 && greeting[0] == 10)
                {
                    int p = Array.IndexOf(greeting, (byte)0, 1) + 1 + 4 + 8 + 1;
                    if (p > 14 && p + 1 < greeting.Length) greeting[p + 1] &= unchecked((byte)~0x08);
                    if (p > 14 && p < greeting.Length) greeting[p] &= unchecked((byte)~0x20);
                }
                WritePacket(c, greeting, seq);
                s.CopyTo(c);
            }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
            finally { client.Close(); }
        }

        // A command starts with sequence number 0; only COM_QUERY and COM_STMT_PREPARE carry SQL text.
        // Packets of 16 MB and more (split packets) pass unchanged.
        static void ClientToServer(Stream c, Stream s)
        {
            try
            {
                while (true)
                {
                    byte[] payload = ReadPacket(c, out int seq);
                    if (payload == null) return;
                    if (seq == 0 && payload.Length > 1 && payload.Length < MaxPayload && (payload[0] == ComQuery || payload[0] == ComStmtPrepare))
                        payload = RewritePacket(payload);
                    WritePacket(s, payload, seq);
                }
            }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
        }

        static byte[] RewritePacket(byte[] payload)
        {
            var utf8 = new UTF8Encoding(false, true);
            string sql;
            try { sql = utf8.GetString(payload, 1, payload.Length - 1); }
            catch (DecoderFallbackException) { return payload; }
            string rewritten = AccessSql.Rewrite(sql, Columns);
            if (rewritten == sql) return payload;
            if (verbose) Console.WriteLine(sql + Environment.NewLine + "  => " + rewritten);
            byte[] text = utf8.GetBytes(rewritten);
            if (text.Length + 1 >= MaxPayload) return payload;
            var result = new byte[text.Length + 1];
            result[0] = payload[0];
            Buffer.BlockCopy(text, 0, result, 1, text.Length);
            return result;
        }

        // Column names of a table in their defined order, read once from the catalog.
        static List<string> Columns(string table)
        {
            lock (columnCache)
            {
                if (columnCache.TryGetValue(table, out List<string> cols)) return cols;
                cols = new List<string>();
                using (var con = new OdbcConnection(catalogConnection))
                using (var cmd = new OdbcCommand("SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = ? ORDER BY ORDINAL_POSITION", con))
                {
                    cmd.Parameters.AddWithValue("@t", table.ToLowerInvariant());
                    con.Open();
                    using (OdbcDataReader r = cmd.ExecuteReader())
                        while (r.Read()) cols.Add(r.GetString(0));
                }
                if (cols.Count > 0) columnCache[table] = cols;
                return cols;
            }
        }
    }
}
