/*
 * Declares managed wrappers for a COM communication component. Two event-sink helpers, each with a
 * matching provider, attach .NET delegates to COM connection points, and three COM-creatable
 * classes expose extern members that the runtime forwards to the underlying COM object. On the
 * first subscription a provider looks up its connection point, then creates a fresh sink helper,
 * advises it, and stores the returned cookie with the delegate. When the COM source fires an
 * event, it calls each advised sink helper, which passes the string to the delegate it holds.
 * Removing the last handler unadvises it, releases the connection point and resets the provider,
 * so the next subscription looks the connection point up again.
 */
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Collections;
namespace BCSLib
{


	/// <summary>
	///The helper to connect the sink.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class IBcsCommunicationEvent_SinkHelper : IBcsCommunicationEvent
	{

		/// <summary>
		/// Handler for DataArrival, set by the provider's add_DataArrival; a helper created for the
		/// remote event keeps this null.
		/// </summary>
		public IBcsCommunicationEvent_DataArrivalEventHandler m_DataArrivalDelegate ;

		/// <summary>
		/// Handler for RemoteDataArrival, set by add_RemoteDataArrival; a helper created for
		/// DataArrival keeps this null.
		/// </summary>
		public IBcsCommunicationEvent_RemoteDataArrivalEventHandler m_RemoteDataArrivalDelegate ;

		/// <summary>
		/// Cookie returned by IConnectionPoint.Advise for this sink; the provider passes it back to
		/// Unadvise when the matching handler is removed. It stays zero until the provider stores
		/// the cookie after Advise returns.
		/// </summary>
		public  int  m_dwCookie ;

		/// <summary>
		/// The COM source calls this on every advised sink, including helpers made for the other
		/// event, so a null handler yields 0 instead of failing; otherwise the handler's return
		/// value goes back to the caller.
		/// </summary>
		public  int DataArrival(System.String data)
		{
			if(m_DataArrivalDelegate != null)
			{
				return(m_DataArrivalDelegate(data)) ;
			}
			return 0 ;
		}

		/// <summary>
		/// Same forwarding as DataArrival, for the remote event: the handler's result, or 0 when
		/// this helper was advised for DataArrival.
		/// </summary>
		public  int RemoteDataArrival(System.String data)
		{
			if(m_RemoteDataArrivalDelegate != null)
			{
				return(m_RemoteDataArrivalDelegate(data)) ;
			}
			return 0 ;
		}
    
		/// <summary>
		/// Internal, so only code in this assembly, such as the provider's add methods, creates
		/// helpers; they start with no cookie and no handlers and are filled in after Advise.
		/// </summary>
		internal IBcsCommunicationEvent_SinkHelper()
		{
			m_dwCookie = 0 ;
			m_DataArrivalDelegate = null ;
			m_RemoteDataArrivalDelegate = null ;

		}
	}

	/// <summary>
	/// Summary description for IBcsCommunicationEvent.
	/// </summary>
	sealed partial class  IBcsCommunicationEvent_EventProvider : IBcsCommunicationEvent_Event , IDisposable 
	{
		// the connection point container
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer ;
		// the advised sink helpers
		private System.Collections.ArrayList m_aEventSinkHelpers;
		// the connection point we're corresponding to
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
    
		/// <summary>
		/// Inits the connection
		/// </summary>
		private void Init()
		{
			// Runs only under the provider's lock when no connection point is held; it finds the
			// connection point on the container and starts a new, empty helper list. The list and
			// the connection point are set together here and cleared together when the last
			// handler is removed.
			System.Runtime.InteropServices.ComTypes.IConnectionPoint tmp = null;

			// These bytes form the GUID that selects which of the container's connection points to
			// use; FindConnectionPoint takes it by ref, as its signature requires.
			Guid tmp_Guid =  new Guid( new byte[] { 0x1A, 0x52, 0x2E, 0xEC, 0x4D, 0xA7, 0xBF, 0x4E, 0x82, 0x0F, 0x6D, 0xF4, 0xD6, 0xF6, 0xEF, 0x17 } );

			m_ConnectionPointContainer.FindConnectionPoint(ref tmp_Guid, out tmp) ;
			m_ConnectionPoint = tmp;
			m_aEventSinkHelpers = new ArrayList();
		}

		/// <summary>
		/// Manages the OnEvent sink for the connection point
		/// </summary>
		public void add_DataArrival(IBcsCommunicationEvent_DataArrivalEventHandler newEvent)
		{
			// Locks on the provider itself so that concurrent add and remove calls cannot
			// interleave while the connection point and helper list change; the finally block
			// releases the lock even if Init or Advise throws.
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				// Each subscription gets its own sink helper and its own Advise cookie, so adding
				// the same delegate twice advises two sinks, and each later remove takes off only
				// one of them.
				IBcsCommunicationEvent_SinkHelper sinkHelper = new IBcsCommunicationEvent_SinkHelper();
				int cookie = 0 ;
				// The cookie and delegate are stored only after Advise returns; if Advise throws,
				// the helper is never added to the list.
				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_DataArrivalDelegate = newEvent;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}

		}
		public void remove_DataArrival(IBcsCommunicationEvent_DataArrivalEventHandler eventDelegate)
		{
			// Scans the helpers in order and removes only the first whose DataArrival delegate
			// equals the argument. Helpers advised for the remote event are skipped because this
			// delegate is null on them. An unknown delegate, or a call made before any add, does
			// nothing.
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					// helperCount is read before RemoveAt shrinks the list; the loop breaks right
					// after a removal, so the stale count is never used to index past the end.
					int helperCount = m_aEventSinkHelpers.Count;
					for (int helperIndex = 0; helperIndex < helperCount; helperIndex++)
					{
						IBcsCommunicationEvent_SinkHelper sinkHelper = (IBcsCommunicationEvent_SinkHelper) m_aEventSinkHelpers[helperIndex];
						if (sinkHelper.m_DataArrivalDelegate != null && sinkHelper.m_DataArrivalDelegate.Equals(eventDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(helperIndex);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							// A count of 1 before removal means the list is now empty, so the
							// connection point is released and both fields are nulled, and the
							// next add calls Init again. Example: with two handlers, the first
							// removal sees 2 and keeps the connection; the second sees 1 and
							// releases it.
							if (helperCount == 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Manages the OnEvent sink for the connection point
		/// </summary>
		public void add_RemoteDataArrival(IBcsCommunicationEvent_RemoteDataArrivalEventHandler newEvent)
		{
			// Same steps as add_DataArrival, but the new helper forwards the remote event; both
			// kinds share one helper list and one connection point.
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				IBcsCommunicationEvent_SinkHelper sinkHelper = new IBcsCommunicationEvent_SinkHelper();
				int cookie = 0 ;
				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_RemoteDataArrivalDelegate = newEvent;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}

		}
		/// <summary>
		/// Mirror of remove_DataArrival that matches on the remote delegate; removing the last
		/// helper of either kind releases the shared connection point.
		/// </summary>
		public void remove_RemoteDataArrival(IBcsCommunicationEvent_RemoteDataArrivalEventHandler eventDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					int helperCount = m_aEventSinkHelpers.Count;
					for (int helperIndex = 0; helperIndex < helperCount; helperIndex++)
					{
						IBcsCommunicationEvent_SinkHelper sinkHelper = (IBcsCommunicationEvent_SinkHelper) m_aEventSinkHelpers[helperIndex];
						if (sinkHelper.m_RemoteDataArrivalDelegate != null && sinkHelper.m_RemoteDataArrivalDelegate.Equals(eventDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(helperIndex);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (helperCount == 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Creates the event connection point provider
		/// </summary>
		public IBcsCommunicationEvent_EventProvider(object container)
		{
			// Only stores the container; no connection is made until the first add. The cast
			// throws InvalidCastException if the object does not implement
			// IConnectionPointContainer.
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) container ;
		}

		/// <summary>
		/// Releases the held connection point
		/// </summary>
		public void Dispose()
		{
			// Runs the instance's Finalize method through reflection, then suppresses finalization
			// so the garbage collector does not call it again later.
			GetType().GetMethod("Finalize", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(this, null);
			GC.SuppressFinalize(this);
		}
	}

	/// <summary>
	///The helper to connect the sink.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class _ICBCSCommunicationEvents_SinkHelper : _ICBCSCommunicationEvents
	{

		/// <summary>
		/// Same role as in the other sink helper, but this event interface's methods return void,
		/// so any handler result is discarded.
		/// </summary>
		public _ICBCSCommunicationEvents_DataArrivalEventHandler m_DataArrivalDelegate ;

		public _ICBCSCommunicationEvents_RemoteDataArrivalEventHandler m_RemoteDataArrivalDelegate ;

		public  int  m_dwCookie ;

		/// <summary>
		/// Forwards to the DataArrival handler if this helper holds one; with a null handler the
		/// call is ignored.
		/// </summary>
		public  void DataArrival(System.String data)
		{
			if(m_DataArrivalDelegate != null)
			{
				m_DataArrivalDelegate(data) ;
				return ;
			}
		}

		/// <summary>
		/// Forwards to the remote handler if present; helpers advised for DataArrival ignore this
		/// call.
		/// </summary>
		public  void RemoteDataArrival(System.String data)
		{
			if(m_RemoteDataArrivalDelegate != null)
			{
				m_RemoteDataArrivalDelegate(data) ;
				return ;
			}
		}
    
		/// <summary>
		/// Created only inside this assembly, with no cookie or handlers until the provider fills
		/// them in after Advise.
		/// </summary>
		internal _ICBCSCommunicationEvents_SinkHelper()
		{
			m_dwCookie = 0 ;
			m_DataArrivalDelegate = null ;
			m_RemoteDataArrivalDelegate = null ;

		}
	}

	/// <summary>
	/// Summary description for _ICBCSCommunicationEvents.
	/// </summary>
	sealed partial class  _ICBCSCommunicationEvents_EventProvider : _ICBCSCommunicationEvents_Event , IDisposable 
	{
		// the connection point container
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer ;
		// the advised sink helpers
		private System.Collections.ArrayList m_aEventSinkHelpers;
		// the connection point we're corresponding to
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
    
		/// <summary>
		/// Inits the connection
		/// </summary>
		private void Init()
		{
			// Same lazy lookup as the other provider, using a different connection-point GUID; the
			// two providers keep separate helper lists and connection points.
			System.Runtime.InteropServices.ComTypes.IConnectionPoint tmp = null;

			Guid tmp_Guid =  new Guid( new byte[] { 0xB5, 0x28, 0x74, 0xBE, 0x55, 0xE2, 0xD4, 0x11, 0xB2, 0x61, 0x00, 0x60, 0x08, 0x91, 0x06, 0xDF } );

			m_ConnectionPointContainer.FindConnectionPoint(ref tmp_Guid, out tmp) ;
			m_ConnectionPoint = tmp;
			m_aEventSinkHelpers = new ArrayList();
		}

		/// <summary>
		/// Manages the OnEvent sink for the connection point
		/// </summary>
		public void add_DataArrival(_ICBCSCommunicationEvents_DataArrivalEventHandler newEvent)
		{
			// Works like the other provider's add: it locks, initialises lazily and advises one
			// helper per subscription.
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				_ICBCSCommunicationEvents_SinkHelper sinkHelper = new _ICBCSCommunicationEvents_SinkHelper();
				int cookie = 0 ;
				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_DataArrivalDelegate = newEvent;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}

		}
		/// <summary>
		/// Removes the first helper whose DataArrival delegate equals the argument, unadvises it,
		/// and releases the connection point if it was the last helper.
		/// </summary>
		public void remove_DataArrival(_ICBCSCommunicationEvents_DataArrivalEventHandler eventDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					int helperCount = m_aEventSinkHelpers.Count;
					for (int helperIndex = 0; helperIndex < helperCount; helperIndex++)
					{
						_ICBCSCommunicationEvents_SinkHelper sinkHelper = (_ICBCSCommunicationEvents_SinkHelper) m_aEventSinkHelpers[helperIndex];
						if (sinkHelper.m_DataArrivalDelegate != null && sinkHelper.m_DataArrivalDelegate.Equals(eventDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(helperIndex);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (helperCount == 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Manages the OnEvent sink for the connection point
		/// </summary>
		public void add_RemoteDataArrival(_ICBCSCommunicationEvents_RemoteDataArrivalEventHandler newEvent)
		{
			// Same as add_DataArrival, except the helper's remote delegate is set.
			System.Threading.Monitor.Enter(this);
			try
			{
				if(m_ConnectionPoint == null)
				{
					Init();
				}
				_ICBCSCommunicationEvents_SinkHelper sinkHelper = new _ICBCSCommunicationEvents_SinkHelper();
				int cookie = 0 ;
				m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_RemoteDataArrivalDelegate = newEvent;
				m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}

		}
		/// <summary>
		/// Matches on the remote delegate; the shared list means the last removal of either kind
		/// releases the connection point.
		/// </summary>
		public void remove_RemoteDataArrival(_ICBCSCommunicationEvents_RemoteDataArrivalEventHandler eventDelegate)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				if (m_aEventSinkHelpers != null)
				{
					int helperCount = m_aEventSinkHelpers.Count;
					for (int helperIndex = 0; helperIndex < helperCount; helperIndex++)
					{
						_ICBCSCommunicationEvents_SinkHelper sinkHelper = (_ICBCSCommunicationEvents_SinkHelper) m_aEventSinkHelpers[helperIndex];
						if (sinkHelper.m_RemoteDataArrivalDelegate != null && sinkHelper.m_RemoteDataArrivalDelegate.Equals(eventDelegate))
						{
							m_aEventSinkHelpers.RemoveAt(helperIndex);
							m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							if (helperCount == 1)
							{
								Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary>
		/// Creates the event connection point provider
		/// </summary>
		public _ICBCSCommunicationEvents_EventProvider(object container)
		{
			// Stores the container only; the cast fails with InvalidCastException if the object
			// lacks IConnectionPointContainer.
			m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) container ;
		}

		/// <summary>
		/// Releases the held connection point
		/// </summary>
		public void Dispose()
		{
			// Invokes Finalize through reflection, then suppresses finalization so it does not run
			// a second time.
			GetType().GetMethod("Finalize", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(this, null);
			GC.SuppressFinalize(this);
		}
	}
	/// <summary>
	/// Explicit values fix the numbering, so reordering the members would not change them.
	/// </summary>
	public enum BCSAccessTypes
	{
		BCS_ACCESS_TYPE_MULTI = 0,
		BCS_ACCESS_TYPE_SINGLE = 1,
	}

	/// <summary>
	/// Summary description for BCSBcf.
	/// </summary>
	[
		ComImport,
		Guid("7FF3CDC3-5364-11D5-AA53-0000E23CC613"),
			ClassInterface(ClassInterfaceType.None),
		TypeLibType(TypeLibTypeFlags.FCanCreate)
	]
	public class BCSBcfClass : IBCSBcf, BCSBcf
	{
		/// <summary>
		/// ComImport with the class GUID makes constructing this class create the COM object. Each
		/// extern InternalCall member is forwarded by the runtime to the COM method, and BStr
		/// parameters are marshalled as COM BSTR strings.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
		public virtual extern int Open([MarshalAs(UnmanagedType.BStr)] System.String szIdentUser);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
		public virtual extern int Close();

		/// <summary>
		/// The COM side allocates the out BSTR; the marshaller turns it into a managed string and
		/// frees the BSTR.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
		public virtual extern int ReceiveAuthorizationRequest([MarshalAs(UnmanagedType.BStr)] out System.String szLicenseKey);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
		public virtual extern int SendAuthorizationResponse([MarshalAs(UnmanagedType.BStr)] System.String szLicenseKey);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
		public virtual extern int DeleteAllBCF();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
		public virtual extern int DeleteBCF([MarshalAs(UnmanagedType.BStr)] System.String szSystem);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
		public virtual extern int SetBCFPara([MarshalAs(UnmanagedType.BStr)] System.String szSystem, [MarshalAs(UnmanagedType.BStr)] System.String szParaName, [MarshalAs(UnmanagedType.BStr)] System.String szParaValue);

		/// <summary>
		/// The parameter value comes back through the out string, while the int return carries the
		/// COM method's own result.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(8)]
		public virtual extern int GetBCFPara([MarshalAs(UnmanagedType.BStr)] System.String szSystem, [MarshalAs(UnmanagedType.BStr)] System.String szParaName, [MarshalAs(UnmanagedType.BStr)] out System.String szParaValue);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(9)]
		public virtual extern int GetBCF([MarshalAs(UnmanagedType.BStr)] System.String szSystem, [MarshalAs(UnmanagedType.BStr)] out System.String szPara);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(10)]
		public virtual extern int SetBCF([MarshalAs(UnmanagedType.BStr)] System.String szSystem, [MarshalAs(UnmanagedType.BStr)] System.String szPara);
	}
	/// <summary>
	/// Members carry explicit values 0, 1 and 2, which are the integers the enum converts to.
	/// </summary>
	public enum BCSCommuicationStates
	{
		BCS_STATE_OK_S = 0,
		BCS_STATE_TIMEOUT_S = 1,
		BCS_STATE_NEXT_S = 2,
	}

	/// <summary>
	/// Summary description for BCS-Communication version 2.
	/// </summary>
	[
		ComImport,
		Guid("B6CB920F-57D1-4751-B63A-D1EA569328D6"),
			ClassInterface(ClassInterfaceType.None),
		TypeLibType(TypeLibTypeFlags.FCanCreate)
	]
	public class BCSCommunication2Class : IBCSCommunication2, BCSCommunication2
	{
		/// <summary>
		/// nAccess and bLightLicenceEnable are 16-bit here, while the version 3 class takes 32-bit
		/// values for the same parameters; the widths must match what the COM method expects.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
		public virtual extern int Open([MarshalAs(UnmanagedType.BStr)] System.String szIdentUser, [MarshalAs(UnmanagedType.BStr)] System.String szDeviceName, System.Int16 nAccess, System.Int16 bLightLicenceEnable);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
		public virtual extern int Close();

		/// <summary>
		/// szHandle is an out value here and an input to SendCheck, Receive and Reset; lStatus also
		/// comes back through out.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
		public virtual extern int Send([MarshalAs(UnmanagedType.BStr)] System.String szHeader, [MarshalAs(UnmanagedType.BStr)] System.String szData, [MarshalAs(UnmanagedType.BStr)] out System.String szHandle, System.Int32 lTimeout, out System.Int32 lStatus);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
		public virtual extern int Receive([MarshalAs(UnmanagedType.BStr)] out System.String szHeader, [MarshalAs(UnmanagedType.BStr)] out System.String szData, [MarshalAs(UnmanagedType.BStr)] System.String szHandle, System.Int32 lTimeout, out System.Int32 lStatus);

		/// <summary>
		/// Passed by ref, so the marshaller sends the current string and replaces it with whatever
		/// the COM method writes back; BCSBcfClass declares the same member with out instead.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
		public virtual extern int ReceiveAuthorizationRequest([MarshalAs(UnmanagedType.BStr)] ref System.String szLizenzKey);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
		public virtual extern int SendAuthorizationResponse([MarshalAs(UnmanagedType.BStr)] System.String szLizenzKey);

		/// <summary>
		/// Returns void, so error number, system number and text come back only through the out
		/// parameters.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
		public virtual extern void Error(out System.Int32 lErrNr, out System.Int32 lSystemNr, [MarshalAs(UnmanagedType.BStr)] out System.String szErrTxt);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(8)]
		public virtual extern int SendCheck([MarshalAs(UnmanagedType.BStr)] System.String szHandle, System.Int32 lTimeout, out System.Int32 lStatus);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(9)]
		public virtual extern int Reset([MarshalAs(UnmanagedType.BStr)] System.String szHandle);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(10)]
		public virtual extern int GetCategory(out System.Int16 nCategory);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(11)]
		public virtual extern void ErrorHeaderData(out System.Int32 lErrNr, out System.Int32 lSystemNr, [MarshalAs(UnmanagedType.BStr)] out System.String szErrTxt, [MarshalAs(UnmanagedType.BStr)] out System.String szErrHeader, [MarshalAs(UnmanagedType.BStr)] out System.String szErrData);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(12)]
		public virtual extern int IsUnicodeDevice(out System.Int16 bIsUnicodeDevice);

		/// <summary>
		/// Void with no out values, so the caller gets no status from this call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(13)]
		public virtual extern void SetParam(System.Int32 nKey, [MarshalAs(UnmanagedType.BStr)] System.String szValue);
		    
	}

	/// <summary>
	/// Summary description for BCS-Communication version 3.
	/// </summary>
	[
		ComImport,
		Guid("40A722DD-A09C-4A7A-86FC-89AFAB8B2F4C"),
			ClassInterface(ClassInterfaceType.None),
		TypeLibType(TypeLibTypeFlags.FCanCreate)
	]
	public class BCSCommunication3Class : IBCSCommunication3, BCSCommunication3
	{
		/// <summary>
		/// Compared with version 2, this version widens nAccess, bLightLicenceEnable and
		/// GetCategory's result to Int32.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
		public virtual extern int Open([MarshalAs(UnmanagedType.BStr)] System.String szIdentUser, [MarshalAs(UnmanagedType.BStr)] System.String szDeviceName, System.Int32 nAccess, System.Int32 bLightLicenceEnable);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
		public virtual extern int Close();

		/// <summary>
		/// Unlike version 2, Send returns no handle and Receive returns no header or data; only the
		/// status comes back through lStatus.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
		public virtual extern int Send([MarshalAs(UnmanagedType.BStr)] string szHeader, [MarshalAs(UnmanagedType.BStr)] string szData, System.Int32 lTimeout, out System.Int32 lStatus);

		/// <summary>
		/// DispIds in this class are not contiguous; each must equal the id of the corresponding
		/// member on the COM object, so they cannot be renumbered in sequence.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
		public virtual extern int SendCheck([MarshalAs(UnmanagedType.BStr)] System.String szHandle, System.Int32 lTimeout, out System.Int32 lStatus);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
		public virtual extern int Reset([MarshalAs(UnmanagedType.BStr)] System.String szHandle);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
		public virtual extern int Receive([MarshalAs(UnmanagedType.BStr)] string szHandle, System.Int32 lTimeout, out System.Int32 lStatus);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(11)]
		public virtual extern int SendAuthorizationResponse([MarshalAs(UnmanagedType.BStr)] System.String szLizenzKey);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(13)]
		public virtual extern int GetCategory(out System.Int32 nCategory);

		/// <summary>
		/// IsUnicodeDevice still returns a 16-bit flag, unlike the widened Int32 parameters
		/// elsewhere in this class.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(19)]
		public virtual extern int IsUnicodeDevice(out System.Int16 bIsUnicodeDevice);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(20)]
		public virtual extern void SetParam(System.Int32 nKey, [MarshalAs(UnmanagedType.BStr)] System.String szValue);
	}
	
}
