/*
 * Backs a WPF main view that connects to an OPC UA server, lists RFID readers, starts and stops
 * tag scans, and shows each reader's status and last scanned tag. Each button is a RelayCommand
 * whose Can method reads the Connected, SelectedReader and RunningScanStart flags, so those flags
 * decide which buttons are enabled. Connecting subscribes Monitored_DataChange to the service's
 * DataChange event, and disconnecting unsubscribes it. Choosing a reader moves the single
 * DeviceStatus subscription to that reader. The status changes that come back keep
 * RunningScanStart in step with the device and fetch the scan result once the device returns to
 * Idle.
 */
using DemoLib.Model;
using DemoLib.Service;
using Demo2.Properties;
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.CommandWpf;
using System;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Input;
using NormeTra.UaBase;

namespace Demo2.ViewModel
{
    public class MainViewModel : ViewModelBase
    {
        public MainViewModel()
        {
            // Commands are built before the properties are set, because the Can methods read those
            // properties.
            ConnectCommand = new RelayCommand(ConnectCommandExecute, CanConnectCommand);
            DisconnectCommand = new RelayCommand(DisconnectCommandExecute, CanDisconnectCommand);
            ScanStartCommand = new RelayCommand(ScanStartCommandExecute, CanScanStartCommand);
            ScanStopCommand = new RelayCommand(ScanStopCommandExecute, CanScanStopCommand);
            RefreshReaderListCommand = new RelayCommand(RefreshReaderListCommandExecute, CanRefreshReaderListCommand);

            Server = Settings.Default.Server;
            // The port is kept as text so the view can bind it to a text box, and it is parsed
            // again on connect.
            Port = Settings.Default.Port.ToString();
            ReaderList = new ObservableCollection<Reader>();
            RunningConnect = false;
        }

        private bool _connected;               //连接状态控制
        private string _server;                //服务器IP地址
        private string _port;                  //服务器端口
        private bool _runningConnect;          //运行连接控制
        private bool _runningScanStart;        //运行开始盘货控制

        private Reader _selectedReader;                    //选中的读写器
        private ObservableCollection<Reader> _readerList;  //读写器集合

        private string _deviceStatus;          //读写器设备状态信息
        private RfidTag _foundTag;             //发现的标签
        private int _foundTagAntenna;          //发现的标签对应的天线
        private int _foundTagRssi;             //发现的标签的Rssi值

        #region RelayCommand绑定的命令

        #region 绑定在连接按钮上的命令
        public RelayCommand ConnectCommand { get; }

        private async void ConnectCommandExecute()
        {
            // Port must be a number from 0 to 65535; CanConnectCommand only checks that it is
            // non-empty, so other text leaves the connection untouched.
            int port;
            if (!int.TryParse(Port, out port) || port < 0 || port > 65535)
            {
                return;
            }
            // RunningConnect stays true for the whole await, including a failed attempt, so the
            // view can show that a connection is in progress.
            RunningConnect = true;

            // Settings are saved only after a successful connect, so a failed address never
            // replaces the last good one.
            if (await OpcUaService.Instance.ConnectAsync(Server, port))
            {
                Settings.Default.Server = Server;
                Settings.Default.Port = port;
                Settings.Default.Save();
                Connected = true;
                RefreshReaderListCommandExecute();
                // The handler is attached only on success, and DisconnectCommandExecute detaches
                // it, so a later reconnect does not attach it twice.
                OpcUaService.Instance.DataChange += Monitored_DataChange;
                // Button states would otherwise stay stale after the await, so WPF is asked to
                // query every Can method again.
                CommandManager.InvalidateRequerySuggested();
            }
            else
            {
                Connected = false;
            }
            RunningConnect = false;
        }

        public bool CanConnectCommand()
        {
            return !string.IsNullOrEmpty(Server) && !string.IsNullOrEmpty(Port) && !Connected;
        }
        #endregion

        #region 绑定在断开按钮上的命令
        public RelayCommand DisconnectCommand { get; }

        private void DisconnectCommandExecute()
        {
            // Every scan and tag field is reset here, so the next connection starts with no scan
            // running and no old tag shown.
            OpcUaService.Instance.Disconnect();
            OpcUaService.Instance.DataChange -= Monitored_DataChange;
            Connected = false;
            RunningScanStart = false;
            FoundTag = null;
            FoundTagAntenna = 0;
            FoundTagRssi = 0;
        }

        public bool CanDisconnectCommand()
        {
            return Connected;
        }
        #endregion

        #region 绑定在开始盘货按钮上的命令
        public RelayCommand ScanStartCommand { get; private set; }

        private void ScanStartCommandExecute()
        {
            // A result Code of 0 counts as success. On any other code RunningScanStart stays false
            // and Start remains enabled.
            if(OpcUaService.Instance.ScanStart(SelectedReader, true).Code == 0)
            {
                RunningScanStart = true;
            }
        }

        public bool CanScanStartCommand()
        {
            return Connected && SelectedReader!=null && !RunningScanStart;
        }
        #endregion

        #region 绑定在停止盘货按钮上的命令
        public RelayCommand ScanStopCommand { get; private set; }

        private void ScanStopCommandExecute()
        {
            // As with start, only Code 0 clears RunningScanStart. A failed stop leaves Stop
            // enabled.
            if(OpcUaService.Instance.ScanStop(SelectedReader).Code == 0)
            {
                RunningScanStart = false;
            }
        }

        public bool CanScanStopCommand()
        {
            return Connected && SelectedReader != null && RunningScanStart;
        }
        #endregion

        #region 绑定在刷新读写器列表按钮上的命令
        public RelayCommand RefreshReaderListCommand { get; private set; }

        private void RefreshReaderListCommandExecute()
        {
            // The selection is cleared before the list is replaced. A null selection skips the
            // setter's subscription and tag lookup.
            SelectedReader = null;
            ReaderList.Clear();
            // The old collection is cleared and then replaced by the one the service returns, and
            // Set notifies the view of the new instance.
            ReaderList = OpcUaService.Instance.GetAllReader();
        }

        public bool CanRefreshReaderListCommand()
        {
            return Connected;
        }
        #endregion

        #endregion

        #region 数据绑定属性
        public bool Connected
        {
            get { return _connected; }
            private set { Set(ref _connected, value); }
        }

        public string Server
        {
            get { return _server; }
            set { Set(ref _server, value); }
        }

        public string Port
        {
            get { return _port; }
            set { Set(ref _port, value); }
        }

        public bool RunningConnect
        {
            get { return _runningConnect; }
            private set { Set(ref _runningConnect, value); }
        }

        public bool RunningScanStart
        {
            get { return _runningScanStart; }
            private set { Set(ref _runningScanStart, value); }
        }

        public Reader SelectedReader
        {
            get { return _selectedReader; }
            set
            {
                // For a non-null reader, the DeviceStatus subscription moves to this reader and
                // its last scan result is shown. Setting null leaves the old subscription and
                // FoundTag in place.
                Set(ref _selectedReader, value);
                if (value != null)
                {
                    SetMonitoredItem();
                    FoundTag = OpcUaService.Instance.GetLastScanResult(value);
                }
            }
        }

        public ObservableCollection<Reader> ReaderList
        {
            get { return _readerList; }
            set { Set(ref _readerList, value); }
        }

        public string DeviceStatus
        {
            get { return _deviceStatus; }
            set { Set(ref _deviceStatus, value); }
        }

        public RfidTag FoundTag
        {
            get { return _foundTag; }
            set { Set(ref _foundTag, value); }
        }

        public int FoundTagAntenna
        {
            get { return _foundTagAntenna; }
            set { Set(ref _foundTagAntenna, value); }
        }

        public int FoundTagRssi
        {
            get { return _foundTagRssi; }
            set { Set(ref _foundTagRssi, value); }
        }
        #endregion

        #region 监视变量事件响应
        /// <summary>
        /// 监视项目设定
        /// </summary>
        private void SetMonitoredItem()
        {
            // All existing subscriptions are deleted first, so only the selected reader's
            // DeviceStatus is watched at any time.
            OpcUaService.Instance.DeleteSubscriptions();
            OpcUaService.Instance.AddMonitoredItem(SelectedReader, "DeviceStatus");
        }

        /// <summary>
        /// 监视项目数据变化处理
        /// </summary>
        /// <param name="dataName">数据变化的名称</param>
        /// <param name="dataValue">数据变化的值</param>
        private void Monitored_DataChange(string dataName, DataValue dataValue)
        {
            // Only DeviceStatus changes are handled. Any other data name is ignored.
            if (dataName.Equals("DeviceStatus"))
            {
                // The value is cast straight to DeviceStatus. A state not listed below leaves the
                // DeviceStatus text unchanged.
                switch ((DemoLib.Model.DeviceStatus)dataValue.Value)
                {
                    case DemoLib.Model.DeviceStatus.Idle:
                        DeviceStatus = "Idle";
                        break;
                    case DemoLib.Model.DeviceStatus.Error:
                        DeviceStatus = "Error";
                        break;
                    case DemoLib.Model.DeviceStatus.Scanning:
                        DeviceStatus = "Scanning...";
                        break;
                    case DemoLib.Model.DeviceStatus.DeviceBusy:
                        DeviceStatus = "Busy";
                        break;
                }
                // A change to Idle while a scan is marked as running means the scan has ended. The
                // tag, antenna and RSSI are then read from the service. For example, Scanning
                // followed by Idle clears RunningScanStart and loads all three values.
                if ((DemoLib.Model.DeviceStatus)dataValue.Value == DemoLib.Model.DeviceStatus.Idle && RunningScanStart) //若盘货停止
                {
                    RunningScanStart = false;
                    FoundTag = OpcUaService.Instance.GetLastScanResult(SelectedReader);
                    FoundTagAntenna = OpcUaService.Instance.GetLastScanAntenna(SelectedReader);
                    FoundTagRssi = OpcUaService.Instance.GetLastScanRssi(SelectedReader);
                    // The command requery is run through the application dispatcher so that
                    // enabled buttons are updated on the UI thread.
                    Application.Current.Dispatcher.Invoke(new Action(CommandManager.InvalidateRequerySuggested));
                }
                else if ((DemoLib.Model.DeviceStatus)dataValue.Value == DemoLib.Model.DeviceStatus.Scanning && !RunningScanStart)    //若盘货开始
                {
                    RunningScanStart = true;
                    Application.Current.Dispatcher.Invoke(new Action(CommandManager.InvalidateRequerySuggested));
                }
            }
        }
        #endregion
    }
}
