/*
 * Integration tests that run each server program through ServerProcess and connect a client
 * Session without security. The tests check browsing, reading, writing and subscribing to one
 * variable, plus the server's console log. Both tests follow the same order: start, connect,
 * browse Objects, read, write, subscribe, then stop. The nested using blocks dispose the session
 * before the server process.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using NormeTra.UaBase;
using NormeTra.UaClient;
using Xunit;

namespace YourCompany.Tests
{
    /// <summary>
    /// Each server program runs under Mono; a Session connects over the loopback transport, browses,
    /// reads, writes and subscribes to the DI_test variable ns=2;i=6010.
    /// </summary>
    public class ServerTests
    {
        /// <summary>
        /// Numeric identifier 6010 in namespace index 2.
        /// </summary>
        private static readonly NodeId DiTestValue = new NodeId(6010, 2);

        [Fact]
        public void GettingStartedServesValueAndWritesThroughUnderlyingSystem()
        {
            using (ServerProcess server = new ServerProcess("YourCompany.GettingStarted.exe", 0))
            using (Session session = Connect(server))
            {
                // Connect has already succeeded at this point, so the startup lines are in the
                // captured output.
                Assert.Contains("opc.tcp://", server.Output);
                Assert.Contains("Status=Good", server.Output);
                Assert.Contains("demo mode", server.Output);
                Assert.Contains("TestDevice", BrowseObjects(session));

                DataValue value = session.Read(new List<ReadValueId> { new ReadValueId { NodeId = DiTestValue } })[0];
                // The tests expect this initial value both from the read and from the first
                // subscription notification.
                Assert.Equal(1234.56, value.Value);

                // the UnderlyingSystem accepts a value in its range; an index range, a value outside the range or one
                // that is no number are refused.
                List<StatusCode> results = session.Write(new List<WriteValue>
                {
                    NewWrite(42.5, null),
                    NewWrite(42.5, "0"),
                    NewWrite(-1.0, null),
                    NewWrite("high", null)
                });

                // Status codes come back in the order of the write list: in range, with an index
                // range, below the range's low end of zero, and a string.
                Assert.Equal(
                    new[] { StatusCodes.Good, StatusCodes.BadIndexRangeInvalid, StatusCodes.BadUserAccessDenied, StatusCodes.BadUserAccessDenied },
                    results.Select(r => r.Code).ToArray());

                // The first notification is expected to carry 1234.56 even after the accepted
                // write of 42.5.
                Assert.Equal(1234.56, ReceiveDataChange(session).Value);
                // The session is closed before Stop. Once the process has exited, its output must
                // contain the node manager's stopping message.
                session.Disconnect();
                Assert.True(server.Stop());
                Assert.Contains("Stopping Lesson3aNodeManager.", server.Output);
            }
        }

        [Fact]
        public void ValberelLogsReadsAndWrites()
        {
            // Depth 2 places the program two folders below the root, so its relative ../../Model
            // path finds the copied model.
            using (ServerProcess server = new ServerProcess("valberel.exe", 2))
            using (Session session = Connect(server))
            {
                Assert.Contains("Status=Good", server.Output);
                Assert.Contains("demo mode", server.Output);
                Assert.Contains("DeviceSet", BrowseObjects(session));

                DataValue value = session.Read(new List<ReadValueId> { new ReadValueId { NodeId = DiTestValue } })[0];
                Assert.Equal(1234.56, value.Value);
                // The server logs each access itself, so the test waits up to 5 s for that line to
                // appear in the captured output.
                Assert.True(server.WaitForOutput("Read NodeId: ns=2;i=6010", 5000));

                Assert.Equal(StatusCodes.Good, session.Write(new List<WriteValue> { NewWrite(7.25, null) })[0].Code);
                // The logged line repeats both the written value and the node identifier.
                Assert.True(server.WaitForOutput("Write Value: 7.25, NodeId: ns=2;i=6010", 5000));

                Assert.Equal(1234.56, ReceiveDataChange(session).Value);
                Assert.True(server.Stop());
            }
        }

        private static Session Connect(ServerProcess server)
        {
            Session session = new Session(ApplicationInstance.Default) { UseDnsNameAndPortFromDiscoveryUrl = true };
            try
            {
                session.Connect(server.Url, SecuritySelection.None);
            }
            catch (StatusException e)
            {
                // Adds the server's console output to the error so a failed connection can be
                // diagnosed.
                throw new InvalidOperationException("No session with the server:\n" + server.Output, e);
            }
            Assert.Equal(ServerConnectionStatus.Connected, session.ConnectionStatus);
            return session;
        }

        private static List<string> BrowseObjects(Session session)
        {
            byte[] continuationPoint;
            List<ReferenceDescription> references = session.Browse(ObjectIds.ObjectsFolder, new BrowseContext(), null, out continuationPoint);
            // A null continuation point means every reference of the Objects folder came back in
            // this single call.
            Assert.Null(continuationPoint);
            Assert.Contains("Server", references.Select(r => r.BrowseName.Name));
            // Display names are returned for the caller's own checks, such as TestDevice or
            // DeviceSet; browse names are used only for the Server check.
            return references.Select(r => r.DisplayName.Text).ToList();
        }

        private static WriteValue NewWrite(object value, string indexRange)
        {
            // A null IndexRange writes the whole value; "0" asks for element 0 of what is a scalar
            // value.
            return new WriteValue { NodeId = DiTestValue, IndexRange = indexRange, Value = new DataValue(new Variant(value)) };
        }

        private static DataValue ReceiveDataChange(Session session)
        {
            // Publishing and sampling at 100 ms keep the wait for the first notification short.
            Subscription subscription = new Subscription(session) { PublishingInterval = 100 };
            List<DataChange> changes = new List<DataChange>();
            // The handler runs on a client thread, so the list is locked and pulsed to wake the
            // waiting test thread.
            subscription.DataChanged += (s, e) => { lock (changes) { changes.AddRange(e.DataChanges); Monitor.PulseAll(changes); } };
            subscription.Create();
            subscription.CreateMonitoredItems(new List<MonitoredItem> { new DataMonitoredItem(DiTestValue) { SamplingInterval = 100 } });

            lock (changes)
            {
                // Waits at most 10 s, and only if nothing has arrived yet. An empty list after
                // that fails the next assertion.
                if (changes.Count == 0) Monitor.Wait(changes, 10000);
                Assert.NotEmpty(changes);
                return changes[0].Value;
            }
        }
    }
}
