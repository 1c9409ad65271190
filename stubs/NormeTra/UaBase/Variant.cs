// Stand-in for the missing NormeTra UA SDK: values (BuiltInType, TypeInfo, ValueRanks, Variant, DataValue,
// TypeUtils), written from the callers in 012, 014, 015, 017, 018 and 020.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;

namespace NormeTra.UaBase
{
    #region BuiltInType Enumeration
    /// <summary>
    /// The UA built-in data types (numbered as on the wire); the abstract types follow.
    /// </summary>
    public enum BuiltInType
    {
        Null = 0,
        Boolean = 1,
        SByte = 2,
        Byte = 3,
        Int16 = 4,
        UInt16 = 5,
        Int32 = 6,
        UInt32 = 7,
        Int64 = 8,
        UInt64 = 9,
        Float = 10,
        Double = 11,
        String = 12,
        DateTime = 13,
        Guid = 14,
        ByteString = 15,
        XmlElement = 16,
        NodeId = 17,
        ExpandedNodeId = 18,
        StatusCode = 19,
        QualifiedName = 20,
        LocalizedText = 21,
        ExtensionObject = 22,
        DataValue = 23,
        Variant = 24,
        DiagnosticInfo = 25,
        Number = 26,
        Integer = 27,
        UInteger = 28,
        Enumeration = 29
    }
    #endregion

    #region ValueRanks Class
    /// <summary>
    /// The value ranks of variables.
    /// </summary>
    public static class ValueRanks
    {
        public const int ScalarOrOneDimension = -3;
        public const int Any = -2;
        public const int Scalar = -1;
        public const int OneOrMoreDimensions = 0;
        public const int OneDimension = 1;
        public const int TwoDimensions = 2;

        /// <summary>
        /// True if a value of rank 'actual' is allowed where rank 'expected' is declared.
        /// </summary>
        public static bool IsValid(int actual, int expected)
        {
            if (actual == expected || expected == Any)
            {
                return true;
            }

            switch (expected)
            {
                case ScalarOrOneDimension: return actual == Scalar || actual == OneDimension;
                case OneOrMoreDimensions: return actual >= OneDimension;
            }

            return false;
        }
    }
    #endregion

    #region TypeInfo Class
    /// <summary>
    /// The built-in type and value rank of a value.
    /// </summary>
    public class TypeInfo
    {
        public TypeInfo(BuiltInType builtInType, int valueRank)
        {
            BuiltInType = builtInType;
            ValueRank = valueRank;
        }

        public BuiltInType BuiltInType { get; private set; }

        public int ValueRank { get; private set; }

        /// <summary>
        /// Works out the type info of a .NET value (arrays give rank 1, or the array's rank).
        /// </summary>
        public static TypeInfo Construct(object value)
        {
            if (value == null)
            {
                return new TypeInfo(BuiltInType.Null, ValueRanks.Any);
            }

            Type type = value.GetType();

            if (type.IsArray && type != typeof(byte[]))
            {
                Array array = (Array)value;
                return new TypeInfo(TypeUtils.GetBuiltInType(type.GetElementType()), array.Rank);
            }

            if (value is IList && type.IsGenericType)
            {
                return new TypeInfo(TypeUtils.GetBuiltInType(type.GetGenericArguments()[0]), ValueRanks.OneDimension);
            }

            return new TypeInfo(TypeUtils.GetBuiltInType(type), ValueRanks.Scalar);
        }

        public override string ToString()
        {
            return (ValueRank >= 0) ? BuiltInType + "[]" : BuiltInType.ToString();
        }
    }
    #endregion

    #region Variant Struct
    /// <summary>
    /// A value of any built-in type, scalar or array.
    /// </summary>
    public struct Variant
    {
        public Variant(object value)
        {
            m_value = value;
            m_typeInfo = TypeInfo.Construct(value);
        }

        /// <summary>
        /// The wrapped value.
        /// </summary>
        public object Value
        {
            get { return m_value; }
        }

        /// <summary>
        /// The type info of the value.
        /// </summary>
        public TypeInfo TypeInfo
        {
            get { return m_typeInfo ?? TypeInfo.Construct(m_value); }
        }

        /// <summary>
        /// The built-in type of the value (of its elements for arrays).
        /// </summary>
        public BuiltInType DataType
        {
            get { return TypeInfo.BuiltInType; }
        }

        /// <summary>
        /// True if the value is an array.
        /// </summary>
        public bool IsArray
        {
            get { return TypeInfo.ValueRank >= ValueRanks.OneDimension; }
        }

        /// <summary>
        /// The number of elements of an array (-1 for a scalar).
        /// </summary>
        public int ArrayLength
        {
            get
            {
                ICollection collection = m_value as ICollection;
                return (IsArray && collection != null) ? collection.Count : -1;
            }
        }

        /// <summary>
        /// True if the value is an array of two or more dimensions.
        /// </summary>
        public bool IsMatrix
        {
            get { return TypeInfo.ValueRank >= ValueRanks.TwoDimensions; }
        }

        /// <summary>
        /// The length of each dimension of an array (null for a scalar).
        /// </summary>
        public int[] Dimensions
        {
            get
            {
                Array array = m_value as Array;

                if (IsArray && array != null)
                {
                    int[] dimensions = new int[array.Rank];

                    for (int ii = 0; ii < dimensions.Length; ii++)
                    {
                        dimensions[ii] = array.GetLength(ii);
                    }

                    return dimensions;
                }

                return IsArray ? new int[] { ArrayLength } : null;
            }
        }

        /// <summary>
        /// Converts the elements of an array (numbers or booleans) to floats.
        /// </summary>
        public float[] ToFloatArray()
        {
            List<float> values = new List<float>();

            foreach (object item in (IEnumerable)m_value)
            {
                values.Add(Convert.ToSingle(item, System.Globalization.CultureInfo.InvariantCulture));
            }

            return values.ToArray();
        }

        /// <summary>
        /// Converts the elements of an array to their text.
        /// </summary>
        public string[] ToStringArray()
        {
            List<string> values = new List<string>();

            foreach (object item in (IEnumerable)m_value)
            {
                values.Add(Convert.ToString(item, System.Globalization.CultureInfo.InvariantCulture));
            }

            return values.ToArray();
        }

        public override string ToString()
        {
            if (m_value == null)
            {
                return String.Empty;
            }

            IEnumerable enumerable = m_value as IEnumerable;

            if (enumerable != null && !(m_value is string) && !(m_value is byte[]))
            {
                List<string> items = new List<string>();

                foreach (object item in enumerable)
                {
                    items.Add(Convert.ToString(item, System.Globalization.CultureInfo.InvariantCulture));
                }

                return "{" + String.Join("|", items.ToArray()) + "}";
            }

            return Convert.ToString(m_value, System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Values of the built-in scalar types and arrays convert to a Variant implicitly.
        /// </summary>
        public static implicit operator Variant(bool value) { return new Variant(value); }
        public static implicit operator Variant(sbyte value) { return new Variant(value); }
        public static implicit operator Variant(byte value) { return new Variant(value); }
        public static implicit operator Variant(short value) { return new Variant(value); }
        public static implicit operator Variant(ushort value) { return new Variant(value); }
        public static implicit operator Variant(int value) { return new Variant(value); }
        public static implicit operator Variant(uint value) { return new Variant(value); }
        public static implicit operator Variant(long value) { return new Variant(value); }
        public static implicit operator Variant(ulong value) { return new Variant(value); }
        public static implicit operator Variant(float value) { return new Variant(value); }
        public static implicit operator Variant(double value) { return new Variant(value); }
        public static implicit operator Variant(string value) { return new Variant(value); }
        public static implicit operator Variant(DateTime value) { return new Variant(value); }
        public static implicit operator Variant(Array value) { return new Variant(value); }
        public static implicit operator Variant(StatusCode value) { return new Variant(value); }

        private object m_value;
        private TypeInfo m_typeInfo;
    }
    #endregion

    #region DataValue Class
    /// <summary>
    /// A value with its status and timestamps.
    /// </summary>
    public class DataValue
    {
        public DataValue()
        {
        }

        public DataValue(Variant value) : this(value, DateTime.MinValue)
        {
        }

        public DataValue(StatusCode statusCode)
        {
            StatusCode = statusCode;
        }

        public DataValue(Variant value, DateTime sourceTimestamp)
        {
            WrappedValue = value;
            SourceTimestamp = sourceTimestamp;
        }

        /// <summary>
        /// The value as a Variant.
        /// </summary>
        public Variant WrappedValue { get; set; }

        /// <summary>
        /// The value itself.
        /// </summary>
        public object Value
        {
            get { return WrappedValue.Value; }
            set { WrappedValue = new Variant(value); }
        }

        public StatusCode StatusCode { get; set; }

        public DateTime SourceTimestamp { get; set; }

        public DateTime ServerTimestamp { get; set; }

        /// <summary>
        /// The text of the value (so a DataType attribute reads as "i=11").
        /// </summary>
        public override string ToString()
        {
            return WrappedValue.ToString();
        }
    }
    #endregion

    #region TypeUtils Class
    /// <summary>
    /// Helpers for UA values.
    /// </summary>
    public static class TypeUtils
    {
        /// <summary>
        /// Returns the built-in type that a .NET type is carried as.
        /// </summary>
        public static BuiltInType GetBuiltInType(Type type)
        {
            if (type == null) return BuiltInType.Null;
            if (type.IsEnum) return BuiltInType.Enumeration;
            if (type == typeof(bool)) return BuiltInType.Boolean;
            if (type == typeof(sbyte)) return BuiltInType.SByte;
            if (type == typeof(byte)) return BuiltInType.Byte;
            if (type == typeof(short)) return BuiltInType.Int16;
            if (type == typeof(ushort)) return BuiltInType.UInt16;
            if (type == typeof(int)) return BuiltInType.Int32;
            if (type == typeof(uint)) return BuiltInType.UInt32;
            if (type == typeof(long)) return BuiltInType.Int64;
            if (type == typeof(ulong)) return BuiltInType.UInt64;
            if (type == typeof(float)) return BuiltInType.Float;
            if (type == typeof(double)) return BuiltInType.Double;
            if (type == typeof(string)) return BuiltInType.String;
            if (type == typeof(DateTime)) return BuiltInType.DateTime;
            if (type == typeof(Guid)) return BuiltInType.Guid;
            if (type == typeof(byte[])) return BuiltInType.ByteString;
            if (type == typeof(XmlElement)) return BuiltInType.XmlElement;
            if (type == typeof(NodeId)) return BuiltInType.NodeId;
            if (type == typeof(ExpandedNodeId)) return BuiltInType.ExpandedNodeId;
            if (type == typeof(StatusCode)) return BuiltInType.StatusCode;
            if (type == typeof(QualifiedName)) return BuiltInType.QualifiedName;
            if (type == typeof(LocalizedText)) return BuiltInType.LocalizedText;
            if (type == typeof(DataValue)) return BuiltInType.DataValue;
            if (type == typeof(Variant)) return BuiltInType.Variant;
            if (type == typeof(object)) return BuiltInType.Variant;
            return BuiltInType.ExtensionObject;
        }

        /// <summary>
        /// Returns the built-in type of a data type id (namespace 0 ids 1 to 25); other ids give Null.
        /// </summary>
        public static BuiltInType GetBuiltInType(NodeId dataTypeId)
        {
            if (!NodeId.IsNull(dataTypeId) && dataTypeId.NamespaceIndex == 0 && dataTypeId.IdType == IdType.Numeric)
            {
                uint id = (uint)dataTypeId.Identifier;

                if (id <= (uint)BuiltInType.DiagnosticInfo)
                {
                    return (BuiltInType)id;
                }
            }

            return BuiltInType.Null;
        }

        /// <summary>
        /// True for the integer and floating point types and the abstract number types.
        /// </summary>
        public static bool IsNumericType(BuiltInType builtInType)
        {
            return (builtInType >= BuiltInType.SByte && builtInType <= BuiltInType.Double)
                || (builtInType >= BuiltInType.Number && builtInType <= BuiltInType.UInteger);
        }

        /// <summary>
        /// The .NET type a built-in type is carried as (null if none).
        /// </summary>
        public static Type GetSystemType(BuiltInType builtInType)
        {
            switch (builtInType)
            {
                case BuiltInType.Boolean: return typeof(bool);
                case BuiltInType.SByte: return typeof(sbyte);
                case BuiltInType.Byte: return typeof(byte);
                case BuiltInType.Int16: return typeof(short);
                case BuiltInType.UInt16: return typeof(ushort);
                case BuiltInType.Int32: return typeof(int);
                case BuiltInType.UInt32: return typeof(uint);
                case BuiltInType.Int64: return typeof(long);
                case BuiltInType.UInt64: return typeof(ulong);
                case BuiltInType.Float: return typeof(float);
                case BuiltInType.Double: return typeof(double);
                case BuiltInType.String: return typeof(string);
                case BuiltInType.DateTime: return typeof(DateTime);
                case BuiltInType.Guid: return typeof(Guid);
                case BuiltInType.ByteString: return typeof(byte[]);
                case BuiltInType.NodeId: return typeof(NodeId);
                case BuiltInType.StatusCode: return typeof(StatusCode);
                case BuiltInType.QualifiedName: return typeof(QualifiedName);
                case BuiltInType.LocalizedText: return typeof(LocalizedText);
                default: return null;
            }
        }

        /// <summary>
        /// The default value of a built-in type (zero, false, empty ids; null for reference types).
        /// </summary>
        public static object GetDefaultValue(BuiltInType builtInType)
        {
            if (builtInType == BuiltInType.NodeId)
            {
                return NodeId.Null;
            }

            Type type = GetSystemType(builtInType);
            return (type != null && type.IsValueType) ? Activator.CreateInstance(type) : null;
        }

        /// <summary>
        /// Converts a value to the .NET type of a built-in type; throws InvalidCastException if it cannot.
        /// </summary>
        public static object Cast(object value, BuiltInType builtInType)
        {
            Type type = GetSystemType(builtInType);

            if (value == null || type == null || type.IsInstanceOfType(value))
            {
                return value;
            }

            try
            {
                switch (builtInType)
                {
                    case BuiltInType.Guid: return new Guid(value.ToString());
                    case BuiltInType.NodeId: return NodeId.Parse(value.ToString());
                    case BuiltInType.QualifiedName: return QualifiedName.Parse(value.ToString());
                    case BuiltInType.LocalizedText: return new LocalizedText(value.ToString());
                    case BuiltInType.StatusCode: return new StatusCode(Convert.ToUInt32(value, System.Globalization.CultureInfo.InvariantCulture));
                    default: return Convert.ChangeType(value, type, System.Globalization.CultureInfo.InvariantCulture);
                }
            }
            catch (Exception e)
            {
                throw new InvalidCastException("Cannot cast " + value + " to " + builtInType + ".", e);
            }
        }

        /// <summary>
        /// True if two values are equal; arrays and lists element by element.
        /// </summary>
        public static bool IsEqual(object value1, object value2)
        {
            if (Object.ReferenceEquals(value1, value2))
            {
                return true;
            }

            if (value1 == null || value2 == null)
            {
                return false;
            }

            IEncodeable encodeable = value1 as IEncodeable;

            if (encodeable != null)
            {
                return encodeable.IsEqual(value2 as IEncodeable);
            }

            IEnumerable list1 = value1 as IEnumerable;
            IEnumerable list2 = value2 as IEnumerable;

            if (list1 != null && list2 != null && !(value1 is string))
            {
                IEnumerator e1 = list1.GetEnumerator();
                IEnumerator e2 = list2.GetEnumerator();

                while (true)
                {
                    bool more1 = e1.MoveNext();

                    if (more1 != e2.MoveNext())
                    {
                        return false;
                    }

                    if (!more1)
                    {
                        return true;
                    }

                    if (!IsEqual(e1.Current, e2.Current))
                    {
                        return false;
                    }
                }
            }

            return value1.Equals(value2);
        }

        /// <summary>
        /// Returns a deep copy of a value: ICloneable values are cloned, arrays element by element,
        /// immutable values are returned as they are.
        /// </summary>
        public static object Clone(object value)
        {
            if (value == null)
            {
                return null;
            }

            Array array = value as Array;

            if (array != null)
            {
                Array copy = (Array)array.Clone();

                if (!array.GetType().GetElementType().IsValueType)
                {
                    for (int ii = 0; ii < array.Length; ii++)
                    {
                        copy.SetValue(Clone(array.GetValue(ii)), ii);
                    }
                }

                return copy;
            }

            ICloneable cloneable = value as ICloneable;

            if (cloneable != null && !(value is string))
            {
                return cloneable.Clone();
            }

            return value;
        }
    }
    #endregion
}
