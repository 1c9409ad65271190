using OpcUaSimApi.Base;
using OpcUaSimApi.OpcUaContract;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Text;
using NormeTra.UaBase;

namespace OpcUaSimApi.Adapter
{
    /// <summary>
    /// Constructs the node- and tag-tree by processing the top level nodes. Recursively processes the child nodes.
    /// </summary>
    internal class NodeBuilder
    {
        private IOpcUaConnection connection;
        private ILogger logger;
        private Configuration configuration;
        private INodeIO nodeIO;
        private ITagIO tagIO;

        public NodeBuilder(IOpcUaConnection opcConnection, ILogger logger, Configuration configuration,
            INodeIO nodeIO, ITagIO tagIO)
        {
            connection = opcConnection;
            this.logger = logger;
            this.configuration = configuration;
            this.nodeIO = nodeIO;
            this.tagIO = tagIO;
        }

        /// <summary>
        /// Collects the top level nodes. Uses the configured Top level nodes for this.
        /// </summary>
        public IList<INode> CollectNodes()
        {
            logger?.LogInfoMessage("NodeBuilder.CollectNodes", "Starting processing OPC UA references to create the node- and tag hierarchy...");
            var watch = Stopwatch.StartNew();
            var topLevelNodes = new List<INode>();
            // Keyed by the NodeId string and shared across every top-level subtree, so a node
            // reachable by several paths lands in the tree only once, under whichever path reached
            // it first.
            var processedReferences = new Dictionary<string, ReferenceDescription>();
            // With no configured top-level nodes, the children of the default root become the
            // top-level nodes, because a null parent sends them to the top-level list.
            if (configuration.TopLevelNodeIds.Any())
            {
                foreach (var nodeId in configuration.TopLevelNodeIds)
                {
                    logger?.LogDebugMessage("NodeBuilder.CollectNodes", "Processing Top level node " + nodeId + "...");
                    try
                    {
                        var parsedNodeId = NodeId.Parse(nodeId);
                        string originalName = connection.GetDisplayName(parsedNodeId);
                        // The unique name must be computed before this node is added, since it is
                        // checked against the nodes already in the list.
                        string uniqueName = GetUniqueTopLevelNodeName(topLevelNodes, originalName);
                        var rootNode = new Node(uniqueName, nodeIO, parsedNodeId);
                        // Children are collected before the root is added to the list, so a root
                        // with no children is still added.
                        CollectSingleNode(topLevelNodes, rootNode, parsedNodeId, processedReferences);
                        if (uniqueName != originalName)
                        {
                            logger?.LogWarningMessage("NodeBuilder.CollectNodes", "Duplicate top level node " + originalName + " was renamed to " + uniqueName + ". SIMCA-online cannot handle two nodes with the same name.");
                        }
                        topLevelNodes.Add(rootNode);
                    }
                    catch (FormatException e)
                    {
                        logger?.LogErrorMessage("NodeBuilder.CollectNodes", $"Invalid format of NodeId. " +
                            $"Top level node could not be processed: {nodeId}:\n{e}");
                    }
                    catch (StatusException e)
                    {
                        logger?.LogErrorMessage("NodeBuilder.CollectNodes", $"Top level node could not be processed: {nodeId}:\n{e}");
                    }
                    logger?.LogDebugMessage("NodeBuilder.CollectNodes", "Finished processing Top level node " + nodeId + ".");
                }
            }
            else
            {
                CollectSingleNode(topLevelNodes, null, Constants.DefaultRootNodeId, processedReferences);
            }
            watch.Stop();
            logger?.LogInfoMessage("NodeBuilder.CollectNodes",
                $"Completed processing {processedReferences.Count} references. Added {topLevelNodes.Count} top level nodes. Elapsed time {watch.ElapsedMilliseconds} ms");
            LogNodesHierarchy(logger, topLevelNodes);
            return topLevelNodes;
        }

        /// <summary>
        /// Process a single node with the provided node id by returning the references from the OPC UA server.
        /// </summary>
        private void CollectSingleNode(IList<INode> topLevelNodes, Node parentNode, NodeId nodeId, Dictionary<string, ReferenceDescription> references)
        {
            var origReferences = connection.GetNodes(nodeId);
            if (origReferences.Any())
            {
                foreach (var nodeReference in origReferences)
                {
                    ProcessReference(topLevelNodes, parentNode, nodeReference, references, 1);
                }
            }
        }

        /// <summary>
        /// Creates a new node with the provided parent node and reference description as parameters.
        /// </summary>
        private Node CreateNode(Node parent, ReferenceDescription reference)
        {
            return new Node(GetUniqueName(parent, reference), nodeIO, (NodeId)reference.NodeId);
        }

        /// <summary>
        /// Makes sure that the top level node has an unique name. The names of the top level nodes will be used when
        /// creating an equipment, which cannot have duplicate names
        /// </summary>
        private static string GetUniqueTopLevelNodeName(IList<INode> topLevelNodes, string name)
        {
            // Each clash adds another '$'. For example, a third "Tank" becomes "$$Tank" when
            // "Tank" and "$Tank" already exist.
            while (topLevelNodes.Any(node => node.Name == name))
            {
                name = "$" + name;
            }
            return name;
        }

        /// <summary>
        /// Makes sure that the name is unique for the parent by prefixing the name with a '$', in case the name already exists
        /// on the parent.
        /// </summary>
        private static string GetUniqueName(INode parent, ReferenceDescription reference)
        {
            string name = reference.DisplayName.ToString();
            if (parent == null)
            {
                return name;
            }
            while (parent.Nodes.Any(node => node.Name == name) || parent.Tags.Any(tag => tag.Name == name))
            {
                // if already added to parent node, prefix name with '$' to make the name unique, 
                // because SIMCA-online cannot handle two child nodes or child Tags with the same name
                name = "$" + name;
            }
            return name;
        }

        private void ProcessReference(IList<INode> topLevelNodes, Node parent, ReferenceDescription reference,
            Dictionary<string, ReferenceDescription> references, int level)
        {
            // Marking the node before recursing also stops endless recursion when references form
            // a cycle.
            if (references.ContainsKey(reference.NodeId.ToString()))
            {
                logger?.LogDebugMessage("NodeBuilder.ProcessReference",
                    $"Level {level} Reference {reference.NodeId}, {reference.DisplayName}, {reference.NodeClass} " +
                    $"was not added, it has already been added elsewhere in the tree");
                return;
            }
            references.Add(reference.NodeId.ToString(), reference);

            // Property children and server diagnostics are dropped before the checks below, so
            // they affect neither the child count nor the Value-object test.
            List<ReferenceDescription> children =
                connection.GetNodes(reference).Where(child => child.TypeDefinition != NormeTra.UaBase.VariableTypeIds.PropertyType 
                && !SkipNode(child.NodeId)).ToList();
            // A variable with any non-predefined type definition also counts as a tag source.
            bool isVariable = (reference.NodeClass == NodeClass.Variable)
                && (reference.TypeDefinition == NormeTra.UaBase.VariableTypeIds.BaseVariableType
                || reference.TypeDefinition == NormeTra.UaBase.VariableTypeIds.BaseDataVariableType
                || reference.TypeDefinition == NormeTra.UaBase.ObjectTypeIds.BaseObjectType
                || connection.IsVariableSubTypeOf(reference.TypeDefinition, NormeTra.UaBase.VariableTypeIds.DataItemType)
                || !Helpers.IsPredefinedType(reference.TypeDefinition));

            // This only applies to MFCS servers with history and batch names. The tag is named
            // "Object.Value", is attached to the parent and is not made unique. The object's other
            // children are not visited.
            if (connection.MFCSServerWithHistoryAndBatchName && reference.NodeClass == NodeClass.Object &&
                children.Count == 1 && children[0].DisplayName == new LocalizedText("Value"))
            {
                // An object that has a single child field named Value should be interpreted as a Tag
                var tag = new Tag($"{reference.DisplayName}.{children[0].DisplayName}", tagIO, (NodeId)children[0].NodeId);
                // With a null parent, meaning a child of the default root, this tag is dropped.
                parent?.AddTag(tag);
                return;
            }
            else if (isVariable)
            {
                // When array tags are disabled, the length is forced to 0 and every array becomes
                // a single scalar tag.
                int arrayLength = configuration.CreateArrayTags ? connection.GetArrayLength((NodeId)reference.NodeId) : 0;
                if (arrayLength > 0)
                {
                    // create a node for the tags to handle arrays, since duplicate tags cannot exist in SIMCA
                    var node = CreateNode(parent, reference);
                    if (parent == null)
                    {
                        topLevelNodes.Add(node);
                    }
                    else
                    {
                        parent.AddNode(node);
                    }
                    for (var i = 0; i < arrayLength; ++i)
                    {
                        // One tag is made per element. A length of 3 gives indexes 0, 1 and 2, all
                        // grouped under one node.
                        var tag = new ArrayTag(tagIO, (NodeId)reference.NodeId, i, arrayLength);
                        node.AddTag(tag);
                    }
                }
                else
                {
                    // add a new tag to the parent node if this is a variable.
                    var tag = new Tag(GetUniqueName(parent, reference), tagIO, (NodeId)reference.NodeId);
                    // With a null parent, meaning a child of the default root, this tag is dropped.
                    parent?.AddTag(tag);
                }
            }
            else if (reference.NodeClass == NodeClass.Variable)
            {
                // unsupported types of variables will not produce a tag
                var unsupportedVarBuilder = new StringBuilder();
                foreach (System.Reflection.PropertyInfo propertyInfo in reference.GetType().GetProperties())
                {
                    unsupportedVarBuilder.Append($"{propertyInfo.Name}: {propertyInfo.GetValue(reference, null)}\n");
                }
                logger?.LogDebugMessage("NodeBuilder.ProcessRreference", $"ReferenceDescription {reference} with " +
                    $"NodeClass Variable is of an unsupported type and was not added as a tag. Has {children.Count} children. " +
                    $"Reference details:\n{unsupportedVarBuilder}");
            }
            // A variable that has children is also turned into a node, in addition to its tag.
            if (children.Any())
            {
                Node node = CreateNode(parent, reference);
                foreach (var child in children)
                {
                    ProcessReference(topLevelNodes, node, child, references, level + 1);
                }
                // Subtrees that produced no nodes or tags are discarded, so empty folders never
                // appear.
                if (node.Nodes.Any() || node.Tags.Any())
                {
                    if (parent == null)
                    {
                        topLevelNodes.Add(node);
                    }
                    else
                    {
                        parent.AddNode(node);
                    }
                }
            }
        }

        private static bool SkipNode(ExpandedNodeId nodeId)
        {
            return nodeId == ObjectIds.Server_ServerDiagnostics;
        }

        /// <summary>
        /// Logs the tree of nodes and tags to the ILogger
        /// </summary>
        private static void LogNodesHierarchy(ILogger logger, IList<INode> topLevelNodes)
        {
            void LogNodesHierarchy(INode node, int currentLevel, StringBuilder sb)
            {
                var indentation = new string(' ', 2 * currentLevel);
                sb.Append($"{indentation}{node.Name}, OPC UA NodeId: {node.GetNodeId()}\n");
                ITag firstTag = node.Tags.FirstOrDefault();
                // Array nodes hold only ArrayTags, so the first tag decides the format and the
                // range is logged as first..last instead of one line per element.
                if (firstTag is ArrayTag)
                {
                    sb.Append($"{indentation}  - Array tags {firstTag}..{Utils.Last(node.Tags)}\n");
                }
                else
                {
                    foreach (var tag in node.Tags)
                    {
                        sb.Append(indentation + "  -" + tag.Name + "\n");
                    }
                }
                foreach (var child in node.Nodes)
                {
                    LogNodesHierarchy(child, currentLevel + 1, sb);
                }
            }
            var sb = new StringBuilder();

            foreach (var node in topLevelNodes)
            {
                LogNodesHierarchy(node, 0, sb);
            }
            logger?.LogDebugMessage("NodeBuilder.LogNodesHierarchy", sb.ToString());
        }
    }
}
