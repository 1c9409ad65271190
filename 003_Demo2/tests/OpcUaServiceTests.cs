/*
 * Runs OpcUaService, a process-wide singleton, against a reader server that ReaderServerFixture
 * starts once for the test class on a loopback port found free just before. Each test instance
 * connects in its constructor and subscribes to DataChange, then unsubscribes and disconnects in
 * Dispose, so the tests share one service but each begins with its own connection. DeviceStatus
 * changes arrive on the service's callback and are queued, so that a test can block until a given
 * state shows up or the timeout runs out. Tests that add monitored items clear the subscriptions
 * again, so that items left behind do not feed later tests.
 */
using System;
using System.Collections.Concurrent;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using AutoIdReader;
using DemoLib.Model;
using DemoLib.Service;
using NormeTra.UaBase;
using Xunit;

namespace DemoLib.Tests
{
    /// <summary>
    /// The AutoId reader stand-in on a free loopback port, one for all tests.
    /// </summary>
    public sealed class ReaderServerFixture : IDisposable
    {
        /// <summary>
        /// The server handle, stopped in Dispose after the service disconnects.
        /// </summary>
        private readonly AutoIdReaderServer m_server;
        /// <summary>
        /// A GUID makes the folder unique per fixture, so separate runs do not share its contents;
        /// it is deleted in Dispose.
        /// </summary>
        private readonly string m_folder = Path.Combine(Path.GetTempPath(), "demolib-" + Guid.NewGuid().ToString("N"));

        public ReaderServerFixture()
        {
            // Port 0 makes the system pick a free port; the listener is stopped after the port is
            // read so that the server can bind it.
            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            m_server = Program.Start(Port, Path.Combine(m_folder, "pki"));
        }

        public int Port { get; private set; }

        public void Dispose()
        {
            // The shared service is disconnected first, so it holds no session while the server
            // goes down.
            OpcUaService.Instance.Disconnect();
            m_server.Stop();
            // An IOException is swallowed, so a file still in use only leaves the folder behind
            // instead of failing teardown.
            try { Directory.Delete(m_folder, true); } catch (IOException) { }
        }
    }

    /// <summary>
    /// The jobs of Demo1 and Demo2 through OpcUaService, as their view models call it.
    /// </summary>
    public class OpcUaServiceTests : IClassFixture<ReaderServerFixture>, IDisposable
    {
        /// <summary>
        /// The timeout for each single take from a blocking queue.
        /// </summary>
        private static readonly TimeSpan Wait = TimeSpan.FromSeconds(10);
        /// <summary>
        /// The same instance the fixture disconnects and every test uses.
        /// </summary>
        private readonly OpcUaService m_service = OpcUaService.Instance;
        /// <summary>
        /// Filled on the service's callback thread and drained by WaitForStatus on the test thread.
        /// </summary>
        private readonly BlockingCollection<string> m_statusChanges = new BlockingCollection<string>();

        public OpcUaServiceTests(ReaderServerFixture fixture)
        {
            // The constructor cannot await, so it blocks on Result; if the connect fails, every
            // test in the class fails here.
            Assert.True(m_service.ConnectAsync("localhost", fixture.Port).Result);
            // The handler is attached after connecting and detached in Dispose.
            m_service.DataChange += OnDataChange;
        }

        public void Dispose()
        {
            // The service outlives this test instance, so the handler is removed first; otherwise
            // later tests would keep filling this instance's queue.
            m_service.DataChange -= OnDataChange;
            m_service.Disconnect();
        }

        /// <summary>
        /// Only DeviceStatus changes are queued, as their enum name; other data names are dropped.
        /// </summary>
        private void OnDataChange(string dataName, DataValue value)
        {
            // as Demo2 does: the value unboxes to DeviceStatus.
            if (dataName == "DeviceStatus") m_statusChanges.Add(((DeviceStatus)value.Value).ToString());
        }

        /// <summary>
        /// Takes changes in arrival order and discards any that do not match. Example: with Idle
        /// then Scanning queued, waiting for Scanning drops Idle and returns. Each take waits up to
        /// Wait, so unrelated changes that keep coming can stretch the total wait.
        /// </summary>
        private void WaitForStatus(DeviceStatus status)
        {
            string change;
            while (m_statusChanges.TryTake(out change, Wait))
            {
                if (change == status.ToString()) return;
            }

            // Reached when no change arrives within Wait.
            Assert.Fail("DeviceStatus did not become " + status);
        }

        private Reader GetReader(string browseName)
        {
            // The list is fetched again on each call, so values changed on the server show up;
            // Single throws if the browse name is missing or occurs twice.
            return m_service.GetAllReader().Single(r => r.BrowseName == browseName);
        }

        [Fact]
        public void ConnectListsTheReadersWithTheirProperties()
        {
            var readers = m_service.GetAllReader();

            // Sorting the names makes the check independent of the order the service lists the
            // readers in.
            Assert.Equal(new[] { "RfidReader1", "RfidReader2" }, readers.Select(r => r.BrowseName).OrderBy(n => n));
            // readers[0] is whichever reader the service lists first.
            Assert.Contains(readers[0].Info, p => p.Key == "Manufacturer" && p.Value == "AutoIdReader stand-in");
            Assert.Equal(1, readers[0].Antenna);
        }

        [Fact]
        public async Task ConnectToAPortWithoutServerFails()
        {
            // The same free-port step as the fixture, which leaves a port with no listener.
            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();

            // A failed connect returns false rather than throwing, and GetAllReader then throws;
            // the next test's constructor connects again.
            Assert.False(await m_service.ConnectAsync("localhost", port));
            Assert.Throws<OpcUaServiceException>(() => m_service.GetAllReader());
        }

        [Fact]
        public async Task ScanReturnsTheTagsInTheField()
        {
            Reader reader = GetReader("RfidReader1");

            // Item1 holds the tags and reader status, Item2 the status code of the call.
            var single = await m_service.ScanAsync(reader, true);
            Assert.True(single.Item2.IsGood);
            Assert.Equal(3, single.Item1.Tags.Count);
            // 24 uppercase hex digits, that is 12 identifier bytes.
            Assert.All(single.Item1.Tags, t => Assert.Matches("^[0-9A-F]{24}$", t.IdentiferString));
            // An empty Status string marks success.
            Assert.Equal(String.Empty, single.Item1.Status);

            // The second form must report the same identifiers in the same order, with at least
            // one sighting on antenna 2.
            var timed = await m_service.ScanAsync(reader, 300, 2);
            Assert.Equal(single.Item1.Tags.Select(t => t.IdentiferString), timed.Item1.Tags.Select(t => t.IdentiferString));
            Assert.Contains(timed.Item1.Tags, t => t.Sighting.Antenna == 2);
        }

        [Fact]
        public async Task ScanStartStopReportsStatusLastTagAndScanEvents()
        {
            Reader reader = GetReader("RfidReader1");
            BlockingCollection<RfidTag> events = new BlockingCollection<RfidTag>();
            // Keeps only events for this Reader object whose source is its Name, so events from
            // the other reader are ignored.
            NewEventEventHandler handler = (r, info, tag) => { if (r == reader && info.Source == reader.Name) events.Add(tag); };
            m_service.NewEvent += handler;

            try
            {
                // DeviceStatus has to be monitored before WaitForStatus can see anything; waiting
                // for Idle first makes sure changes are arriving before the scan starts.
                m_service.AddMonitoredItem(reader, "DeviceStatus");
                WaitForStatus(DeviceStatus.Idle);

                // Code 0 is success.
                Assert.Equal(0u, m_service.ScanStart(reader).Code);
                // Scan events are not monitored until AddMonitoredAutoIdScanEvent is called.
                Assert.False(m_service.HasMonitoredAutoIdScanEvent(reader));
                m_service.AddMonitoredAutoIdScanEvent(reader);
                Assert.True(m_service.HasMonitoredAutoIdScanEvent(reader));
                // no reader selected (Demo1 after a refresh) is refused like other bad input.
                Assert.Throws<OpcUaServiceException>(() => m_service.HasMonitoredAutoIdScanEvent(null));
                // The reader reports Scanning once the start has taken effect.
                WaitForStatus(DeviceStatus.Scanning);

                // a second start while scanning is refused by the reader, and so is a single scan.
                OpcUaStatusCode again = m_service.ScanStart(reader);
                Assert.False(again.IsGood);
                Assert.Equal("DEVICE_NOT_READY", again.Name);
                Assert.Equal("DEVICE_NOT_READY", (await m_service.ScanAsync(reader, true)).Item1.Status);

                RfidTag first, second;
                // Two events must arrive, each within Wait, and carry different identifiers.
                Assert.True(events.TryTake(out first, Wait));
                Assert.True(events.TryTake(out second, Wait));
                Assert.NotEqual(first.IdentiferString, second.IdentiferString);

                // Event monitoring is removed only after the stop succeeds; then the test waits
                // for the reader to report Idle.
                Assert.True(m_service.ScanStop(reader).IsGood);
                m_service.RemoveAutoIdScanEvent(reader);
                WaitForStatus(DeviceStatus.Idle);

                // After the scan the reader keeps its last tag, an antenna of 1 or 2, and an RSSI
                // between -70 and -40.
                RfidTag last = m_service.GetLastScanResult(reader);
                Assert.NotNull(last);
                Assert.Contains(m_service.GetLastScanAntenna(reader), new[] { 1, 2 });
                Assert.InRange(m_service.GetLastScanRssi(reader), -70, -40);
            }
            finally
            {
                // Runs even when an assertion fails, so no handler or subscription from this test
                // reaches the others.
                m_service.NewEvent -= handler;
                m_service.DeleteSubscriptions();
            }
        }

        [Fact]
        public void ScanStartUntilDataAvailableEndsByItself()
        {
            // RfidReader2 is used here, apart from RfidReader1, which the start/stop test uses.
            Reader reader = GetReader("RfidReader2");
            // Subscriptions are cleared before this test adds its own monitored item.
            m_service.DeleteSubscriptions();
            m_service.AddMonitoredItem(reader, "DeviceStatus");

            // With true the scan ends by itself: Scanning and then Idle must follow without a
            // ScanStop.
            Assert.True(m_service.ScanStart(reader, true).IsGood);
            WaitForStatus(DeviceStatus.Scanning);
            WaitForStatus(DeviceStatus.Idle);
            Assert.NotNull(m_service.GetLastScanResult(reader));
        }

        [Fact]
        public async Task WrittenTagDataReadsBack()
        {
            Reader reader = GetReader("RfidReader2");
            // Any scanned tag will do; the last one is taken.
            RfidTag tag = (await m_service.ScanAsync(reader, true)).Item1.Tags.Last();
            byte[] data = { 0x0A, 0x1F, 0x38, 0x05 };

            // Four bytes are written at 8 and read back from the same place with the same length.
            await m_service.WriteTagAsync(reader, tag, 8, data);

            var read = await m_service.ReadTagAsync(reader, tag, 8, 4);
            Assert.Equal(data, read.Item1);
            Assert.Equal("SUCCESS", read.Item2.Name);
            // A null tag still returns the requested 6 bytes.
            Assert.Equal(6, (await m_service.ReadTagAsync(reader, null, 6, 6)).Item1.Length);

            // as Demo1 does: the failure comes as OpcUaServiceException from the awaited task.
            var error = await Assert.ThrowsAsync<OpcUaServiceException>(() => m_service.ReadTagAsync(reader, tag, 60, 8));
            Assert.Equal("OUT_OF_RANGE_ERROR", error.Message);
            // A tag built here rather than taken from a scan is refused with NO_IDENTIFIER.
            error = await Assert.ThrowsAsync<OpcUaServiceException>(() => m_service.WriteTagAsync(reader, new RfidTag(new byte[12], null), 0, data));
            Assert.Equal("NO_IDENTIFIER", error.Message);
        }

        [Fact]
        public void RenameAndBusModeAntennaChangeTheReader()
        {
            Reader reader = GetReader("RfidReader2");

            // The browse name stays as it is after a rename, so GetReader still finds the reader
            // and shows the new Name.
            Assert.True(m_service.SetReaderName(reader, "Gate 2"));
            Assert.Equal("Gate 2", GetReader("RfidReader2").Name);

            // Only RfidReader1 is in bus mode; passing a null configuration gives false instead of
            // an exception.
            NodeId busConfiguration = m_service.GetReaderBusConfiguration();
            Assert.NotNull(busConfiguration);
            Assert.True(m_service.IsBusModeActive(GetReader("RfidReader1"), busConfiguration));
            Assert.False(m_service.IsBusModeActive(reader, busConfiguration));
            Assert.False(m_service.IsBusModeActive(reader, null));

            // Antenna 3 is accepted and listed afterwards; 9 is refused with false rather than an
            // exception.
            Assert.True(m_service.SetAntenna(reader, 3));
            Assert.Equal(3, GetReader("RfidReader2").Antenna);
            Assert.False(m_service.SetAntenna(reader, 9));
        }
    }
}
