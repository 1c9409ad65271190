using System;
using AIM.AutoId;

namespace DemoLib.Model
{
    /// <summary>
    /// A transponder seen by a reader: its EPC data and where it was seen.
    /// </summary>
    public class RfidTag
    {
        public RfidTag(byte[] identifier, RfidSighting sighting)
        {
            Epc = new ScanDataEpc { UId = identifier };
            Sighting = sighting;
        }

        public ScanDataEpc Epc { get; private set; }

        /// <summary>
        /// Antenna, strength and time of the sighting (null when unknown).
        /// </summary>
        public RfidSighting Sighting { get; private set; }

        public byte[] Identifier
        {
            get { return Epc.UId; }
        }

        /// <summary>
        /// The identifier in hexadecimal.
        /// </summary>
        public string IdentiferString
        {
            get { return BitConverter.ToString(Epc.UId ?? new byte[0]).Replace("-", String.Empty); }
        }

        public override string ToString()
        {
            return IdentiferString;
        }
    }
}
