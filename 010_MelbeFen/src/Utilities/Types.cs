namespace Utilities
{
    /// <summary>
    /// Kinds of message box; the upper-case and short names are the same kinds.
    /// </summary>
    public enum MessageTypes
    {
        Information,
        Error,
        Warning,
        Critical,
        OK,
        Question,
        INFORMATION = Information,
        Info = Information,
        WARNING = Warning
    }

    /// <summary>
    /// Role of a user; None is the lowest.
    /// </summary>
    public enum UserGroup
    {
        None,
        Admin,
        User
    }

    /// <summary>
    /// A path picked in a file or folder dialog, sent through the messenger.
    /// </summary>
    public class OpenFolderMessage
    {
        public OpenFolderMessage(string content)
        {
            Content = content;
        }

        public string Content { get; }
    }

    /// <summary>
    /// Result of a command of the data transfer tool.
    /// </summary>
    public enum ResponseTypes
    {
        Success,
        InformationPresentInResponse,
        OperationNotSuccesful,
        InternalError,
        GOTErrorResponse
    }

    /// <summary>
    /// PC side interface to the GOT (CommunicateWithGOT.PCSideInterface).
    /// </summary>
    public enum InterfaceOptions
    {
        SerialCommunication,
        Ethernet
    }

    /// <summary>
    /// Source drives of the GOT, by index.
    /// </summary>
    public enum SourceDriveAlphabet
    {
        A,
        B,
        C,
        D,
        E,
        F,
        G
    }

    /// <summary>
    /// File types of the report formatting dialog.
    /// </summary>
    public enum ReportFormattingFileTypes
    {
        None,
        G2ASystemAlarm,
        G2AUserAlarm,
        G2O,
        ErrorFile,
        WarningFile,
        CSVFile
    }

    public enum ErrMessageTypes
    {
        None,
        ImageFileCorrupted
    }

    /// <summary>
    /// Index of the first path segment below the drive in a drive listing.
    /// </summary>
    public enum nodeParameters
    {
        DriveIndex,
        NodeIndex
    }
}
