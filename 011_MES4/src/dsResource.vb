''' <summary>
''' The buffer positions of a resource while SetupBuffer edits them (table dtBufferNew).
''' </summary>
Public Class dsResource
    Inherits DataSet

    Public Sub New()
        DataSetName = "dsResource"
        Dim dtBufferNew As New DataTable("dtBufferNew")
        dtBufferNew.Columns.Add("BufNo", GetType(Integer))
        dtBufferNew.Columns.Add("BufPos", GetType(Integer))
        dtBufferNew.Columns.Add("Type", GetType(Integer))
        dtBufferNew.Columns.Add("Zone", GetType(Integer))
        dtBufferNew.Columns.Add("PNoGroup", GetType(Integer))
        Tables.Add(dtBufferNew)
    End Sub
End Class
