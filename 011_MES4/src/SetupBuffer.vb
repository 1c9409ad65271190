''' <summary>
''' Dialog for editing one buffer and its positions. The constructor stores the caller's values, and
''' Load fills the type and group combos from tblBufferType and tblPNoGroupDef. Load also copies
''' every row of the passed table into dsResource's dtBufferNew and shows only this buffer's rows in
''' the grid. OK writes the grid back into dtBufferNew and fills the read-only properties, which the
''' caller reads once the form has closed. Cancel leaves BufferNo at 0.
''' </summary>
Public Class SetupBuffer

    Private getBufNo As Integer
    Private getDescription As String
    Private getBufType As Integer
    Dim getDtBuffer As New DataTable
    Dim getBeltNo As Integer = New Integer
    ''' <summary>
    ''' Result fields keep these defaults unless OK sets them.
    ''' </summary>
    Private _BufferNo As Integer = 0
    Private _BufferType As Integer = 0
    Private _Description As String = Nothing
    Private _BufPos As DataTable = Nothing
    Private _BeltNo As Integer = 0
    Dim dsResource As New dsResource
    ''' <summary>
    ''' The same table is loaded twice, so that each combo column binds to its own DataTable
    ''' instance.
    ''' </summary>
    Dim dtPNoGroupsDef As DataTable
    Dim dtPNoGroupsDef2 As DataTable

    Public Sub New(ByVal BufNo As Integer, ByVal Description As String, ByVal BufType As Integer, ByVal dtBuffer As DataTable, ByVal BeltNo As Integer)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        getBufNo = BufNo
        getDescription = Description
        getBufType = BufType
        getDtBuffer = dtBuffer
        getBeltNo = BeltNo
    End Sub

    Private Sub SetupBuffer_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim myCommand As New DbCommand
        myCommand.Open()
        Dim dts As DataTable = myCommand.SqlCommand("SELECT * FROM tblBufferType")
        dtPNoGroupsDef = myCommand.SqlCommand("SELECT * FROM tblPNoGroupDef")
        dtPNoGroupsDef2 = myCommand.SqlCommand("SELECT * FROM tblPNoGroupDef")
        myCommand.Close()
        cbType.DataSource = dts
        cbType.DisplayMember = "Description"
        cbType.ValueMember = "Type"

        ' Columns 2 and 3 are combo columns. DataSource is cleared before Items.Clear, then
        ' rebound so that Id is stored and Description is shown.
        With DirectCast(dgvBuffer.Columns(2), DataGridViewComboBoxColumn)
            .DataSource = Nothing
            .Items.Clear()
            .DataSource = dtPNoGroupsDef
            .DisplayMember = "Description"
            .ValueMember = "Id"
        End With

        With DirectCast(dgvBuffer.Columns(3), DataGridViewComboBoxColumn)
            .DataSource = Nothing
            .Items.Clear()
            .DataSource = dtPNoGroupsDef2
            .DisplayMember = "Description"
            .ValueMember = "Id"
        End With

        txtBufferNo.Text = getBufNo
        txtDescription.Text = getDescription
        ' Assigning SelectedValue raises cbType_SelectedIndexChanged. dtBufferNew is still empty
        ' at this point, so only the belt-number visibility takes effect.
        cbType.SelectedValue = getBufType
        txtBeltNo.Text = getBeltNo


        ' The position count is the number of rows for this buffer. For example, three rows with
        ' BufNo 5 put "3" in txtPositions.
        Dim foundRows As DataRow() = getDtBuffer.Select("BufNo=" & Me.getBufNo)
        txtPositions.Text = foundRows.Length

        Try

            ' All buffers' rows are copied, not just this one's, so BufPos returns the full table
            ' with only this buffer's rows replaced. The grid omits Type, which comes from cbType
            ' on write-back.
            For Each dr As DataRow In getDtBuffer.Rows

                dsResource.Tables("dtBufferNew").Rows.Add(dr("BufNo"), dr("BufPos"), dr("Type"), dr("Zone"), dr("PNoGroup"))

                If dr("BufNo") = getBufNo Then
                    dgvBuffer.Rows.Add(dr("BufNo"), dr("BufPos"), dr("Zone"), dr("PNoGroup"))
                End If

            Next dr

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Resetting after Close still works, because the caller reads the properties after the dialog
    ''' returns.
    ''' </summary>
    Private Sub bttCancel_Click(sender As Object, e As EventArgs) Handles bttCancel.Click
        Close()
        _BufferNo = 0
        _BufferType = 0
    End Sub

    Private Sub WriteSendbackDT()
        ' Select returns a fixed array, so deleting its rows inside the loop does not disturb
        ' iteration. Grid rows are then appended, all with the currently selected type.
        Dim foundRows As DataRow() = dsResource.Tables("dtBufferNew").Select("BufNo =" & getBufNo)

        Dim I As Integer = 0
        Do While I < foundRows.Length
            foundRows(I).Delete()
            I += 1
        Loop

        For Each dr As DataGridViewRow In dgvBuffer.Rows
            dsResource.Tables("dtBufferNew").Rows.Add(dr.Cells("RowBufNo").Value, dr.Cells("RowBufPos").Value, cbType.SelectedValue, dr.Cells("Zone").Value, dr.Cells("Restriction").Value)
        Next dr
    End Sub


    Private Sub bttOk_Click(sender As Object, e As EventArgs) Handles bttOk.Click
        WriteSendbackDT()
        ' Empty text gives 0, which the callers take as no buffer (as Cancel).
        _BufferNo = Val(txtBufferNo.Text)
        _BufferType = cbType.SelectedValue
        _Description = txtDescription.Text
        _BufPos = dsResource.Tables("dtBufferNew")
        _BeltNo = Val(txtBeltNo.Text)
        Close()
    End Sub

    Public ReadOnly Property BufferNo As Integer
        Get
            Return _BufferNo
        End Get
    End Property

    Public ReadOnly Property BufferType As Integer
        Get
            Return _BufferType
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return _Description
        End Get
    End Property

    Public ReadOnly Property BufPos As DataTable
        Get
            Return _BufPos
        End Get
    End Property

    Public ReadOnly Property BeltNo As Integer
        Get
            Return _BeltNo
        End Get
    End Property

    Private Sub bttChangePositions_Click(sender As Object, e As EventArgs) Handles bttChangePositions.Click
        ' The grid is grown or shrunk to the count in txtPositions. With 3 rows and "5", the loop
        ' runs for Item 3 to 4 and adds BufPos 4 and 5 with zone and restriction 0. With 5 rows
        ' and "2", the loop runs 0 to 2 and removes the last three rows. The loop bounds are
        ' evaluated once, before any rows change.
        If dgvBuffer.Rows.Count < Val(txtPositions.Text) Then
            For Item = dgvBuffer.Rows.Count To CInt(Val(txtPositions.Text)) - 1
                Dim zero As Int16 = 0
                dgvBuffer.Rows.Add(txtBufferNo.Text, dgvBuffer.Rows.Count + 1, zero, zero)
            Next
        End If

        If dgvBuffer.Rows.Count > Val(txtPositions.Text) Then
            For Item = 0 To dgvBuffer.Rows.Count - Val(txtPositions.Text) - 1
                Try
                    Dim zahl As Integer = dgvBuffer.Rows.Count
                    dgvBuffer.Rows.Remove(dgvBuffer.Rows(zahl - 1))
                Catch ex As Exception

                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Type is rewritten on every dtBufferNew row whose BufNo equals the text box value. Any
    ''' exception is swallowed, so visibility may then stay as it was.
    ''' </summary>
    Private Sub cbType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbType.SelectedIndexChanged
        Try
            For Each dr As DataRow In dsResource.Tables("dtBufferNew").Rows
                If dr("BufNo") = txtBufferNo.Text Then
                    dr("Type") = cbType.SelectedValue
                End If
            Next dr

            ' The belt number is shown only for types 10 through 15 inclusive.
            If cbType.SelectedValue >= 10 And cbType.SelectedValue <= 15 Then
                lBeltNo.Visible = True
                txtBeltNo.Visible = True
            Else
                lBeltNo.Visible = False
                txtBeltNo.Visible = False
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only digits, the keypad decimal, Backspace and NumLock pass; every other key, including
    ''' Delete and the arrows, is suppressed. A leading number still survives a decimal point,
    ''' because Val reads it up to the first non-numeric character.
    ''' </summary>
    Private Sub txtBufferNo_KeyDown(sender As Object, e As KeyEventArgs) Handles txtBufferNo.KeyDown
        Select Case e.KeyCode
            Case Keys.D0 To Keys.D9
            Case Keys.NumPad0 To Keys.NumPad9
            Case Keys.Decimal
            Case Keys.Back
            Case Keys.NumLock
            Case Else
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Same filter as txtBufferNo. Val turns the text into BeltNo on OK.
    ''' </summary>
    Private Sub txtBeltNo_KeyDown(sender As Object, e As KeyEventArgs) Handles txtBeltNo.KeyDown
        Select Case e.KeyCode
            Case Keys.D0 To Keys.D9
            Case Keys.NumPad0 To Keys.NumPad9
            Case Keys.Decimal
            Case Keys.Back
            Case Keys.NumLock
            Case Else
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Same filter; bttChangePositions reads this text through Val.
    ''' </summary>
    Private Sub txtPositions_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPositions.KeyDown
        Select Case e.KeyCode
            Case Keys.D0 To Keys.D9
            Case Keys.NumPad0 To Keys.NumPad9
            Case Keys.Decimal
            Case Keys.Back
            Case Keys.NumLock
            Case Else
                e.SuppressKeyPress = True
        End Select
    End Sub
End Class
