namespace MelbeFen.AutoMode.ViewModel
{
    /// <summary>
    /// Controls of the auto-mode dialog that validation moves the focus to; a reader casts each
    /// to its control type.
    /// </summary>
    public class SelectedField
    {
        public object MondayChkBox { get; set; }
        public object MonthTextBox { get; set; }
        public object EveryHoursTextBox { get; set; }
        public object JapaneseTextBox { get; set; }
    }
}
