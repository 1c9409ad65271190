/*
 * Wraps an OPC UA client connection behind the IConnection interface: a constructor chain loads or
 * receives a configuration, picks a console or file logger, checks the calling assembly against an
 * allow list, opens the connection and eagerly builds the node tree. Each read or write takes a
 * tag list plus a buffer allocated by the caller. It groups the tags by the ITagIO each one
 * carries and hands every group to that handler with the tags' original indexes, so handlers fill
 * or read the shared buffer in place. Failures are logged with context and rethrown, and Dispose
 * closes the underlying connection once.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using OpcUaSimApi.Base;
using OpcUaSimApi.OpcUaContract;
using NormeTra.UaBase;
using BrowseReferenceType = OpcUaSimApi.Adapter.ReferenceType;

namespace OpcUaSimApi.Adapter
{
	public class Connection : IConnection
	{
		private readonly ILogger logger;
		/// <summary>
		/// Opened in the constructor and shared by NodeIO and TagIO. It is closed by Dispose(true).
		/// </summary>
		private readonly IOpcUaConnection opcConnection;

		public Configuration Configuration { get; }
		internal INodeIO NodeIO { get; }
		internal ITagIO TagIO { get; }

		/// <summary>
		/// Order matters: the null checks and the license check run before any connection is
		/// opened. The connection must be open before NodeIO and TagIO are built, and both must
		/// exist before NodeBuilder collects the nodes. As a result, constructing a Connection
		/// blocks until browsing finishes.
		/// </summary>
		private Connection(IOpcUaConnectionFactory connectionFactory, Configuration configuration, ILogger logger, Assembly callingAssembly)
		{
			if (connectionFactory == null) throw new ArgumentNullException(nameof(connectionFactory));
			if (configuration == null) throw new ArgumentNullException(nameof(configuration));

			CheckLicense(logger, callingAssembly);
			logger?.LogInfoMessage(nameof(Connection) + "." + nameof(Connection), "Configuration loaded\n" + configuration);
			Configuration = configuration;
			this.logger = logger;
			opcConnection = OpenConnection(connectionFactory.CreateOpcUaConnection(), logger, GetConnectionSettings(configuration));
			NodeIO = new NodeIO(opcConnection, logger, configuration);
			TagIO = new TagIO(opcConnection, logger, configuration);
			Nodes = new NodeBuilder(opcConnection, logger, configuration, NodeIO, TagIO).CollectNodes();
		}

		/// <summary>
		/// GetCallingAssembly here captures whichever assembly invoked this constructor, which lets
		/// callers inject their own connection factory.
		/// </summary>
		internal Connection(IOpcUaConnectionFactory connectionFactory, Configuration configuration)
			: this(connectionFactory, configuration, CreateLogger(configuration), Assembly.GetCallingAssembly()) { }

		private Connection(IOpcUaConnectionFactory connectionFactory, Configuration configuration, Assembly callingAssembly)
			: this(connectionFactory, configuration, CreateLogger(configuration), callingAssembly) { }

		/// <summary>
		/// Routes through the overload that takes an assembly. If it chained to the internal
		/// constructor instead, that constructor's GetCallingAssembly would report this adapter's
		/// own assembly rather than the real caller.
		/// </summary>
		public Connection(string configurationName)
			: this(new DefaultConnectionFactory(), Configuration.LoadOrCreate(configurationName), Assembly.GetCallingAssembly()) { }

		private static readonly List<string> ALLOWED_CALLING_ASSEMBLIES = new List<string>
		{
			"OpcUaSimApi.SimApi",
			"OpcUaSimApi.AdapterUnitTest",
			"OpcUaSimApi.AdapterIntegrationTest"
		};

		/// <summary>
		/// TrueForAll over "not equal" is true only when no entry matches, so any name absent from
		/// the list throws. The match ignores case under the current culture.
		/// </summary>
		private static void CheckLicense(ILogger logger, Assembly callingAssembly)
		{
			var callingAssemblyName = callingAssembly.GetName().Name;
			logger?.LogDebugMessage(nameof(Connection) + "." + nameof(CheckLicense), "Called by " + callingAssemblyName);
			if (ALLOWED_CALLING_ASSEMBLIES.TrueForAll(ca => !string.Equals(ca, callingAssemblyName, StringComparison.CurrentCultureIgnoreCase)))
				throw new LicenseException("Unauthorized use of " + nameof(OpcUaSimApi) + "." + nameof(Adapter) + "." + nameof(Connection) + ".");
		}

		/// <summary>
		/// Local machine clock in UTC, not a timestamp from the server.
		/// </summary>
		public DateTime CurrentTime => DateTime.UtcNow;

		~Connection()
		{
			Dispose(false);
		}

		private bool isDisposed;
		/// <summary>
		/// The finalizer path only sets the flag and leaves the connection alone, since other
		/// managed objects may already be finalized. The flag makes repeated calls harmless.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if (!isDisposed)
			{
				if (disposing)
				{
					var sw = System.Diagnostics.Stopwatch.StartNew();
					logger?.LogDebugMessage(nameof(Connection) + "." + nameof(Dispose), "Closing connection");
					opcConnection?.Dispose();
					sw.Stop();
					logger?.LogInfoMessage(nameof(Connection) + "." + nameof(Dispose), $"Connection closed, elapsed time {sw.ElapsedMilliseconds} ms");
				}
				isDisposed = true;
			}
		}

		public void Dispose()
		{
			Dispose(true);
			// The connection is already closed, so the finalizer has nothing left to do.
			GC.SuppressFinalize(this);
		}

		public IList<INode> Nodes { get; }


		/// <summary>
		/// data[i] belongs to tags[i]. A tag whose TagIO is null is skipped, so its slot keeps
		/// whatever value the caller put there.
		/// </summary>
		public void ReadCurrentData(IList<ITag> tags, object[] data)
		{
			if (tags == null) throw new ArgumentNullException(nameof(tags));
			if (data == null) throw new ArgumentNullException(nameof(data));
			if (data.Length != tags.Count) throw new ArgumentException("tags and data must have the same length");

			try
			{
				foreach (var tagIO in GetTagIOs(tags))
				{
					tagIO.Key.ReadCurrentData(tagIO.Value, data);
				}
			}
			catch (Exception ex)
			{
				logger?.LogErrorMessage(
					nameof(Connection) + "." + nameof(ReadCurrentData),
					$"Failed for tags {Utils.FormatTags(tags)}:\n{ex}");
				// A bare throw rethrows with the original stack trace after logging.
				throw;
			}
		}

		public void ReadHistoricalData(IList<ITag> tags, object[][] data, DateTime begin, TimeSpan interval)
		{
			if (tags == null) throw new ArgumentNullException(nameof(tags));
			if (data == null) throw new ArgumentNullException(nameof(data));
			// Here data is a list of observation rows, and each row holds one value per tag. An
			// empty data array passes the check.
			if (data.Any(row => row.Length != tags.Count)) throw new ArgumentException("tags and data must have the same length");

			try
			{
				foreach (var tagIO in GetTagIOs(tags))
				{
					tagIO.Key.ReadHistoricalData(tagIO.Value, data, begin, interval);
				}
			}
			catch (Exception ex)
			{
				logger?.LogErrorMessage(
					nameof(Connection) + "." + nameof(ReadHistoricalData),
					$"Failed for {data?.Length} observations, starting at {begin}, interval {interval}, tags {Utils.FormatTags(tags)}:\n{ex}");
				throw;
			}
		}

		public void ReadBatchData(IList<ITag> tags, object[] data, string batchId, DateTime hint)
		{
			if (tags == null) throw new ArgumentNullException(nameof(tags));
			if (data == null) throw new ArgumentNullException(nameof(data));
			if (data.Length != tags.Count) throw new ArgumentException("tags and data must have the same length");

			try
			{
				foreach (var tagIO in GetTagIOs(tags))
				{
					tagIO.Key.ReadBatchData(tagIO.Value, data, batchId, hint);
				}
			}
			catch (Exception ex)
			{
				logger?.LogErrorMessage(
					nameof(Connection) + "." + nameof(ReadBatchData),
					$"Failed for batch {batchId}, hint {hint}, tags {Utils.FormatTags(tags)}:\n{ex}");
				throw;
			}
		}

		public void ReadDiscreteData(IList<ITag> tags, object[][] data, string batchId, DateTime hint)
		{
			if (tags == null) throw new ArgumentNullException(nameof(tags));
			if (data == null) throw new ArgumentNullException(nameof(data));
			// Unlike the historical methods, data here has one entry per tag, not one row per
			// observation.
			if (data.Length != tags.Count) throw new ArgumentException("tags and data must have the same length");

			try
			{
				foreach (var tagIO in GetTagIOs(tags))
				{
					tagIO.Key.ReadDiscreteData(tagIO.Value, data, batchId, hint);
				}
			}
			catch (Exception ex)
			{
				logger?.LogErrorMessage(
					nameof(Connection) + "." + nameof(ReadDiscreteData),
					$"Failed for batch {batchId}, hint {hint}, tags {Utils.FormatTags(tags)}:\n{ex}");
				throw;
			}
		}

		public void WriteHistoricalData(IList<ITag> tags, object[][] data, DateTime begin, TimeSpan interval)
		{
			if (tags == null) throw new ArgumentNullException(nameof(tags));
			if (data == null) throw new ArgumentNullException(nameof(data));
			if (data.Any(row => row.Length != tags.Count)) throw new ArgumentException("tags and data must have the same length");

			try
			{
				foreach (var tagIO in GetTagIOs(tags))
				{
					tagIO.Key.WriteHistoricalData(tagIO.Value, data, begin, interval);
				}
			}
			catch (Exception ex)
			{
				logger?.LogErrorMessage(
					nameof(Connection) + "." + nameof(WriteHistoricalData),
					$"Failed for {data?.Length} observations, starting at {begin}, interval {interval}, tags {Utils.FormatTags(tags)}:\n{ex}");
				throw;
			}
		}

		public void WriteBatchData(IList<ITag> tags, object[] data, string batchId, DateTime hint)
		{
			if (tags == null) throw new ArgumentNullException(nameof(tags));
			if (data == null) throw new ArgumentNullException(nameof(data));
			if (data.Length != tags.Count) throw new ArgumentException("tags and data must have the same length");

			try
			{
				foreach (var tagIO in GetTagIOs(tags))
				{
					tagIO.Key.WriteBatchData(tagIO.Value, data, batchId, hint);
				}
			}
			catch (Exception ex)
			{
				logger?.LogErrorMessage(
					nameof(Connection) + "." + nameof(WriteBatchData),
					$"Failed for batch {batchId}, hint {hint}, tags {Utils.FormatTags(tags)}:\n{ex}");
				throw;
			}
		}

		/// <summary>
		/// Groups tags by handler while keeping their positions. For tags [a(io1), b(io2), c(io1)]
		/// the result is io1 → [(a,0),(c,2)] and io2 → [(b,1)]. Tags with no TagIO are left out
		/// entirely.
		/// </summary>
		private static IDictionary<ITagIO, IList<(ITag Tag, int TagIndex)>> GetTagIOs(IList<ITag> tags)
		{
			var dict = new Dictionary<ITagIO, IList<(ITag Tag, int TagIndex)>>();
			// n is a nullable int. If tags were null, i < n would be false and the loop would not
			// run, giving an empty dictionary.
			var n = tags?.Count;
			for (int i = 0; i < n; i++)
			{
				var tag = tags[i];
				var tagIO = tag.TagIO;
				if (tagIO != null)
				{
					if (!dict.TryGetValue(tagIO, out var list))
					{
						list = new List<(ITag Tag, int TagIndex)>();
						dict.Add(tagIO, list);
					}
					list.Add((tag, i));
				}
			}
			return dict;
		}

		/// <summary>
		/// Comparing with true turns the null result from a missing logger into false.
		/// </summary>
		public bool ShouldLog(LogLevel logLevel, LogOptions logOptions) => logger?.ShouldLog(logLevel, logOptions) == true;
		public bool ShouldLog(LogLevel logLevel) => logger?.ShouldLog(logLevel) == true;

		public void LogMessage(string context, string message, LogLevel logLevel, LogOptions logOptions) => logger?.LogMessage(context, message, logLevel, logOptions);
		public void LogMessage(string context, string message, LogLevel logLevel) => logger?.LogMessage(context, message, logLevel);
		public void LogDebugMessage(string context, string message) => LogMessage(context, message, LogLevel.Debug);
		public void LogInfoMessage(string context, string message) => LogMessage(context, message, LogLevel.Info);
		public void LogWarningMessage(string context, string message) => LogMessage(context, message, LogLevel.Warning);
		public void LogErrorMessage(string context, string message) => LogMessage(context, message, LogLevel.Error);


		/// <summary>
		/// An environment variable equal to "console" (any case) selects console output. Any other
		/// value, or no variable, selects the file logger.
		/// </summary>
		private static ILogger CreateLogger(Configuration configuration)
		{
			if (string.Equals(Environment.GetEnvironmentVariable("UM3_SIMAPI_LOGGER_TARGET"), "console", StringComparison.OrdinalIgnoreCase))
			{
				return new ConsoleLogger(configuration);
			}
			return new FileLogger(configuration);
		}

		internal static ConnectionSettings GetConnectionSettings(Configuration configuration)
		{
			// A null user name or password becomes an empty string. Only the Organizes setting
			// browses Organizes references, and every other value falls back to
			// HierarchicalReferences.
			return new ConnectionSettings
			{
				Username = configuration.UserName ?? "",
				Password = configuration.Password ?? "",
				Timeout = (int) configuration.ConnectionTimeOut,
				EndpointUrl = configuration.ServerUri,
				BrowseReferences =
					configuration.BrowseReferenceType == BrowseReferenceType.Organizes
						? ReferenceTypeIds.Organizes : ReferenceTypeIds.HierarchicalReferences
			};
		}

		class DefaultConnectionFactory : IOpcUaConnectionFactory
		{
			public IOpcUaConnection CreateOpcUaConnection()
			{
				// Each call returns a new, unopened connection, and GetOpcUaConnection behaves the
				// same way.
				return new OpcUa.OpcUaConnection();
			}

			public IOpcUaConnection GetOpcUaConnection() => CreateOpcUaConnection();
		}

		/// <summary>
		/// Returns the same connection object once it is open. On any failure it disposes that
		/// object and rethrows, so the caller never receives a half-open connection.
		/// </summary>
		private static IOpcUaConnection OpenConnection(IOpcUaConnection opcConnection, ILogger logger, ConnectionSettings connectionSettings)
		{
			var watch = System.Diagnostics.Stopwatch.StartNew();

			try
			{
				logger?.LogDebugMessage(nameof(Connection) + "." + nameof(OpenConnection), $"Connecting to {connectionSettings.EndpointUrl}...");
				switch (opcConnection.Open(connectionSettings, logger))
				{
					case OpenConnectionResult.Ok:
						watch.Stop();
						logger?.LogInfoMessage(nameof(Connection) + "." + nameof(OpenConnection), $"Connection to {connectionSettings.EndpointUrl} successfully opened, elapsed time {watch.ElapsedMilliseconds} ms");
						break;
					case OpenConnectionResult.EvaluationMode:
						watch.Stop();
						// Evaluation mode still counts as success: the connection is returned and
						// only a warning is logged.
						logger?.LogWarningMessage(nameof(Connection) + "." + nameof(OpenConnection), $"Connection to {connectionSettings.EndpointUrl} opened, elapsed time {watch.ElapsedMilliseconds} ms\nNo license for NormeTra was found. The SimApi will stop working after 1 hour.");
						break;
					default:
						// This exception is thrown inside the try block, so it also reaches the
						// catch below, where the connection is disposed.
						throw new OpenConnectionException($"Connection to {connectionSettings.EndpointUrl} could not be opened.");
				}

				return opcConnection;
			}
			catch (Exception ex)
			{
				watch.Stop();
				opcConnection.Dispose();
				logger?.LogErrorMessage(nameof(Connection) + "." + nameof(OpenConnection), $"Failed to open connection to {connectionSettings.EndpointUrl}, elapsed time {watch.ElapsedMilliseconds} ms:\n{ex}");
				throw;
			}
		}
	}
}
