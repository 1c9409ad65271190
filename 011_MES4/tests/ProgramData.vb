''' <summary>The data that MES4 reads relative to its current directory: Configuration\ and Pictures\.</summary>
Public Module ProgramData
    ''' <summary>Copies Configuration\ and Pictures\ from the test output folder into Folder (made if missing).</summary>
    Public Sub CopyTo(ByVal Folder As String)
        Dim OutputDirectory As String = AppContext.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar)
        For Each DataFile As String In Directory.GetFiles(OutputDirectory, "*", SearchOption.AllDirectories)
            Dim Relative As String = DataFile.Substring(OutputDirectory.Length + 1)
            If Relative.StartsWith("Configuration") OrElse Relative.StartsWith("Pictures") Then
                Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(Folder, Relative)))
                File.Copy(DataFile, Path.Combine(Folder, Relative))
            End If
        Next
        Directory.CreateDirectory(Folder)
    End Sub
End Module
