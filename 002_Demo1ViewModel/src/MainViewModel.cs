/*
 * Binds the main window to an OPC UA AutoId service: it connects to a server, lists its RFID
 * readers, runs one-shot, timed and continuous scans, reads and writes tag memory, and collects
 * reader events and status text. Each UI action is a RelayCommand whose Can* method reads the
 * Connected and Running* flags, so the handlers set and clear those flags and then call
 * CommandManager.InvalidateRequerySuggested to refresh button states. Connecting subscribes to the
 * service's DataChange and NewEvent events and disconnecting unsubscribes; selecting a reader
 * moves DeviceStatus monitoring to it. Server, port, scan and tag-range inputs are loaded from
 * application settings and saved back after successful operations.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Input;

using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.CommandWpf;
using GalaSoft.MvvmLight.Messaging;

using System.Collections.ObjectModel;
using System.Diagnostics;
using NormeTra.UaBase;

using AIM.AutoId;

using DemoLib.Model;
using DemoLib.Service;

namespace Demo1.ViewModel
{
    /// <summary>
    /// This class contains properties that the main View can data bind to.
    /// <para>
    /// Use the <strong>mvvminpc</strong> snippet to add bindable properties to this ViewModel.
    /// </para>
    /// <para>
    /// You can also use Blend to data bind with the tool's support.
    /// </para>
    /// <para>
    /// See http://www.galasoft.ch/mvvm
    /// </para>
    /// </summary>
    public class MainViewModel : ViewModelBase
    {
        /// <summary>
        /// Initializes a new instance of the MainViewModel class.
        /// </summary>
        public MainViewModel()
        {
            // Every command is built before the settings and collections are loaded; the Can*
            // delegates are only evaluated later, when WPF requeries them through CommandManager.
            this.ConnectCommand = new RelayCommand(ConnectCommandExecute, CanConnectCommand);
            this.DisconnectCommand = new RelayCommand(DisconnectCommandExecute, CanDisconnectCommand);
            this.WindowCloseingCommand = new RelayCommand<CancelEventArgs>(WindowCloseingCommandExecute);

            // ScanCommand takes a Boolean from the view: true runs a single scan, false runs a
            // scan bounded by Duration and Cycles.
            this.ScanCommand = new RelayCommand<bool>(ScanCommandExecute, CanScanCommand);
            this.ScanStartCommand = new RelayCommand(ScanStartCommandExecute, CanScanStartCommand);
            this.ScanStopCommand = new RelayCommand(ScanStopCommandExecute, CanScanStopCommand);
            this.ReadTagCommand = new RelayCommand(ReadTagCommandExecute, CanReadTagCommand);
            this.WriteTagCommand = new RelayCommand(WriteTagCommandExecute, CanWriteTagCommand);
            this.RandomBytesCommand = new RelayCommand(RandomBytesCommandExecute, CanRandomBytesCommand);

            this.ClearTagsCommand = new RelayCommand(ClearTagsCommandExecute, CanClearTagsCommand);
            this.ClearOutputsCommand = new RelayCommand(ClearOutputsCommandExecute, CanClearOutputsCommand);
            this.ClearEventsCommand = new RelayCommand(ClearEventsCommandExecute, CanClearEventsCommand);

            this.ShowReaderInfoCommand = new RelayCommand(ShowReaderInfoCommandExecute, CanShowReaderInfoCommand);
            this.ShowBusModeCommand = new RelayCommand(ShowBusModeCommandExecute, CanShowBusModeCommand);
            this.EditReaderNameCommand = new RelayCommand(EditReaderNameCommandExecute, CanEditReaderNameCommand);
            this.RefreshReaderListCommand = new RelayCommand(RefreshReaderListCommandExecute, CanRefreshReaderListCommand);

            // get some informations from app settings
            this.Server = Demo1.Properties.Settings.Default.Server;
            // Port is held as text for binding and is parsed with Int32.Parse only when
            // connecting.
            this.Port = Demo1.Properties.Settings.Default.Port.ToString();

            this.Cycles = Demo1.Properties.Settings.Default.Cycles;
            this.Duration = Demo1.Properties.Settings.Default.Duration;
            this.TagDataOffset = Demo1.Properties.Settings.Default.Offset;
            this.TagDataLength = Demo1.Properties.Settings.Default.Length;

            this.ReaderList = new ObservableCollection<Reader>();
            this.Tags = new ObservableCollection<RfidTag>();
            this.Outputs = new ObservableCollection<string>();
            this.ReaderEvents = new ObservableCollection<ReaderEvent>();

            // WriteDataTag starts as an empty string rather than null because CanWriteTagCommand
            // reads its Length.
            this.WriteDataTag = "";

            this.RunningConnect = false;
        }

        #region Commands
        public RelayCommand ConnectCommand { get; private set; }
        /// <summary>
        /// Async void, so its exceptions cannot reach a caller; the catch block is the only place
        /// connect failures are reported. RunningConnect is set for the whole call so
        /// CanConnectCommand disables the button until the attempt ends, whether it succeeds or
        /// fails.
        /// </summary>
        private async void ConnectCommandExecute()
        {
            this.RunningConnect = true;
            Stopwatch time = new Stopwatch();
            time.Start();

            try
            {
                // Int32.Parse throws on non-numeric port text; that exception is caught below and
                // shown in Outputs like any other connect error.
                if (await OpcUaService.Instance.ConnectAsync(this.Server, Int32.Parse(this.Port)))
                {
                    // Server and port are written back to settings only when the connection
                    // succeeds, so a failed address does not replace the stored one.
                    Demo1.Properties.Settings.Default.Server = this.Server;
                    Demo1.Properties.Settings.Default.Port = Int32.Parse(this.Port);
                    Demo1.Properties.Settings.Default.Save();

                    this.Connected = true;
                    this.RunningScanStart = false;

                    // The reader list is loaded before the event handlers are attached, and
                    // RefreshReaderListCommandExecute clears SelectedReader first.
                    this.RefreshReaderListCommandExecute();

                    // These subscriptions are paired with the unsubscriptions in
                    // DisconnectCommandExecute; CanConnectCommand refuses while Connected, which
                    // keeps them from being attached twice.
                    OpcUaService.Instance.DataChange += Monitored_DataChange;
                    OpcUaService.Instance.NewEvent += Monitored_OnNewEvent;

                    CommandManager.InvalidateRequerySuggested();
                }
                else
                {
                    this.Connected = false;
                }
            }
            catch (Exception ex)
            {
                this.Outputs.Insert(0, "Connect error: " + ex.Message );
                CommandManager.InvalidateRequerySuggested();
            }

            time.Stop();
            this.WatchResultTime = time.Elapsed;
            this.RunningConnect = false;
        }
        /// <summary>
        /// Connect is enabled only when both Server and Port have text, no connection is open and
        /// no attempt is in progress.
        /// </summary>
        public Boolean CanConnectCommand()
        {
            return(!String.IsNullOrEmpty(this.Server) &&
                !String.IsNullOrEmpty(this.Port) &&
                !this.Connected &&
                !this.RunningConnect);
        }

        public RelayCommand DisconnectCommand { get; private set; }
        /// <summary>
        /// Disconnects first, then clears every collection and the reader status so no data from
        /// the old session stays visible, and finally detaches the two handlers attached on
        /// connect.
        /// </summary>
        private void DisconnectCommandExecute()
        {
            OpcUaService.Instance.Disconnect();

            this.Connected = false;
            this.Tags.Clear();
            this.Outputs.Clear();
            this.ReaderEvents.Clear();
            this.ReaderStatus = "";

            OpcUaService.Instance.DataChange -= Monitored_DataChange;
            OpcUaService.Instance.NewEvent -= Monitored_OnNewEvent;
        }
        public Boolean CanDisconnectCommand()
        {
            return this.Connected;
        }

        public RelayCommand<CancelEventArgs> WindowCloseingCommand { get; private set; }
        /// <summary>
        /// Disconnects if a connection is open; e.Cancel is never set, so closing the window always
        /// goes ahead.
        /// </summary>
        private void WindowCloseingCommandExecute(CancelEventArgs e)
        {
            if(this.Connected) { DisconnectCommandExecute(); }
        }

        public RelayCommand<Boolean> ScanCommand { get; private set; }
        /// <summary>
        /// Tags are cleared before the scan starts, so if the scan fails the list stays empty. The
        /// elapsed time covers only the service call, not the UI updates after it.
        /// </summary>
        private async void ScanCommandExecute(Boolean dataAviarible)
        {
            this.RunningScan = true;
            this.Tags.Clear();

            try
            {
                if (dataAviarible)
                {
                    Stopwatch time = new Stopwatch();
                    time.Start();

                    // The Tuple pairs the scan result with a status code; Tags are taken from the
                    // result only when that status IsGood, while ScanStatus always shows the
                    // status name.
                    Tuple<OpcUaServiceScanResult, OpcUaStatusCode> rtn = await OpcUaService.Instance.ScanAsync(this.SelectedReader, true);

                    time.Stop();
                    this.WatchResultTime = time.Elapsed;

                    if (rtn.Item2.IsGood)
                    {
                        // This replaces the Tags collection object rather than filling it, so the
                        // view rebinds through the property change raised by Set.
                        this.Tags = rtn.Item1.Tags;

                        if (!String.IsNullOrEmpty(rtn.Item1.Status))
                        {
                            this.Outputs.Insert(0, "Scan result status: " + rtn.Item1.Status);
                        }
                    }

                    this.ScanStatus = rtn.Item2.Name;
                }
                else
                {

                    // Duration is in milliseconds and is divided as an integer, so the fraction is
                    // dropped. Example: Duration 5000 and Cycles 12 give 5 * 12 = 60, which
                    // passes; Duration 61000 gives 61 and is refused; Duration 60999 gives 60 and
                    // passes.
                    if (this.Duration / 1000 <= 60 && this.Cycles <= 60 && (this.Duration / 1000 * this.Cycles) <= 60)
                    {
                        Stopwatch time = new Stopwatch();
                        time.Start();

                        Tuple<OpcUaServiceScanResult, OpcUaStatusCode> rtn = await OpcUaService.Instance.ScanAsync(this.SelectedReader, this.Duration, this.Cycles);

                        time.Stop();
                        this.WatchResultTime = time.Elapsed;

                        if (rtn.Item2.IsGood)
                        {
                            this.Tags = rtn.Item1.Tags;
                            if (!String.IsNullOrEmpty(rtn.Item1.Status))
                            {
                                this.Outputs.Insert(0, "Scan result status: " + rtn.Item1.Status);
                            }

                            // Duration and Cycles are saved only after a good result, so rejected
                            // or failing values are not remembered.
                            Demo1.Properties.Settings.Default.Duration = this.Duration;
                            Demo1.Properties.Settings.Default.Cycles = this.Cycles;
                            Demo1.Properties.Settings.Default.Save();
                        }

                        this.ScanStatus = rtn.Item2.Name;
                    }
                    else
                    {
                        MessageBox.Show("Duration or cycle or both together exceeds 60 seconds. Please adjust the input.");
                    }
                }
            }
            catch (OpcUaServiceException ex)
            {
                this.ScanStatus = ex.Message;
            }

            this.RunningScan = false;
            CommandManager.InvalidateRequerySuggested();
        }
        /// <summary>
        /// The parameter is ignored; a scan of either kind is blocked while another scan runs or a
        /// continuous scan is active.
        /// </summary>
        public Boolean CanScanCommand(Boolean dataAviarible)
        {
            return(this.Connected &&
                this.SelectedReader != null &&
                !this.RunningScan &&
                !this.RunningScanStart);
        }

        public RelayCommand ScanStartCommand { get; private set; }
        /// <summary>
        /// Starts a continuous scan on the reader. On a good status RunningScanStart is set, which
        /// disables the other scan commands and enables ScanStop until the scan is stopped or a
        /// reader is selected again.
        /// </summary>
        private void ScanStartCommandExecute()
        {
            try
            {
                OpcUaStatusCode rtn = OpcUaService.Instance.ScanStart(this.SelectedReader);
                if (rtn.IsGood)
                {
                    this.RunningScanStart = true;

                    // FIX: one new start scan event, without stop monetored scan event does not stop monitoring
                    if (!OpcUaService.Instance.HasMonitoredAutoIdScanEvent(this.SelectedReader))
                    {
                        OpcUaService.Instance.AddMonitoredAutoIdScanEvent(this.SelectedReader);
                    }
                }

                this.ScanStatus = rtn.Name;
            }
            catch (OpcUaServiceException ex)
            {
                this.Outputs.Insert(0, "Error: " + ex.Message);
            }
        }
        public Boolean CanScanStartCommand()
        {
            return (this.Connected &&
                this.SelectedReader != null &&
                !this.RunningScan &&
                !this.RunningScanStart
                );
        }

        public RelayCommand ScanStopCommand { get; private set; }
        /// <summary>
        /// On a good status the continuous-scan flag is cleared and the reader's scan-event
        /// subscription is removed, undoing what ScanStartCommandExecute and Monitored_DataChange
        /// added.
        /// </summary>
        private void ScanStopCommandExecute()
        {
            try
            {
                OpcUaStatusCode rtn = OpcUaService.Instance.ScanStop(this.SelectedReader);
                if (rtn.IsGood)
                {
                    this.RunningScanStart = false;

                    OpcUaService.Instance.RemoveAutoIdScanEvent(this.SelectedReader);
                }

                this.ScanStatus = rtn.Name;
            }
            catch (OpcUaServiceException ex )
            {
                this.Outputs.Insert(0, "Error: " + ex.Message);
            }
        }
        /// <summary>
        /// Stop is the mirror of start: enabled only while RunningScanStart is true.
        /// </summary>
        public Boolean CanScanStopCommand()
        {
            return (this.Connected &&
                this.SelectedReader != null &&
                !this.RunningScan &&
                 this.RunningScanStart
                );
        }

        public RelayCommand ReadTagCommand { get; private set; }
        /// <summary>
        /// SelectedTag is copied to a local first so the output and error lines name the tag that
        /// was read, even if the selection changes during the await. A null tag is passed to the
        /// service as is, and the output then uses a generic label.
        /// </summary>
        private async void ReadTagCommandExecute()
        {
            this.RunningReadWrite = true;

            RfidTag tag = this.SelectedTag;

            try
            {
                Stopwatch time = new Stopwatch();
                time.Start();

                Tuple<byte[], OpcUaStatusCode> rtn = await OpcUaService.Instance.ReadTagAsync(this.SelectedReader, tag, this.TagDataOffset, this.TagDataLength);

                time.Stop();
                this.WatchResultTime = time.Elapsed;

                if (tag != null)
                {
                    // BitConverter.ToString formats the bytes as hyphen-separated hex pairs, for
                    // example bytes 0x0A and 0x1B become "0A-1B".
                    this.Outputs.Insert(0, tag.IdentiferString + ": " + BitConverter.ToString(rtn.Item1));
                }
                else
                {
                    this.Outputs.Insert(0, "read tag data: " + BitConverter.ToString(rtn.Item1));
                }

                // Offset and Length are saved only after a read that threw no service exception.
                Demo1.Properties.Settings.Default.Offset = this.TagDataOffset;
                Demo1.Properties.Settings.Default.Length = this.TagDataLength;
                Demo1.Properties.Settings.Default.Save();
            }
            catch (OpcUaServiceException ex)
            {
                this.Outputs.Insert(0, "Read tag: " + tag?.IdentiferString + " Error: " + ex.Message);
            }

            this.RunningReadWrite = false;
            CommandManager.InvalidateRequerySuggested();
        }
        public Boolean CanReadTagCommand()
        {
            return(this.Connected &&
                this.SelectedReader != null &&
                !this.RunningReadWrite);
        }

        public RelayCommand WriteTagCommand { get; private set; }
        /// <summary>
        /// WriteDataTag must hold exactly two hex characters per byte. For example, TagDataLength 4
        /// needs 8 characters such as "0A1B2C3D", which become the bytes 0x0A, 0x1B, 0x2C, 0x3D.
        /// </summary>
        private async void WriteTagCommandExecute()
        {
            this.RunningReadWrite = true;

            // On a length mismatch RunningReadWrite is cleared again before returning, because the
            // flag was already set above.
            if (this.WriteDataTag.Length != this.TagDataLength * 2)
            {
                this.Outputs.Insert(0, "Error write tag: Data length does not match the specified length.");
                this.RunningReadWrite = false;
                return;
            }

            // Takes every even index (0, 2, 4, ...) and parses the two characters starting there
            // as one base-16 byte.
            byte[] dataBytes = Enumerable.Range(0, this.WriteDataTag.Length)
                .Where(x => x % 2 == 0)
                .Select(x => Convert.ToByte(this.WriteDataTag.Substring(x, 2), 16))
                .ToArray();

            try
            {
                Stopwatch time = new Stopwatch();
                time.Start();

                // The service call returns no status here; success is assumed when no
                // OpcUaServiceException is thrown.
                await OpcUaService.Instance.WriteTagAsync(this.SelectedReader, this.SelectedTag, this.TagDataOffset, dataBytes);

                time.Stop();
                this.WatchResultTime = time.Elapsed;

                Demo1.Properties.Settings.Default.Offset = this.TagDataOffset;
                Demo1.Properties.Settings.Default.Length = this.TagDataLength;
                Demo1.Properties.Settings.Default.Save();

                this.Outputs.Insert(0, "Write tag: " + this.SelectedTag?.IdentiferString + " successfully");
            }
            catch (OpcUaServiceException ex)
            {
                this.Outputs.Insert(0, "Write tag: " + this.SelectedTag?.IdentiferString + " Error: " + ex.Message);
            }

            this.RunningReadWrite = false;
            CommandManager.InvalidateRequerySuggested();
        }
        /// <summary>
        /// Writing needs non-empty data text; the exact length is checked in
        /// WriteTagCommandExecute, not here.
        /// </summary>
        public Boolean CanWriteTagCommand()
        {
            return(this.Connected &&
               this.SelectedReader != null &&
              this.WriteDataTag.Length > 0 &&
              !this.RunningReadWrite);
        }

        public RelayCommand RandomBytesCommand { get; private set; }
        /// <summary>
        /// Builds TagDataLength * 2 characters so the text meets the length check in
        /// WriteTagCommandExecute. r.Next(0,9) returns 0 to 8, so every character is a decimal
        /// digit, which is also valid hex; for example, length 2 yields four digits such as "3705".
        /// </summary>
        private async void RandomBytesCommandExecute()
        {
            String rndWD = "";

            Random r = new Random();
            for (int i = 0; i < this.TagDataLength*2; i++)
            {
                rndWD += r.Next(0,9).ToString();
            }

            this.WriteDataTag = rndWD;
            // Requery is triggered because the new text can enable WriteTagCommand, whose check
            // reads WriteDataTag.Length.
            CommandManager.InvalidateRequerySuggested();
        }
        public Boolean CanRandomBytesCommand()
        {
            return (this.Connected &&
               this.SelectedReader != null);
        }

        public RelayCommand ClearOutputsCommand { get; private set; }
        private void ClearOutputsCommandExecute()
        {
            this.Outputs.Clear();
        }
        public Boolean CanClearOutputsCommand()
        {
            return (this.Connected);
        }

        public RelayCommand ClearTagsCommand { get; private set; }
        private void ClearTagsCommandExecute()
        {
            this.Tags.Clear();
        }
        /// <summary>
        /// Clearing is blocked during a scan because the scan replaces the Tags collection when it
        /// finishes.
        /// </summary>
        public Boolean CanClearTagsCommand()
        {
            return (this.Connected && !this.RunningScan);
        }

        public RelayCommand ClearEventsCommand { get; private set; }
        private void ClearEventsCommandExecute()
        {
            this.ReaderEvents.Clear();
        }
        public Boolean CanClearEventsCommand()
        {
            return (this.Connected);
        }

        public RelayCommand ShowReaderInfoCommand { get; private set; }
        /// <summary>
        /// The Reader message is sent after the dialog object is constructed and before ShowDialog,
        /// which blocks until the dialog closes.
        /// </summary>
        private void ShowReaderInfoCommandExecute()
        {
            Demo1.View.ReaderInfoView dlg = new Demo1.View.ReaderInfoView();
            dlg.Owner = App.Current.MainWindow;
            Messenger.Default.Send<Reader>(this.SelectedReader);
            dlg.ShowDialog();
        }
        public Boolean CanShowReaderInfoCommand()
        {
            return(this.Connected &&
                this.SelectedReader != null);
        }

        public RelayCommand ShowBusModeCommand { get; private set; }
        /// <summary>
        /// Sends the selected reader and the bus configuration node to the dialog, then waits for a
        /// single Int32 reply naming the new antenna.
        /// </summary>
        private void ShowBusModeCommandExecute()
        {
            Demo1.View.BusModeView dlg = new Demo1.View.BusModeView();
            dlg.Owner = App.Current.MainWindow;

            var sendData = new Tuple<Reader, NodeId>(this._selectedReader, this._busConfigurationNodeId);
            Messenger.Default.Send<Tuple<Reader, NodeId>>(sendData);

            // -1 means no reply; only when a different value arrives is the antenna set on the
            // reader.
            Int32 newAntenna = -1;

            // The handler unregisters itself on its first message, so only one reply is taken.
            // Unregister<Int32>(this) removes every Int32 registration for this view model.
            Messenger.Default.Register<Int32>(this, (Int32 antenna) =>
            {
                Messenger.Default.Unregister<Int32>(this);
                newAntenna = antenna;
            });

            dlg.ShowDialog();

            // The reader list is reloaded only when SetAntenna reports success; the reload also
            // clears SelectedReader.
            if (newAntenna != -1 && OpcUaService.Instance.SetAntenna(this.SelectedReader, newAntenna))
            {
                this.RefreshReaderListCommandExecute();
            }
        }
        /// <summary>
        /// Requires a bus configuration node from the last refresh and bus mode active on the
        /// selected reader, which the SelectedReader setter computes.
        /// </summary>
        public Boolean CanShowBusModeCommand()
        {
            return (this.Connected &&
                this.SelectedReader != null &&
                this.BusConfigurationNodeId != null &&
                this.SelectedReaderBusModeActive);
        }

        public RelayCommand EditReaderNameCommand { get; private set; }
        /// <summary>
        /// Same pattern as the bus-mode dialog: send the current name, take the first String reply,
        /// then apply it after the modal dialog closes. Null means no name was sent back, so
        /// nothing is changed.
        /// </summary>
        private void EditReaderNameCommandExecute()
        {
            Demo1.View.ReaderEditNameView dlg = new Demo1.View.ReaderEditNameView();
            dlg.Owner = App.Current.MainWindow;
            Messenger.Default.Send<String>(this.SelectedReader.Name);

            String newName = null;

            Messenger.Default.Register<String>(this, (String name) =>
            {
                Messenger.Default.Unregister<String>(this);
                newName = name;
            });

            dlg.ShowDialog();

            if (newName != null && OpcUaService.Instance.SetReaderName(this.SelectedReader, newName)) 
            {
                this.RefreshReaderListCommandExecute();
            }
        }
        public Boolean CanEditReaderNameCommand()
        {
            return (this.Connected &&
                this.SelectedReader != null);
        }

        public RelayCommand RefreshReaderListCommand { get; private set; }
        /// <summary>
        /// SelectedReader is cleared first so its setter removes DeviceStatus monitoring from the
        /// old reader before the list is replaced. If the service throws, the list stays empty and
        /// the error goes to Outputs.
        /// </summary>
        private void RefreshReaderListCommandExecute()
        {
            this.SelectedReader = null;
            this.ReaderStatus = "";
            this.ReaderList.Clear();

            try
            {
                // GetAllReader returns a new collection that replaces the one just cleared;
                // BusConfigurationNodeId is loaded after it, so it is set before the user can
                // select a reader from the new list.
                this.ReaderList = OpcUaService.Instance.GetAllReader();
                this.BusConfigurationNodeId = OpcUaService.Instance.GetReaderBusConfiguration();
            }
            catch (OpcUaServiceException ex)
            {
                this.Outputs.Insert(0, ex.Message );
            }
        }
        public Boolean CanRefreshReaderListCommand()
        {
            return (this.Connected);
        }
        #endregion

        #region Property
        /// <summary>
        /// Set from ViewModelBase raises PropertyChanged only when the value actually changes;
        /// every property below follows that pattern.
        /// </summary>
        public Boolean Connected
        {
            get { return this._connected; }
            private set { Set<Boolean>(ref this._connected, value); }
        }
        private Boolean _connected;

        public String Server
        {
            get { return this._server; }
            set { Set<String>(ref this._server, value); }
        }
        private String _server;

        public String Port
        {
            get { return this._port; }
            set { Set<String>(ref this._port, value); }
        }
        private String _port;

        /// <summary>
        /// Scan duration in milliseconds, as the seconds check in ScanCommandExecute shows.
        /// </summary>
        public Int32 Duration
        {
            get { return this._duration; }
            set { Set<Int32>(ref this._duration, value); }
        }
        private Int32 _duration;

        public Int32 Cycles
        {
            get { return this._cycles; }
            set { Set<Int32>(ref this._cycles, value); }
        }
        private Int32 _cycles;

        public Int32 TagDataOffset
        {
            get { return this._tagDataOffset; }
            set { Set<Int32>(ref this._tagDataOffset, value); }
        }
        private Int32 _tagDataOffset;

        public Int32 TagDataLength
        {
            get { return this._tagDataLength; }
            set { Set<Int32>(ref this._tagDataLength, value); }
        }
        private Int32 _tagDataLength;

        /// <summary>
        /// True while a connect attempt is awaited; it blocks ConnectCommand.
        /// </summary>
        public Boolean RunningConnect
        {
            get { return this._runningConnect; }
            private set { Set<Boolean>(ref this._runningConnect, value); }
        }
        private Boolean _runningConnect;

        public String ScanStatus
        {
            get { return this._scanStatus; }
            set { Set<String>(ref this._scanStatus, value); }
        }
        private String _scanStatus;

        public Boolean RunningScan
        {
            get { return this._runningScan; }
            private set { Set<Boolean>(ref this._runningScan, value); }
        }
        private Boolean _runningScan;

        /// <summary>
        /// True while a continuous scan is active on the selected reader. It is set by ScanStart or
        /// by a Scanning status from monitoring, and cleared by ScanStop or by selecting a reader.
        /// </summary>
        public Boolean RunningScanStart
        {
            get { return this._runningScanStart; }
            private set { Set<Boolean>(ref this._runningScanStart, value); }
        }
        private Boolean _runningScanStart;

        /// <summary>
        /// Shared by read and write, so only one tag operation runs at a time.
        /// </summary>
        public Boolean RunningReadWrite
        {
            get { return this._runningReadWrite; }
            private set { Set<Boolean>(ref this._runningReadWrite, value); }
        }
        private Boolean _runningReadWrite;

        /// <summary>
        /// Hex text to be written to the tag, two characters per byte.
        /// </summary>
        public String WriteDataTag
        {
            get { return this._writeDataTag; }
            set { Set<String>(ref this._writeDataTag, value); }
        }
        private String _writeDataTag;

        public ObservableCollection<String> Outputs
        {
            get { return this._outputs; }
            set { Set<ObservableCollection<String>>(ref this._outputs, value); }
        }
        private ObservableCollection<String> _outputs;

        public Reader SelectedReader
        {
            get { return this._selectedReader;  }
            // Order matters: the old reader's monitored item is removed while _selectedReader
            // still holds it, and the backing field changes only at the end. Tags is cleared on
            // every change, including a change to null.
            set
            {
                this.Tags.Clear();

                // Only one reader at a time has its DeviceStatus monitored. The old item is
                // removed before the new one is added, and when the selection is cleared.
                if (this.SelectedReader != null)
                {
                    OpcUaService.Instance.RemoveMonitoredItem(this.SelectedReader, "DeviceStatus");
                }

                if (value != null)
                {
                    // A newly selected reader starts with no continuous scan assumed; a Scanning
                    // status from monitoring can set the flag again.
                    this.RunningScanStart = false;
                    OpcUaService.Instance.AddMonitoredItem(value, "DeviceStatus");
                    // Uses the BusConfigurationNodeId loaded by RefreshReaderListCommandExecute.
                    // The flag keeps its old value when the selection becomes null.
                    this.SelectedReaderBusModeActive = OpcUaService.Instance.IsBusModeActive(value, this.BusConfigurationNodeId);
                }

                Set<Reader>(ref this._selectedReader, value);
            }
        }
        private Reader _selectedReader;

        public NodeId BusConfigurationNodeId
        {
            get { return this._busConfigurationNodeId; }
            set { Set<NodeId>(ref this._busConfigurationNodeId, value); }
        }
        private NodeId _busConfigurationNodeId;

        public String ReaderStatus
        {
            get { return this._readerStatus; }
            set { Set<String>(ref this._readerStatus, value); }
        }
        private String _readerStatus;

        public Boolean SelectedReaderBusModeActive
        {
            get { return this._selectedReaderBusModeActive; }
            set { Set<Boolean>(ref this._selectedReaderBusModeActive, value); }
        }
        private Boolean _selectedReaderBusModeActive;

        public ObservableCollection<Reader> ReaderList
        {
            get { return this._readerList; }
            set { Set<ObservableCollection<Reader>>(ref this._readerList, value); }
        }
        private ObservableCollection<Reader> _readerList;

        public RfidTag SelectedTag
        {
            get { return this._selectedTag; }
            set { Set<RfidTag>(ref this._selectedTag, value); }
        }
        private RfidTag _selectedTag;

        public ObservableCollection<RfidTag> Tags
        {
            get { return this._tagsCollection; }
            set { Set<ObservableCollection<RfidTag>>(ref this._tagsCollection, value); }
        }
        private ObservableCollection<RfidTag> _tagsCollection;

        /// <summary>
        /// Selecting an event replaces the contents of Tags with that event's tag, or leaves Tags
        /// empty when the event or its tag is null.
        /// </summary>
        public ReaderEvent SelectedEvent
        {
            get { return this._selectedEvent; }
            set
            {
                Set<ReaderEvent>(ref this._selectedEvent, value);

                this.Tags.Clear();

                if(this._selectedEvent?.Tag != null)
                {
                    this.Tags.Add(this._selectedEvent.Tag);
                }
            }
        }
        private ReaderEvent _selectedEvent;

        public ObservableCollection<ReaderEvent> ReaderEvents
        {
            get { return this._readerEvents; }
            set { Set<ObservableCollection<ReaderEvent>>(ref this._readerEvents, value); }
        }
        private ObservableCollection<ReaderEvent> _readerEvents;

        /// <summary>
        /// Elapsed time of the last connect, scan, read or write, measured around the service call.
        /// </summary>
        public TimeSpan WatchResultTime
        {
            get { return this._watchResultTime; }
            set { Set<TimeSpan>(ref this._watchResultTime, value); }
        }
        private TimeSpan _watchResultTime;
        #endregion

        #region Events
        /// <summary>
        /// Handles DataChange for the DeviceStatus item added in the SelectedReader setter. The
        /// value's text is parsed into DeviceStatusEnumeration by Enum.Parse, which accepts a
        /// member name or a number; text matching neither throws ArgumentException.
        /// </summary>
        private void Monitored_DataChange(String dataName, DataValue dataValue)
        {
            if (dataName.Equals("DeviceStatus"))
            {
                DeviceStatusEnumeration st = (DeviceStatusEnumeration)Enum.Parse(typeof(DeviceStatusEnumeration), dataValue.Value.ToString()); ;

                // Members not listed here leave ReaderStatus unchanged.
                switch (st)
                {
                    case DeviceStatusEnumeration.Idle:
                        this.ReaderStatus = "Idle";
                        break;

                    case DeviceStatusEnumeration.Error:
                        this.ReaderStatus = "Error";
                        break;

                    case DeviceStatusEnumeration.Scanning:
                        this.ReaderStatus = "Scanning...";
                        break;

                    case DeviceStatusEnumeration.Busy:
                        this.ReaderStatus = "Busy";
                        break;
                }

                //update if scan started from another device
               if (st == DeviceStatusEnumeration.Scanning)
                {
                    if (!this.RunningScanStart)
                    {
                        this.RunningScanStart = true;

                        if (!OpcUaService.Instance.HasMonitoredAutoIdScanEvent(this.SelectedReader))
                        {
                            OpcUaService.Instance.AddMonitoredAutoIdScanEvent(this.SelectedReader);
                        }

                        // Dispatcher.Invoke runs the requery on the UI thread that owns the
                        // application's dispatcher.
                        Application.Current.Dispatcher.Invoke(CommandManager.InvalidateRequerySuggested);
                    }
                }
            }
        }

        /// <summary>
        /// Each event is inserted at index 0 through the dispatcher, so the list shows the newest
        /// event first, and the collection bound to the view is only changed on the UI thread.
        /// </summary>
        private void Monitored_OnNewEvent(Reader reader, EventInfoArgs infoArgs, RfidTag tag)
        {
            Application.Current.Dispatcher.Invoke(()=> 
            {
                this.ReaderEvents.Insert(0, new ReaderEvent(infoArgs.Source, infoArgs.Time, infoArgs.Severity, infoArgs.Message, tag));
            });

        }
        #endregion

    }
}
