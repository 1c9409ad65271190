// Stand-in for an AutoId RFID reader device (no device here): the reader's state, the tags in its field
// with their memory, and the scans (single, timed and continuous) over those tags.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading;
using AIM.AutoId;

namespace AutoIdReader
{
    /// <summary>
    /// A transponder in the reader's field.
    /// </summary>
    public sealed class SimulatedTag
    {
        public byte[] Identifier;
        public byte[] Memory;
        public int Antenna;
        public int Rssi;
    }

    /// <summary>
    /// One simulated RFID reader.
    /// </summary>
    public sealed class SimulatedReader
    {
        /// <summary>
        /// One scan cycle over the field takes this long (ms).
        /// </summary>
        public const int CycleTime = 50;

        /// <summary>
        /// A continuous scan reports one tag this often (ms).
        /// </summary>
        public const int ScanInterval = 200;

        public const int AntennaCount = 4;
        public const int MemorySize = 64;

        private readonly object m_lock = new object();
        private Timer m_scanTimer;
        private int m_nextTag;

        public SimulatedReader(string name, int seed, int tagCount)
        {
            DeviceName = name;
            SerialNumber = "SN-" + seed.ToString("D6");
            Antenna = 1;
            Tags = new List<SimulatedTag>();
            StatusTime = DateTime.UtcNow;
            LastScanTime = DateTime.UtcNow;

            Random random = new Random(seed);

            for (int ii = 0; ii < tagCount; ii++)
            {
                SimulatedTag tag = new SimulatedTag { Identifier = new byte[12], Memory = new byte[MemorySize], Antenna = 1 + ii % 2, Rssi = -40 - random.Next(30) };
                random.NextBytes(tag.Identifier);
                random.NextBytes(tag.Memory);
                Tags.Add(tag);
            }
        }

        public string DeviceName { get; set; }
        public string SerialNumber { get; private set; }
        public int Antenna { get; set; }
        public List<SimulatedTag> Tags { get; private set; }

        public DeviceStatusEnumeration Status { get; private set; }
        public DateTime StatusTime { get; private set; }

        public byte[] LastScanData { get; private set; }
        public int LastScanAntenna { get; private set; }
        public int LastScanRssi { get; private set; }
        public DateTime LastScanTime { get; private set; }

        private void SetStatus(DeviceStatusEnumeration status)
        {
            Status = status;
            StatusTime = DateTime.UtcNow;
        }

        private void Sight(SimulatedTag tag)
        {
            LastScanData = tag.Identifier;
            LastScanAntenna = tag.Antenna;
            LastScanRssi = tag.Rssi;
            LastScanTime = DateTime.UtcNow;
        }

        /// <summary>
        /// Whether a scan limited by duration (ms) and cycles (0: no limit of that kind; both 0: one cycle) goes on.
        /// </summary>
        private static bool GoesOn(int cycle, Stopwatch time, double duration, int cycles)
        {
            if (duration <= 0 && cycles <= 0) return cycle < 1;
            return (cycles <= 0 || cycle < cycles) && (duration <= 0 || time.ElapsedMilliseconds < duration);
        }

        /// <summary>
        /// Scans cycle by cycle until the limits (or, dataAvailable, until tags are found); returns the tags seen.
        /// </summary>
        public AutoIdOperationStatusEnumeration Scan(double duration, int cycles, bool dataAvailable, List<SimulatedTag> seen)
        {
            lock (m_lock)
            {
                if (Status != DeviceStatusEnumeration.Idle) return AutoIdOperationStatusEnumeration.DEVICE_NOT_READY;
                SetStatus(DeviceStatusEnumeration.Scanning);
            }

            Stopwatch time = Stopwatch.StartNew();

            for (int cycle = 0; GoesOn(cycle, time, duration, cycles) && !(dataAvailable && seen.Count > 0); cycle++)
            {
                Thread.Sleep(CycleTime);

                lock (m_lock)
                {
                    foreach (SimulatedTag tag in Tags.Where(t => !seen.Contains(t)))
                    {
                        seen.Add(tag);
                        Sight(tag);
                    }
                }
            }

            lock (m_lock) SetStatus(DeviceStatusEnumeration.Idle);
            return seen.Count > 0 ? AutoIdOperationStatusEnumeration.SUCCESS : AutoIdOperationStatusEnumeration.NO_IDENTIFIER;
        }

        /// <summary>
        /// Starts scanning in the background: one tag each ScanInterval, until ScanStop, the limits or (dataAvailable) the first tag.
        /// </summary>
        public AutoIdOperationStatusEnumeration ScanStart(double duration, int cycles, bool dataAvailable)
        {
            lock (m_lock)
            {
                if (Status != DeviceStatusEnumeration.Idle) return AutoIdOperationStatusEnumeration.DEVICE_NOT_READY;

                SetStatus(DeviceStatusEnumeration.Scanning);
                Stopwatch time = Stopwatch.StartNew();
                int cycle = 0;

                Timer timer = null;
                timer = new Timer(state =>
                {
                    lock (m_lock)
                    {
                        // a tick of a scan that was stopped already.
                        if (m_scanTimer != timer) return;

                        if (Tags.Count > 0)
                        {
                            Sight(Tags[m_nextTag++ % Tags.Count]);
                        }

                        cycle++;

                        if ((dataAvailable && Tags.Count > 0) || ((duration > 0 || cycles > 0) && !GoesOn(cycle, time, duration, cycles)))
                        {
                            StopScanning();
                        }
                    }
                });

                m_scanTimer = timer;
                timer.Change(ScanInterval, ScanInterval);
                return AutoIdOperationStatusEnumeration.SUCCESS;
            }
        }

        public AutoIdOperationStatusEnumeration ScanStop()
        {
            lock (m_lock)
            {
                if (m_scanTimer != null) StopScanning();
                return AutoIdOperationStatusEnumeration.SUCCESS;
            }
        }

        private void StopScanning()
        {
            m_scanTimer.Dispose();
            m_scanTimer = null;
            SetStatus(DeviceStatusEnumeration.Idle);
        }

        /// <summary>
        /// The tag with the identifier; an empty identifier means the first tag in the field.
        /// </summary>
        private SimulatedTag Find(byte[] identifier)
        {
            return Tags.FirstOrDefault(t => identifier == null || identifier.Length == 0 || t.Identifier.SequenceEqual(identifier));
        }

        public AutoIdOperationStatusEnumeration ReadTag(byte[] identifier, int offset, int length, out byte[] data)
        {
            data = new byte[0];

            lock (m_lock)
            {
                SimulatedTag tag = Find(identifier);
                if (tag == null) return AutoIdOperationStatusEnumeration.NO_IDENTIFIER;
                if (offset < 0 || length < 0 || offset + length > tag.Memory.Length) return AutoIdOperationStatusEnumeration.OUT_OF_RANGE_ERROR;

                data = new byte[length];
                Array.Copy(tag.Memory, offset, data, 0, length);
                return AutoIdOperationStatusEnumeration.SUCCESS;
            }
        }

        public AutoIdOperationStatusEnumeration WriteTag(byte[] identifier, int offset, byte[] data)
        {
            lock (m_lock)
            {
                SimulatedTag tag = Find(identifier);
                if (tag == null) return AutoIdOperationStatusEnumeration.NO_IDENTIFIER;
                if (offset < 0 || offset + data.Length > tag.Memory.Length) return AutoIdOperationStatusEnumeration.OUT_OF_RANGE_ERROR;

                Array.Copy(data, 0, tag.Memory, offset, data.Length);
                return AutoIdOperationStatusEnumeration.SUCCESS;
            }
        }
    }
}
