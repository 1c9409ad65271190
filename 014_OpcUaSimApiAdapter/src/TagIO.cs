/*
 * Reads and writes tag values through an OPC UA connection for a caller that pairs each tag with a
 * column index into its data rows. A current read either goes through the historical-read path
 * with a one-row block, or groups tags by NodeId so that each node is read once and its converted
 * value is copied to every column mapped to it. Historical reads are delegated to HistoricalData.
 * A write sends only the last row of a block, one WriteValue per tag, and throws a StatusException
 * unless every returned status is good. Each operation times itself and logs at debug level on
 * success; the read paths log errors and rethrow.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using OpcUaSimApi.Base;
using NormeTra.UaBase;
using ISimpleLogger = OpcUaSimApi.OpcUaContract.ISimpleLogger;
using IOpcUaConnection = OpcUaSimApi.OpcUaContract.IOpcUaConnection;

namespace OpcUaSimApi.Adapter
{
    public class TagIO : ITagIO
    {
        private IOpcUaConnection opcConnection;
        private ILogger logger;
        private Configuration configuration;

        /// <summary>
        /// The logger may be null because every use of it is null-conditional. ReadCurrentData,
        /// ReadHistoricalData and the write path read settings directly from the configuration.
        /// </summary>
        public TagIO
            (
                IOpcUaConnection opcConnection,
                ILogger logger,
                Configuration configuration
            )
        {
            this.opcConnection = opcConnection;
            this.logger = logger;
            this.configuration = configuration;
        }

        public void ReadCurrentData
            (
                IList<(ITag tag, int targetColumn)> tagsAndColumns,
                object[] data
            )
        {
            // Test the validity of the retrieved value, and log warning message if found any issues.
            bool ValidateValue(object value, Tag tag)
            {
                // Can't test if there's no value
                if (value == null)
                    return true;

                if (!(tag is ArrayTag arrayTag))
                    return true;    // Only when an arrayTag is read, test its validity.

                // A non-array value for an ArrayTag is rejected, and the caller then writes
                // nothing to any column mapped to that node.
                if (!(value is Array))
                {
                    logger?.LogWarningMessage("TagIO.ReadCurrentData.ValidateValue",
                        $"NodeId {tag.NodeId}: the read value {value} is not an array which is expected for an ArrayTag.");
                    return false;
                }

                var valueArray = value as Array;
                // A length mismatch is only logged and still returns true, so the value is stored
                // either way. With ArrayLength 10, a 12-element array logs a warning and an
                // 8-element array logs at debug level.
                if (valueArray.Length > arrayTag.ArrayLength)
                {
                    logger?.LogWarningMessage("TagIO.ReadCurrentData.ValidateValue",
                        $"NodeId {tag.NodeId}: the read array value of type {value}, with length {valueArray.Length} " +
                        $"is longer than the maximum arrayLength {arrayTag.ArrayLength}.");
                }
                else if (valueArray.Length < arrayTag.ArrayLength)
                {
                    logger?.LogDebugMessage("TagIO.ReadCurrentData.ValidateValue",
                        $"NodeId {tag.NodeId}: the read array value of type {value}, with length {valueArray.Length} " +
                        $"is shorter than the expected arrayLength {arrayTag.ArrayLength}.");
                }

                return true;
            }

            if (tagsAndColumns == null)
                throw new ArgumentNullException(nameof(tagsAndColumns));
            if (data == null)
                throw new ArgumentNullException(nameof(data));

            var stopWatch = Stopwatch.StartNew();
            // This branch bypasses ValidateValue and this method's own timing and error logging;
            // ReadHistoricalData applies its own logging instead.
            if (configuration.UseHistoryReadForCurrent)
            {
                // Reading historical data for the current point in time was found to be more efficient than
                // reading data with the plain read command.
                var now = DateTime.UtcNow;
                // Subtracting the millisecond component turns 12:00:05.734 into 12:00:05, plus any
                // sub-millisecond ticks.
                var timestamp = now.Subtract(TimeSpan.FromMilliseconds(now.Millisecond));    // seconds precision only
                var interval = TimeSpan.FromSeconds(1);       // time intervall is not relevant for reading one single data point
                object[][] block = { data };    // read to column [0] of the single data row (the relative columns stored in tag.item2)
                // Because data is wrapped as the only row, the historical read fills the caller's
                // array in place.
                ReadHistoricalData(tagsAndColumns, block, timestamp, interval);
                return;
            }

            try
            {
                // Tags that are not a Tag, or that have a null NodeId, are dropped here, so their
                // columns keep whatever the caller already placed in data.
                var uniqueTags = CreateNodeIdToTagsDictionary(tagsAndColumns);
                // readTags follows the dictionary's enumeration order. Result i is matched back to
                // readTags[i], which relies on the connection returning results in request order.
                var readTags = uniqueTags.Select(node => new ReadValueId { NodeId = node.Key, AttributeId = Attributes.Value }).ToList();
                var readResult = opcConnection.ReadCurrentData(readTags);
                for (var i = 0; i < readResult.Count; i++)
                {
                    var nodeId = readTags[i].NodeId;
                    var typeConvertedValue = TypeConverter.CheckStatusAndConvertToExpectedType(readResult[i], nodeId, logger);
                    // Only the first tag of each group is used for validation. If it fails, no
                    // column for this node is written. Otherwise each tag applies its own GetValue
                    // to the shared converted value.
                    if (ValidateValue(typeConvertedValue, uniqueTags[nodeId][0].tag))
                    {
                        foreach (var tag in uniqueTags[nodeId])
                        {
                            data[tag.col] = tag.tag.GetValue(typeConvertedValue);
                        }
                    }
                }
                stopWatch.Stop();
                // The check avoids formatting the tag list when debug output would be discarded
                // anyway.
                if (logger?.ShouldLog(LogLevel.Debug) == true)
                {
                    logger.LogDebugMessage("TagIO.ReadCurrentData",
                        $"Read current data complete for tags {Utils.FormatTags(tagsAndColumns)}, elapsed time {stopWatch.ElapsedMilliseconds} ms");
                }
            }
            catch (StatusException statusException)
            {
                /* BadConnectionClosed - The operation could not be finished because all relevant connections are being closed.
                   BadInvalidSelfReference - The server does not support the requested operation.
                   BadSessionIdInvalid The session id is not valid.
                */

                stopWatch.Stop();
                // All three handlers stop the watch, log the elapsed time and rethrow the original
                // exception unchanged; they differ only in the message text.
                logger?.LogErrorMessage("TagIO.ReadCurrentData",
                    $"Failed for tags {Utils.FormatTags(tagsAndColumns)}, elapsed time {stopWatch.ElapsedMilliseconds} ms:\n" +
                    $"Connection lost. Subsequent calls will attempt to re-activate automatically.\n" +
                    $"Status code {statusException.StatusCode}\n{statusException}");
                throw;
            }
            catch (InvalidOperationException opException)
            {
                stopWatch.Stop();
                logger?.LogErrorMessage("TagIO.ReadCurrentData",
                    $"Failed for tags {Utils.FormatTags(tagsAndColumns)}, elapsed time {stopWatch.ElapsedMilliseconds} ms:\n" +
                    $"Connection lost. Attempted to re-activate, but failed.\n{opException}");
                throw;
            }
            catch (Exception exception)
            {
                stopWatch.Stop();
                logger?.LogErrorMessage("TagIO.ReadCurrentData",
                    $"Failed for tags {Utils.FormatTags(tagsAndColumns)}, elapsed time {stopWatch.ElapsedMilliseconds} ms:\n{exception}");
                throw;
            }
        }

        /// <summary>
        /// Collect all tags and the target columns by their corresponding node id.
        /// Essentially it's doing some transformation like below:
        /// From:
        /// (TagA, column index 0)
        /// (TagB, column index 3)
        /// (TagC, column index 1)
        /// (TagD, column index 0)
        ///
        /// To:
        /// NodeIdA -> {(TagA, index0), (TagD, index0)}
        /// NodeIdB -> {TagB, index3}
        /// NodeIdC -> {TagC, index1}
        ///
        /// Note: in above assuming NodeIdOfTagA and NodeIdOfTagD are the same.
        /// </summary>
        /// <param name="tagsAndColumns"> A list containing all tags and their target columns. </param>
        internal static IDictionary<NodeId, IList<(Tag tag, int col)>> CreateNodeIdToTagsDictionary(IList<(ITag tag, int targetColumn)> tagsAndColumns)
        {
            var uniqueTags = new Dictionary<NodeId, IList<(Tag tag, int col)>>();
            // A null list yields an empty dictionary, because comparing i with a null Count
            // evaluates to false.
            for (var i = 0; i < tagsAndColumns?.Count; i++)
            {
                // Entries whose tag is not a Tag, or whose NodeId is null, are skipped. Within a
                // group the input order is kept, so group[0] is the first-listed tag for that
                // node.
                if (tagsAndColumns[i].tag is Tag tag && tag.NodeId is NodeId nodeId)
                {
                    if (!uniqueTags.TryGetValue(nodeId, out var group))
                    {
                        group = new List<(Tag tag, int col)>();
                        uniqueTags.Add(nodeId, group);
                    }

                    group.Add((tag, tagsAndColumns[i].targetColumn)); // node-id are equal; col-position may vary
                }
            }

            return uniqueTags;
        }

        public void ReadHistoricalData
            (
                IList<(ITag tag, int targetColumn)> tagsAndColumns,
                object[][] data,
                DateTime begin,
                TimeSpan interval
            )
        {
            if (tagsAndColumns == null)
                throw new ArgumentNullException(nameof(tagsAndColumns));
            if (data == null)
                throw new ArgumentNullException(nameof(data));

            var stopWatch = Stopwatch.StartNew();
            try
            {
                // A new HistoricalData is built for each call with the configured
                // NumValuesPerRead, and it fills data in place.
                var service = new HistoricalData(opcConnection, logger, configuration.NumValuesPerRead);
                service.ReadHistoricalData(tagsAndColumns, data, begin, interval);

                stopWatch.Stop();

                if (logger?.ShouldLog(LogLevel.Debug) == true)
                {
                    logger.LogDebugMessage("TagIO.ReadHistoricalData",
                        $"Read historical data complete for {data.Length} observations, starting at {begin}, interval {interval}, " +
                        $"tags {Utils.FormatTags(tagsAndColumns)}, elapsed time {stopWatch.ElapsedMilliseconds} ms");
                }
            }
            catch (Exception exception)
            {
                // Failures are logged with the requested window and row count, then rethrown.
                stopWatch.Stop();
                logger?.LogErrorMessage("TagIO.ReadHistoricalData",
                    $"Failed for {data.Length} observations, starting at {begin}, interval {interval}, " +
                    $"tags {Utils.FormatTags(tagsAndColumns)}, elapsed time {stopWatch.ElapsedMilliseconds} ms:\n{exception}");
                throw;
            }
        }

        public void ReadBatchData
            (
                IList<(ITag tag, int targetColumn)> tagsAndColumns,
                object[] data,
                string batchId,
                DateTime hint
            )
        {
            if (tagsAndColumns == null)
                throw new ArgumentNullException(nameof(tagsAndColumns));
            if (data == null)
                throw new ArgumentNullException(nameof(data));

            // Null arguments are reported as ArgumentNullException before the
            // NotImplementedException is thrown.
            logger?.LogErrorMessage("TagIO.ReadBatchData", "Not implemented");
            throw new NotImplementedException(nameof(ReadBatchData));
        }

        public void ReadDiscreteData
            (
                IList<(ITag tag, int targetColumn)> tagsAndColumns,
                object[][] data,
                string batchId,
                DateTime hint
            )
        {
            if (tagsAndColumns == null)
                throw new ArgumentNullException(nameof(tagsAndColumns));
            if (data == null)
                throw new ArgumentNullException(nameof(data));

            logger?.LogErrorMessage("TagIO.ReadDiscreteData", "Not implemented");
            throw new NotImplementedException(nameof(ReadDiscreteData));
        }

        public void WriteHistoricalData
            (
                IList<(ITag tag, int targetColumn)> tagsAndColumns,
                object[][] data,
                DateTime begin,
                TimeSpan interval
            )
        {
            if (tagsAndColumns == null)
                throw new ArgumentNullException(nameof(tagsAndColumns));
            if (data == null)
                throw new ArgumentNullException(nameof(data));

            // An empty block returns before anything is sent, so WriteLastObservationWithUAWrite
            // only receives blocks with at least one row from here.
            if (data.Length == 0)
            {
                logger?.LogDebugMessage("TagIO.WriteHistoricalData", "No observation is written back, nothing to do.");
                return;
            }

            WriteLastObservationWithUAWrite(tagsAndColumns, data, begin, interval);
        }

        /// <summary>
        /// Only the last observation/timestamp will be written.
        /// </summary>
        /// <param name="tagsAndColumns"> Tags and their target columns. </param>
        /// <param name="data"> Last observation. </param>
        /// <param name="begin"> Timestamp. </param>
        /// <param name="interval"> Time interval. </param>
        void WriteLastObservationWithUAWrite
            (
                IList<(ITag tag, int targetColumn)> tagsAndColumns,
                object[][] data,
                DateTime begin,
                TimeSpan interval
            )
        {
            if (tagsAndColumns == null)
                throw new ArgumentNullException(nameof(tagsAndColumns));
            if (data == null)
                throw new ArgumentNullException(nameof(data));

            var stopwatch = Stopwatch.StartNew();

            // Earlier rows are discarded: a block of three rows writes only the last one.
            if (1 < data.Length)
            {
                logger?.LogWarningMessage("TagIO.WriteLastObservationWithUAWrite",
                    "Attempted to write a block of more than one observation. Only the last observation will be written.");
            }

            var row = Utils.Last(data);

            // One WriteValue is built per (node, tag) pair, so two tags sharing a node produce two
            // writes to that node from different columns. The connection converts each cell
            // against its target NodeId.
            var writeValues = CreateNodeIdToTagsDictionary(tagsAndColumns).SelectMany(nodeTagsPair =>
                nodeTagsPair.Value.Select(tagPosPair => new WriteValue
                {
                    // UA_API write input data is limited to string, DateTime, double. So need to convert to certain types.
                    NodeId = nodeTagsPair.Key, AttributeId = Attributes.Value,
                    Value = opcConnection.ConvertSimApiDataToDataValue(row[tagPosPair.col], nodeTagsPair.Key)
                })).ToList();

            // Exceptions from conversion or from the write propagate to the caller without being
            // logged in this method.
            var result = opcConnection.WriteHistoricalData(writeValues);

            stopwatch.Stop();
            // This is the timestamp of the written row, begin + interval × (rows − 1). For
            // example, begin 10:00:00 with a 1-minute interval and 5 rows gives 10:04:00.
            var observationTimestamp = begin + TimeSpan.FromTicks(interval.Ticks * (data.Length - 1));

            if (logger?.ShouldLog(LogLevel.Debug) == true)
            {
                logger.LogDebugMessage("TagIO.WriteLastObservationWithUAWrite",
                    $"Wrote data for observation {observationTimestamp} (interval {interval}), elapsed time {stopwatch.ElapsedMilliseconds} ms.\n" +
                    "Tags: " + Utils.FormatTags(tagsAndColumns) + "\nData: " + string.Join(", ", row));
            }

            // The threshold is two intervals before now. With a 1-minute interval at 10:10:00 it
            // is 10:08:00, so a row at 10:04:00 logs a warning. The warning does not undo the
            // write, which has already been sent.
            var writeDataTimeThreshold = DateTime.UtcNow - interval - interval;
            if (observationTimestamp < writeDataTimeThreshold)
            {
                var logMessage = $"The time of the observation older than the warning-threshold {writeDataTimeThreshold} for writing data as 'current'. " +
                                 $"If this is an issue depends on the target application of the data.";
                logger?.LogWarningMessage("TagIO.WriteLastObservationWithUAWrite", logMessage);
            }
            // check mandatory!
            if (result.Count != writeValues.Count || result.Exists(status => !status.IsGood()))
            {
                // A count mismatch or any status that is not good logs a warning and throws
                // StatusException(Bad). The values have already been sent, so some nodes may hold
                // the new data.
                logger?.LogWarningMessage("TagIO.WriteLastObservationWithUAWrite", "Status not good for all tags." +
                                          $"\nTags: {Utils.FormatTags(tagsAndColumns)}\nStatus: {string.Join(", ", result)}");

                throw new StatusException(StatusCodes.Bad);
            }
        }

        public void WriteBatchData
            (
                IList<(ITag tag, int targetColumn)> tagsAndColumns,
                object[] data,
                string batchId,
                DateTime hint
            )
        {
            if (tagsAndColumns == null)
                throw new ArgumentNullException(nameof(tagsAndColumns));
            if (data == null)
                throw new ArgumentNullException(nameof(data));

            // Only the null checks above run before the exception.
            logger?.LogErrorMessage("TagIO.WriteBatchData", "Not implemented");
            throw new NotImplementedException(nameof(WriteBatchData));
        }
    }
}
