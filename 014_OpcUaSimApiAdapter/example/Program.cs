/*
 * Acts as the analysis host. It saves settings for the "Example" instance and opens that instance
 * through SimApi.Open. It walks the node tree to collect every tag under a slash path, reads all
 * current values, and writes one value to a chosen tag. It then reads two minutes of history at
 * one-second rows and prints each tag's value only where it changes. The tag list that AddNode
 * builds fixes the column order used by every read and every printout.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using OpcUaSimApi.Adapter;
using OpcUaSimApi.Base;

namespace OpcUaSimApi.Example
{
    /// <summary>
    /// Plays the analysis host that loads OpcUaSimApi.SimApi: writes the settings of the SimApi instance "Example",
    /// opens it and prints the node and tag tree, the current values, the result of a write and the history of the
    /// last two minutes.
    /// </summary>
    internal static class Program
    {
        /// <summary>
        /// One name serves both the settings that are saved and the instance that Open loads, so
        /// the two stay matched.
        /// </summary>
        private const string Name = "Example";

        /// <summary>
        /// Arguments: server address, tag to write (node/tag) and value; by default 017's GettingStarted at
        /// opc.tcp://localhost:4840, its TestDevice/Value and 42.
        /// </summary>
        private static void Main(string[] args)
        {
            // Settings are saved before opening because Open looks them up by name; only
            // ServerAddress is set, and the other settings keep Configuration's defaults.
            new Configuration(Name) { ServerAddress = args.Length > 0 ? args[0] : "opc.tcp://localhost:4840" }.Save();
            Console.WriteLine($"Settings {Name} saved; log: {Configuration.GetLogFilePath(Name)}");

            using (var connection = SimApi.Open(Name))
            {
                // Each entry pairs a printed path with its tag, and the list's order is the column
                // order of every read below.
                var tags = new List<(string Path, ITag Tag)>();
                Console.WriteLine("Tree:");
                foreach (var node in connection.Nodes) AddNode(node, "", tags);
                var allTags = tags.Select(tag => tag.Tag).ToList();

                // One slot per tag: ReadCurrentData fills slot i for allTags[i].
                var current = new object[tags.Count];
                connection.ReadCurrentData(allTags, current);
                Console.WriteLine("Current values:");
                for (var column = 0; column < tags.Count; column++) Console.WriteLine($"  {tags[column].Path} = {Format(current[column])}");

                var path = args.Length > 1 ? args[1] : "TestDevice/Value";
                var text = args.Length > 2 ? args[2] : "42";
                // FirstOrDefault on a value tuple yields (null, null) when no path matches, so
                // target is null instead of an exception and is reported as refused below.
                var target = tags.FirstOrDefault(tag => tag.Path == path).Tag;
                Console.Write($"Write {path} = {text}: ");
                try
                {
                    if (target == null) throw new ArgumentException("no such tag");
                    // The invariant culture makes "42.5" parse the same on any locale; a number is
                    // sent as a float, and any other text is sent as the string itself.
                    var value = float.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out var number) ? number : (object)text;
                    // A one-row block starting at the connection's current time; as
                    // ConnectionTests show, the last row of a block becomes the tag's current
                    // value.
                    connection.WriteHistoricalData(new[] { target }, new[] { new[] { value } }, connection.CurrentTime, TimeSpan.FromSeconds(1));
                    Console.WriteLine("Good");
                }
                catch (Exception e)
                {
                    Console.WriteLine($"refused: {e.GetType().Name}: {e.Message}");
                }

                // one row a second; each tag's value printed where it changes.
                var begin = connection.CurrentTime.AddMinutes(-2);
                // 121 rows one second apart cover begin through begin + 120 s, so both ends of the
                // two minutes are included.
                var rows = Enumerable.Range(0, 121).Select(row => new object[tags.Count]).ToArray();
                connection.ReadHistoricalData(allTags, rows, begin, TimeSpan.FromSeconds(1));
                Console.WriteLine($"History from {begin:HH:mm:ss} UTC, one row a second, where a value changes:");
                for (var column = 0; column < tags.Count; column++)
                {
                    // A row counts as a change when its value differs from the row before; row 0
                    // is compared with null, so it appears only if it holds a value. For example,
                    // null, null, 5, 5, 7 gives rows 2 and 4.
                    var changes = Enumerable.Range(0, rows.Length).Where(row => !Equals(rows[row][column], row == 0 ? null : rows[row - 1][column])).ToList();
                    Console.WriteLine($"  {tags[column].Path}:{(changes.Count == 0 ? " no values" : "")}");
                    foreach (var row in changes) Console.WriteLine($"    {begin.AddSeconds(row):HH:mm:ss}  {Format(rows[row][column])}");
                }
            }
        }

        /// <summary>
        /// Depth first: a node's own tags are listed before its children's, and each child gets the
        /// parent path plus "/" as its prefix, so element [0] of Levels under Reactor becomes
        /// "Reactor/Levels/[0]".
        /// </summary>
        private static void AddNode(INode node, string parent, List<(string Path, ITag Tag)> tags)
        {
            var path = parent + node.Name;
            Console.WriteLine($"  {path}/");
            foreach (var tag in node.Tags)
            {
                tags.Add((path + "/" + tag.Name, tag));
                Console.WriteLine($"  {path}/{tag.Name}");
            }

            foreach (var child in node.Nodes) AddNode(child, path + "/", tags);
        }

        private static string Format(object value)
        {
            // Arrays are formatted element by element through this same method, null prints as
            // "(none)", and other values use the invariant culture so 21.5 keeps its dot.
            return value is Array array ? "[" + string.Join(", ", array.Cast<object>().Select(Format)) + "]"
                : value == null ? "(none)" : Convert.ToString(value, CultureInfo.InvariantCulture);
        }
    }
}
