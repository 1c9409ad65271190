''' <summary>
''' Edits the SQL that runs at the end of a work plan step (tblStepDef.SqlWrite); result in
''' SqlString as in SetupParameterSelection.
''' </summary>
Public Class SqlEditEndQuery
    Inherits SetupParameterSelection

    Public Sub New(ByVal Sql As String)
        MyBase.New(Sql)
        Text = "SQL at the end of the step"
    End Sub
End Class
