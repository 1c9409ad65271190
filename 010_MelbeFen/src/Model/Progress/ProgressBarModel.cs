using GalaSoft.MvvmLight;

namespace Model.Progress
{
    /// <summary>
    /// Progress of a conversion run, shared by the main window and the input/output view model:
    /// how many files, how many are done and the one being converted.
    /// </summary>
    public class ProgressBarModel : ObservableObject
    {
        private int maximum;
        private int value;
        private string fileName = string.Empty;

        public int Maximum
        {
            get { return maximum; }
            set { Set(ref maximum, value); }
        }

        public int Value
        {
            get { return value; }
            set { Set(ref this.value, value); }
        }

        public string FileName
        {
            get { return fileName; }
            set { Set(ref fileName, value); }
        }
    }
}
