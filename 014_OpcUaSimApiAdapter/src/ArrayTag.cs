/*
 * Exposes one element of an array-valued node as its own tag, named by its index such as "[2]",
 * and picks that element out of each value read for the node.
 */
using System;
using OpcUaSimApi.Base;

namespace OpcUaSimApi.Adapter
{
    public class ArrayTag : Tag
    {
        public ArrayTag(ITagIO tagIO, NormeTra.UaBase.NodeId nodeId, int position, int arrayLength) : base($"[{position}]", tagIO, nodeId)
        {
            if (arrayLength < 1) throw new ArgumentOutOfRangeException(nameof(arrayLength));
            if (position < 0 || position >= arrayLength) throw new ArgumentOutOfRangeException(nameof(position));

            Position = position;
            ArrayLength = arrayLength;
        }

        public override object GetValue(object value)
        {
            // Yields null instead of throwing when the value is not an array or is shorter than
            // expected, for example Position 3 against a two-element array.
            if (!(value is Array values) || Position >= values.Length) return null;
            return values.GetValue(Position);
        }

        public int Position { get; }

        public int ArrayLength { get; }
    }
}
