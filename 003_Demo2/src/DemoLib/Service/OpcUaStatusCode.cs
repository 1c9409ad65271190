using System;
using System.Collections.ObjectModel;
using AIM.AutoId;
using DemoLib.Model;
using NormeTra.UaBase;

namespace DemoLib.Service
{
    /// <summary>
    /// The result of a reader operation: the reader's operation status, or the UA status of a call that failed.
    /// Code 0 is success.
    /// </summary>
    public class OpcUaStatusCode
    {
        public OpcUaStatusCode(uint code, string name)
        {
            Code = code;
            Name = name;
        }

        internal OpcUaStatusCode(AutoIdOperationStatusEnumeration status) : this((uint)status, status.ToString())
        {
        }

        internal OpcUaStatusCode(StatusCode status) : this(status.Code, status.ToString())
        {
        }

        public uint Code { get; private set; }
        public string Name { get; private set; }

        public bool IsGood
        {
            get { return Code == 0; }
        }

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>
    /// The tags of a scan and the reader's operation status (empty when it succeeded).
    /// </summary>
    public class OpcUaServiceScanResult
    {
        public OpcUaServiceScanResult()
        {
            Tags = new ObservableCollection<RfidTag>();
        }

        public ObservableCollection<RfidTag> Tags { get; private set; }
        public string Status { get; set; }
    }

    /// <summary>
    /// A service call that could not be made or that the reader refused.
    /// </summary>
    public class OpcUaServiceException : Exception
    {
        public OpcUaServiceException(string message) : base(message)
        {
        }

        public OpcUaServiceException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
