/*
 * Node of a checkable tree: each item has a title, a child list that starts empty, a link back to
 * its parent, a folder flag and a full path. Only Items and IsReallyChecked raise change
 * notifications, so those are the two members a bound view follows after creation.
 */
using System.Collections.ObjectModel;
using GalaSoft.MvvmLight;

namespace MelbeFen.CommunicateWithGOT.ViewModel
{
    public class MenuItem : ViewModelBase
    {
        public MenuItem()
        {
            Items = new ObservableCollection<MenuItem>();
        }

        public string Title { get; set; }

        public ObservableCollection<MenuItem> Items
        {
            get => items;
            set
            {
                items = value;
                RaisePropertyChanged(nameof(Items));
            }
        }

        public bool IsReallyChecked
        {
            get => isReallyChecked;
            set
            {
                isReallyChecked = value;
                RaisePropertyChanged(nameof(IsReallyChecked));
            }
        }

        public MenuItem Parent { get; set; }

        public bool IsFolder { get; set; }

        public string FullPath { get; set; }

        private ObservableCollection<MenuItem> items;

        private bool isReallyChecked;
    }
}
