''' <summary>
''' The message log of the running program: table Message, one row per message (time,
''' resource, text, level).
''' </summary>
Public Class Messages
    Inherits DataSet

    Public Sub New()
        DataSetName = "Messages"
        Dim Message As New DataTable("Message")
        Message.Columns.Add("Time", GetType(DateTime))
        Message.Columns.Add("ResourceID", GetType(Integer))
        Message.Columns.Add("Text", GetType(String))
        Message.Columns.Add("MLevel", GetType(Integer))
        Tables.Add(Message)
    End Sub
End Class
