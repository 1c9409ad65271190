''' <summary>
''' A new order before it is written to the database: its positions, steps and step
''' parameters, filled by OrderManagement.GetTablesForPNo.
''' </summary>
Public Class dsNewOrder
    Inherits DataSet

    ''' <summary>
    ''' The three tables share the key columns ONo/OPos and WPNo/StepNo, but no primary key or
    ''' DataRelation is defined. Duplicate keys and parameters without a matching step are not
    ''' rejected.
    ''' </summary>
    Public Sub New()
        DataSetName = "dsNewOrder"
        Dim OrderPos As New DataTable("OrderPos")
        AddColumns(OrderPos, GetType(Integer), "ONo", "OPos")
        AddColumns(OrderPos, GetType(DateTime), "PlanedStart", "PlanedEnd", "Start", "End")
        AddColumns(OrderPos, GetType(Integer), "WPNo", "StepNo", "MainOPos", "State", "ResourceID", "OpNo", "WONo", "PNo")
        AddColumns(OrderPos, GetType(Boolean), "subOrderBlocked", "Error")
        Tables.Add(OrderPos)

        ' The variable cannot be named Step because Step is a Visual Basic keyword. The table name
        ' is still "Step".
        Dim StepTable As New DataTable("Step")
        AddColumns(StepTable, GetType(Integer), "WPNo", "StepNo", "ONo", "OPos")
        AddColumns(StepTable, GetType(String), "Description")
        AddColumns(StepTable, GetType(Integer), "OpNo", "NextStepNo")
        AddColumns(StepTable, GetType(Boolean), "FirstStep")
        AddColumns(StepTable, GetType(Integer), "ErrorStepNo", "NewPNo")
        AddColumns(StepTable, GetType(DateTime), "PlanedStart", "PlanedEnd", "Start", "End")
        AddColumns(StepTable, GetType(Integer), "OpNoType", "ResourceID", "TransportTime")
        AddColumns(StepTable, GetType(Boolean), "ErrorStep")
        Tables.Add(StepTable)

        Dim StepParameter As New DataTable("StepParameter")
        ' Each row holds one integer Parameter for one ParameterNo of a step in an order position.
        AddColumns(StepParameter, GetType(Integer), "WPNo", "StepNo", "ONo", "OPos", "ParameterNo", "Parameter")
        Tables.Add(StepParameter)
    End Sub

    ''' <summary>
    ''' Adds the names in the order given, all with the same type, so column order follows the calls
    ''' in New. A name already in the table makes Columns.Add throw.
    ''' </summary>
    Private Shared Sub AddColumns(ByVal Table As DataTable, ByVal ColumnType As Type, ByVal ParamArray Names() As String)
        For Each Name As String In Names
            Table.Columns.Add(Name, ColumnType)
        Next
    End Sub
End Class
