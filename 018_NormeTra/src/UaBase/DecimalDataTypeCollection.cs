using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Runtime.Serialization;

namespace NormeTra.UaBase
{
    #region DecimalDataTypeCollection Class
    /// <summary>
    /// A collection of DecimalDataType objects.
    /// </summary>
    [CollectionDataContract(Name="ListOfDecimalDataType", Namespace="http://opcfoundation.org/UA/2008/02/Types.xsd", ItemName="DecimalDataType")]
    public class DecimalDataTypeCollection : List<DecimalDataType>, ICloneable
    {
        #region Constructors
        /// <summary>
        /// Initializes the collection.
        /// </summary>
        public DecimalDataTypeCollection() {}

        /// <summary>
        /// Initializes the collection with the specified capacity.
        /// </summary>
        public DecimalDataTypeCollection(int capacity) : base(capacity) {}

        /// <summary>
        /// Initializes the collection with the specified collection.
        /// </summary>
        public DecimalDataTypeCollection(IEnumerable<DecimalDataType> collection) : base(collection) {}
        #endregion

        #region Static Operators
        /// <summary>
        /// Converts an array to a collection.
        /// </summary>
        public static implicit operator DecimalDataTypeCollection(DecimalDataType[] values)
        {
            // A null array yields an empty collection, never null, so implicit conversion always
            // gives a usable list.
            if (values != null)
            {
                return new DecimalDataTypeCollection(values);
            }

            return new DecimalDataTypeCollection();
        }

        /// <summary>
        /// Converts a collection to an array.
        /// </summary>
        public static explicit operator DecimalDataType[](DecimalDataTypeCollection values)
        {
            // Unlike the implicit direction, a null collection maps back to a null array rather
            // than an empty one.
            if (values != null)
            {
                // ToArray copies the list, so later changes to the collection do not show in the
                // returned array.
                return values.ToArray();
            }

            return null;
        }
        #endregion
        
        #region ICloneable Methods
        /// <summary>
        /// Creates a deep copy of the collection.
        /// </summary>
        public object Clone()
        {
            // Pre-sizing to Count avoids regrowth while copying; the clone keeps the same item
            // order as the source.
            DecimalDataTypeCollection clone = new DecimalDataTypeCollection(this.Count);

            for (int ii = 0; ii < this.Count; ii++)
            {
                // Each item goes through TypeUtils.Clone, so the copy holds new item objects
                // rather than shared references, and the result is cast back to DecimalDataType.
                clone.Add((DecimalDataType)UaBase.TypeUtils.Clone(this[ii]));
            }

            return clone;
        }
        #endregion
    }
    #endregion
}
