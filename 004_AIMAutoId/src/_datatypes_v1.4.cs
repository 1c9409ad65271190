/*
 * Three OPC UA AutoID structures are defined here: an RFID sighting, a yaw/pitch/roll rotation and
 * an EPC scan record. Each can be serialized two ways: through .NET data-contract attributes, and
 * through the UA encodeable interface, whose Encode and Decode handle the fields in one fixed
 * order. Every class has two entry points, the public constructor and the OnDeserializing hook,
 * and both reset the fields through the same private Initialize. TypeId and the two encoding ids
 * tie each class to node ids held in DataTypeIds and ObjectIds. IsEqual compares the classes field
 * by field, and Clone starts from a memberwise copy and then reassigns every field.
 */
namespace AIM.AutoId {
    
    
    #region RfidSighting Class

                #pragma warning disable 1591

    /// <summary>
    /// The contract namespace set here is for the data-contract serializer only; Encode and Decode
    /// push a separate namespace for the UA encoders.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "http://opcfoundation.org/UA/AutoID/")]
    public class RfidSighting : NormeTra.UaBase.IEncodeable, System.ICloneable {
        
        /// <summary>
        /// Backing fields are touched directly only by Initialize, IsEqual and Clone; all other
        /// access goes through the properties.
        /// </summary>
        private int m_Antenna;
        
        private int m_Strength;
        
        private System.DateTime m_Timestamp;
        
        private int m_CurrentPowerLevel;
        
        public RfidSighting() {
            Initialize();
        }
        
        /// <summary>
        /// The data-contract serializer does not run the constructor, so this callback runs
        /// Initialize before members are read, and any member missing from the input keeps its
        /// default.
        /// </summary>
        [System.Runtime.Serialization.OnDeserializing()]
        private void Initialize(System.Runtime.Serialization.StreamingContext context) {
            Initialize();
        }
        /// <summary>
        /// IsRequired = false lets input omit the member, and Order 1 to 4 fixes the element order
        /// to match the Encode sequence.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Name = "Antenna", IsRequired = false, Order = 1)]
        public int Antenna {
            get {
                return m_Antenna;
            }
            set {
                m_Antenna = value;
            }
        }
        [System.Runtime.Serialization.DataMemberAttribute(Name = "Strength", IsRequired = false, Order = 2)]
        public int Strength {
            get {
                return m_Strength;
            }
            set {
                m_Strength = value;
            }
        }
        [System.Runtime.Serialization.DataMemberAttribute(Name = "Timestamp", IsRequired = false, Order = 3)]
        public System.DateTime Timestamp {
            get {
                return m_Timestamp;
            }
            set {
                m_Timestamp = value;
            }
        }
        [System.Runtime.Serialization.DataMemberAttribute(Name = "CurrentPowerLevel", IsRequired = false, Order = 4)]
        public int CurrentPowerLevel {
            get {
                return m_CurrentPowerLevel;
            }
            set {
                m_CurrentPowerLevel = value;
            }
        }
        
        /// <summary>
        /// Antenna, Strength and CurrentPowerLevel start at 0, and Timestamp starts at
        /// DateTime.MinValue, which then serves as the "not set" value after construction or
        /// partial deserialization.
        /// </summary>
        private void Initialize() {
            m_Antenna = ((int)(0));
            m_Strength = ((int)(0));
            m_Timestamp = System.DateTime.MinValue;
            m_CurrentPowerLevel = ((int)(0));
        }
        
        /// <summary>
        /// TypeId returns the data-type node from DataTypeIds, while the binary and XML ids come
        /// from ObjectIds; each class points at its own entries.
        /// </summary>
        public virtual NormeTra.UaBase.ExpandedNodeId TypeId {
            get {
                return DataTypeIds.RfidSighting;
            }
        }
        
        public virtual NormeTra.UaBase.ExpandedNodeId BinaryEncodingId {
            get {
                return ObjectIds.RfidSighting_Encoding_DefaultBinary;
            }
        }
        
        public virtual NormeTra.UaBase.ExpandedNodeId XmlEncodingId {
            get {
                return ObjectIds.RfidSighting_Encoding_DefaultXml;
            }
        }
        
        /// <summary>
        /// Fields are written in the order Antenna, Strength, Timestamp, CurrentPowerLevel. Decode
        /// must read them in this same sequence, because a positional binary stream carries no
        /// names to realign on.
        /// </summary>
        public virtual void Encode(NormeTra.UaBase.IEncoder encoder) {
            // PushNamespace is paired with PopNamespace at the end, so later writes by the caller
            // go back to the caller's own namespace.
            encoder.PushNamespace("http://opcfoundation.org/UA/AutoID/Types.xsd");
            encoder.WriteInt32("Antenna", Antenna);
            encoder.WriteInt32("Strength", Strength);
            encoder.WriteDateTime("Timestamp", Timestamp);
            encoder.WriteInt32("CurrentPowerLevel", CurrentPowerLevel);
            encoder.PopNamespace();
        }
        
        /// <summary>
        /// Values are read through the public setters in exactly the order Encode wrote them;
        /// reordering either method without the other misreads the stream.
        /// </summary>
        public virtual void Decode(NormeTra.UaBase.IDecoder decoder) {
            decoder.PushNamespace("http://opcfoundation.org/UA/AutoID/Types.xsd");
            Antenna = decoder.ReadInt32("Antenna");
            Strength = decoder.ReadInt32("Strength");
            Timestamp = decoder.ReadDateTime("Timestamp");
            CurrentPowerLevel = decoder.ReadInt32("CurrentPowerLevel");
            decoder.PopNamespace();
        }
        
        /// <summary>
        /// The result comes from a chain of early exits: the same reference returns true, then a
        /// failed cast returns false, then the first unequal field returns false.
        /// </summary>
        public virtual bool IsEqual(NormeTra.UaBase.IEncodeable encodeable) {
            if (object.ReferenceEquals(this, encodeable)) {
                return true;
            }
            // The as-cast yields null both for a null argument and for an unrelated type, so both
            // cases return false here; a subclass instance still passes the cast.
            RfidSighting value = encodeable as RfidSighting;
            if ((value == null)) {
                return false;
            }
            // Fields are compared in declaration order. For example, two sightings that differ
            // only in Strength pass the Antenna check and fail at this next step.
            if (!NormeTra.UaBase.TypeUtils.IsEqual(m_Antenna, value.m_Antenna)) {
                return false;
            }
            if (!NormeTra.UaBase.TypeUtils.IsEqual(m_Strength, value.m_Strength)) {
                return false;
            }
            if (!NormeTra.UaBase.TypeUtils.IsEqual(m_Timestamp, value.m_Timestamp)) {
                return false;
            }
            if (!NormeTra.UaBase.TypeUtils.IsEqual(m_CurrentPowerLevel, value.m_CurrentPowerLevel)) {
                return false;
            }
            return true;
        }
        
        /// <summary>
        /// MemberwiseClone makes a shallow copy without running the constructor; each field is then
        /// reassigned from the TypeUtils.Clone result, cast back to the field's type.
        /// </summary>
        public virtual object Clone() {
            AIM.AutoId.RfidSighting clone = ((AIM.AutoId.RfidSighting)(this.MemberwiseClone()));
            clone.m_Antenna = ((int)(NormeTra.UaBase.TypeUtils.Clone(m_Antenna)));
            clone.m_Strength = ((int)(NormeTra.UaBase.TypeUtils.Clone(m_Strength)));
            // The Timestamp value is boxed into TypeUtils.Clone and unboxed back to DateTime, so
            // the returned object must be a DateTime or the cast throws.
            clone.m_Timestamp = ((System.DateTime)(NormeTra.UaBase.TypeUtils.Clone(m_Timestamp)));
            clone.m_CurrentPowerLevel = ((int)(NormeTra.UaBase.TypeUtils.Clone(m_CurrentPowerLevel)));
            return clone;
        }
    }

                #pragma warning restore 1591

                #endregion
            #region Rotation Class

                #pragma warning disable 1591

    /// <summary>
    /// Rotation holds three doubles with the same serialization, equality and clone pattern as
    /// RfidSighting.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "http://opcfoundation.org/UA/AutoID/")]
    public class Rotation : NormeTra.UaBase.IEncodeable, System.ICloneable {
        
        private double m_Yaw;
        
        private double m_Pitch;
        
        private double m_Roll;
        
        public Rotation() {
            Initialize();
        }
        
        /// <summary>
        /// As in RfidSighting, this callback runs Initialize because data-contract deserialization
        /// skips the constructor; absent angles stay 0.
        /// </summary>
        [System.Runtime.Serialization.OnDeserializing()]
        private void Initialize(System.Runtime.Serialization.StreamingContext context) {
            Initialize();
        }
        [System.Runtime.Serialization.DataMemberAttribute(Name = "Yaw", IsRequired = false, Order = 1)]
        public double Yaw {
            get {
                return m_Yaw;
            }
            set {
                m_Yaw = value;
            }
        }
        [System.Runtime.Serialization.DataMemberAttribute(Name = "Pitch", IsRequired = false, Order = 2)]
        public double Pitch {
            get {
                return m_Pitch;
            }
            set {
                m_Pitch = value;
            }
        }
        [System.Runtime.Serialization.DataMemberAttribute(Name = "Roll", IsRequired = false, Order = 3)]
        public double Roll {
            get {
                return m_Roll;
            }
            set {
                m_Roll = value;
            }
        }
        
        /// <summary>
        /// All three angles start at 0.0, so a fresh Rotation and one decoded from an empty data
        /// contract compare equal.
        /// </summary>
        private void Initialize() {
            m_Yaw = ((double)(0));
            m_Pitch = ((double)(0));
            m_Roll = ((double)(0));
        }
        
        public virtual NormeTra.UaBase.ExpandedNodeId TypeId {
            get {
                return DataTypeIds.Rotation;
            }
        }
        
        public virtual NormeTra.UaBase.ExpandedNodeId BinaryEncodingId {
            get {
                return ObjectIds.Rotation_Encoding_DefaultBinary;
            }
        }
        
        public virtual NormeTra.UaBase.ExpandedNodeId XmlEncodingId {
            get {
                return ObjectIds.Rotation_Encoding_DefaultXml;
            }
        }
        
        /// <summary>
        /// Yaw, Pitch and Roll are written as doubles in that order; Decode relies on the same
        /// order.
        /// </summary>
        public virtual void Encode(NormeTra.UaBase.IEncoder encoder) {
            encoder.PushNamespace("http://opcfoundation.org/UA/AutoID/Types.xsd");
            encoder.WriteDouble("Yaw", Yaw);
            encoder.WriteDouble("Pitch", Pitch);
            encoder.WriteDouble("Roll", Roll);
            encoder.PopNamespace();
        }
        
        /// <summary>
        /// Reads mirror Encode one-for-one inside the same pushed namespace.
        /// </summary>
        public virtual void Decode(NormeTra.UaBase.IDecoder decoder) {
            decoder.PushNamespace("http://opcfoundation.org/UA/AutoID/Types.xsd");
            Yaw = decoder.ReadDouble("Yaw");
            Pitch = decoder.ReadDouble("Pitch");
            Roll = decoder.ReadDouble("Roll");
            decoder.PopNamespace();
        }
        
        /// <summary>
        /// Angles are compared with TypeUtils.IsEqual rather than ==, so what counts as equal for
        /// doubles is decided there.
        /// </summary>
        public virtual bool IsEqual(NormeTra.UaBase.IEncodeable encodeable) {
            if (object.ReferenceEquals(this, encodeable)) {
                return true;
            }
            Rotation value = encodeable as Rotation;
            if ((value == null)) {
                return false;
            }
            if (!NormeTra.UaBase.TypeUtils.IsEqual(m_Yaw, value.m_Yaw)) {
                return false;
            }
            if (!NormeTra.UaBase.TypeUtils.IsEqual(m_Pitch, value.m_Pitch)) {
                return false;
            }
            if (!NormeTra.UaBase.TypeUtils.IsEqual(m_Roll, value.m_Roll)) {
                return false;
            }
            return true;
        }
        
        /// <summary>
        /// Each double is passed through TypeUtils.Clone and cast back, so the clone has its own
        /// fields once the assignments complete.
        /// </summary>
        public virtual object Clone() {
            AIM.AutoId.Rotation clone = ((AIM.AutoId.Rotation)(this.MemberwiseClone()));
            clone.m_Yaw = ((double)(NormeTra.UaBase.TypeUtils.Clone(m_Yaw)));
            clone.m_Pitch = ((double)(NormeTra.UaBase.TypeUtils.Clone(m_Pitch)));
            clone.m_Roll = ((double)(NormeTra.UaBase.TypeUtils.Clone(m_Roll)));
            return clone;
        }
    }

                #pragma warning restore 1591

                #endregion
            #region ScanDataEpc Class

                #pragma warning disable 1591

    /// <summary>
    /// ScanDataEpc holds two 16-bit words around a byte array, followed by a third word; of its
    /// fields only UId is a reference type.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Namespace = "http://opcfoundation.org/UA/AutoID/")]
    public class ScanDataEpc : NormeTra.UaBase.IEncodeable, System.ICloneable {
        
        private ushort m_PC;
        
        /// <summary>
        /// UId is the one field that can be null, and it starts as null after Initialize.
        /// </summary>
        private byte[] m_UId;
        
        private ushort m_XPC_W1;
        
        private ushort m_XPC_W2;
        
        public ScanDataEpc() {
            Initialize();
        }
        
        /// <summary>
        /// Runs Initialize before data-contract members are read, so a missing UId stays null and
        /// missing words stay 0.
        /// </summary>
        [System.Runtime.Serialization.OnDeserializing()]
        private void Initialize(System.Runtime.Serialization.StreamingContext context) {
            Initialize();
        }
        [System.Runtime.Serialization.DataMemberAttribute(Name = "PC", IsRequired = false, Order = 1)]
        public ushort PC {
            get {
                return m_PC;
            }
            set {
                m_PC = value;
            }
        }
        [System.Runtime.Serialization.DataMemberAttribute(Name = "UId", IsRequired = false, Order = 2)]
        public byte[] UId {
            get {
                return m_UId;
            }
            set {
                m_UId = value;
            }
        }
        [System.Runtime.Serialization.DataMemberAttribute(Name = "XPC_W1", IsRequired = false, Order = 3)]
        public ushort XPC_W1 {
            get {
                return m_XPC_W1;
            }
            set {
                m_XPC_W1 = value;
            }
        }
        [System.Runtime.Serialization.DataMemberAttribute(Name = "XPC_W2", IsRequired = false, Order = 4)]
        public ushort XPC_W2 {
            get {
                return m_XPC_W2;
            }
            set {
                m_XPC_W2 = value;
            }
        }
        
        /// <summary>
        /// The ushort fields start at 0 and UId at null; Encode and IsEqual therefore receive a
        /// null array whenever UId was never set.
        /// </summary>
        private void Initialize() {
            m_PC = ((ushort)(0));
            m_UId = null;
            m_XPC_W1 = ((ushort)(0));
            m_XPC_W2 = ((ushort)(0));
        }
        
        public virtual NormeTra.UaBase.ExpandedNodeId TypeId {
            get {
                return DataTypeIds.ScanDataEpc;
            }
        }
        
        public virtual NormeTra.UaBase.ExpandedNodeId BinaryEncodingId {
            get {
                return ObjectIds.ScanDataEpc_Encoding_DefaultBinary;
            }
        }
        
        public virtual NormeTra.UaBase.ExpandedNodeId XmlEncodingId {
            get {
                return ObjectIds.ScanDataEpc_Encoding_DefaultXml;
            }
        }
        
        /// <summary>
        /// Field order is PC, UId, XPC_W1, XPC_W2, with UId written as a UA ByteString between the
        /// first and second words.
        /// </summary>
        public virtual void Encode(NormeTra.UaBase.IEncoder encoder) {
            encoder.PushNamespace("http://opcfoundation.org/UA/AutoID/Types.xsd");
            encoder.WriteUInt16("PC", PC);
            encoder.WriteByteString("UId", UId);
            encoder.WriteUInt16("XPC_W1", XPC_W1);
            encoder.WriteUInt16("XPC_W2", XPC_W2);
            encoder.PopNamespace();
        }
        
        /// <summary>
        /// Decode reads the four fields back in the order Encode wrote them, UId through
        /// ReadByteString, and all reads happen inside the pushed namespace.
        /// </summary>
        public virtual void Decode(NormeTra.UaBase.IDecoder decoder) {
            decoder.PushNamespace("http://opcfoundation.org/UA/AutoID/Types.xsd");
            PC = decoder.ReadUInt16("PC");
            UId = decoder.ReadByteString("UId");
            XPC_W1 = decoder.ReadUInt16("XPC_W1");
            XPC_W2 = decoder.ReadUInt16("XPC_W2");
            decoder.PopNamespace();
        }
        
        /// <summary>
        /// Like the other IsEqual methods, this exits at the first mismatch; UId is passed as an
        /// array to TypeUtils.IsEqual.
        /// </summary>
        public virtual bool IsEqual(NormeTra.UaBase.IEncodeable encodeable) {
            if (object.ReferenceEquals(this, encodeable)) {
                return true;
            }
            ScanDataEpc value = encodeable as ScanDataEpc;
            if ((value == null)) {
                return false;
            }
            if (!NormeTra.UaBase.TypeUtils.IsEqual(m_PC, value.m_PC)) {
                return false;
            }
            // Here a byte array is passed, so a reference check alone is not used; what counts as
            // equal, including the null cases, is left to TypeUtils.IsEqual.
            if (!NormeTra.UaBase.TypeUtils.IsEqual(m_UId, value.m_UId)) {
                return false;
            }
            if (!NormeTra.UaBase.TypeUtils.IsEqual(m_XPC_W1, value.m_XPC_W1)) {
                return false;
            }
            if (!NormeTra.UaBase.TypeUtils.IsEqual(m_XPC_W2, value.m_XPC_W2)) {
                return false;
            }
            return true;
        }
        
        /// <summary>
        /// After MemberwiseClone the clone's UId refers to the same array as the original until the
        /// next lines replace it.
        /// </summary>
        public virtual object Clone() {
            AIM.AutoId.ScanDataEpc clone = ((AIM.AutoId.ScanDataEpc)(this.MemberwiseClone()));
            clone.m_PC = ((ushort)(NormeTra.UaBase.TypeUtils.Clone(m_PC)));
            // The UId array is replaced with whatever TypeUtils.Clone returns for it, cast to
            // byte[]; the three ushort fields only box and unbox.
            clone.m_UId = ((byte[])(NormeTra.UaBase.TypeUtils.Clone(m_UId)));
            clone.m_XPC_W1 = ((ushort)(NormeTra.UaBase.TypeUtils.Clone(m_XPC_W1)));
            clone.m_XPC_W2 = ((ushort)(NormeTra.UaBase.TypeUtils.Clone(m_XPC_W2)));
            return clone;
        }
    }

                #pragma warning restore 1591

                #endregion
}
