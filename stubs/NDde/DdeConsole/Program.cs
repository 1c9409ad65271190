// A DDE client program on the NDde stand-in (see ../DdeClient.cs), the part a spreadsheet plays with a DDE link:
// it reads one command a line from the console and prints what the server answers.
using System;
using System.Globalization;
using System.IO;
using System.Text;
using NDde.Client;

namespace DdeConsole
{
    static class Program
    {
        private const int CF_TEXT = 1;

        private const string Usage =
            "Commands: connect <service> <topic> | request <item> | poke <item> <text> | pokeblock <item> <value>... " +
            "(numbers, 'text) | execute <command> | advise <item> (Enter stops) | disconnect | quit";

        static void Main()
        {
            Console.WriteLine(Usage);
            DdeClient client = null;
            string line;

            while ((line = Console.ReadLine()) != null)
            {
                string[] words = line.Trim().Split(new[] { ' ' }, 2, StringSplitOptions.RemoveEmptyEntries);
                if (words.Length == 0) continue;
                string command = words[0].ToLowerInvariant();
                string rest = words.Length > 1 ? words[1].Trim() : "";
                string[] parts = rest.Split(new[] { ' ' }, 2, StringSplitOptions.RemoveEmptyEntries);
                string item = parts.Length > 0 ? parts[0] : "";
                string text = parts.Length > 1 ? parts[1].Trim() : "";

                if (command == "quit" || command == "exit") break;

                try
                {
                    switch (command)
                    {
                        case "connect":
                            if (client != null) client.Dispose();
                            client = null;
                            DdeClient connecting = new DdeClient(item, text);
                            connecting.Advise += (sender, e) => Console.WriteLine(e.Item + ": " + Encoding.ASCII.GetString(e.Data));
                            connecting.Connect();
                            client = connecting;
                            Console.WriteLine("connected to " + item + "|" + text);
                            break;
                        case "request":
                            Console.WriteLine(Encoding.ASCII.GetString(Connected(client).Request(item, CF_TEXT)));
                            break;
                        case "poke":
                            Connected(client).Poke(item, Encoding.ASCII.GetBytes(text), CF_TEXT);
                            Console.WriteLine("poked");
                            break;
                        case "pokeblock":
                            Connected(client).Poke(item, Block(text.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries)), CF_TEXT);
                            Console.WriteLine("poked");
                            break;
                        case "execute":
                            Connected(client).Execute(rest);
                            Console.WriteLine("executed");
                            break;
                        case "advise":
                            Connected(client).StartAdvise(item, CF_TEXT);
                            Console.WriteLine("advising " + item + " (Enter stops)");
                            Console.ReadLine();
                            client.StopAdvise(item);
                            Console.WriteLine("stopped");
                            break;
                        case "disconnect":
                            if (client != null) client.Dispose();
                            client = null;
                            Console.WriteLine("disconnected");
                            break;
                        default:
                            Console.WriteLine(Usage);
                            break;
                    }
                }
                catch (InvalidOperationException exception)
                {
                    Console.WriteLine("error: " + exception.Message);
                }
            }

            if (client != null) client.Dispose();
        }

        private static DdeClient Connected(DdeClient client)
        {
            if (client == null) throw new InvalidOperationException("not connected");
            return client;
        }

        /// <summary>
        /// The poke block that galteTo's DDE server decodes: an 8-byte header whose third word counts the values, then
        /// per value a record of format (1 number, 2 text), byte count and data: an 8-byte double, or a length byte and
        /// the ASCII text. A value written 'like this is a text even where it reads as a number.
        /// </summary>
        private static byte[] Block(string[] values)
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter writer = new BinaryWriter(stream);
            writer.Write((ushort)0);
            writer.Write((ushort)0);
            writer.Write((ushort)values.Length);
            writer.Write((ushort)0);

            foreach (string value in values)
            {
                double number;
                if (!value.StartsWith("'") && Double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out number))
                {
                    writer.Write((ushort)1);
                    writer.Write((ushort)8);
                    writer.Write(number);
                }
                else
                {
                    byte[] ascii = Encoding.ASCII.GetBytes(value.TrimStart('\''));
                    writer.Write((ushort)2);
                    writer.Write((ushort)(1 + ascii.Length));
                    writer.Write((byte)ascii.Length);
                    writer.Write(ascii);
                }
            }

            writer.Flush();
            return stream.ToArray();
        }
    }
}
