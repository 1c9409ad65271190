''' <summary>
''' Dialog for defining a new customer position: the user picks a part from the PNo table handed to
''' the constructor, edits that part's changeable step parameters in a grid, and on OK the chosen
''' PNo, quantity and a StepNo/ParameterNo/Value table are stored for the caller to read through the
''' read-only properties. Load reads all parameter definitions and work plans once, and
''' loadParameters filters them for the selected part. Cells with a query string open a getPart
''' picker whose PNoChoosen event writes value and picture back into the clicked row; other cells
''' are typed in place and clamped to their limits when editing ends.
''' </summary>
Public Class NewCustomerPos

    
    Private myOrderManagement As New MES4.OrderManagement
    Dim dtChangableParameters As DataTable
    ''' <summary>
    ''' Set only after Load's own loadParameters call, so SelectedIndexChanged events raised while
    ''' cbPart is being bound and positioned do not rebuild the grid early.
    ''' </summary>
    Dim bLoaded As Boolean
    ''' <summary>
    ''' Pictures keyed by number as string; the 32-pixel list fills the grid, the 24-pixel list is
    ''' handed to the picker.
    ''' </summary>
    Dim newilmagelist As ImageList
    Dim imagelistsmall As ImageList
    Private GetPossiblePNos As DataTable
    Dim dtWorkplans As DataTable
    Private actRowindex As Integer
    Private actColumnIndex As Integer

    ''' <summary>
    ''' These defaults stay in place when the dialog is closed with Cancel, so the caller sees PNo
    ''' 0, Quantity 0 and no parameter table.
    ''' </summary>
    Private _PNo As Integer = 0
    Private _ChangeableParameters As DataTable = Nothing
    Private _Quantity As Integer = 0

    Public Sub New(ByVal PossiblePNos As DataTable)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.GetPossiblePNos = PossiblePNos
    End Sub
    Private Sub NewCustomerPos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim dbc As New DbCommand
        dbc.Open()
        ' ParameterType 2 selects the changeable parameters; the joins give one row per step
        ' parameter of each part's work plan, with the limits and value type the grid needs.
        dtChangableParameters = dbc.SqlCommand("SELECT tblStepParameterDef.ParameterNo, tblOperationParameter.Description AS ParDesc, tblStepParameterDef.Parameter, tblStepParameterDef.QueryChooseParameter, tblOperationParameter.DataType, tblOperationParameter.LowLimit, tblOperationParameter.HighLimit, tblStepParameterDef.ParameterType, tblOperationParameter.ValueType, tblParts.PNo, tblStepDef.Description AS StepDesc, tblStepDef.StepNo " & _
"FROM (tblParts INNER JOIN (tblStepParameterDef INNER JOIN tblStepDef ON (tblStepParameterDef.WPNo = tblStepDef.WPNo) AND (tblStepParameterDef.StepNo = tblStepDef.StepNo)) ON tblParts.WPNo = tblStepDef.WPNo) INNER JOIN tblOperationParameter ON (tblStepDef.OpNo = tblOperationParameter.OpNo) AND (tblStepParameterDef.ParameterNo = tblOperationParameter.ParameterNo) " & _
"WHERE (((tblStepParameterDef.ParameterType)=2));") ' possible Parameters
        dtWorkplans = dbc.SqlCommand("SELECT tblWorkPlanDef.WPNo, tblWorkPlanDef.Description, tblWorkPlanDef.Type, tblWorkPlanDef.Short, tblWorkPlanDef.PNo FROM tblWorkPlanDef;")
        dbc.Close()


        myOrderManagement.InitOrderManagement()
        newilmagelist = myOrderManagement.GetPicturelistPNo
        newilmagelist.ImageSize = New Size(32, 32)
        imagelistsmall = myOrderManagement.GetPicturelistPNo
        imagelistsmall.ImageSize = New Size(24, 24)
       
        Dim bindSource As New BindingSource
        bindSource.DataSource = GetPossiblePNos
        ' Only rows of type 2 (parts) are offered; pbPart is bound to the same BindingSource, so
        ' its picture follows the current combo item.
        bindSource.Filter = "WPType = 2" ' Parts
        cbPart.DataSource = bindSource
        cbPart.DisplayMember = "DisplayMember"
        cbPart.ValueMember = "PNo"
        cbPart.SelectedIndex = 0

        pbPart.DataBindings.Clear()
        pbPart.DataBindings.Add("ImageLocation", bindSource, "Picture")

        Call loadParameters()

        bLoaded = True


    End Sub

    Private Sub cbPart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPart.SelectedIndexChanged
        If bLoaded Then
            Call loadParameters()
        End If
    End Sub
    Private Sub loadParameters()
        ' The selected PNo is concatenated into the filter, for example PNo 12 gives "PNo = 12".
        Dim drFilter() As DataRow = dtChangableParameters.Select("PNo = " & cbPart.SelectedValue)
        ' Cleared first so switching parts replaces the rows instead of appending to them.
        dgvParameter.Rows.Clear()
        For Each dr As DataRow In drFilter
            Try
                '(Tool)
                If dr("ValueType") = 3 Then
                    ' Value type 3 is a tool, and its picture is looked up with the parameter
                    ' value itself as key; the argument order has to match the grid's column
                    ' order.
                    dgvParameter.Rows.Add(dr("StepDesc"), dr("ParDesc"), dr("Parameter"), newilmagelist.Images(dr("Parameter").ToString), dr("ParameterNo"), dr("StepNo"), dr("QueryChooseParameter"), dr("LowLimit"), dr("HighLimit"), dr("ValueType"))


                ElseIf dr("ValueType") = 4 Then '(Workplan)

                    ' Value type 4 is a work plan, and the picture shown is that of the part the
                    ' plan produces, e.g. parameter 5 finds WPNo 5, its PNo 30 gives image key
                    ' "30".
                    Dim drWP() As DataRow = dtWorkplans.Select("WPNo = " & dr("Parameter"))

                    If drWP.Count > 0 Then 
                        Dim PNoWP As Integer = drWP(0)("PNo")
                        dgvParameter.Rows.Add(dr("StepDesc"), dr("ParDesc"), dr("Parameter"), newilmagelist.Images(drWP(0)("PNo").ToString), dr("ParameterNo"), dr("StepNo"), dr("QueryChooseParameter"), dr("LowLimit"), dr("HighLimit"), dr("ValueType"))
                    Else
                        Dim imgEmpty As Image = Image.FromFile("Pictures/Default/empty.png")
                        dgvParameter.Rows.Add(dr("StepDesc"), dr("ParDesc"), dr("Parameter"), imgEmpty, dr("ParameterNo"), dr("StepNo"), dr("QueryChooseParameter"), dr("LowLimit"), dr("HighLimit"), dr("ValueType"))

                    End If
                Else


                    Dim imgEmpty As Image = Image.FromFile("Pictures/Default/empty.png")

                    dgvParameter.Rows.Add(dr("StepDesc"), dr("ParDesc"), dr("Parameter"), imgEmpty, dr("ParameterNo"), dr("StepNo"), dr("QueryChooseParameter"), dr("LowLimit"), dr("HighLimit"), dr("ValueType"))
                End If

            Catch ex As Exception
                ' A failing row is reported and skipped; the loop continues with the next
                ' parameter.
                MsgBox(ex.Message)
            End Try


        Next
    End Sub

    Private Sub buildType()
        Dim sType As String = cbPart.SelectedValue
        Dim drFilter() As DataRow = dtChangableParameters.Select("PNo = " & cbPart.SelectedValue)
        For Each dr As DataRow In drFilter
            ' Builds a type string from the PNo and each parameter, e.g. PNo 12, step 3, "Speed",
            ' 50 gives "12-3.Speed.50".
            sType = sType & "-" & dr("StepNo") & "." & dr("ParDesc") & "." & dr("Parameter")
        Next

        lParType.Text = sType

    End Sub
    ''' <summary>
    ''' returns the PNo of the new customer Position
    ''' </summary>
    Public ReadOnly Property PNo() As Integer
        Get
            Return _PNo
        End Get
    End Property
    ''' <summary>
    ''' returns the changeable parameter of the new customer Position
    ''' </summary>
    Public ReadOnly Property ChangeableParameter() As DataTable
        Get
            Return _ChangeableParameters
        End Get
    End Property

    ''' <summary>
    ''' returns the Quantity of the new customer Position
    ''' </summary>
    Public ReadOnly Property Quantity() As Integer
        Get
            Return _Quantity
        End Get
    End Property

    ''' <summary>
    ''' WithEvents ties PNoChoosen to the handler below; each click on a query cell replaces the
    ''' picker reference.
    ''' </summary>
    Private WithEvents newgetPart As getPart
    Private oldValue As Integer

    Private Sub dgvParameter_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvParameter.CellClick
        Try
            ' The current value is passed to the picker, and the row index is passed so its event
            ' can report which row to update.
            oldValue = dgvParameter.Rows(e.RowIndex).Cells("cValue").Value
            actColumnIndex = e.ColumnIndex
            actRowindex = e.RowIndex
            ' A non-empty query string (QueryChooseParameter) means the value is chosen from a
            ' list rather than typed.
            If Not dgvParameter.Rows(e.RowIndex).Cells("cSqlString").Value.ToString = "" Then


                newgetPart = New getPart(dgvParameter.Rows(e.RowIndex).Cells("cSqlString").Value.ToString, imagelistsmall, oldValue, e.RowIndex, dgvParameter.Rows(e.RowIndex).Cells("cValueType").Value, dtWorkplans)
                Dim point As New Point
                point = Cursor.Position
                newgetPart.Location = point
                newgetPart.Show()

            Else


                ' Without a query the value cell is put into edit mode directly, where
                ' TextBox_KeyPress restricts input.
                dgvParameter.Rows(e.RowIndex).Cells("cValue").Selected = True
                dgvParameter.BeginEdit(True)
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub PNoChoosen_GlobalKeyEvent(ByVal Value As Integer, ByVal RowIndex As Integer) Handles newgetPart.PNoChoosen


        ' A negative value means nothing was chosen, so the row keeps its old value and picture.
        If Value >= 0 Then

            Select Case dgvParameter.Rows(RowIndex).Cells("cValueType").Value
                Case 3 'tool
                    Dim ImageBig As Image
                    Try
                        ImageBig = newilmagelist.Images(Value.ToString)
                        ' A tool number without a picture is no key of the list, which gives Nothing.
                        If ImageBig Is Nothing Then ImageBig = Image.FromFile("Pictures/Default/empty.png")
                    Catch ex As Exception
                        ImageBig = Image.FromFile("Pictures/Default/empty.png")
                    End Try
                    Dim newTool As New Tools
                    ' Scaled to 32 pixels high to match the other pictures in the grid.
                    ImageBig = newTool.PicResizeByHeight(ImageBig, 32)
                    dgvParameter.Rows(RowIndex).Cells("cValue").Value = Value
                    dgvParameter.Rows(RowIndex).Cells("cPicture").Value = ImageBig
                Case 4 'Workplan
                    ' Same work plan to part picture lookup as in loadParameters, now for the
                    ' newly chosen work plan number.
                    Dim drWP() As DataRow = dtWorkplans.Select("WPNo = " & Value)
                    If drWP.Count > 0 Then
                        dgvParameter.Rows(RowIndex).Cells("cValue").Value = Value
                        dgvParameter.Rows(RowIndex).Cells("cPicture").Value = newilmagelist.Images(drWP(0)("PNo").ToString)
                    Else
                        Dim imgEmpty As Image = Image.FromFile("Pictures/Default/empty.png")
                        dgvParameter.Rows(RowIndex).Cells("cValue").Value = Value
                        dgvParameter.Rows(RowIndex).Cells("cPicture").Value = imgEmpty
                    End If
                Case Else
                    Dim imgEmpty As Image = Image.FromFile("Pictures/Default/empty.png")
                    dgvParameter.Rows(RowIndex).Cells("cValue").Value = Value
                    dgvParameter.Rows(RowIndex).Cells("cPicture").Value = imgEmpty
            End Select
        End If
    End Sub

    Private Sub dgvParameter_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvParameter.EditingControlShowing


        ' Column 2 is the value column; the handler is removed before being added so an editing
        ' TextBox reused across cells does not get it attached twice.
        If dgvParameter.CurrentCell.ColumnIndex = 2 And Not (e.Control Is Nothing) Then
            RemoveHandler CType(e.Control, TextBox).KeyPress, AddressOf TextBox_KeyPress
            AddHandler CType(e.Control, TextBox).KeyPress, AddressOf TextBox_KeyPress

        End If
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' allow only numbers
        If e.KeyChar < "0" OrElse e.KeyChar > "9" Then
            If (e.KeyChar <> Chr(8)) AndAlso (e.KeyChar <> Chr(13)) Then
                Beep()
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub bttOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttOk.Click
        ' Commits a pending cell edit so CellEndEdit clamps it and the cell holds the final value
        ' before it is read.
        dgvParameter.EndEdit()

        ' fill ChangeableParameters with Datatable

        Dim dcStepNo As New DataColumn("StepNo")
        dcStepNo.DataType = GetType(System.Int32)
        Dim dcParameterNo As New DataColumn("ParameterNo")
        dcParameterNo.DataType = GetType(Integer)
        Dim dcValue As New DataColumn("Value")
        dcValue.DataType = GetType(Integer)

        Dim dtChangeableParameter As New DataTable
        dtChangeableParameter.TableName = "SendbackParameters"
        dtChangeableParameter.Columns.Add(dcStepNo)
        dtChangeableParameter.Columns.Add(dcParameterNo)
        dtChangeableParameter.Columns.Add(dcValue)

        ' One output row per grid row; the Integer columns convert the cell values on insert.
        For Each dgvr As DataGridViewRow In dgvParameter.Rows
            dtChangeableParameter.Rows.Add(dgvr.Cells("cStepNo").Value, dgvr.Cells("cParameterNo").Value, dgvr.Cells("cValue").Value)
        Next

        _ChangeableParameters = dtChangeableParameter
        _PNo = cbPart.SelectedValue
        ' Val reads leading digits, so "12abc" gives 12 and an empty box gives 0.
        _Quantity = Val(txtQuantity.Text)
        Me.Close()
    End Sub

    Private Sub bttCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Empty becomes 0, then the value is clamped: with limits 10 to 100, 150 becomes 100 and 5
    ''' becomes 10. A HighLimit of 0 exits before any clamping, so the lower limit is not applied
    ''' either.
    ''' </summary>
    Private Sub dgvParameter_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvParameter.CellEndEdit

        Dim LowLimit As Integer
        Dim HighLimit As Integer


        Try
            LowLimit = dgvParameter.Rows(e.RowIndex).Cells("cLowLimit").Value
            HighLimit = dgvParameter.Rows(e.RowIndex).Cells("cHighLimit").Value
            If dgvParameter.Rows(e.RowIndex).Cells("cValue").Value.ToString = "" Then dgvParameter.Rows(e.RowIndex).Cells("cValue").Value = 0
            If dgvParameter.Rows(e.RowIndex).Cells("cValue").Value >= HighLimit Then
                If HighLimit = 0 Then Exit Sub
                dgvParameter.Rows(e.RowIndex).Cells("cValue").Value = HighLimit

            ElseIf dgvParameter.Rows(e.RowIndex).Cells("cValue").Value < LowLimit Then
                dgvParameter.Rows(e.RowIndex).Cells("cValue").Value = LowLimit
            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
