/*
 * Exposes OPC UA variable values to DDE clients and turns DDE pokes into writes on the UA server.
 * AddDDEData gives each UA node a DDE item id of the form head.name, grouping the items of one
 * variable node under one head, and records the item in the all-items map that OnRequest and
 * OnAdvise read. Callers push new values with fnChgData2Advise, which stores the text and starts
 * an advise on the TagValue topic. On a poke, OnPoke parses the binary packet into pieces, reads
 * the node's DataType through the Session, converts the pieces with GetNode and sends them with
 * WriteValue. cOutPutLog must be assigned before Register, Unregister, connections or logging
 * paths run, and Session must be set for pokes to reach the server.
 */
using System;
using System.Collections.Generic;
using System.Text;
using galteTo;
using NDde.Server;
using System.Runtime.InteropServices;
using NormeTra.UaClient;
using NormeTra.UaBase;

namespace galteTo
{
    /// <summary>
    /// Derives NDde's DdeServer and overrides its callbacks; all item and client state lives in the
    /// three dictionaries below, which the public methods and the callbacks share.
    /// </summary>
    public class mnOPCDDEServer : DdeServer
    {

        /// <summary>
        /// Default DDE service name; the constructor takes its name as an argument instead of
        /// reading this field.
        /// </summary>
        public static string SERVICE_NAME = "galteTo";
        /// <summary>
        /// The only topic OnAdvise answers and the topic fnChgData2Advise advises on, so clients
        /// must use it to receive live updates.
        /// </summary>
        public static string TOPIC_TAGVALUE = "TagValue";
        #region Public consts
        /// <summary>
        /// Text forms of the OPC UA namespace-0 built-in DataType node ids; GetNode compares the
        /// DataType string read from the server against these to pick the .NET type of the value it
        /// builds.
        /// </summary>
        public const string IoBoolean = "i=1";
        public const string IoSByte = "i=2";
        public const string IoByte = "i=3";
        public const string IoInt16 = "i=4";
        public const string IoUInt16 = "i=5";
        public const string IoInt32 = "i=6";
        public const string IoUInt32 = "i=7";
        public const string IoInt64 = "i=8";
        public const string IoUInt64 = "i=9";
        public const string IoFloat = "i=10";
        public const string IoDouble = "i=11";
        public const string IoString = "i=12";
        public const string IoDateTime = "i=13";

        #endregion Public consts

        #region Public fields
        /// <summary>
        /// Connected DDE conversations keyed by conversation handle, each with a reference count
        /// kept by OnAfterConnect and OnDisconnect.
        /// </summary>
        public Dictionary<IntPtr, CDDEClnData> CDDEClnDatas;

        /// <summary>
        /// Item groups keyed by head id, for example DDE3; each group belongs to one UA variable
        /// node and holds its own CDDEData objects.
        /// </summary>
        public Dictionary<string, CDdeGroupData> CDdeGroupDatas;
        /// <summary>
        /// Every item keyed by its full DDE id (head.name); fnChgData2Advise updates this map and
        /// OnRequest, OnAdvise and OnPoke read it, and its CDDEData objects are distinct from the
        /// ones stored in the groups.
        /// </summary>
        public Dictionary<string, CDDEData> CDdeAllDatas;

        /// <summary>
        /// UA session used for the attribute read and the write during a poke;
        /// UAServerReadAttribute and WriteValue do nothing useful while it is null.
        /// </summary>
        private Session m_Session;
        public Session Session { get => m_Session; set => m_Session = value; }

        /// <summary>
        /// Logger; the logging calls dereference it directly, so it has to be assigned before any
        /// logging path runs.
        /// </summary>
        private OutPutLog m_clOutPutLog = null;
        public OutPutLog cOutPutLog
        {
            get { return m_clOutPutLog; }
            set => m_clOutPutLog = value;
        }
        /// <summary>
        /// Prefix of generated head ids; for caller-supplied heads AddDDEData strips the first
        /// three characters, the length of this prefix, to get the number.
        /// </summary>
        static string DDEHEAD = "DDE";

        /// <summary>
        /// Number for the next generated head. It starts at 1, rises after each new generated group
        /// and is pushed above any caller-supplied head number, so later generated heads are
        /// numbered above every explicit head seen so far.
        /// </summary>
        public int inDDEHeadID = 1;
        #endregion Public fields

        #region Private fields
        /// <summary>
        /// Width in bytes of the type tag that opens each block of a poke packet.
        /// </summary>
        private static int FORMAT_SIZE = 2;
        /// <summary>
        /// Width in bytes of the block length field that follows the type tag.
        /// </summary>
        private static int BUFFAREA_SIZE = 2;
        /// <summary>
        /// Width in bytes of the length prefix before each string in a STR block, which limits each
        /// string to 255 bytes.
        /// </summary>
        private static int STR_SIZE = 1;
        /// <summary>
        /// Width in bytes of each value in a NUM block, read as an IEEE double.
        /// </summary>
        private static int FORMAT_1_SIZE = 8;
        #endregion Private fields

        #region Public Constructors

        /// <summary>
        /// Passes the service name to DdeServer and creates the empty maps; clients can connect
        /// only after Register is called.
        /// </summary>
        public mnOPCDDEServer(string service)
            : base(service)
        {
            CDDEClnDatas = new Dictionary<IntPtr, CDDEClnData>();
            CDdeAllDatas = new Dictionary<string, CDDEData>();
            CDdeGroupDatas = new Dictionary<string, CDdeGroupData>();
        }
        #endregion Public Constructors

        #region Public Methods

        /// <summary>
        /// Registers a UA node as a DDE item and returns its full DDE id, or an empty string when
        /// the request is refused or throws. The maps are only changed when a non-empty id is
        /// returned, except where a later Add throws after an earlier one succeeded.
        /// </summary>
        public string AddDDEData(string stVarNodeID, string stNodeID, string stNodeDipName, string stDDEID = "")
        {
            try
            {

                // An empty variable node id is refused; a null one throws on Length and the catch
                // also yields an empty string.
                if (stVarNodeID.Length == 0)
                {
                    return "";
                }

                CDdeGroupData cCDdeGroupData = null;


                // With a caller-supplied id that exact id is kept; otherwise the id is built from
                // the head counter and the display name.
                if (stDDEID.Length > 0)
                {
                    // A full id may exist only once across all groups.
                    if (CDdeAllDatas.ContainsKey(stDDEID))
                    {
                        return "";
                    }

                    string stDDEHeadID = "";
                    // Groups are keyed by head but looked up by variable node, so every group is
                    // scanned until one matches.
                    foreach (KeyValuePair<string, CDdeGroupData> item in CDdeGroupDatas)
                    {
                        if (item.Value.VarNodeId == stVarNodeID)
                        {
                            stDDEHeadID = item.Value.DdeHeaderID;
                            cCDdeGroupData = item.Value;
                            break;
                        }
                    }

                    // No group for this variable node yet, so the head is taken from the id text
                    // before the first dot.
                    if (stDDEHeadID.Length < 1)
                    {
                        // 새로 추가할때.
                        string[] stDDEIDs = stDDEID.Split('.');
                        // An id without a dot, such as DDE5, has no item part and is refused; a
                        // first part shorter than three characters makes Substring throw, which
                        // the catch turns into an empty string.
                        if (stDDEIDs.Length < 2) return "";


                        // DDE head 번호만 가져온다
                        int inDDEId = Common.CUtility.fStringToInt(stDDEIDs[0].Substring(3));
                        // A head number of zero is refused.
                        if (inDDEId == 0)
                        {
                            return "";
                        }

                        // Head 번호는 기존거 보다 커야 한다. 만약 작거나 같으면 기존거 제일 큰번호 다음으로.
                        if (inDDEId > inDDEHeadID ||
                            inDDEId == inDDEHeadID)
                        {
                            // Example: counter 1 and id DDE5.TAG10 set the counter to 6; counter 7
                            // with the same id leaves it at 7, since it is already above 5.
                            inDDEHeadID = inDDEId + 1;
                        }

                        stDDEHeadID = stDDEIDs[0];

                        // A head already owned by another variable node makes CDdeGroupDatas.Add
                        // below throw; the catch returns an empty string and neither map changes.
                        cCDdeGroupData = new CDdeGroupData(stDDEHeadID,stVarNodeID);

                        //Head의 아래로 3급 변수. 예시 (N1.TAG10)
                        CDDEData cDdeDatas3 = new CDDEData(stDDEID, stNodeID);
                        cCDdeGroupData.CDDEDatas.Add(stDDEID, cDdeDatas3);

                        CDdeGroupDatas.Add(stDDEHeadID, cCDdeGroupData);
                        // A second, separate CDDEData goes into the all-items map; later value
                        // updates reach only this object.
                        CDdeAllDatas.Add(stDDEID, new CDDEData(stDDEID, stNodeID));
                        return stDDEID;
                    }
                    else
                    {
                        //변수명 하위로 nodeInspectName.
                        CDDEData cDdeDatas3 = new CDDEData(stDDEID, stNodeID);
                        // The item joins the found group under the caller's full id, even when its
                        // head text differs from that group's head.
                        cCDdeGroupData.CDDEDatas.Add(stDDEID, cDdeDatas3);

                        CDdeAllDatas.Add(stDDEID, new CDDEData(stDDEID, stNodeID));
                        return stDDEID;
                    }
                }
                else
                {
                    // Generated ids: the same variable-node lookup decides between a new head and
                    // an existing one.
                    string stDDEHeadID = "";
                    foreach (KeyValuePair<string, CDdeGroupData> item in CDdeGroupDatas)
                    {
                        if (item.Value.VarNodeId == stVarNodeID)
                        {
                            stDDEHeadID = item.Value.DdeHeaderID;
                            cCDdeGroupData = item.Value;
                            break;
                        }
                    }

                    // Example: counter 3 and display name Temp give head DDE3 and id DDE3.Temp,
                    // and the counter then becomes 4.
                    if (stDDEHeadID.Length < 1)
                    {
                        // 새로 추가할때.
                        stDDEHeadID = DDEHEAD + inDDEHeadID.ToString();

                        stDDEID = stDDEHeadID + "." + stNodeDipName;

                        cCDdeGroupData = new CDdeGroupData(stDDEHeadID, stVarNodeID);
                        cCDdeGroupData.CDDEDatas.Add(stDDEID, new CDDEData(stDDEID, stNodeID));

                        CDdeGroupDatas.Add(stDDEHeadID, cCDdeGroupData);
                        CDdeAllDatas.Add(stDDEID, new CDDEData(stDDEID, stNodeID));
                        inDDEHeadID++;
                    }
                    else
                    {
                        // Same variable node again: its head is reused, so DDE3 and name Flow give
                        // DDE3.Flow; a display name already used in that group is refused.
                        stDDEID = stDDEHeadID + "." + stNodeDipName;

                        if (CDdeAllDatas.ContainsKey(stDDEID))
                        {
                            return "";
                        }

                        cCDdeGroupData.CDDEDatas.Add(stDDEID, new CDDEData(stDDEID, stNodeID));
                        CDdeAllDatas.Add(stDDEID, new CDDEData(stDDEID, stNodeID));
                    }
                    return stDDEID;
                }
            }
            catch (Exception)
            {
                // Any exception, such as a duplicate key in Add or a null argument, is reported
                // only as an empty string.
                return "";
            }

        }

        /// <summary>
        /// Removes an item from the all-items map and from the first group holding it. The group
        /// and the head counter stay, so a later AddDDEData for the same variable node reuses that
        /// head.
        /// </summary>
        public void DelDDEData(string stDDEID)
        {
            try
            {

                // Empty or unknown ids do nothing; a null id throws on Length and is swallowed.
                if (stDDEID.Length == 0)
                {
                    return;
                }

                if (CDdeAllDatas.ContainsKey(stDDEID))
                {
                    CDdeAllDatas.Remove(stDDEID);

                    foreach (KeyValuePair<string, CDdeGroupData> item in CDdeGroupDatas)
                    {
                        if (item.Value.CDDEDatas.ContainsKey(stDDEID))
                        {
                            item.Value.CDDEDatas.Remove(stDDEID);

                            // 지울때 Header까지 지우진 않음
                            break;
                        }
                        
                    }
                }
                
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Returns the array length last stored by fnChgData2Advise for the item, or -1 when the id
        /// is not registered.
        /// </summary>
        public int GetDataArrayLength(string stDDEID)
        {
            int arrayLength = -1;
            if (CDdeAllDatas.ContainsKey(stDDEID)) 
            { 
                arrayLength = CDdeAllDatas[stDDEID].ArrayLength; 
            }

            return arrayLength;
            
        }

        /// <summary>
        /// Drops every client record and item, then resets the head counter through ClearDDEId so
        /// generated numbering restarts at DDE1.
        /// </summary>
        public void Clear()
        {
            try
            {
                string aData = "DDEClnData Count = " + CDDEClnDatas.Count.ToString();
                CDDEClnDatas.Clear();
                CDdeAllDatas.Clear();
                CDdeGroupDatas.Clear();
                ClearDDEId();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Forgets all items and groups but keeps the client records; the next generated head is
        /// DDE1 again.
        /// </summary>
        public void ClearDDEId()
        {
            CDdeAllDatas.Clear();
            CDdeGroupDatas.Clear();
            inDDEHeadID = 1;
        }

        /// <summary>
        /// Reads the start of a poke packet as stDDEPOKE: the array is pinned so its address stays
        /// fixed while PtrToStructure copies the fields into a managed struct, then the handle is
        /// released. bytes must be at least Marshal.SizeOf(stDDEPOKE) long.
        /// </summary>
        private static stDDEPOKE ByteToHeader(byte[] bytes)
        {
            GCHandle pinnedPacket = GCHandle.Alloc(bytes, GCHandleType.Pinned);
            stDDEPOKE packet = (stDDEPOKE)Marshal.PtrToStructure(
                pinnedPacket.AddrOfPinnedObject(), typeof(stDDEPOKE));
            pinnedPacket.Free();
            return packet;
        }

        /// <summary>
        /// Publishes a new value: stores the text and array length on the all-items entry and asks
        /// NDde to advise TagValue for that item, after which NDde calls OnAdvise to get the bytes
        /// for each active advise link. Ids that were never added are ignored, so their values are
        /// dropped.
        /// </summary>
        public void fnChgData2Advise(string stDDEID, int inArrayLength,string stChgData)
        {
            if (CDdeAllDatas.ContainsKey(stDDEID))
            {
                CDdeAllDatas[stDDEID].ArrayLength = inArrayLength;
                CDdeAllDatas[stDDEID].Data = stChgData;

                this.Advise(TOPIC_TAGVALUE, stDDEID);
            }
        }

        #endregion Public Methods

        #region Override Methods
        /// <summary>
        /// Answers one-off requests only for format 1, the Windows CF_TEXT clipboard format, with
        /// the item's current text; other formats get NotProcessed.
        /// </summary>
        protected override DdeServer.RequestResult OnRequest(DdeConversation conversation, string item, int format)
        {
			if (format == 1)
            {
				string aStringData = "";
				// An unknown item gets an empty reply rather than a refusal.
				if (CDdeAllDatas.ContainsKey(item))
				{
					aStringData = CDdeAllDatas[item].Data;
				}
				// ASCII encoding replaces each non-ASCII character with a question mark.
				return new RequestResult(Encoding.ASCII.GetBytes(aStringData));
            }

            return RequestResult.NotProcessed;
        }

        /// <summary>
        /// Supplies the bytes NDde sends on each advise update. It returns null for other topics or
        /// unknown items and does not look at format, relying on OnStartAdvise having admitted only
        /// format 1.
        /// </summary>
        protected override byte[] OnAdvise(string topic, string item, int format)
        {
            byte[] Values = null;

            try
            {

                if (topic == TOPIC_TAGVALUE)
                {
                    if (CDdeAllDatas.ContainsKey(item))
                    {
                        CDDEData cCData = CDdeAllDatas[item];
                        Values = new byte[cCData.Data.Length];
                        Values = Encoding.ASCII.GetBytes(cCData.Data);

                        return Values;
                    }
                }

                return Values;
            }
            catch (Exception)
            {
                return Values;
            }

        }

        public void SetSession(Session SvrSession)
        {
            m_Session = SvrSession;
        }

        /// <summary>
        /// Registers the service with DDE through the base class, then logs at info level; the log
        /// level is a bit mask tested with &amp; against each level flag.
        /// </summary>
        public override void Register()
        {
            base.Register();

            if ((m_clOutPutLog.LogLevel & Common.CDefine.MN_LOGLEVEL_INFO) > 0)
            {
                m_clOutPutLog.WriteLogLine(Common.CDefine.MN_LOGLEVEL_INFO, Properties.Resources.MESS_DDESERVER_REGISTER);
            }

        }

        /// <summary>
        /// Unregisters through the base class first, then logs at info level under the same
        /// bit-mask test.
        /// </summary>
        public override void Unregister()
        {
            base.Unregister();

            if ((m_clOutPutLog.LogLevel & Common.CDefine.MN_LOGLEVEL_INFO) > 0)
            {
                m_clOutPutLog.WriteLogLine(Common.CDefine.MN_LOGLEVEL_INFO, Properties.Resources.MESS_DDESERVER_UNREGISTER);
            }
        }

        /// <summary>
        /// Accepts every topic; only TagValue yields advise data, while OnRequest answers for any
        /// topic.
        /// </summary>
        protected override bool OnBeforeConnect(string topic)
        {
			return true;
        }

        /// <summary>
        /// Counts connections per conversation handle: a new handle gets a record with count 1, a
        /// known handle is incremented, and OnDisconnect decrements or removes it. Service and
        /// Topic are stored empty.
        /// </summary>
        protected override void OnAfterConnect(DdeConversation conversation)
        {
            if (!CDDEClnDatas.ContainsKey(conversation.Handle))
            {
                CDDEClnData aData = new CDDEClnData();
                aData.Handle = conversation.Handle;
                aData.Service = "";
                aData.Topic = "";
                aData.RefCount = 1;
                CDDEClnDatas.Add(conversation.Handle, aData);
            }
            else
            {
                CDDEClnDatas[conversation.Handle].RefCount++;
            }

            if ((m_clOutPutLog.LogLevel & Common.CDefine.MN_LOGLEVEL_DEBUG) > 0)
            {
                m_clOutPutLog.WriteLogLine(Common.CDefine.MN_LOGLEVEL_DEBUG, Properties.Resources.MESS_DDESERVER_ONCONNECT, conversation.Handle.ToString());
            }
        }

        /// <summary>
        /// Example: two connects on one handle give count 2; the first disconnect makes it 1 and
        /// the second removes the record. An unknown handle is only logged.
        /// </summary>
        protected override void OnDisconnect(DdeConversation conversation)
        {
            if (CDDEClnDatas.ContainsKey(conversation.Handle))
            {
                if (CDDEClnDatas[conversation.Handle].RefCount > 1)
                {
                    CDDEClnDatas[conversation.Handle].RefCount--;
                }
                else
                {
                    CDDEClnDatas.Remove(conversation.Handle);
                }
            }

            if ((m_clOutPutLog.LogLevel & Common.CDefine.MN_LOGLEVEL_DEBUG) > 0)
            {
                m_clOutPutLog.WriteLogLine(Common.CDefine.MN_LOGLEVEL_DEBUG, Properties.Resources.MESS_DDESERVER_ONDISCONNECT, conversation.Handle.ToString());
            }
        }

        /// <summary>
        /// Advise links are accepted only for format 1 (CF_TEXT), matching the text bytes OnAdvise
        /// returns; any item name is accepted, even one not yet added.
        /// </summary>
        protected override bool OnStartAdvise(DdeConversation conversation, string item, int format)
        {
            return (format == 1);
        }

        /// <summary>
        /// No per-link state is kept, so stopping an advise needs no cleanup.
        /// </summary>
        protected override void OnStopAdvise(DdeConversation conversation, string item)
        {
            
        }

        /// <summary>
        /// Execute commands have no handler: the command is ignored and reported as Processed, so
        /// the client sees success.
        /// </summary>
        protected override ExecuteResult OnExecute(DdeConversation conversation, string command)
        {
            if ((m_clOutPutLog.LogLevel & Common.CDefine.MN_LOGLEVEL_DEBUG) > 0)
            {
                m_clOutPutLog.WriteLogLine(Common.CDefine.MN_LOGLEVEL_DEBUG, "[mnOPCDDEServer][OnExecute] - No Method");
            }

            return ExecuteResult.Processed;

        }


        /// <summary>
        /// Turns a poke into a UA write. The packet is a stDDEPOKE header followed by blocks, each
        /// a 2-byte type tag and a 2-byte length, then either 8-byte doubles (NUM) or
        /// length-prefixed strings (STR). The pieces are collected in packet order and written only
        /// if their count equals the header's fReserved field. Short packets, unknown items and
        /// failed attribute reads are acknowledged without a write; malformed blocks return
        /// NotProcessed.
        /// </summary>
        protected override PokeResult OnPoke(DdeConversation conversation, string item, byte[] data, int format)
        {
            try
            {
                // Payloads of 8 bytes or fewer are acknowledged without any write.
                if (data.Length > 8)
                {
                    int index = 0;
                    string stDataType = "";
                    string stArrayDimensions = "";

                    if (CDdeAllDatas.ContainsKey(item))
                    {
                        string stNodeID = CDdeAllDatas[item].NodeID;
                        
                        // Variable Type 변수의 Data Type 및 배열 여부 확인
                        if (UAServerReadAttribute(stNodeID, ref stDataType, ref stArrayDimensions) == false)
                        {
                            return PokeResult.Processed;
                        }

                        // Command size 읽어서 DataArray 만큼 반복.
                        int inStructSize = Marshal.SizeOf(typeof(stDDEPOKE));
                        var bytePacket = new byte[inStructSize];
                        index = inStructSize;
                        Buffer.BlockCopy(data, 0, bytePacket, 0, bytePacket.Length);
                        stDDEPOKE sDDEPoke = ByteToHeader(bytePacket);

						List<stDDEWriteData> cCDDeServerData = new List<stDDEWriteData>();

						// Each pass consumes one block, and index always points at the next unread
						// byte.
						while (index < data.Length)
                        {
                            byte[] byFormat = new byte[FORMAT_SIZE];
                            Buffer.BlockCopy(data, index, byFormat, 0, byFormat.Length);
                            ushort usFormat = BitConverter.ToUInt16(byFormat, 0);
                            index += FORMAT_SIZE;
                            // The block's length field must fit in the packet before it is read.
                            if ((index + BUFFAREA_SIZE) > data.Length)
                            {
                                return PokeResult.NotProcessed;
                            }

                            // Example NUM block: tag NUM, length 16, then two 8-byte doubles give
                            // two pieces; the length counts bytes, not values.
                            if (usFormat == (ushort)DDE_POKE_FORMAT.NUM)
                            {
                                byte[] bySendByte = new byte[BUFFAREA_SIZE];

                                Buffer.BlockCopy(data, index, bySendByte, 0, bySendByte.Length);
                                index += BUFFAREA_SIZE;

                                ushort unSendSize = BitConverter.ToUInt16(bySendByte, 0);
                                // The declared byte count must fit in what remains of the packet.
                                if ((index + unSendSize) > data.Length)
                                {
                                    return PokeResult.NotProcessed;
                                }

                                int usPos = 0;
                                // usPos counts bytes consumed within this block, advancing 8 per
                                // value.
                                while (usPos < unSendSize)
                                {
                                    byte[] byDouble = new byte[FORMAT_1_SIZE];

                                    Buffer.BlockCopy(data, index, byDouble, 0, byDouble.Length);
                                    index += byDouble.Length;

                                    stDDEWriteData stWriteData = new stDDEWriteData();
                                    stWriteData.inFormat = (DDE_POKE_FORMAT)usFormat;
                                    stWriteData.byData = byDouble;
                                    cCDDeServerData.Add(stWriteData);

                                    usPos += byDouble.Length;
                                }
                            }
                            else if (usFormat == (ushort)DDE_POKE_FORMAT.STR)
                            {
                                // Example STR block: length 5 with bytes 2,'A','B',1,'C' gives the
                                // pieces AB and C; the block length includes each one-byte prefix.
                                byte[] bySendByte = new byte[BUFFAREA_SIZE];
                                Buffer.BlockCopy(data, index, bySendByte, 0, bySendByte.Length);
                                index += BUFFAREA_SIZE;
                                int usPos = BitConverter.ToUInt16(bySendByte, 0);
                                if ((usPos + index) > data.Length)
                                {
                                    return PokeResult.NotProcessed;
                                }

                                int usIndex = 0;
                                while (usIndex < usPos)
                                {
                                    // Each string's prefix byte must still be inside the packet.
                                    if ((index + STR_SIZE) > data.Length)
                                    {
                                        return PokeResult.NotProcessed;
                                    }

                                    byte[] byVargth = new byte[STR_SIZE];
                                    Buffer.BlockCopy(data, index, byVargth, 0, byVargth.Length);
                                    index += STR_SIZE;
                                    int uSize = byVargth[0];
                                    // A zero-length string is treated as a malformed block.
                                    if (uSize < 1)
                                    {
                                        return PokeResult.NotProcessed;
                                    }

                                    // The string itself must fit in the packet.
                                    if ((index + uSize) > data.Length)
                                    {
                                        return PokeResult.NotProcessed;
                                    }

                                    byte[] byText = new byte[uSize];
                                    Buffer.BlockCopy(data, index, byText, 0, byText.Length);
                                    index += uSize;
                                    
                                    stDDEWriteData stWriteData = new stDDEWriteData();
                                    stWriteData.inFormat = (DDE_POKE_FORMAT)usFormat;
                                    stWriteData.byData = byText;
                                    cCDDeServerData.Add(stWriteData);

                                    // Advances by prefix plus text, matching how the block length
                                    // counts bytes.
                                    usIndex = usIndex + STR_SIZE + uSize;
                                }
                            }
                            else
                            {
                                
                                // Any other type tag ends parsing with NotProcessed and nothing is
                                // written.
                                return PokeResult.NotProcessed;
                            }
                            
                        }
                        
                        // The header's fReserved field must equal the number of pieces, e.g. two
                        // NUM values need fReserved 2; a mismatch still returns Processed without
                        // writing.
                        if (cCDDeServerData.Count == sDDEPoke.fReserved)
                        {
                            // One piece becomes a scalar and several become an array of the node's
                            // data type; null from GetNode means an unmatched type or a conversion
                            // error, and nothing is written.
                            VariableNode variable = GetNode(cCDDeServerData, stDataType);
                            if(variable != null)
                            {
                                WriteValue(stNodeID, variable);
                            }
                        }
                        
                    }
                }

                return PokeResult.Processed;


            }
            catch (Exception ex)
            {
                // Any exception, including a packet shorter than the header, is logged and
                // reported as Processed, so the client sees success.
                if ((m_clOutPutLog.LogLevel & Common.CDefine.MN_LOGLEVEL_DEBUG) > 0)
                {
                    m_clOutPutLog.WriteLogLine(Common.CDefine.MN_LOGLEVEL_DEBUG, "[mnOPCDDEServer][OnPoke]/[FATAL_ERR] - {0}", ex.Message);
                }

                
                return PokeResult.Processed;
            }
        }

        /// <summary>
        /// Sends one Write of the Value attribute to the node through the session with an operation
        /// timeout of 10000; nothing is sent when the id is empty, the value is null or no session
        /// is set. Exceptions, such as a malformed id in NodeId.Parse, are only logged.
        /// </summary>
        private void WriteValue(string stNodeID, VariableNode variable)
        {

            try
            {
                if (stNodeID != "" && variable != null && m_Session != null)
                {
                    List<WriteValue> nodesToWrite = new List<WriteValue>();

                    NodeId nodeId = NodeId.Parse(stNodeID);

                    WriteValue valueToWrite = new WriteValue();
                    valueToWrite.NodeId = nodeId;
                    valueToWrite.AttributeId = Attributes.Value;
                    valueToWrite.Value = new DataValue();
                    // The whole scalar or array built by GetNode becomes the wrapped value, so an
                    // array poke replaces the entire array value.
                    valueToWrite.Value.WrappedValue = variable.Value;

                    RequestSettings settings = new RequestSettings();
                    settings.OperationTimeout = 10000;

                    nodesToWrite.Add(valueToWrite);
                    IList<StatusCode> results = m_Session.Write(nodesToWrite, settings);
                    string stError = results[0].Message;
                }
            }
            catch (Exception ex)
            {
                if ((m_clOutPutLog.LogLevel & Common.CDefine.MN_LOGLEVEL_DEBUG) > 0)
                {
                    m_clOutPutLog.WriteLogLine(Common.CDefine.MN_LOGLEVEL_DEBUG, "[mnOPCDDEServer][WriteValue]/[FATAL_ERR] - {0}", ex.Message);
                }
            }
        }

        // nodeID 기준으로 각종 속성값 가져옴
        private bool UAServerReadAttribute(string stNodeId, ref string stDataType, ref string ArrayDimensions)
        {
            // Reads DataType and ArrayDimensions of the node in one Read call; results come back
            // in request order, so index 0 is the data type and index 1 the dimensions, both
            // stored as text. Returns false without a session or on any exception.
            try
            {
                if (m_Session == null)
                {
                    return false;
                }

                List<ReadValueId> nodesToRead = new List<ReadValueId>();

                NodeId nodeId = NodeId.Parse(stNodeId);

                ReadValueId dataTypeToRead = new ReadValueId();
                dataTypeToRead.NodeId = nodeId;
                dataTypeToRead.AttributeId = Attributes.DataType;
                nodesToRead.Add(dataTypeToRead);

                ReadValueId ArrayDimensionsToRead = new ReadValueId();
                ArrayDimensionsToRead.NodeId = nodeId;
                ArrayDimensionsToRead.AttributeId = Attributes.ArrayDimensions;
                nodesToRead.Add(ArrayDimensionsToRead);

                RequestSettings settings = new RequestSettings();
                settings.OperationTimeout = 10000;

                // call the Read() service
                uint maxAge = 0;
                // A maxAge of 0 asks the server for a current value rather than a cached one.
                List<DataValue> results = m_Session.Read(nodesToRead, maxAge, TimestampsToReturn.Both, settings);

                stDataType = results[0].ToString();
                ArrayDimensions = results[1].ToString();
                return true;

            }
            catch (Exception ex)
            {
                if ((m_clOutPutLog.LogLevel & Common.CDefine.MN_LOGLEVEL_DEBUG) > 0)
                {
                    m_clOutPutLog.WriteLogLine(Common.CDefine.MN_LOGLEVEL_DEBUG, "[mnOPCDDEServer][UAServerReadAttribute]/[FATAL_ERR] - {0}", ex.Message);
                }
                return false;
            }
        }

        /// <summary>
        /// Builds the value to write from the parsed pieces: more than one piece gives an array,
        /// exactly one a scalar. NUM pieces are 8-byte doubles cast to the target type, STR pieces
        /// are ASCII text parsed with Convert, which uses the current culture. An unmatched data
        /// type returns null, and a parse error or an empty list is logged and returns null.
        /// </summary>
        private VariableNode GetNode(List<stDDEWriteData> dataList, string stDataType)
        {
            try
            {
                if (dataList.Count > 1)
                {
                    if (stDataType == IoBoolean)
                    {
                        bool[] Value = new bool[dataList.Count];

                        for (int j = 0; j < dataList.Count; j++)
                        {
                            if (dataList[j].inFormat == DDE_POKE_FORMAT.NUM)
                            {
                                // For Boolean any nonzero double is true, e.g. 2.5 gives true and
                                // 0 gives false; text must be True or False, with case ignored.
                                bool nullnum = (BitConverter.ToDouble(dataList[j].byData, 0) == 0) ? false : true;
                                Value[j] = nullnum;
                            }
                            else
                            {
                                bool stValue = Convert.ToBoolean(Encoding.ASCII.GetString(dataList[j].byData));
                                Value[j] = stValue;
                            }
                        }

                        return new VariableNode { Value = Value };

                    }
                    else if (stDataType == IoSByte)
                    {
                        sbyte[] Value = new sbyte[dataList.Count];

                        for (int j=0; j< dataList.Count; j++)
                        {
                            if (dataList[j].inFormat == DDE_POKE_FORMAT.NUM)
                            {
                                double dblValue = BitConverter.ToDouble(dataList[j].byData, 0);
                                // Casting a double to an integer type truncates toward zero, e.g.
                                // 3.9 becomes 3 and -3.9 becomes -3.
                                Value[j] = (sbyte)(dblValue);
                            }
                            else
                            {
                                string stValue = Encoding.ASCII.GetString(dataList[j].byData);
                                // Text out of the target range, such as 200 for SByte, makes
                                // Convert throw, and the catch returns null.
                                Value[j] = Convert.ToSByte(stValue);
                            }
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoByte)
                    {
                        byte[] Value = new byte[dataList.Count];
                        for (int j = 0; j < dataList.Count; j++)
                        {
                            if (dataList[j].inFormat == DDE_POKE_FORMAT.NUM)
                            {
                                double dblValue = BitConverter.ToDouble(dataList[j].byData, 0);
                                Value[j] = (byte)(dblValue);
                            }
                            else
                            {
                                string stValue = Encoding.ASCII.GetString(dataList[j].byData);
                                Value[j] = Convert.ToByte(stValue);
                            }
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoInt16)
                    {
                        Int16[] Value = new Int16[dataList.Count];
                        for (int j = 0; j < dataList.Count; j++)
                        {
                            if (dataList[j].inFormat == DDE_POKE_FORMAT.NUM)
                            {
                                double dblValue = BitConverter.ToDouble(dataList[j].byData, 0);
                                Value[j] = (Int16)(dblValue);
                            }
                            else
                            {
                                string stValue = Encoding.ASCII.GetString(dataList[j].byData);
                                Value[j] = Convert.ToInt16(stValue);
                            }
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoUInt16)
                    {
                        UInt16[] Value = new UInt16[dataList.Count];
                        for (int j = 0; j < dataList.Count; j++)
                        {
                            if (dataList[j].inFormat == DDE_POKE_FORMAT.NUM)
                            {
                                double dblValue = BitConverter.ToDouble(dataList[j].byData, 0);
                                Value[j] = (UInt16)(dblValue);
                            }
                            else
                            {
                                string stValue = Encoding.ASCII.GetString(dataList[j].byData);
                                Value[j] = Convert.ToUInt16(stValue);
                            }
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoInt32)
                    {
                        Int32[] Value = new Int32[dataList.Count];
                        for (int j = 0; j < dataList.Count; j++)
                        {
                            if (dataList[j].inFormat == DDE_POKE_FORMAT.NUM)
                            {
                                double dblValue = BitConverter.ToDouble(dataList[j].byData, 0);
                                Value[j] = (Int32)(dblValue);
                            }
                            else
                            {
                                string stValue = Encoding.ASCII.GetString(dataList[j].byData);
                                Value[j] = Convert.ToInt32(stValue);
                            }
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoUInt32)
                    {
                        UInt32[] Value = new UInt32[dataList.Count];
                        for (int j = 0; j < dataList.Count; j++)
                        {
                            if (dataList[j].inFormat == DDE_POKE_FORMAT.NUM)
                            {
                                double dblValue = BitConverter.ToDouble(dataList[j].byData, 0);
                                Value[j] = (UInt32)(dblValue);
                            }
                            else
                            {
                                string stValue = Encoding.ASCII.GetString(dataList[j].byData);
                                Value[j] = Convert.ToUInt32(stValue);
                            }
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoInt64)
                    {
                        Int64[] Value = new Int64[dataList.Count];
                        for (int j = 0; j < dataList.Count; j++)
                        {
                            if (dataList[j].inFormat == DDE_POKE_FORMAT.NUM)
                            {
                                double dblValue = BitConverter.ToDouble(dataList[j].byData, 0);
                                Value[j] = (Int64)(dblValue);
                            }
                            else
                            {
                                string stValue = Encoding.ASCII.GetString(dataList[j].byData);
                                Value[j] = Convert.ToInt64(stValue);
                            }
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoUInt64)
                    {
                        UInt64[] Value = new UInt64[dataList.Count];
                        for (int j = 0; j < dataList.Count; j++)
                        {
                            if (dataList[j].inFormat == DDE_POKE_FORMAT.NUM)
                            {
                                double dblValue = BitConverter.ToDouble(dataList[j].byData, 0);
                                Value[j] = (UInt64)(dblValue);
                            }
                            else
                            {
                                string stValue = Encoding.ASCII.GetString(dataList[j].byData);
                                Value[j] = Convert.ToUInt64(stValue);
                            }
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoFloat)
                    {
                        float[] Value = new float[dataList.Count];
                        for (int j = 0; j < dataList.Count; j++)
                        {
                            if (dataList[j].inFormat == DDE_POKE_FORMAT.NUM)
                            {
                                double dblValue = BitConverter.ToDouble(dataList[j].byData, 0);
                                // Narrowing to float keeps the nearest single-precision value, so
                                // some digits of the double can be lost.
                                Value[j] = (float)(dblValue);
                            }
                            else
                            {
                                string stValue = Encoding.ASCII.GetString(dataList[j].byData);
                                Value[j] = Convert.ToSingle(stValue);
                            }
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoDouble)
                    {
                        double[] Value = new double[dataList.Count];
                        for (int j = 0; j < dataList.Count; j++)
                        {
                            if (dataList[j].inFormat == DDE_POKE_FORMAT.NUM)
                            {
                                double dblValue = BitConverter.ToDouble(dataList[j].byData, 0);
                                Value[j] = dblValue;
                            }
                            else
                            {
                                string stValue = Encoding.ASCII.GetString(dataList[j].byData);
                                Value[j] = Convert.ToDouble(stValue);
                            }
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoDateTime)
                    {
                        DateTime[] Value = new DateTime[dataList.Count];
                        for (int j = 0; j < dataList.Count; j++)
                        {
                            if (dataList[j].inFormat == DDE_POKE_FORMAT.NUM)
                            {
                                double dblValue = BitConverter.ToDouble(dataList[j].byData, 0);
                                // Doubles for date and time are read as OLE Automation dates.
                                Value[j] = DateTime.FromOADate(dblValue);
                            }
                            else
                            {
                                string stValue = Encoding.ASCII.GetString(dataList[j].byData);
                                Value[j] = Convert.ToDateTime(stValue);
                            }
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoString)
                    {
                        string[] Value = new string[dataList.Count];
                        for (int j = 0; j < dataList.Count; j++)
                        {
                            if (dataList[j].inFormat == DDE_POKE_FORMAT.NUM)
                            {
                                double dblValue = BitConverter.ToDouble(dataList[j].byData, 0);
                                // For String nodes a NUM piece is formatted with the current
                                // culture, e.g. 1.5 becomes 1,5 under a comma-decimal culture.
                                string stValue = Convert.ToString(dblValue);
                                Value[j] = stValue;
                            }
                            else
                            {
                                Value[j] = Encoding.ASCII.GetString(dataList[j].byData);
                            }
                        }

                        return new VariableNode { Value = Value };
                    }
                }
                else
                {
                    // Reached with exactly one piece, or with none, in which case indexing throws
                    // and the catch returns null.
                    byte[] byData = dataList[0].byData;

                    if (stDataType == IoBoolean)
                    {
                        bool Value = false;
                        if (dataList[0].inFormat == DDE_POKE_FORMAT.NUM)
                        {
                            bool nullnum = (BitConverter.ToDouble(byData, 0) == 0) ? false : true;
                            Value = nullnum;
                        }
                        else
                        {
                            // Same Boolean rules as the array branch: nonzero doubles are true,
                            // text must read True or False.
                            bool stValue = Convert.ToBoolean(Encoding.ASCII.GetString(byData));
                            Value = stValue;
                        }

                        return new VariableNode { Value = Value };

                    }
                    else if (stDataType == IoSByte)
                    {
                        sbyte Value = 0;

                        if (dataList[0].inFormat == DDE_POKE_FORMAT.NUM)
                        {
                            double dblValue = BitConverter.ToDouble(byData, 0);
                            Value = (sbyte)(dblValue);
                        }
                        else
                        {
                            string stValue = Encoding.ASCII.GetString(byData);
                            Value = Convert.ToSByte(stValue);
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoByte)
                    {
                        byte Value = 0;

                        if (dataList[0].inFormat == DDE_POKE_FORMAT.NUM)
                        {
                            double dblValue = BitConverter.ToDouble(byData, 0);
                            Value = (byte)(dblValue);
                        }
                        else
                        {
                            string stValue = Encoding.ASCII.GetString(byData);
                            Value = Convert.ToByte(stValue);
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoInt16)
                    {
                        Int16 Value = 0;

                        if (dataList[0].inFormat == DDE_POKE_FORMAT.NUM)
                        {
                            double dblValue = BitConverter.ToDouble(byData, 0);
                            Value = (Int16)(dblValue);
                        }
                        else
                        {
                            string stValue = Encoding.ASCII.GetString(byData);
                            Value = Convert.ToInt16(stValue);
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoUInt16)
                    {
                        UInt16 Value = 0;

                        if (dataList[0].inFormat == DDE_POKE_FORMAT.NUM)
                        {
                            double dblValue = BitConverter.ToDouble(byData, 0);
                            Value = (UInt16)(dblValue);
                        }
                        else
                        {
                            string stValue = Encoding.ASCII.GetString(byData);
                            Value = Convert.ToUInt16(stValue);
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoInt32)
                    {
                        Int32 Value = 0;

                        if (dataList[0].inFormat == DDE_POKE_FORMAT.NUM)
                        {
                            double dblValue = BitConverter.ToDouble(byData, 0);
                            Value = (Int32)(dblValue);
                        }
                        else
                        {
                            string stValue = Encoding.ASCII.GetString(byData);
                            Value = Convert.ToInt32(stValue);
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoUInt32)
                    {
                        UInt32 Value = 0;

                        if (dataList[0].inFormat == DDE_POKE_FORMAT.NUM)
                        {
                            double dblValue = BitConverter.ToDouble(byData, 0);
                            Value = (UInt32)(dblValue);
                        }
                        else
                        {
                            string stValue = Encoding.ASCII.GetString(byData);
                            Value = Convert.ToUInt32(stValue);
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoInt64)
                    {
                        Int64 Value = 0;

                        if (dataList[0].inFormat == DDE_POKE_FORMAT.NUM)
                        {
                            double dblValue = BitConverter.ToDouble(byData, 0);
                            Value = (Int64)(dblValue);
                        }
                        else
                        {
                            string stValue = Encoding.ASCII.GetString(byData);
                            Value = Convert.ToInt64(stValue);
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoUInt64)
                    {
                        UInt64 Value = 0;

                        if (dataList[0].inFormat == DDE_POKE_FORMAT.NUM)
                        {
                            double dblValue = BitConverter.ToDouble(byData, 0);
                            Value = (UInt64)(dblValue);
                        }
                        else
                        {
                            string stValue = Encoding.ASCII.GetString(byData);
                            Value = Convert.ToUInt64(stValue);
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoFloat)
                    {
                        float Value = 0;

                        if (dataList[0].inFormat == DDE_POKE_FORMAT.NUM)
                        {
                            double dblValue = BitConverter.ToDouble(byData, 0);
                            Value = (float)(dblValue);
                        }
                        else
                        {
                            string stValue = Encoding.ASCII.GetString(byData);
                            Value = Convert.ToSingle(stValue);
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoDouble)
                    {
                        double Value = 0;

                        if (dataList[0].inFormat == DDE_POKE_FORMAT.NUM)
                        {
                            double dblValue = BitConverter.ToDouble(byData, 0);
                            Value = dblValue;
                        }
                        else
                        {
                            string stValue = Encoding.ASCII.GetString(byData);
                            Value = Convert.ToDouble(stValue);
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoDateTime)
                    {
                        DateTime Value = new DateTime(1970, 1, 1).AddSeconds(0);

                        if (dataList[0].inFormat == DDE_POKE_FORMAT.NUM)
                        {
                            double dblValue = BitConverter.ToDouble(byData, 0);
                            // A single date piece follows the same OLE Automation reading as the
                            // array branch.
                            Value = DateTime.FromOADate(dblValue);
                        }
                        else
                        {
                            string stValue = Encoding.ASCII.GetString(byData);
                            Value = Convert.ToDateTime(stValue);
                        }

                        return new VariableNode { Value = Value };
                    }
                    else if (stDataType == IoString)
                    {
                        string Value = "";

                        if (dataList[0].inFormat == DDE_POKE_FORMAT.NUM)
                        {
                            double dblValue = BitConverter.ToDouble(byData, 0);
                            Value = Convert.ToString(dblValue);
                        }
                        else
                        {
                            // Text for a String node is passed through unparsed, with any
                            // non-ASCII byte decoded as a question mark.
                            Value = Encoding.ASCII.GetString(byData);
                        }

                        return new VariableNode { Value = Value };
                    }
                }
                // Data types with no branch here, such as other UA built-in types, leave nothing
                // to write.
                return null;
            }
            catch (Exception ex)
            {
                if ((m_clOutPutLog.LogLevel & Common.CDefine.MN_LOGLEVEL_DEBUG) > 0)
                {
                    m_clOutPutLog.WriteLogLine(Common.CDefine.MN_LOGLEVEL_DEBUG, "[mnOPCDDEServer][GetNode]/[FATAL_ERR] - {0}", ex.Message);
                }
                return null;
            }
        }
        #endregion
    }
}
