' Provides a dialog for editing one setup parameter: its description, limits, type, value type and
' value, plus an optional SQL query that supplies a list of allowed values. The constructor stores
' the incoming values, and Load reads lookup tables and fills the controls from them. The
' edit-selection button can replace the query and switch the value input between a drop-down and a
' text box. OK copies the control contents into the read-only properties, so a caller reads them
' after the form closes; Cancel leaves them at 0 or "".
Imports System.Data.SqlClient

Public Class SetupParameter

    ''' <summary>
    ''' These fields hold the constructor arguments until Load shows them; getSqlParameterString can
    ''' also be replaced by the selection dialog before OK copies it out.
    ''' </summary>
    Private getOpNo As Integer
    Private getParameterNo As Integer
    Private getHighLimit As Integer
    Private getLowLimit As Integer
    Private getParameterType As Integer
    Private getDescription As String
    Private getValue As Integer
    Private getSqlParameterString As String
    Private getValueType As Integer

    ''' <summary>
    ''' SqlParameterString must not be Nothing, because Load calls ToString on it; pass "" when
    ''' there is no value list.
    ''' </summary>
    Public Sub New(ByVal OpNo As Integer, ByVal ParameterNo As Integer, ByVal HighLimit As Integer _
                   , ByVal LowLimit As Integer, ByVal ParameterType As Integer, ByVal Description As String _
                   , ByVal Value As Integer, ByVal SqlParameterString As String, ByVal ValueType As Integer)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        getParameterNo = ParameterNo
        getOpNo = OpNo
        getHighLimit = HighLimit
        getLowLimit = LowLimit
        getParameterType = ParameterType
        getDescription = Description
        getValue = Value
        getSqlParameterString = SqlParameterString
        getValueType = ValueType

    End Sub


    Private Sub SetupParameter_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        Dim wDB_Command As New DbCommand

        wDB_Command.Open()

        ' Both lookup tables are read while the connection is open but are bound to the combo
        ' boxes only after Close.
        Dim wParameterTypes As DataTable = wDB_Command.SqlCommand("SELECT * FROM tblParameterTypes")

        Dim wParameterValueTypes As DataTable = wDB_Command.SqlCommand("SELECT * FROM tblParameterValueTypes")

        If getSqlParameterString.ToString() <> "" Then

            ' The query must return columns named ValueMember and DisplayMember; if binding fails,
            ' the message is shown but the drop-down is still made visible.
            Dim wValueTable As DataTable = wDB_Command.SqlCommand(getSqlParameterString)

            Try
                cbValue.DataSource = wValueTable
                cbValue.ValueMember = "ValueMember"
                cbValue.DisplayMember = "DisplayMember"
                ' Selecting by the stored value picks the list row whose ValueMember equals it.
                cbValue.SelectedValue = getValue

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            cbValue.Visible = True
            txtValue.Visible = False
            chkValueList.Checked = True
            bttEditSelection.Enabled = True

        Else
            cbValue.Visible = False
            txtValue.Visible = True
            chkValueList.Checked = False
            bttEditSelection.Enabled = False
        End If

        wDB_Command.Close()

        cbType.DataSource = wParameterTypes
        cbType.ValueMember = "Type"
        cbType.DisplayMember = "Description"
        cbType.SelectedValue = getParameterType

        cbValueType.DataSource = wParameterValueTypes
        cbValueType.ValueMember = "Type"
        cbValueType.DisplayMember = "Description"
        cbValueType.SelectedValue = getValueType

        ' The parameter number is appended to the designer's caption, so each open dialog shows
        ' which parameter it edits.
        Me.Text = Me.Text & " " & getParameterNo
        txtDescription.Text = getDescription
        txtHighLimit.Text = getHighLimit
        txtLowLimit.Text = getLowLimit
        txtValue.Text = getValue

        ' Value type 1 keeps the internal box unchecked and the value-type choice locked; any
        ' other type unlocks it.
        If getValueType = 1 Then
            chbInternal.Checked = False
            cbValueType.Enabled = False
        Else
            chbInternal.Checked = True
            cbValueType.Enabled = True

        End If

    End Sub


    Private Sub bttCancel_Click(sender As Object, e As EventArgs) Handles bttCancel.Click
        Me.Close()
    End Sub

    Private Sub bttEditSelection_Click(sender As Object, e As EventArgs) Handles bttEditSelection.Click

        ' ShowDialog blocks until the selection dialog closes, so SqlString is read only after the
        ' user has finished there.
        Dim wfrm As New SetupParameterSelection(getSqlParameterString)
        wfrm.ShowDialog()

        getSqlParameterString = wfrm.SqlString

        ' Type 4 forces the text box even when a query exists; for example, a nonempty query with
        ' type 4 hides the drop-down, and OK then reads txtValue.
        If getSqlParameterString.ToString() <> "" And cbType.SelectedValue <> 4 Then

            Dim wDB_Command As New DbCommand
            wDB_Command.Open()
            Dim wValueTable As DataTable = wDB_Command.SqlCommand(getSqlParameterString)
            wDB_Command.Close()

            ' No SelectedValue is restored here, so the drop-down starts at whatever row binding
            ' selects first.
            cbValue.DataSource = wValueTable
            cbValue.ValueMember = "ValueMember"
            cbValue.DisplayMember = "DisplayMember"

            cbValue.Visible = True
            txtValue.Visible = False

        Else
            cbValue.Visible = False
            txtValue.Visible = True

        End If

    End Sub

    ''' <summary>
    ''' The backing fields below stay at their initial values unless OK is pressed.
    ''' </summary>
    Private _OpNo As Integer = 0
    Public ReadOnly Property OpNo() As Integer
        Get
            Return _OpNo
        End Get
    End Property

    Private _ParameterNo As Integer = 0
    Public ReadOnly Property ParameterNo() As Integer
        Get
            Return _ParameterNo
        End Get
    End Property


    Private _HighLimit As Integer = 0
    Public ReadOnly Property HighLimit() As Integer
        Get
            Return _HighLimit
        End Get
    End Property

    Private _LowLimit As Integer = 0
    Public ReadOnly Property LowLimit() As Integer
        Get
            Return _LowLimit
        End Get
    End Property

    Private _ParameterType As Integer = 0
    Public ReadOnly Property ParameterType() As Integer
        Get
            Return _ParameterType
        End Get
    End Property


    Private _Value As Integer = 0
    Public ReadOnly Property Value() As Integer
        Get
            Return _Value
        End Get
    End Property

    Private _Description As String = ""
    Public ReadOnly Property Description() As String
        Get
            Return _Description
        End Get
    End Property


    Private _SqlParameterString As String = ""
    Public ReadOnly Property SqlParameterString() As String
        Get
            Return _SqlParameterString
        End Get
    End Property

    Private _ValueType As Integer = 0
    Public ReadOnly Property ValueType() As Integer
        Get
            Return _ValueType
        End Get
    End Property

    Private Sub bttOk_Click(sender As Object, e As EventArgs) Handles bttOk.Click

        'Variablen füllen
        _OpNo = getOpNo
        _ParameterNo = getParameterNo
        ' The text is read as its number (Val), so an empty field gives 0.
        ' A fraction is rounded to even, so 2.5 gives 2.
        _HighLimit = Val(txtHighLimit.Text)
        _LowLimit = Val(txtLowLimit.Text)
        _ParameterType = cbType.SelectedValue
        _Description = txtDescription.Text
        _ValueType = cbValueType.SelectedValue

        'ist der wert von SQL? ja dann aus box nehmen
        'if the input box is shown (no sql string, or type 4) then value is from inputbox
        If txtValue.Visible Then
            _Value = Val(txtValue.Text)

        Else

            'versuche wert aus dem drop-down(combo-box) zuzuweisen. Wenn ein fehler kommt, also die selected value nothing ist
            'z.b.: bei erstem öffnen, setze selectedValue auf nothing

            Try
                ' Assigning Nothing to an Integer gives 0, so a failed conversion stores 0, the
                ' same as an empty text box.
                _Value = cbValue.SelectedValue
            Catch ex As Exception
                _Value = Nothing
            End Try
        End If

        ' The query handed back includes any change made through the selection dialog in this
        ' session.
        _SqlParameterString = getSqlParameterString

        Me.Close()

    End Sub


    Private Sub chbInternal_CheckedChanged(sender As Object, e As EventArgs) Handles chbInternal.CheckedChanged

        If chbInternal.Checked = True Then
            cbValueType.Enabled = True
        Else
            cbValueType.Enabled = False
            ' Unchecking forces value type 1, which matches Load's rule that type 1 means
            ' unchecked.
            cbValueType.SelectedValue = 1
        End If

    End Sub

    ''' <summary>
    ''' Only digits, Backspace, NumLock and the numeric-keypad decimal key get through; for example,
    ''' "-" and the main-keyboard period are suppressed, so a negative limit cannot be typed.
    ''' </summary>
    Private Sub txtLowLimit_KeyDown(sender As Object, e As KeyEventArgs) Handles txtLowLimit.KeyDown

        Select Case e.KeyCode
            Case Keys.D0 To Keys.D9, Keys.NumPad0 To Keys.NumPad9, Keys.Back, Keys.Decimal, _
                Keys.NumLock
            Case Else

                ' Das Zeichen unterdrücken 
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Uses the same key filter as the low limit.
    ''' </summary>
    Private Sub txtHighLimit_KeyDown(sender As Object, e As KeyEventArgs) Handles txtHighLimit.KeyDown
        Select Case e.KeyCode
            Case Keys.D0 To Keys.D9, Keys.NumPad0 To Keys.NumPad9, Keys.Back, Keys.Decimal, _
                Keys.NumLock
            Case Else

                ' Das Zeichen unterdrücken 
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Uses the same key filter, which applies only while the text box, not the drop-down, is used
    ''' for the value.
    ''' </summary>
    Private Sub txtValue_KeyDown(sender As Object, e As KeyEventArgs) Handles txtValue.KeyDown
        Select Case e.KeyCode
            Case Keys.D0 To Keys.D9, Keys.NumPad0 To Keys.NumPad9, Keys.Back, Keys.Decimal, _
                Keys.NumLock
            Case Else

                ' Das Zeichen unterdrücken 
                e.SuppressKeyPress = True
        End Select
    End Sub


    ''' <summary>
    ''' This toggles only the edit button; which value control is visible changes only in Load and
    ''' after the selection dialog.
    ''' </summary>
    Private Sub chkValueList_CheckedChanged(sender As Object, e As EventArgs) Handles chkValueList.CheckedChanged
        If chkValueList.Checked = True Then
            bttEditSelection.Enabled = True

        Else
            bttEditSelection.Enabled = False
        End If
    End Sub


End Class
