''' <summary>
''' Dialog for choosing one type-1 operation from tblOperation and entering its working time, offset
''' time, electric energy and compressed air. The caller passes current values and the operation
''' numbers already in use through the second constructor. The Load handler builds a query that
''' hides those numbers, binds the result to the combo box and pre-fills the fields when editing. OK
''' copies the inputs into private fields that the read-only properties expose, and Cancel closes
''' with those fields still at 0 and Nothing.
''' </summary>
Public Class SetupResOp
    ''' <summary>
    ''' Result fields are written only by bttOk_Click, so a cancelled dialog leaves them at these
    ''' initial values.
    ''' </summary>
    Private _OpNo As Integer = 0
    Private _WorkingTime As Integer = 0
    Private _Description As String = Nothing
    Private _OffsetTime As Integer = 0
    Private _ElectricEnergy As Integer = 0
    Private _CompressedAir As Integer = 0

    ''' <summary>
    ''' Inputs from the parameterized constructor; the parameterless one leaves them at 0, False and
    ''' Nothing.
    ''' </summary>
    Dim getOpNo As Integer
    Dim getWorkingTime As Integer
    Dim getOffsetTime As Integer
    Dim getParalleProcessing As Boolean
    Dim getElectricEnergy As Integer
    Dim getCompressedAir As Integer
    Dim getAllOpNo As ArrayList

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal OpNo As Integer, ByVal WorkingTime As Integer, ByVal OffsetTime As Integer, ByVal ParallelProcessing As Boolean, ByVal AllOpNo As ArrayList, ByVal ElectricEnergy As Integer, ByVal CompressedAir As Integer)
        InitializeComponent()
        getWorkingTime = WorkingTime
        getOpNo = OpNo
        getOffsetTime = OffsetTime
        getParalleProcessing = ParallelProcessing
        getAllOpNo = AllOpNo
        getElectricEnergy = ElectricEnergy
        getCompressedAir = CompressedAir
    End Sub

    Private Sub AddOperations_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Query As String = "SELECT (OpNo & ' | ' & Description) AS FullName, OpNo, Description FROM tblOperation WHERE Type=1"
        Dim dt As DataTable

        ' OpNo 0 means a new entry, so every used number is excluded. When editing, the current
        ' number is kept selectable: with AllOpNo {10, 20} and OpNo 20, only " AND OpNo <> 10" is
        ' appended.
        If getOpNo = 0 Then
            ' If getAllOpNo is Nothing, reading Count throws, the catch swallows it and the query
            ' stays unfiltered.
            Try
                For i = 0 To getAllOpNo.Count - 1
                    Query = Query & " AND OpNo <> " & getAllOpNo(i)
                Next
            Catch ex As Exception

            End Try
        Else
            Try
                For i = 0 To getAllOpNo.Count - 1
                    If (getAllOpNo(i) <> getOpNo) Then
                        Query = Query & " AND OpNo <> " & getAllOpNo(i)
                    End If
                Next
            Catch ex As Exception

            End Try
        End If

        ' ORDER BY must follow every AND clause to keep the SQL well-formed.
        Query = Query & " ORDER BY OpNo;"

        Dim dbcmd = New DbCommand
        dbcmd.Open()
        dt = dbcmd.SqlCommand(Query)
        dbcmd.Close()

        ' The offset input is shown only for parallel processing; when hidden, OK still reads its
        ' text, so a new entry gets Val("") = 0.
        If getParalleProcessing = True Then
            txtOffsetTime.Visible = True
            lOffsetTime.Visible = True
        Else
            txtOffsetTime.Visible = False
            lOffsetTime.Visible = False
        End If

        ' Binding happens before SelectedValue is set below, because selection by value needs the
        ' items already loaded.
        cbOperation.DataSource = dt
        cbOperation.DisplayMember = "FullName"
        cbOperation.ValueMember = "OpNo"

        If (getOpNo > 0) Then
            cbOperation.SelectedValue = getOpNo
            txtWorkingTime.Text = getWorkingTime
            txtOffsetTime.Text = getOffsetTime
            txtElectricEnergy.Text = getElectricEnergy
            txtCompressedAir.Text = getCompressedAir
        End If
    End Sub

    Private Sub bttOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttOk.Click
        ' No operation selected (none left to assign): the dialog ends without one, OpNo stays 0.
        If cbOperation.SelectedValue Is Nothing Then
            Close()
            Exit Sub
        End If
        Dim dbcmd = New DbCommand
        dbcmd.Open()
        Dim dt As DataTable = dbcmd.SqlCommand("SELECT Description FROM tblOperation WHERE OpNo =" & cbOperation.SelectedValue)
        dbcmd.Close()

        ' Description is re-read by the selected OpNo and taken from the first returned row.
        _Description = dt.Rows(0)("Description")
        _OpNo = cbOperation.SelectedValue
        ' Val reads the leading numeric part, so "12abc" gives 12, and the Integer assignment
        ' rounds fractions, so "7.5" gives 8.
        _WorkingTime = Val(txtWorkingTime.Text)
        _OffsetTime = Val(txtOffsetTime.Text)
        _ElectricEnergy = Val(txtElectricEnergy.Text)
        _CompressedAir = Val(txtCompressedAir.Text)
        Close()
    End Sub

    Public ReadOnly Property OpNo As Integer
        Get
            Return _OpNo
        End Get
    End Property

    Public ReadOnly Property WorkingTime As Integer
        Get
            Return _WorkingTime
        End Get
    End Property

    Public ReadOnly Property ElectricEnergy As Integer
        Get
            Return _ElectricEnergy
        End Get
    End Property

    Public ReadOnly Property CompressedAir As Integer
        Get
            Return _CompressedAir
        End Get
    End Property

    Public ReadOnly Property OffsetTime As Integer
        Get
            Return _OffsetTime
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return _Description
        End Get
    End Property

    Private Sub bttCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lets through only top-row and keypad digits, Backspace, the keypad decimal key and NumLock,
    ''' and suppresses all other keys.
    ''' </summary>
    Private Sub txtWorkingTime_KeyDown(sender As Object, e As KeyEventArgs) Handles txtWorkingTime.KeyDown
        Select Case e.KeyCode
            Case Keys.D0 To Keys.D9, Keys.NumPad0 To Keys.NumPad9
            Case Keys.Back, Keys.Decimal
            Case Keys.NumLock
            Case Else
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Same key filter as the working-time box.
    ''' </summary>
    Private Sub txtOffsetTime_KeyDown(sender As Object, e As KeyEventArgs) Handles txtOffsetTime.KeyDown
        Select Case e.KeyCode
            Case Keys.D0 To Keys.D9, Keys.NumPad0 To Keys.NumPad9
            Case Keys.Back, Keys.Decimal
            Case Keys.NumLock
            Case Else
                e.SuppressKeyPress = True
        End Select
    End Sub

End Class
