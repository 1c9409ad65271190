/*
 * Types for DDE poke writes: a format selector, a byte-packed header struct, and a pair of format
 * and raw data bytes.
 */
using System;
using NDde;
using NDde.Client;
using System.Runtime.InteropServices;

namespace galteTo
{
    public enum DDE_POKE_FORMAT
    {
        NUM = 1,
        STR = 2,

    }

    /// <summary>
    /// Pack = 1 with sequential layout keeps the four 16-bit fields back to back, giving 8 bytes
    /// with no padding.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1)]
    struct stDDEPOKE
    {
        public UInt16 unused;
        public UInt16 fRelease;
        public UInt16 fReserved;
        public UInt16 usFlags;
    }

    public struct stDDEWriteData
    {
        public DDE_POKE_FORMAT inFormat;
        public byte[] byData;
    }
}
