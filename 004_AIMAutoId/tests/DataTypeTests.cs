/*
 * Checks the AutoId data types RfidSighting, Rotation and ScanDataEpc: that encoding and then
 * decoding gives back an equal value, and how Clone and IsEqual behave. FieldQueue serves as both
 * encoder and decoder. It records each written field under its current namespace and hands the
 * fields back in the same order, so a Decode that reads in another order, under another name or
 * namespace, or as another type fails. Any fields left unread show up in Count.
 */
using System;
using System.Collections.Generic;
using AIM.AutoId;
using NormeTra.UaBase;
using Xunit;

namespace AIMAutoId.Tests
{
    public class DataTypeTests
    {
        /// <summary>
        /// Keeps the written fields in order; reading checks each field's namespace and name.
        /// </summary>
        private sealed class FieldQueue : IEncoder, IDecoder
        {
            /// <summary>
            /// Each entry pairs a "namespace#field" key with the boxed value.
            /// </summary>
            private readonly Queue<Tuple<string, object>> m_fields = new Queue<Tuple<string, object>>();
            /// <summary>
            /// The innermost pushed namespace qualifies the fields; Peek throws on an empty stack,
            /// so writing or reading outside any PushNamespace fails.
            /// </summary>
            private readonly Stack<string> m_namespaces = new Stack<string>();

            public int Count { get { return m_fields.Count; } }

            public void PushNamespace(string namespaceUri) { m_namespaces.Push(namespaceUri); }
            public void PopNamespace() { m_namespaces.Pop(); }

            private void Write(string name, object value) { m_fields.Enqueue(Tuple.Create(m_namespaces.Peek() + "#" + name, value)); }

            /// <summary>
            /// The stored value is unboxed to T, which must be its exact type. Example: an int
            /// written with WriteInt32 and read back with ReadUInt16 passes the name check but
            /// throws InvalidCastException.
            /// </summary>
            private T Read<T>(string name)
            {
                Tuple<string, object> field = m_fields.Dequeue();
                Assert.Equal(field.Item1, m_namespaces.Peek() + "#" + name);
                return (T)field.Item2;
            }

            public void WriteInt32(string fieldName, int value) { Write(fieldName, value); }
            public void WriteUInt16(string fieldName, ushort value) { Write(fieldName, value); }
            public void WriteDouble(string fieldName, double value) { Write(fieldName, value); }
            public void WriteDateTime(string fieldName, DateTime value) { Write(fieldName, value); }
            public void WriteByteString(string fieldName, byte[] value) { Write(fieldName, value); }
            public int ReadInt32(string fieldName) { return Read<int>(fieldName); }
            public ushort ReadUInt16(string fieldName) { return Read<ushort>(fieldName); }
            public double ReadDouble(string fieldName) { return Read<double>(fieldName); }
            public DateTime ReadDateTime(string fieldName) { return Read<DateTime>(fieldName); }
            public byte[] ReadByteString(string fieldName) { return Read<byte[]>(fieldName); }
        }

        [Fact]
        public void EncodedValuesDecodeBackEqual()
        {
            IEncodeable[] values =
            {
                new RfidSighting { Antenna = 2, Strength = -51, Timestamp = new DateTime(2026, 12, 15, 8, 0, 0, DateTimeKind.Utc), CurrentPowerLevel = 27 },
                new Rotation { Yaw = 90.5, Pitch = -3.25, Roll = 180 },
                new ScanDataEpc { PC = 0x3000, UId = new byte[] { 0xE2, 0x00, 0x34, 0x12 }, XPC_W1 = 1, XPC_W2 = 2 }
            };

            foreach (IEncodeable value in values)
            {
                FieldQueue fields = new FieldQueue();
                value.Encode(fields);

                // Each tested type needs a parameterless constructor for this.
                IEncodeable decoded = (IEncodeable)Activator.CreateInstance(value.GetType());
                decoded.Decode(fields);

                // Zero means Decode read exactly as many fields as Encode wrote.
                Assert.Equal(0, fields.Count);
                // The type name tells which value failed.
                Assert.True(decoded.IsEqual(value), value.GetType().Name);
            }
        }

        [Fact]
        public void CloneIsEqualAndIndependent()
        {
            ScanDataEpc epc = new ScanDataEpc { PC = 0x3000, UId = new byte[] { 1, 2, 3, 4 } };
            ScanDataEpc clone = (ScanDataEpc)epc.Clone();

            Assert.True(clone.IsEqual(epc));
            // Equality is by value: a separate array with the same bytes is equal.
            Assert.True(new ScanDataEpc { PC = 0x3000, UId = new byte[] { 1, 2, 3, 4 } }.IsEqual(epc));

            // The clone must hold its own UId array: changing its first byte leaves the original
            // at 1 and makes the two unequal.
            clone.UId[0] = 9;
            Assert.Equal(1, epc.UId[0]);
            Assert.False(clone.IsEqual(epc));

            RfidSighting sighting = new RfidSighting { Antenna = 1 };
            // A differing Strength, null, and another type all compare unequal.
            Assert.False(new RfidSighting { Antenna = 1, Strength = 5 }.IsEqual(sighting));
            Assert.False(sighting.IsEqual(null));
            Assert.False(sighting.IsEqual(new Rotation()));
        }
    }
}
