/*
 * Holds the client's start-up options and moves them between memory and an XML file.
 * BootOptionConfiguration carries one option set: data-file loading, four log-level switches, log
 * output and a silent flag. It raises PropertyChanged only when a value actually changes.
 * CBootConfig is the XML root that wraps a list of these sets. CClnDdeBtCfgInfoMgr owns the
 * current CBootConfig and a file path, replacing the whole object on load and serializing it on
 * write. MainWindow reads and writes only the first list entry.
 */
using System;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace normeVan
{
	/// <summary>
	/// XmlType gives the class the type name and namespace that XmlSerializer uses for it. The
	/// XmlElement Order values on the properties fix the element sequence 1 to 9 in the written
	/// file.
	/// </summary>
	[XmlType(TypeName="CClnDdeBtCfgInfoMgr.BootOptionConfiguration", Namespace = "http://vendor.example/CClnDdeBtCfgInfoMgr")]
    public class BootOptionConfiguration : INotifyPropertyChanged
    {
        /// <summary>
        /// XmlSerializer does not serialize private fields, whether or not they are marked, so the
        /// file content comes only from the public properties below.
        /// </summary>
        [XmlIgnore]
		private  Boolean                           m_LOADDEFFILE;
        [XmlIgnore]
		private  String                            m_DEFFILEPATH;
        [XmlIgnore]
		private  Boolean                           m_LOGLV_INF;
        [XmlIgnore]
		private  Boolean                           m_LOGLV_OPE;
        [XmlIgnore]
		private  Boolean                           m_LOGLV_ERR;                           
        [XmlIgnore]
		private  Boolean                           m_LOGLV_DBG;
		private  Boolean						   m_LOGOUTFILE;
        [XmlIgnore]
		private  String                            m_LOGOUTDIR;
		private  Boolean						   m_OPT_SLT;

  		/// <summary>
  		/// XmlSerializer needs a public parameterless constructor to create instances while
  		/// reading. A new instance starts with every flag false and both paths null.
  		/// </summary>
  		public BootOptionConfiguration() {
        }

        [XmlElement(Order = 1)] 
        public bool LOADDEFFILE
        {
            get { return this.m_LOADDEFFILE; }
            // The setter compares before assigning, so storing the value already held raises no
            // event. PropertyChanged fires only on a real change.
            set
            {
                if (this.m_LOADDEFFILE != value)
                {
                    this.m_LOADDEFFILE = value;
                    OnPropertyChanged("LOADDEFFILE");
                }
            }
        }

        [XmlElement(Order = 2)] 
        public string DEFFILEPATH
        {
            get { return this.m_DEFFILEPATH; }
            set
            {
                // String inequality compares by value, so assigning a different string object with
                // the same text raises nothing.
                if (this.m_DEFFILEPATH != value)
                {
                    this.m_DEFFILEPATH = value;
                    OnPropertyChanged("DEFFILEPATH");
                }
            }
        }

        [XmlElement(Order = 3)] 
        public bool LOGLV_INF
        {
            get { return this.m_LOGLV_INF; }
            set
            {
                if (this.m_LOGLV_INF != value)
                {
                    this.m_LOGLV_INF = value;
                    OnPropertyChanged("LOGLV_INF");
                }
            }
        }

        [XmlElement(Order = 4)] 
        public bool LOGLV_OPE
        {
            get { return this.m_LOGLV_OPE; }
            set
            {
                if (this.m_LOGLV_OPE != value)
                {
                    this.m_LOGLV_OPE = value;
                    OnPropertyChanged("LOGLV_OPE");
                }
            }
        }

        [XmlElement(Order = 5)] 
        public bool LOGLV_ERR
        {
            get { return this.m_LOGLV_ERR; }
            set
            {
                if (this.m_LOGLV_ERR != value)
                {
                    this.m_LOGLV_ERR = value;
                    OnPropertyChanged("LOGLV_ERR");
                }
            }
        }

        [XmlElement(Order = 6)] 
        public bool LOGLV_DBG
        {
            get { return this.m_LOGLV_DBG; }
            set
            {
                if (this.m_LOGLV_DBG != value)
                {
                    this.m_LOGLV_DBG = value;
                    OnPropertyChanged("LOGLV_DBG");
                }
            }
        }

        [XmlElement(Order = 7)] 
        public bool LOGOUTFILE
        {
            get { return this.m_LOGOUTFILE; }
            set
            {
                if (this.m_LOGOUTFILE != value)
                {
                    this.m_LOGOUTFILE = value;
                    OnPropertyChanged("LOGOUTFILE");
                }
            }
        }

        [XmlElement(Order = 8)] 
        public string LOGOUTDIR
        {
            get { return this.m_LOGOUTDIR; }
            set
            {
                if (this.m_LOGOUTDIR != value)
                {
                    this.m_LOGOUTDIR = value;
                    OnPropertyChanged("LOGOUTDIR");
                }
            }
        }

        [XmlElement(Order = 9)] 
        public bool OPT_SLT
        {
            get { return this.m_OPT_SLT; }
            set
            {
                if (this.m_OPT_SLT != value)
                {
                    this.m_OPT_SLT = value;
                    OnPropertyChanged("OPT_SLT");
                }
            }
        }

        /// <summary>
        /// This stays null while no handler is subscribed, which is why both OnPropertyChanged
        /// overloads test it before raising.
        /// </summary>
        public event PropertyChangedEventHandler		PropertyChanged;

		//---------------------------------------------
		// 値を変更前後に通知するイベントを発行する
		//---------------------------------------------
        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (this.PropertyChanged != null)
            {
                this.PropertyChanged(this, e);
            }
        }

		//---------------------------------------------
		// 値を変更前後に通知するイベントを発行する
		//---------------------------------------------
        protected virtual void OnPropertyChanged(string name)
        {
            if (this.PropertyChanged != null)
            {
                // New event args are built from the given name on each call. The name must match
                // the property exactly for listeners that filter by name to react.
                this.PropertyChanged(this, new PropertyChangedEventArgs(name));
            }
        }
		
	}

	/// <summary>
	/// XmlRoot names the document element and its namespace. A file whose root name or namespace
	/// differs makes Deserialize throw, and fnLoadXmlSetting swallows that exception.
	/// </summary>
	[XmlRoot(ElementName = "CClnDdeBtCfgInfoMgr.Configuration", Namespace = "http://vendor.example/CClnDdeBtCfgInfoMgr")]
	public class CBootConfig
	{
		 private ObservableCollection<BootOptionConfiguration>
            _BootOptions;

		public CBootConfig()
		{
            // Starting with an empty list means a fresh manager has Count 0 rather than a null
            // list.
            _BootOptions = new ObservableCollection<
                BootOptionConfiguration>();
		}	
			
        /// <summary>
        /// With XmlElement on a collection, each entry is written as its own BootOptions element
        /// directly under the root, with no wrapping list element.
        /// </summary>
        [XmlElement(Order = 1)]
        public ObservableCollection<BootOptionConfiguration> BootOptions
        {
            get { return _BootOptions; }
            // The setter accepts null, which is why callers check BootOptions for null before
            // indexing it.
            set { _BootOptions = value; }
        }
    }
	//******************************************
	// クラス名：CClnDdeBtCfgInfoMgr
	//******************************************
	public class CClnDdeBtCfgInfoMgr
	{	
		/// <summary>
		/// This object is replaced wholesale by fnLoadXmlSetting and by the cConfiguration setter,
		/// and starts as an empty CBootConfig.
		/// </summary>
		private	CBootConfig		m_configuration;		// クライアント設定情報
	
		// ファイルのフルパス
		private		string		m_filePath;

		//***************************************************************************
		// 関 数 名 ： CClnDdeBtCfgInfoMgr
		//             
		// 引    数 ：なし
		// 戻 り 値 ：なし
		// 処理説明 ：コンストラクタ
		//***************************************************************************
		public CClnDdeBtCfgInfoMgr() {
			m_configuration = new CBootConfig();
		}

		//***************************************************************************
		// 関 数 名 ： configuration
		//             
		// 引    数 ：なし
		// 戻 り 値 ：なし
		// 処理説明 ：プロパティ
		//***************************************************************************
		public CBootConfig cConfiguration {
			set
			{
				m_configuration = value;
			}
			get
			{
				return m_configuration;
			}
		}

		//***************************************************************************
		// 関 数 名 ： filePath
		//             
		// 引    数 ：なし
		// 戻 り 値 ：なし
		// 処理説明 ：プロパティ
		//***************************************************************************
		public string filePath {
			set
			{
				// The path is only stored. Load and write take their path as an argument, so
				// callers pass filePath to them explicitly.
				m_filePath = value;
			}
			get
			{
				return m_filePath;
			}
		}		
		//***************************************************************************
		// 関 数 名 ： fnLoadXmlSetting
		//             
		// 機能概要 ： XMLのクライアント設定情報をメモリに取り込む
		// 引    数 ： stXmlPath : ファイルのパス
		// 戻 り 値 ： なし
		//***************************************************************************
		public void	 fnLoadXmlSetting(string stXmlPath)
		{
			// Any failure lands in the catches below and is ignored, leaving m_configuration as it
			// was: a missing file, malformed XML, a DTD or a root mismatch. On a first load that
			// is the empty CBootConfig from the constructor.
			try
			{
				XmlSerializer serializer_r = new XmlSerializer(typeof(CBootConfig));
				// StreamReader still detects a byte-order mark, so files that fnWriteXmlSetting
				// writes with a BOM read back correctly.
				StreamReader texsrdr_r = new StreamReader(stXmlPath, new System.Text.UTF8Encoding(false));
				XmlReaderSettings settings_r = new XmlReaderSettings();
				// A DTD in the document raises an XmlException here. With no resolver, no external
				// entities or schemas are fetched.
				settings_r.DtdProcessing = DtdProcessing.Prohibit;
				settings_r.XmlResolver = null;
				XmlReader xmlrdr_r = XmlReader.Create(texsrdr_r, settings_r);
				// The cast result replaces the entire configuration. Handlers subscribed to the
				// old entries stay attached to the discarded objects.
				m_configuration = (CBootConfig)serializer_r.Deserialize(xmlrdr_r);
				xmlrdr_r.Close();
				texsrdr_r.Close();
			}
			catch(IOException)
			{
			}
			catch (System.Exception)
			{
			}
		}

		//***************************************************************************
		// 関 数 名 ： fnWriteXmlSetting
		//             
		// 機能概要 ： メモリのクライアント設定情報をXMLに書き込む
		// 引    数 ： stXmlPath : ファイルのフルパス
		// 戻 り 値 ： 設定情報保存成功:true 設定情報保存失敗:false
		//***************************************************************************
		public bool	 fnWriteXmlSetting(string stXmlPath)
		{
			try
			{
				XmlSerializer serializer_w = new XmlSerializer(typeof(CBootConfig));
				// Passing false for append overwrites any existing file. UTF8Encoding(true) writes
				// a byte-order mark at the start.
				StreamWriter texswrt_w = new StreamWriter(stXmlPath, false, new System.Text.UTF8Encoding(true));

				serializer_w.Serialize(texswrt_w, m_configuration);
				texswrt_w.Close();

				// True means only that Serialize and Close completed. Any exception returns false,
				// and the file, already truncated on open, may be left partly written.
				return true;
			}
			catch(IOException)
			{
				return false;
			}
			catch (System.Exception)
			{
				return false;
			}
		}
	}

}
