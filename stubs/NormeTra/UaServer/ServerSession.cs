// Stand-in for the UA SDK's server sessions (the SDK is not available): one session per loopback
// connection, with its user check against the endpoints' token policies, its browse continuation
// points and its subscriptions.
using System;
using System.Collections.Generic;
using System.Linq;
using NormeTra.UaBase;

namespace NormeTra.UaServer
{
    /// <summary>
    /// Keeps the state of one client connection: a request context with a fresh Guid as session id,
    /// an activation flag, subscriptions keyed by id under a lock on their dictionary, and pending
    /// browse results. Activate sets the user name when some endpoint lists no token policies or
    /// lists the given token type. Close clears the flag and disposes and drops every subscription.
    /// Browse lists a node's references filtered by direction, reference type (exactly or as a
    /// subtype) and target node class. When the maximum per call is nonzero and exceeded, the rest
    /// is kept under a Guid whose 16 bytes form the continuation point. BrowseNext removes that
    /// entry, then returns the rest, or nothing when releasing, paged again with the same maximum.
    /// </summary>
    internal sealed class ServerSession
    {
        private readonly ServerManager m_server;
        private readonly Dictionary<Guid, Tuple<List<ReferenceDescription>, uint>> m_continuationPoints = new Dictionary<Guid, Tuple<List<ReferenceDescription>, uint>>();

        public ServerSession(ServerManager server, LoopbackConnection connection)
        {
            m_server = server;
            Connection = connection;
            Context = new RequestContext { SessionId = Guid.NewGuid() };
            Subscriptions = new Dictionary<uint, ServerSubscription>();
        }

        public LoopbackConnection Connection { get; private set; }
        public RequestContext Context { get; private set; }
        public bool IsActivated { get; private set; }
        public Dictionary<uint, ServerSubscription> Subscriptions { get; private set; }

        /// <summary>
        /// Activates the session if an endpoint offers the user token type.
        /// </summary>
        public void Activate(UserTokenType tokenType, string userName, IEnumerable<EndpointDescription> endpoints)
        {
            bool offered = endpoints.Any(e => e.UserIdentityTokens == null || e.UserIdentityTokens.Count == 0 || e.UserIdentityTokens.Any(p => p.TokenType == tokenType));

            if (!offered)
            {
                throw new StatusException(StatusCodes.BadIdentityTokenRejected, "No endpoint accepts " + tokenType + " tokens.");
            }

            Context.UserName = userName;
            IsActivated = true;
        }

        public void Close()
        {
            IsActivated = false;

            lock (Subscriptions)
            {
                foreach (ServerSubscription subscription in Subscriptions.Values) subscription.Dispose();
                Subscriptions.Clear();
            }
        }

        public ServerSubscription FindSubscription(uint id)
        {
            lock (Subscriptions)
            {
                ServerSubscription subscription;

                if (!Subscriptions.TryGetValue(id, out subscription))
                {
                    throw new StatusException(StatusCodes.BadSubscriptionIdInvalid, "No subscription " + id + ".");
                }

                return subscription;
            }
        }

        /// <summary>
        /// Browse (node, direction, reference type, subtypes, node class mask, maximum per call) or
        /// BrowseNext (continuation point, release); answers references and a continuation point.
        /// </summary>
        public void Browse(LoopbackMessage request, LoopbackMessage response)
        {
            List<ReferenceDescription> references;
            uint maxReferences;

            if (request.Service == LoopbackService.BrowseNext)
            {
                byte[] point = (byte[])request.ReadValue();
                bool release = request.Reader.ReadBoolean();
                Tuple<List<ReferenceDescription>, uint> rest;

                lock (m_continuationPoints)
                {
                    if (point == null || point.Length != 16 || !m_continuationPoints.TryGetValue(new Guid(point), out rest))
                    {
                        throw new StatusException(StatusCodes.BadContinuationPointInvalid, "Unknown continuation point.");
                    }

                    m_continuationPoints.Remove(new Guid(point));
                }

                references = release ? new List<ReferenceDescription>() : rest.Item1;
                maxReferences = rest.Item2;
            }
            else
            {
                NodeId nodeId = request.ReadNodeId();
                BrowseDirection direction = (BrowseDirection)request.Reader.ReadInt32();
                NodeId referenceTypeId = request.ReadNodeId();
                bool includeSubtypes = request.Reader.ReadBoolean();
                NodeClass nodeClassMask = (NodeClass)request.Reader.ReadUInt32();
                maxReferences = request.Reader.ReadUInt32();
                references = FindReferences(nodeId, direction, referenceTypeId, includeSubtypes, nodeClassMask);
            }

            byte[] continuationPoint = null;

            if (maxReferences > 0 && references.Count > maxReferences)
            {
                Guid id = Guid.NewGuid();
                lock (m_continuationPoints) m_continuationPoints[id] = Tuple.Create(references.Skip((int)maxReferences).ToList(), maxReferences);
                references = references.Take((int)maxReferences).ToList();
                continuationPoint = id.ToByteArray();
            }

            response.Writer.Write(references.Count);
            references.ForEach(response.WriteReference);
            response.WriteValue(continuationPoint);
        }

        private List<ReferenceDescription> FindReferences(NodeId nodeId, BrowseDirection direction, NodeId referenceTypeId, bool includeSubtypes, NodeClass nodeClassMask)
        {
            AddressSpace addressSpace = m_server.AddressSpace;
            UaNode node = addressSpace.Find(nodeId);

            if (node == null)
            {
                throw new StatusException(StatusCodes.BadNodeIdUnknown, "No node " + nodeId + ".");
            }

            List<ReferenceDescription> results = new List<ReferenceDescription>();

            lock (addressSpace.Lock)
            {
                foreach (UaReference reference in node.References)
                {
                    if (reference.IsInverse ? direction == BrowseDirection.Forward : direction == BrowseDirection.Inverse) continue;

                    if (!NodeId.IsNull(referenceTypeId) && reference.ReferenceTypeId != referenceTypeId &&
                        !(includeSubtypes && addressSpace.IsTypeOf(reference.ReferenceTypeId, referenceTypeId))) continue;

                    UaNode target = addressSpace.Find(reference.TargetId);

                    if (nodeClassMask != NodeClass.Unspecified && (target == null || (target.NodeClass & nodeClassMask) == 0)) continue;

                    results.Add(new ReferenceDescription
                    {
                        ReferenceTypeId = reference.ReferenceTypeId,
                        IsForward = !reference.IsInverse,
                        NodeId = reference.TargetId,
                        BrowseName = target != null ? target.BrowseName : null,
                        DisplayName = target != null ? target.DisplayName : null,
                        NodeClass = target != null ? target.NodeClass : NodeClass.Unspecified,
                        TypeDefinition = target != null ? target.TypeDefinition : NodeId.Null
                    });
                }
            }

            return results;
        }
    }
}
