using System;

namespace DemoLib.Model
{
    /// <summary>
    /// What a reader event tells: where from, when, how severe and what.
    /// </summary>
    public class EventInfoArgs : EventArgs
    {
        public EventInfoArgs(string source, DateTime time, ushort severity, string message)
        {
            Source = source;
            Time = time;
            Severity = severity;
            Message = message;
        }

        public string Source { get; private set; }
        public DateTime Time { get; private set; }
        public ushort Severity { get; private set; }
        public string Message { get; private set; }
    }

    /// <summary>
    /// A reader event with the tag it reports (null when none).
    /// </summary>
    public class ReaderEvent : EventInfoArgs
    {
        public ReaderEvent(string source, DateTime time, ushort severity, string message, RfidTag tag)
            : base(source, time, severity, message)
        {
            Tag = tag;
        }

        public RfidTag Tag { get; private set; }
    }

    /// <summary>
    /// The states in a reader's DeviceStatus variable.
    /// </summary>
    public enum DeviceStatus
    {
        Idle = 0,
        Error = 1,
        Scanning = 2,
        DeviceBusy = 3
    }
}
