''' <summary>
''' Dialog for choosing one part from the supplied table, limited to rows whose WPType is 1, and
''' entering a quantity for it. The constructor stores the table, and Load binds it. The caller
''' reads PNo and Quantity after the form closes: OK fills them from the controls, while Cancel sets
''' both to zero.
''' </summary>
Public Class NewProdPos
    Private GetPossiblePNos As DataTable
    Private _PNo As Integer = 0
    Public ReadOnly Property PNo() As Integer
        Get
            Return _PNo
        End Get
    End Property
    Private _Quantity As Integer = 0
    Public ReadOnly Property Quantity() As Integer
        Get
            Return _Quantity
        End Get
    End Property
    Public Sub New(ByVal PossiblePNos As DataTable)
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        GetPossiblePNos = PossiblePNos
    End Sub

    Private Sub NewProdPos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The combo box and picture box share this binding source, so changing the selected part
        ' also changes the picture shown.
        Dim bsData As New BindingSource
        bsData.DataSource = GetPossiblePNos
        bsData.Filter = "WPType = 1"
        cbPart.DataSource = bsData
        cbPart.DisplayMember = "DisplayMember"
        cbPart.ValueMember = "PNo"
        pbPart.DataBindings.Clear()
        pbPart.DataBindings.Add("ImageLocation", bsData, "Picture")
    End Sub

    Private Sub bttCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttCancel.Click
        _PNo = 0
        _Quantity = 0
        Me.Close()
    End Sub

    Private Sub bttOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttOk.Click
        _PNo = CInt(cbPart.SelectedValue)
        ' Val reads only the leading number, so "12abc" gives 12 and an empty box gives 0. CInt
        ' then rounds, so 2.5 becomes 2.
        _Quantity = CInt(Val(txtQuantity.Text))
        Me.Close()
    End Sub

    Private Sub txtQuantity_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtQuantity.KeyDown
        Select Case e.KeyCode
            ' Keys.Decimal is the numeric keypad key, so the period on the main keyboard is still
            ' suppressed.
            Case Keys.D0 To Keys.D9, Keys.Back, Keys.Decimal,
                Keys.NumPad0 To Keys.NumPad9, Keys.NumLock
                ' digits, backspace, decimal key and num lock are accepted
            Case Else
                e.SuppressKeyPress = True
        End Select
    End Sub


End Class
