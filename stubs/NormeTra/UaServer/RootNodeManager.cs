// Stand-in for the UA SDK's root node manager (the SDK is not available): the base address space of
// namespace 0 that every server has: Root with Objects, Types and Views, the Server object with its
// namespace table and status, and the standard types and reference types that browsing follows.
using System;
using NormeTra.UaBase;

namespace NormeTra.UaServer
{
    /// <summary>
    /// Holds the standard nodes of namespace 0.
    /// </summary>
    public class RootNodeManager : BaseNodeManager
    {
        private static readonly NodeId Folder = ObjectTypeIds.FolderType;

        public RootNodeManager(ServerManager server) : base(server)
        {
        }

        /// <summary>
        /// Creates the standard nodes.
        /// </summary>
        public override void Startup()
        {
            base.Startup();
            DateTime startTime = DateTime.UtcNow;

            // Only this small set of namespace 0 nodes is created here. This is unlike the UA SDK,
            // whose root node manager provides the complete standard address space, so every other
            // standard type, variable and object is absent from this server.
            AddObject(ObjectIds.RootFolder, "Root", Folder, null);
            AddObject(ObjectIds.ObjectsFolder, "Objects", Folder, ObjectIds.RootFolder);
            AddObject(ObjectIds.TypesFolder, "Types", Folder, ObjectIds.RootFolder);
            AddObject(ObjectIds.ViewsFolder, "Views", Folder, ObjectIds.RootFolder);
            AddObject(88, "ObjectTypes", Folder, ObjectIds.TypesFolder);
            AddObject(89, "VariableTypes", Folder, ObjectIds.TypesFolder);
            AddObject(90, "DataTypes", Folder, ObjectIds.TypesFolder);
            AddObject(91, "ReferenceTypes", Folder, ObjectIds.TypesFolder);

            AddType(NodeClass.ObjectType, ObjectTypeIds.BaseObjectType, "BaseObjectType", 88);
            AddType(NodeClass.ObjectType, ObjectTypeIds.FolderType, "FolderType", ObjectTypeIds.BaseObjectType);
            AddType(NodeClass.ObjectType, ObjectTypeIds.ServerType, "ServerType", ObjectTypeIds.BaseObjectType);
            AddType(NodeClass.VariableType, VariableTypeIds.BaseVariableType, "BaseVariableType", 89);
            AddType(NodeClass.VariableType, VariableTypeIds.BaseDataVariableType, "BaseDataVariableType", VariableTypeIds.BaseVariableType);
            AddType(NodeClass.VariableType, VariableTypeIds.PropertyType, "PropertyType", VariableTypeIds.BaseVariableType);
            AddType(NodeClass.DataType, 24, "BaseDataType", 90);
            string[] dataTypes = { null, "Boolean", "SByte", "Byte", "Int16", "UInt16", "Int32", "UInt32", "Int64", "UInt64", "Float", "Double", "String", "DateTime" };
            for (uint ii = 1; ii < dataTypes.Length; ii++) AddType(NodeClass.DataType, ii, dataTypes[ii], 24);

            AddType(NodeClass.ReferenceType, ReferenceTypeIds.References, "References", 91);
            AddType(NodeClass.ReferenceType, ReferenceTypeIds.HierarchicalReferences, "HierarchicalReferences", ReferenceTypeIds.References);
            AddType(NodeClass.ReferenceType, 32, "NonHierarchicalReferences", ReferenceTypeIds.References);
            AddType(NodeClass.ReferenceType, 34, "HasChild", ReferenceTypeIds.HierarchicalReferences);
            AddType(NodeClass.ReferenceType, ReferenceTypeIds.Organizes, "Organizes", ReferenceTypeIds.HierarchicalReferences);
            AddType(NodeClass.ReferenceType, 44, "Aggregates", 34);
            AddType(NodeClass.ReferenceType, ReferenceTypeIds.HasSubtype, "HasSubtype", 34);
            AddType(NodeClass.ReferenceType, ReferenceTypeIds.HasComponent, "HasComponent", 44);
            AddType(NodeClass.ReferenceType, ReferenceTypeIds.HasProperty, "HasProperty", 44);
            AddType(NodeClass.ReferenceType, ReferenceTypeIds.HasTypeDefinition, "HasTypeDefinition", 32);
            AddType(NodeClass.ReferenceType, 37, "HasModellingRule", 32);

            AddObject(ObjectIds.Server, "Server", ObjectTypeIds.ServerType, ObjectIds.ObjectsFolder);
            AddVariable(2255, "NamespaceArray", ReferenceTypeIds.HasProperty, ObjectIds.Server, 12, () => Server.AddressSpace.NamespaceUris.ToArray());
            AddVariable(2254, "ServerArray", ReferenceTypeIds.HasProperty, ObjectIds.Server, 12, () => new[] { Server.Application.ApplicationUri });
            // ServerStatus is given no value source here. In the UA SDK, reading it yields the
            // whole server status structure, not only its child variables.
            AddVariable(2256, "ServerStatus", ReferenceTypeIds.HasComponent, ObjectIds.Server, 862, null);
            AddVariable(2257, "StartTime", ReferenceTypeIds.HasComponent, 2256, 13, () => startTime);
            AddVariable(2258, "CurrentTime", ReferenceTypeIds.HasComponent, 2256, 13, () => DateTime.UtcNow);
            // State is fixed at 0 here, whereas the UA SDK updates it as the server's state
            // changes, for example when the server shuts down.
            AddVariable(2259, "State", ReferenceTypeIds.HasComponent, 2256, 852, () => 0);
        }

        private UaNode Add(NodeClass nodeClass, NodeId nodeId, string name, NodeId referenceTypeId, NodeId parentId)
        {
            UaNode node = new UaNode
            {
                NodeId = nodeId,
                NodeClass = nodeClass,
                BrowseName = new QualifiedName(name),
                DisplayName = new LocalizedText(name),
                NodeManager = this
            };

            if (parentId != null)
            {
                node.References.Add(new UaReference { ReferenceTypeId = referenceTypeId, IsInverse = true, TargetId = parentId });
            }

            Server.AddressSpace.Add(node);
            return node;
        }

        private void AddObject(NodeId nodeId, string name, NodeId typeDefinition, NodeId parentId)
        {
            Add(NodeClass.Object, nodeId, name, ReferenceTypeIds.Organizes, parentId);
            Server.AddressSpace.AddReference(nodeId, ReferenceTypeIds.HasTypeDefinition, false, typeDefinition);
        }

        private void AddType(NodeClass nodeClass, NodeId nodeId, string name, NodeId parentId)
        {
            bool isFolder = parentId == new NodeId(88) || parentId == new NodeId(89) || parentId == new NodeId(90) || parentId == new NodeId(91);
            Add(nodeClass, nodeId, name, isFolder ? ReferenceTypeIds.Organizes : ReferenceTypeIds.HasSubtype, parentId);
        }

        private void AddVariable(NodeId nodeId, string name, NodeId referenceTypeId, NodeId parentId, uint dataType, Func<object> valueSource)
        {
            UaNode node = Add(NodeClass.Variable, nodeId, name, referenceTypeId, parentId);
            node.DataType = new NodeId(dataType);
            node.ValueSource = valueSource;
            node.ValueRank = valueSource != null && valueSource() is Array ? ValueRanks.OneDimension : ValueRanks.Scalar;
            Server.AddressSpace.AddReference(nodeId, ReferenceTypeIds.HasTypeDefinition, false, referenceTypeId == ReferenceTypeIds.HasProperty ? VariableTypeIds.PropertyType : VariableTypeIds.BaseDataVariableType);
        }
    }
}
