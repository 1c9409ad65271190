''' <summary>
''' A work directory of its own as the current directory, holding the data that MES4 reads relative to it
''' (Configuration\ and Pictures\ of the test output folder); Dispose goes back and deletes it. As the build does
''' beside MES4.exe, InitData\View is made beside the running program (Application.StartupPath, the test host).
''' </summary>
Public Class WorkDirectory
    Implements IDisposable

    ''' <summary>InitData\View beside the running program, where Main reads and saves its window layouts.</summary>
    Public Shared ReadOnly ViewFolder As String = Directory.CreateDirectory(Path.Combine(Application.StartupPath, "InitData", "View")).FullName
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "mes4-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly OldDirectory As String = Environment.CurrentDirectory

    Public Sub New()
        Dim OutputDirectory As String = AppContext.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar)
        For Each DataFile As String In Directory.GetFiles(OutputDirectory, "*", SearchOption.AllDirectories)
            Dim Relative As String = DataFile.Substring(OutputDirectory.Length + 1)
            If Relative.StartsWith("Configuration") OrElse Relative.StartsWith("Pictures") Then
                Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(Folder, Relative)))
                File.Copy(DataFile, Path.Combine(Folder, Relative))
            End If
        Next
        Directory.CreateDirectory(Folder)
        Environment.CurrentDirectory = Folder
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = OldDirectory
        Directory.Delete(Folder, True)
    End Sub
End Class
