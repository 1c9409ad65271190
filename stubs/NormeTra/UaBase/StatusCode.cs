// Stand-in for the missing NormeTra UA SDK: the status code types (StatusCode, StatusCodes, StatusException)
// that 012, 014, 015, 017, 018 and 019 call. Written from their callers; only the codes they use.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;

namespace NormeTra.UaBase
{
    #region StatusCode Struct
    /// <summary>
    /// A UA status code: severity in the two top bits, the code in the upper 16 bits.
    /// </summary>
    public struct StatusCode : IEquatable<StatusCode>
    {
        #region Constructors
        /// <summary>
        /// Initializes the status code with a numeric code.
        /// </summary>
        public StatusCode(uint code) : this(code, null)
        {
        }

        /// <summary>
        /// Initializes the status code with a numeric code and a formatted message.
        /// </summary>
        public StatusCode(uint code, string format, params object[] args)
        {
            m_code = code;
            m_message = (format != null && args != null && args.Length > 0) ? String.Format(CultureInfo.InvariantCulture, format, args) : format;
            m_innerException = null;
        }

        /// <summary>
        /// Initializes the status code from an exception; a StatusException keeps its code.
        /// </summary>
        public StatusCode(Exception exception) : this(exception, StatusCodes.Bad, null)
        {
        }

        /// <summary>
        /// Initializes the status code from an exception with a default code and a message.
        /// </summary>
        public StatusCode(Exception exception, uint defaultCode, string format, params object[] args) : this(defaultCode, format, args)
        {
            StatusException statusException = exception as StatusException;

            if (statusException != null)
            {
                m_code = statusException.StatusCode.Code;
            }

            if (m_message == null && exception != null)
            {
                m_message = exception.Message;
            }

            m_innerException = exception;
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// The numeric code.
        /// </summary>
        public uint Code
        {
            get { return m_code; }
        }

        /// <summary>
        /// The message that goes with the code; the code's symbolic name if none was given.
        /// </summary>
        public string Message
        {
            get { return m_message ?? ToString(false); }
        }

        /// <summary>
        /// The exception the code was made from.
        /// </summary>
        public Exception InnerException
        {
            get { return m_innerException; }
        }

        /// <summary>
        /// True if the severity is not good.
        /// </summary>
        public bool IsNotGood
        {
            get { return (m_code & 0xC0000000) != 0; }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// True if the severity is good.
        /// </summary>
        public bool IsGood()
        {
            return (m_code & 0xC0000000) == 0;
        }

        /// <summary>
        /// True if the severity is bad.
        /// </summary>
        public bool IsBad()
        {
            return (m_code & 0x80000000) != 0;
        }

        /// <summary>
        /// True if the severity is uncertain.
        /// </summary>
        public bool IsUncertain()
        {
            return (m_code & 0xC0000000) == 0x40000000;
        }

        /// <summary>
        /// True if the severity of the code is good.
        /// </summary>
        public static bool IsGood(StatusCode code)
        {
            return code.IsGood();
        }

        /// <summary>
        /// True if the severity of the code is bad.
        /// </summary>
        public static bool IsBad(StatusCode code)
        {
            return code.IsBad();
        }

        /// <summary>
        /// Formats the code with its symbolic name, and the message if wanted.
        /// </summary>
        public string ToString(bool includeMessage)
        {
            string text = StatusCodes.GetName(m_code & 0xFFFF0000) ?? String.Format(CultureInfo.InvariantCulture, "0x{0:X8}", m_code);

            if (includeMessage && !String.IsNullOrEmpty(m_message))
            {
                text += " [" + m_message + "]";
            }

            return text;
        }

        /// <inheritdoc/>
        public override string ToString()
        {
            return ToString(false);
        }

        /// <inheritdoc/>
        public bool Equals(StatusCode other)
        {
            return m_code == other.m_code;
        }

        /// <inheritdoc/>
        public override bool Equals(object obj)
        {
            if (obj is StatusCode)
            {
                return Equals((StatusCode)obj);
            }

            if (obj is uint)
            {
                return m_code == (uint)obj;
            }

            return false;
        }

        /// <inheritdoc/>
        public override int GetHashCode()
        {
            return m_code.GetHashCode();
        }
        #endregion

        #region Operators
        /// <summary>
        /// Converts a numeric code.
        /// </summary>
        public static implicit operator StatusCode(uint code)
        {
            return new StatusCode(code);
        }

        /// <summary>
        /// Returns the numeric code.
        /// </summary>
        public static implicit operator uint(StatusCode code)
        {
            return code.m_code;
        }

        /// <summary>
        /// Compares the codes (messages are ignored).
        /// </summary>
        public static bool operator ==(StatusCode a, StatusCode b)
        {
            return a.m_code == b.m_code;
        }

        /// <summary>
        /// Compares the codes (messages are ignored).
        /// </summary>
        public static bool operator !=(StatusCode a, StatusCode b)
        {
            return a.m_code != b.m_code;
        }
        #endregion

        #region Private Fields
        private uint m_code;
        private string m_message;
        private Exception m_innerException;
        #endregion
    }
    #endregion

    #region StatusCodes Class
    /// <summary>
    /// The numeric values of the status codes that the SDK and its callers use.
    /// </summary>
    public static class StatusCodes
    {
        public const uint Good = 0x00000000;
        public const uint GoodNoData = 0x00A50000;
        public const uint Uncertain = 0x40000000;
        public const uint Bad = 0x80000000;
        public const uint BadUnexpectedError = 0x80010000;
        public const uint BadInternalError = 0x80020000;
        public const uint BadCommunicationError = 0x80050000;
        public const uint BadEncodingError = 0x80060000;
        public const uint BadTimeout = 0x800A0000;
        public const uint BadServiceUnsupported = 0x800B0000;
        public const uint BadShutdown = 0x800C0000;
        public const uint BadServerNotConnected = 0x800D0000;
        public const uint BadNothingToDo = 0x800F0000;
        public const uint BadTooManyOperations = 0x80100000;
        public const uint BadCertificateInvalid = 0x80120000;
        public const uint BadSecurityChecksFailed = 0x80130000;
        public const uint BadCertificateTimeInvalid = 0x80140000;
        public const uint BadCertificateUriInvalid = 0x80170000;
        public const uint BadCertificateUntrusted = 0x801A0000;
        public const uint BadUserAccessDenied = 0x801F0000;
        public const uint BadIdentityTokenInvalid = 0x80200000;
        public const uint BadIdentityTokenRejected = 0x80210000;
        public const uint BadSecurityModeRejected = 0x80540000;
        public const uint BadSessionIdInvalid = 0x80250000;
        public const uint BadSessionClosed = 0x80260000;
        public const uint BadSessionNotActivated = 0x80270000;
        public const uint BadNodeIdInvalid = 0x80330000;
        public const uint BadNodeIdUnknown = 0x80340000;
        public const uint BadAttributeIdInvalid = 0x80350000;
        public const uint BadIndexRangeInvalid = 0x80360000;
        public const uint BadDataEncodingInvalid = 0x80380000;
        public const uint BadNotReadable = 0x803A0000;
        public const uint BadNotWritable = 0x803B0000;
        public const uint BadOutOfRange = 0x803C0000;
        public const uint BadNoData = 0x809B0000;
        public const uint BadHistoryOperationUnsupported = 0x80720000;
        public const uint BadTypeMismatch = 0x80740000;
        public const uint BadMethodInvalid = 0x80750000;
        public const uint BadInvalidArgument = 0x80AB0000;
        public const uint BadContinuationPointInvalid = 0x804A0000;
        public const uint BadSubscriptionIdInvalid = 0x80280000;
        public const uint BadMonitoredItemIdInvalid = 0x80420000;
        public const uint BadNotConnected = 0x808A0000;
        public const uint BadConnectionClosed = 0x80AE0000;
        public const uint BadConfigurationError = 0x80890000;
        public const uint BadLicenseNotAvailable = 0x81100000;
        public const uint BadTcpEndpointUrlInvalid = 0x80830000;

        /// <summary>
        /// Returns the symbolic name of a code, or null if it is not one of the codes above.
        /// </summary>
        public static string GetName(uint code)
        {
            lock (s_names)
            {
                if (s_names.Count == 0)
                {
                    foreach (FieldInfo field in typeof(StatusCodes).GetFields(BindingFlags.Public | BindingFlags.Static))
                    {
                        s_names[(uint)field.GetValue(null)] = field.Name;
                    }
                }

                string name;
                return s_names.TryGetValue(code, out name) ? name : null;
            }
        }

        private static readonly Dictionary<uint, string> s_names = new Dictionary<uint, string>();
    }
    #endregion

    #region StatusException Class
    /// <summary>
    /// An exception that carries a status code.
    /// </summary>
    [Serializable]
    public class StatusException : Exception
    {
        /// <summary>
        /// Initializes the exception with a status code (its message becomes the exception message).
        /// </summary>
        public StatusException(StatusCode statusCode) : base(statusCode.Message)
        {
            m_statusCode = statusCode;
        }

        /// <summary>
        /// Initializes the exception with a status code and a message.
        /// </summary>
        public StatusException(StatusCode statusCode, string message) : base(message)
        {
            m_statusCode = statusCode;
        }

        /// <summary>
        /// Initializes the exception with a code and a formatted message.
        /// </summary>
        public StatusException(uint code, string format, params object[] args) : this(new StatusCode(code, format, args))
        {
        }

        /// <summary>
        /// Initializes the exception with a code, a formatted message and an inner exception.
        /// </summary>
        public StatusException(Exception innerException, uint code, string format, params object[] args)
            : base(new StatusCode(code, format, args).Message, innerException)
        {
            m_statusCode = new StatusCode(code, format, args);
        }

        /// <summary>
        /// The status code.
        /// </summary>
        public StatusCode StatusCode
        {
            get { return m_statusCode; }
        }

        private readonly StatusCode m_statusCode;
    }
    #endregion
}
