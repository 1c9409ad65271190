/*
 * Runs the adapter against a test server shared by the class. Settings point at the server's URL
 * with Reactor as the top-level node and are opened through WiredAdapter over a real
 * OpcUaConnection. The tests cover refusing an unknown caller and the node tree with and without
 * top-level nodes. They also cover converting current values, writing a block's last row, and
 * reading history where the server has none.
 */
using System;
using System.Linq;
using NormeTra.UaBase;
using OpcUaSimApi.Base;
using OpcUaSimApi.OpcUa;
using OpcUaSimApi.OpcUaContract;
using Xunit;

namespace OpcUaSimApi.Adapter.Tests
{
    /// <summary>
    /// The adapter against the test server, wired behind Connection's caller check.
    /// </summary>
    public class ConnectionTests : IClassFixture<TestServer>
    {
        /// <summary>
        /// Only RefusesUnknownCaller saves settings under this name; the other tests hand the
        /// settings object to WiredAdapter directly.
        /// </summary>
        private const string Name = "AdapterTests";
        private readonly TestServer server;

        public ConnectionTests(TestServer server)
        {
            this.server = server;
        }

        private Configuration Settings()
        {
            // With CreateArrayTags set, the tests below expect array variables as nodes with one
            // tag per element, as Levels shows.
            var configuration = new Configuration(Name) { ServerAddress = server.Url, CreateArrayTags = true, LogLevel = LogLevel.Debug };
            configuration.TopLevelNodeIds.Add("ns=2;s=Reactor");
            return configuration;
        }

        /// <summary>
        /// Each call opens a new session, which the tests close with using.
        /// </summary>
        private WiredAdapter Open() => new WiredAdapter(new OpcUaConnection(), Settings());

        /// <summary>
        /// Single throws when the name is missing or repeated, so a wrong tree fails the test at
        /// this point.
        /// </summary>
        private static ITag Tag(INode node, string name) => node.Tags.Single(tag => tag.Name == name);

        [Fact]
        public void RefusesUnknownCaller()
        {
            // Saving is needed because Connection loads its settings by name.
            Settings().Save();

            // The constructor is called from this test assembly, not from SimApi.Open, so
            // Connection refuses the caller; Dispose would run only if construction succeeded.
            Assert.Throws<LicenseException>(() => new Connection(Name).Dispose());
        }

        [Fact]
        public void OpensWithoutLicenceAndBuildsNodeTree()
        {
            using (var adapter = Open())
            {
                // no NormeTra licence: the session opens in the SDK's demo mode.
                Assert.Equal(OpenConnectionResult.EvaluationMode, adapter.OpenResult);
                var reactor = Assert.Single(adapter.Nodes);
                Assert.Equal("Reactor", reactor.Name);
                // the property Unit of Temperature and the empty folder are left out; the array gets a node of its own.
                Assert.Equal(new[] { "Temperature", "Name", "Running", "Started", "Setpoint", "Note" }, reactor.Tags.Select(tag => tag.Name));
                // Levels is Reactor's only child node, and its elements are tags named by their
                // index.
                var levels = Assert.Single(reactor.Nodes);
                Assert.Equal("Levels", levels.Name);
                Assert.Equal(new[] { "[0]", "[1]", "[2]" }, levels.Tags.Select(tag => tag.Name));
            }
        }

        [Fact]
        public void BuildsNodeTreeFromObjectsWithoutTopLevelNodes()
        {
            var configuration = Settings();
            configuration.TopLevelNodeIds.Clear();

            using (var adapter = new WiredAdapter(new OpcUaConnection(), configuration))
            {
                // the children of Objects are the top-level nodes: the array right under Objects gets a node of its own,
                // the scalar beside it has no node to hold its tag.
                Assert.Contains(adapter.Nodes, node => node.Name == "Reactor");
                var feeds = Assert.Single(adapter.Nodes, node => node.Name == "Feeds");
                Assert.Equal(new[] { "[0]", "[1]" }, feeds.Tags.Select(tag => tag.Name));
                Assert.DoesNotContain(adapter.Nodes, node => node.Name == "Ambient");
            }
        }

        [Fact]
        public void ReadCurrentDataConvertsValues()
        {
            using (var adapter = Open())
            {
                var reactor = adapter.Nodes[0];
                var tags = new[] { "Temperature", "Name", "Running", "Started" }.Select(name => Tag(reactor, name)).ToList();
                // Element [1] of Levels, which is expected to read as 2.5.
                tags.Add(reactor.Nodes[0].Tags[1]);
                // A node id the server lacks: its column comes back null while the other columns
                // are still filled.
                tags.Add(new Tag("Missing", adapter.TagIO, new NodeId("Missing", 2)));
                var data = new object[tags.Count];

                adapter.TagIO.ReadCurrentData(WiredAdapter.Columns(tags), data);

                // Numbers arrive as float, Running as 1f, and the Started time as a round-trip UTC
                // string.
                Assert.Equal(new object[] { 21.5f, "B-17", 1f, "2026-01-02T03:04:05.0000000Z", 2.5f, null }, data);
            }
        }

        [Fact]
        public void WriteHistoricalDataWritesLastRow()
        {
            using (var adapter = Open())
            {
                var reactor = adapter.Nodes[0];
                var tags = WiredAdapter.Columns(new[] { Tag(reactor, "Setpoint"), Tag(reactor, "Note") });
                // Starting one second back puts the second row of the one-second block at about
                // now.
                var begin = DateTime.UtcNow.AddSeconds(-1);

                // Two rows; the read below expects the second one, so Setpoint reads 42.25 and
                // Note reads null rather than "first".
                adapter.TagIO.WriteHistoricalData(tags, new[] { new object[] { 1f, "first" }, new object[] { 42.25f, null } }, begin, TimeSpan.FromSeconds(1));

                var data = new object[2];
                adapter.TagIO.ReadCurrentData(tags, data);
                Assert.Equal(new object[] { 42.25f, null }, data);

                // a variable the server does not let write.
                Assert.Throws<StatusException>(() => adapter.TagIO.WriteHistoricalData(WiredAdapter.Columns(new[] { Tag(reactor, "Running") }), new[] { new object[] { 0f } }, begin, TimeSpan.FromSeconds(1)));
            }
        }

        [Fact]
        public void ReadHistoricalDataLeavesNoValueWhereServerHasNoHistory()
        {
            using (var adapter = Open())
            {
                // Rows are prefilled with "old" to show that rows without history are overwritten
                // with null, not left as they were.
                var data = new[] { new object[] { "old" }, new object[] { "old" } };

                // Two rows 30 s apart, starting one minute ago.
                adapter.TagIO.ReadHistoricalData(WiredAdapter.Columns(new[] { Tag(adapter.Nodes[0], "Temperature") }), data, DateTime.UtcNow.AddMinutes(-1), TimeSpan.FromSeconds(30));

                Assert.All(data, row => Assert.Null(row[0]));
            }
        }
    }
}
