/*
 * Holds the view models of the three dialogs, which exchange data with the rest of the application
 * only through the MVVM Light default messenger. Each view model registers in its constructor for
 * one message type (a Reader, a reader/node pair or a string) and copies what arrives into
 * bindable properties. Its close or OK command then unregisters it, optionally sends the result
 * back as an Int32 or string message, and closes the window passed in as the command parameter.
 */
using System;
using System.Windows;
using DemoLib.Model;
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.CommandWpf;
using GalaSoft.MvvmLight.Messaging;
using NormeTra.UaBase;

namespace Demo1.ViewModel
{
    /// <summary>
    /// Reader information dialog: shows the reader that MainViewModel sends before the dialog is shown.
    /// </summary>
    public class ReaderInfoViewModel : ViewModelBase
    {
        public ReaderInfoViewModel()
        {
            // The registration lasts until CloseCommand unregisters it. Until then, every Reader
            // message sent by anyone updates this dialog.
            Messenger.Default.Register<Reader>(this, reader => Reader = reader);
            CloseCommand = new RelayCommand<Window>(window =>
            {
                // Unregisters before closing, so a closed dialog's view model stops receiving
                // Reader messages.
                Messenger.Default.Unregister(this);
                window.Close();
            });
        }

        public Reader Reader
        {
            get { return _reader; }
            set { Set(ref _reader, value); }
        }
        private Reader _reader;

        public RelayCommand<Window> CloseCommand { get; private set; }
    }

    /// <summary>
    /// Bus mode dialog: receives the reader and the bus configuration node and sends back the chosen antenna on OK.
    /// </summary>
    public class BusModeViewModel : ViewModelBase
    {
        public BusModeViewModel()
        {
            // The message must carry the reader as Item1 and the bus configuration node as Item2.
            Messenger.Default.Register<Tuple<Reader, NodeId>>(this, data =>
            {
                Reader = data.Item1;
                BusConfigurationNodeId = data.Item2;
                // Starts the antenna selection at the reader's current antenna, so pressing OK
                // without a change sends the same value back.
                Antenna = data.Item1.Antenna;
            });

            OkCommand = new RelayCommand<Window>(window =>
            {
                // Unregisters first; the chosen antenna then goes out as a plain Int32 message to
                // whoever listens for that type.
                Messenger.Default.Unregister(this);
                Messenger.Default.Send<Int32>(Antenna);
                window.Close();
            });
        }

        public Reader Reader
        {
            get { return _reader; }
            set { Set(ref _reader, value); }
        }
        private Reader _reader;

        public NodeId BusConfigurationNodeId
        {
            get { return _busConfigurationNodeId; }
            set { Set(ref _busConfigurationNodeId, value); }
        }
        private NodeId _busConfigurationNodeId;

        public Int32 Antenna
        {
            get { return _antenna; }
            set { Set(ref _antenna, value); }
        }
        private Int32 _antenna;

        public RelayCommand<Window> OkCommand { get; private set; }
    }

    /// <summary>
    /// Rename dialog: receives the reader's name and sends back the new name on OK.
    /// </summary>
    public class ReaderEditNameViewModel : ViewModelBase
    {
        public ReaderEditNameViewModel()
        {
            // Listens for any string message. The dialog sends a string of its own on OK, which is
            // why OkCommand unregisters first: otherwise it would receive its own new name.
            Messenger.Default.Register<String>(this, name => Name = name);

            // The can-execute check keeps OK disabled while Name is null or empty, so an empty
            // name is never sent.
            OkCommand = new RelayCommand<Window>(window =>
            {
                // Must come before Send: this instance is still registered for String and would
                // otherwise set Name from its own message.
                Messenger.Default.Unregister(this);
                Messenger.Default.Send<String>(Name);
                window.Close();
            }, window => !String.IsNullOrEmpty(Name));
        }

        public String Name
        {
            get { return _name; }
            set { Set(ref _name, value); }
        }
        private String _name;

        public RelayCommand<Window> OkCommand { get; private set; }
    }
}
