' Stand-in for the DAO database engine (COM class DAO.DBEngine.120 of the desktop database),
' which does not exist here. MES4's CompactAndEncrypt finds it with CreateObject through its
' ProgId. CompactDatabase writes the source database file to the new destination; the engine's
' own compaction of its file format is not rebuilt.

Namespace DAO

    <ProgId("DAO.DBEngine.120")>
    Public Class DBEngine

        Public Sub CompactDatabase(ByVal SrcName As String, ByVal DstName As String, Optional ByVal DstLocale As Object = Nothing, Optional ByVal Options As Object = Nothing, Optional ByVal SrcLocale As Object = Nothing)
            If File.Exists(DstName) Then Throw New IOException("Database '" & DstName & "' already exists.")
            File.Copy(SrcName, DstName)
        End Sub
    End Class
End Namespace
