using System;
using System.Linq;
using System.Threading;
using Xunit;

namespace OpcUaSimApi.Adapter.Tests
{
    /// <summary>
    /// The jobs as the host calls them: through OpcUaSimApi.SimApi, the caller that Connection admits, with a
    /// settings file that points at the test server.
    /// </summary>
    public class SimApiTests : IClassFixture<TestServer>
    {
        private const string Name = "SimApiTests";

        public SimApiTests(TestServer server)
        {
            // one value per history read, so longer histories come in pages with continuation points.
            var configuration = new Configuration(Name) { ServerAddress = server.Url, NumValuesPerRead = 1 };
            configuration.TopLevelNodeIds.Add("ns=2;s=Reactor");
            configuration.Save();
        }

        [Fact]
        public void OpensTreeAndReadsCurrentValue()
        {
            using (var connection = SimApi.Open(Name))
            {
                var reactor = Assert.Single(connection.Nodes);
                Assert.Equal("Reactor", reactor.Name);
                var data = new object[1];

                connection.ReadCurrentData(new[] { reactor.Tags.Single(tag => tag.Name == "Temperature") }, data);

                Assert.Equal(21.5f, data[0]);
            }
        }

        [Fact]
        public void HistoryReturnsWrittenValuesInTimeOrder()
        {
            using (var connection = SimApi.Open(Name))
            {
                // Setpoint's AccessLevel lets its history be read, so the server keeps it.
                var setpoint = new[] { connection.Nodes[0].Tags.Single(tag => tag.Name == "Setpoint") };
                connection.WriteHistoricalData(setpoint, new[] { new object[] { 1f } }, connection.CurrentTime, TimeSpan.FromSeconds(1));
                Thread.Sleep(20);
                var between = connection.CurrentTime;
                Thread.Sleep(20);
                connection.WriteHistoricalData(setpoint, new[] { new object[] { 2f } }, connection.CurrentTime, TimeSpan.FromSeconds(1));
                var after = connection.CurrentTime;

                var current = new object[1];
                connection.ReadCurrentData(setpoint, current);
                Assert.Equal(2f, current[0]);

                // rows at the times between and after the writes.
                var data = new[] { new object[1], new object[1] };
                connection.ReadHistoricalData(setpoint, data, between, after - between);
                Assert.Equal(new object[] { 1f, 2f }, data.Select(row => row[0]));
            }
        }
    }
}
