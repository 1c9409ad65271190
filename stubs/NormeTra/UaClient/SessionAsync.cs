// Stand-in for the UA SDK's client API (the SDK is not available): the asynchronous Begin/End forms of the
// session's browse and read calls and of the discovery's GetEndpoints that 020's controls use. Each runs the
// synchronous call on a pool thread and calls back when it is done.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using NormeTra.UaBase;

namespace NormeTra.UaClient
{
    public partial class Session
    {
        public IAsyncResult BeginBrowse(NodeId nodeId, BrowseContext context, AsyncCallback callback, object asyncState)
        {
            return new AsyncOperation<BrowseResult>(() =>
            {
                byte[] continuationPoint;
                List<ReferenceDescription> references = Browse(nodeId, context, null, out continuationPoint);
                return new BrowseResult(references, continuationPoint);
            }, callback, asyncState);
        }

        public IAsyncResult BeginBrowseNext(byte[] continuationPoint, AsyncCallback callback, object asyncState)
        {
            return new AsyncOperation<BrowseResult>(() =>
            {
                byte[] nextPoint = continuationPoint;
                List<ReferenceDescription> references = BrowseNext(null, ref nextPoint);
                return new BrowseResult(references, nextPoint);
            }, callback, asyncState);
        }

        /// <summary>
        /// Releases a continuation point; EndBrowse returns no references and no continuation point.
        /// </summary>
        public IAsyncResult BeginReleaseBrowseContinuationPoint(byte[] continuationPoint, AsyncCallback callback, object asyncState)
        {
            return new AsyncOperation<BrowseResult>(() =>
            {
                LoopbackMessage request = CreateRequest(LoopbackService.BrowseNext);
                request.WriteValue(continuationPoint);
                request.Writer.Write(true);
                byte[] nextPoint;
                return new BrowseResult(ReadReferences(Invoke(request, null), out nextPoint), nextPoint);
            }, callback, asyncState);
        }

        /// <summary>
        /// Ends BeginBrowse, BeginBrowseNext or BeginReleaseBrowseContinuationPoint.
        /// </summary>
        public List<ReferenceDescription> EndBrowse(IAsyncResult result, out byte[] continuationPoint)
        {
            BrowseResult browseResult = AsyncOperation<BrowseResult>.End(result);
            continuationPoint = browseResult.ContinuationPoint;
            return browseResult.References;
        }

        public IAsyncResult BeginRead(List<ReadValueId> nodesToRead, uint maxAge, AsyncCallback callback, object asyncState)
        {
            return new AsyncOperation<List<DataValue>>(() => Read(nodesToRead, maxAge, TimestampsToReturn.Both, null), callback, asyncState);
        }

        public List<DataValue> EndRead(IAsyncResult result)
        {
            return AsyncOperation<List<DataValue>>.End(result);
        }

        private sealed class BrowseResult
        {
            public BrowseResult(List<ReferenceDescription> references, byte[] continuationPoint)
            {
                References = references;
                ContinuationPoint = continuationPoint;
            }

            public List<ReferenceDescription> References { get; private set; }
            public byte[] ContinuationPoint { get; private set; }
        }
    }

    public partial class Discovery
    {
        /// <summary>
        /// Asks the server at the URL for its endpoints; profileUris (if given) keeps those of these transport profiles.
        /// The loopback transport is the only transport, so transportProfileUri and the locales change nothing.
        /// </summary>
        public IAsyncResult BeginGetEndpoints(string discoveryUrl, string transportProfileUri, IList<string> locales, IList<string> profileUris, RequestSettings settings, AsyncCallback callback, object asyncState)
        {
            return new AsyncOperation<EndpointDescriptionCollection>(() =>
            {
                EndpointDescriptionCollection endpoints = new EndpointDescriptionCollection();
                endpoints.AddRange(GetEndpoints(discoveryUrl).Where(endpoint => profileUris == null || profileUris.Count == 0 || profileUris.Contains(endpoint.TransportProfileUri)));
                return endpoints;
            }, callback, asyncState);
        }

        public EndpointDescriptionCollection EndGetEndpoints(IAsyncResult result)
        {
            return AsyncOperation<EndpointDescriptionCollection>.End(result);
        }
    }

    /// <summary>
    /// A call running on a pool thread; End waits for it and throws what it threw.
    /// </summary>
    internal sealed class AsyncOperation<T> : IAsyncResult
    {
        private readonly ManualResetEvent m_done = new ManualResetEvent(false);
        private T m_result;
        private Exception m_error;

        public AsyncOperation(Func<T> operation, AsyncCallback callback, object asyncState)
        {
            AsyncState = asyncState;

            ThreadPool.QueueUserWorkItem(state =>
            {
                try
                {
                    m_result = operation();
                }
                catch (Exception e)
                {
                    m_error = e;
                }

                IsCompleted = true;
                m_done.Set();
                callback?.Invoke(this);
            });
        }

        public object AsyncState { get; private set; }
        public WaitHandle AsyncWaitHandle { get { return m_done; } }
        public bool CompletedSynchronously { get { return false; } }
        public bool IsCompleted { get; private set; }

        public static T End(IAsyncResult result)
        {
            AsyncOperation<T> operation = result as AsyncOperation<T>;

            if (operation == null)
            {
                throw new ArgumentException("The result does not belong to this call.", "result");
            }

            operation.m_done.WaitOne();

            if (operation.m_error != null)
            {
                throw operation.m_error;
            }

            return operation.m_result;
        }
    }
}
