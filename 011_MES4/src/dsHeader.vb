''' <summary>
''' Layout of the 128-byte telegram header (Configuration\HeaderGet.xml for received and
''' HeaderSend.xml for sent telegrams): one row per header field.
''' </summary>
Public Class dsHeader
    Inherits DataSet

    Public ReadOnly dtHeader As New DataTable("dtHeader")

    Public Sub New()
        DataSetName = "dsHeader"
        dtHeader.Columns.Add("ID", GetType(Integer))
        dtHeader.Columns.Add("ParameterName", GetType(String))
        dtHeader.Columns.Add("Description", GetType(String))
        dtHeader.Columns.Add("Type", GetType(Integer))
        dtHeader.Columns.Add("StringLength", GetType(Integer))
        dtHeader.Columns.Add("CoDeSysV3_Address", GetType(Integer))
        dtHeader.Columns.Add("Step7_Address", GetType(Integer))
        Tables.Add(dtHeader)
    End Sub
End Class
