using System;
using System.IO;
using System.Linq;
using System.Reflection;
using NormeTra.UaBase;
using OpcUaSimApi.Adapter;
using OpcUaSimApi.Base;
using Xunit;

namespace OpcUaSimApi.AdapterIntegrationTest
{
    /// <summary>
    /// The SimApi as the host uses it: a Connection by configuration name against the test server.
    /// </summary>
    public class ConnectionTests : IClassFixture<TestServer>
    {
        private const string Name = "AdapterIntegrationTest";
        private readonly TestServer server;

        public ConnectionTests(TestServer server)
        {
            this.server = server;
        }

        private Connection Open()
        {
            var configuration = new Configuration(Name) { ServerAddress = server.Url, CreateArrayTags = true, LogLevel = LogLevel.Debug };
            configuration.TopLevelNodeIds.Add("ns=2;s=Reactor");
            configuration.Save();
            return new Connection(Name);
        }

        private static ITag Tag(INode node, string name) => node.Tags.Single(tag => tag.Name == name);

        [Fact]
        public void OpensWithoutLicenceAndBuildsNodeTree()
        {
            File.Delete(Misc.GetLogFilePath(Name));

            using (var connection = Open())
            {
                var reactor = Assert.Single(connection.Nodes);
                Assert.Equal("Reactor", reactor.Name);
                // the property Unit of Temperature and the empty folder are left out; the array gets a node of its own.
                Assert.Equal(new[] { "Temperature", "Name", "Running", "Started", "Setpoint", "Note" }, reactor.Tags.Select(tag => tag.Name));
                var levels = Assert.Single(reactor.Nodes);
                Assert.Equal("Levels", levels.Name);
                Assert.Equal(new[] { "[0]", "[1]", "[2]" }, levels.Tags.Select(tag => tag.Name));
            }

            Assert.Contains("No license for NormeTra was found", File.ReadAllText(Misc.GetLogFilePath(Name)));
        }

        [Fact]
        public void RefusesUnknownCaller()
        {
            // called through reflection, the caller is the runtime's own library.
            var e = Assert.Throws<TargetInvocationException>(() => ((IDisposable)Activator.CreateInstance(typeof(Connection), Name)).Dispose());
            Assert.IsType<LicenseException>(e.InnerException);
        }

        [Fact]
        public void ReadCurrentDataConvertsValues()
        {
            using (var connection = Open())
            {
                var reactor = connection.Nodes[0];
                var tags = new[] { "Temperature", "Name", "Running", "Started" }.Select(name => Tag(reactor, name)).ToList();
                tags.Add(reactor.Nodes[0].Tags[1]);
                tags.Add(new Tag("Missing", tags[0].TagIO, new NodeId("Missing", 2)));
                var data = new object[tags.Count];

                connection.ReadCurrentData(tags, data);

                Assert.Equal(new object[] { 21.5f, "B-17", 1f, "2026-01-02T03:04:05.0000000Z", 2.5f, null }, data);
            }
        }

        [Fact]
        public void WriteHistoricalDataWritesLastRow()
        {
            using (var connection = Open())
            {
                var reactor = connection.Nodes[0];
                var tags = new[] { Tag(reactor, "Setpoint"), Tag(reactor, "Note") };
                var begin = DateTime.UtcNow.AddSeconds(-1);

                connection.WriteHistoricalData(tags, new[] { new object[] { 1f, "first" }, new object[] { 42.25f, null } }, begin, TimeSpan.FromSeconds(1));

                var data = new object[2];
                connection.ReadCurrentData(tags, data);
                Assert.Equal(new object[] { 42.25f, null }, data);

                // a variable the server does not let write.
                Assert.Throws<StatusException>(() => connection.WriteHistoricalData(new[] { Tag(reactor, "Running") }, new[] { new object[] { 0f } }, begin, TimeSpan.FromSeconds(1)));
            }
        }

        [Fact]
        public void ReadHistoricalDataLeavesNoValueWhereServerHasNoHistory()
        {
            using (var connection = Open())
            {
                var data = new[] { new object[] { "old" }, new object[] { "old" } };

                connection.ReadHistoricalData(new[] { Tag(connection.Nodes[0], "Temperature") }, data, DateTime.UtcNow.AddMinutes(-1), TimeSpan.FromSeconds(30));

                Assert.All(data, row => Assert.Null(row[0]));
            }
        }
    }
}
