using System;
using System.Globalization;
using OpcUaSimApi.Base;
using NormeTra.UaBase;

namespace OpcUaSimApi.Adapter
{
    public static class TypeConverter
    {
        /// <summary>
        ///     Converts given <paramref name="value" /> based on the data type in its <see cref="DataValue" />.
        ///     Logs help to track down conversion problems.
        /// </summary>
        /// <param name="value">A <see cref="DataValue" /> containing the value to convert and its meta information.</param>
        /// <param name="nodeId">Used in the log messages.</param>
        /// <param name="logger">Used for logging if given to track down conversion problems.</param>
        /// <returns>The value converted to .NET types of <see cref="float" />, <see cref="string" /> or <see cref="DateTime" />.</returns>
        public static object? CheckStatusAndConvertToExpectedType(DataValue? value, NodeId nodeId, ILogger? logger)
        {
            // A missing DataValue and a DataValue without a payload are both reported as no value,
            // without logging.
            if (value?.Value == null)
            {
                return null;
            }

            // it's crucial to check the StatusCode first, as the value has to be discarded completely if it reports bad
            if (StatusCode.IsBad(value.StatusCode))
            {
                logger?.LogWarningMessage($"{nameof(TypeConverter)}.{nameof(CheckStatusAndConvertToExpectedType)}",
                    $"Node {nodeId}, value {value.Value} has StatusCode {value.StatusCode.Message}");
                return null;
            }

            // The status check must come before this point so that a bad reading is never
            // converted or returned.
            var variant = value.WrappedValue;

            // matrices are not supported
            if (variant.IsMatrix)
            {
                logger?.LogWarningMessage($"{nameof(TypeConverter)}.{nameof(CheckStatusAndConvertToExpectedType)}",
                    $"Node {nodeId}, value {value.Value} is a matrix of type {variant.DataType} which is not supported.");
                return null;
            }

            // handle arrays separately
            if (variant.IsArray)
            {
                // Arrays bypass the empty-string check below, because the text of an array is its
                // type name, not its contents.
                return ConvertArray(value, nodeId, logger);
            }

            // empty strings are not supported as simulation values, so we return the value as null
            if (string.IsNullOrEmpty(value.Value.ToString()))
            {
                logger?.LogDebugMessage($"{nameof(TypeConverter)}.{nameof(CheckStatusAndConvertToExpectedType)}",
                    $"Node {nodeId}, value was converted to empty string and returned as missing.");

                return null;
            }

            // Uncertain values are logged but still converted; only bad ones were dropped above.
            LogIfStatusNotGood(value, nodeId, logger);
            return ConvertToExpectedType(value);
        }

        /// <summary>
        ///     Converts arrays encapsulated in <paramref name="value" /> if possible.
        ///     Only numeric or string arrays are supported. Matrices are not supported.
        ///     Logs are written based on the conversion result.
        ///     Checks the <see cref="DataValue.StatusCode" />.
        /// </summary>
        /// <param name="value">A <see cref="DataValue" /> containing the value to convert and its meta information.</param>
        /// <param name="nodeId">Used in the log messages.</param>
        /// <param name="logger">Used for logging if given to track down conversion problems.</param>
        /// <returns>The array values as .NET <see cref="float" />[] or <see cref="string" />[].</returns>
        private static object? ConvertArray(DataValue value, NodeId nodeId, ILogger? logger)
        {
            var variant = value.WrappedValue;

            // An empty array (length 0) is rejected together with multi-dimensional ones, so
            // callers never get a zero-length result.
            var arrayLength = variant.ArrayLength;
            var hasOneDimension = variant.Dimensions?.Length == 1;

            // Logs name the public entry point so that every message from one conversion carries
            // the same source.
            const string methodName = nameof(TypeConverter) + "." + nameof(CheckStatusAndConvertToExpectedType);

            // we only support one-dimensional arrays
            if (arrayLength < 1 || !hasOneDimension)
            {
                logger?.LogWarningMessage(methodName,
                    $"Node {nodeId}, value {value.Value} is an array of type {variant.DataType} with length {arrayLength}, dimensions {variant.Dimensions?.Length} which could not be converted.");

                return null;
            }

            var type = variant.DataType;

            // A Variant array can hold mixed element types, so there is no single element type to
            // convert it to.
            var isVariantArray = type == BuiltInType.Variant;

            if (isVariantArray)
            {
                logger?.LogWarningMessage(methodName,
                    $"Node {nodeId}, value {value.Value} is an array of Variant which is not supported.");

                return null;
            }

            var isNumeric = TypeUtils.IsNumericType(type);
            // Booleans join the numeric path, so an array of flags becomes floats such as 1 and 0.
            var isBool = type == BuiltInType.Boolean;

            // numeric values and bool values will be converted to float[]
            if (isNumeric || isBool)
            {
                LogIfStatusNotGood(value, nodeId, logger);
                return variant.ToFloatArray();
            }

            // try fetching it as string array for all other types
            try
            {
                // The status is logged before the conversion, so a warning may appear even when
                // the cast then fails.
                LogIfStatusNotGood(value, nodeId, logger);
                return variant.ToStringArray();
            }
            catch (InvalidCastException)
            {
                logger?.LogWarningMessage(methodName,
                    $"Node {nodeId}, " +
                    $"value {value.Value} is an array of type {variant.DataType} which could not be converted.");

                return null;
            }
        }

        /// <summary>
        /// Any status other than good, including uncertain, is logged here; bad values never reach
        /// this point because of the earlier check.
        /// </summary>
        private static void LogIfStatusNotGood(DataValue value, NodeId nodeId, ILogger? logger)
        {
            if (value.StatusCode.IsNotGood)
            {
                logger?.LogWarningMessage($"{nameof(TypeConverter)}.{nameof(CheckStatusAndConvertToExpectedType)}",
                    $"Node {nodeId}, value {value.Value} has StatusCode {value.StatusCode.Message}. Returning value to caller anyway.");
            }
        }

        /// <summary>
        ///     Converts given <paramref name="value" /> based on the data type in its <see cref="DataValue" />
        ///     <br />
        ///     No log, no exception.
        /// </summary>
        /// <param name="value">A <see cref="DataValue" /> containing the value to convert and its meta information.</param>
        /// <returns>The value converted to .NET types of <see cref="float" />, <see cref="string" /> or <see cref="DateTime" />.</returns>
        private static object? ConvertToExpectedType(DataValue value)
        {
            var type = value.WrappedValue.DataType;

            switch (type)
            {
                case BuiltInType.Boolean:
                case BuiltInType.SByte:
                case BuiltInType.Byte:
                case BuiltInType.Int16:
                case BuiltInType.UInt16:
                case BuiltInType.Int32:
                case BuiltInType.UInt32:
                case BuiltInType.Int64:
                case BuiltInType.UInt64:
                case BuiltInType.Float:
                case BuiltInType.Double:
                case BuiltInType.Number:
                case BuiltInType.Integer:
                case BuiltInType.UInteger:
                case BuiltInType.Enumeration:
                    // Every numeric type is narrowed to float, so large Int64, UInt64 or Double
                    // values lose precision; for example, 16777217 becomes 16777216.
                    return Convert.ToSingle(value.Value, CultureInfo.InvariantCulture);

                // return strings directly without conversion
                case BuiltInType.String:
                    return value.Value;

                // convert date times to invariant strings
                case BuiltInType.DateTime:
                    var timeToConvert = (DateTime) value.Value;
                    // Values are normalised to UTC before formatting, so the "o" output always
                    // ends in Z, for example 2000-01-01T00:00:00.0000000Z.
                    timeToConvert = timeToConvert.ToUniversalTime();
                    return timeToConvert.ToString("o", CultureInfo.InvariantCulture);

                // the remaining supported types still need ToString() call so we leave it in the default case
                case BuiltInType.Guid:
                case BuiltInType.XmlElement:
                case BuiltInType.NodeId:
                case BuiltInType.ExpandedNodeId:
                case BuiltInType.StatusCode:
                case BuiltInType.QualifiedName:
                case BuiltInType.LocalizedText:
                case BuiltInType.DiagnosticInfo:
                    return value.Value.ToString();

                // Variant[], ByteString, ExtensionObject, DataValue, unknown or invalid types are not supported
                default:
                    // Null here is the same result the caller gives for a missing value, so
                    // unsupported types and missing values look alike downstream.
                    return null;
            }
        }
    }
}
