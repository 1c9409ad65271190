namespace Model.Progress
{
    /// <summary>
    /// Progress of a conversion run, shared by the main window and the input/output view model.
    /// </summary>
    public class ProgressBarModel
    {
    }
}
