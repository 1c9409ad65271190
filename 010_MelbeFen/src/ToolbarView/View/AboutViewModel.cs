/*
 * Supplies the about window's display text. Most strings come straight from resources, while the
 * product name, organization and version line are read from the registry path in
 * CommonUtilityData. ProductName is built once in the constructor and raises change notification
 * when set. The other properties are recomputed on every read, so CompanyName queries the registry
 * each time it is bound.
 */
using GalaSoft.MvvmLight;
using Microsoft.Win32;
using MelbeFen.ToolbarView.ViewModel;
namespace MelbeFen.ToolbarView.View
{
    public class AboutViewModel : ViewModelBase
    {
        private string _productName;

        public string VersionAndName
        {
            get
            {
                return Utilities.CommonUtilityData.ToolversionReadFromRegistry;
            }
        }
        public AboutViewModel()
        {

            // Gives the resource name, EmptySpace, then the registry "Name" value. If that value
            // is missing, GetValue returns the "" default; if the key itself is missing, it
            // returns null, which concatenation treats as empty.
            ProductName = Properties.Resources.ProductName + Utilities.CommonUtilityData.EmptySpace + (string)Registry.GetValue(Utilities.CommonUtilityData.RegisteryKeyPath, "Name", "");
        }
        public string CopyrightCommand
        {
            get
            {
                return string.Format(Properties.Resources.CopyrightNotice, 2021);
            }
        }
        public string ProductLicense
        {
            get
            {
                return Properties.Resources.ProductLicense;
            }
        }
        public string ProductName
        {
            get
            {
                return _productName;
            }
            set
            {
                _productName = value;
                RaisePropertyChanged("ProductName");
            }

        }
        public string CompanyName
        {
            get
            {
                return Properties.Resources.CompanyName + Utilities.CommonUtilityData.EmptySpace + (string)Registry.GetValue(Utilities.CommonUtilityData.RegisteryKeyPath, "Organization", "");
            }
        }
        public string Copyright
        {
            get
            {
                return Properties.Resources.Copyright;
            }
        }
        public string CopyrightDetails
        {
            get
            {
                return Properties.Resources.CopyrightDetails;
            }
        }

        public string ProductDetails
        {
            get
            {
                return Properties.Resources.ProductDetails;
            }
        }
    }
}
