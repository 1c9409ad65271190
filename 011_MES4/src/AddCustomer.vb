''' <summary>
''' Dialog for a new customer. Ok is True after OK; the caller writes the fields into tblCustomer.
''' </summary>
Public Class AddCustomer
    Inherits Form

    ''' <summary>
    ''' Holds one TextBox per field, keyed by the label text. The properties read through these
    ''' keys, so a renamed label must also be renamed in its property.
    ''' </summary>
    Private ReadOnly Fields As New Dictionary(Of String, TextBox)
    Private WithEvents bttOk As New Button With {.Text = "OK"}

    Public Ok As Boolean = False

    Public Sub New()
        Dim Layout As New TableLayoutPanel With {.ColumnCount = 2, .Padding = New Padding(6)}
        ' Each name adds a label and then its TextBox, so the two-column layout puts them side by
        ' side in that order.
        For Each Name As String In {"CNo", "Company", "FirstName", "LastName", "Address", "Phone", "E-Mail"}
            Layout.Controls.Add(New Label With {.Text = Name, .AutoSize = True, .Anchor = AnchorStyles.Left})
            Fields(Name) = New TextBox With {.Width = 220}
            Layout.Controls.Add(Fields(Name))
        Next
        ' bttOk becomes the accept button and Cancel the cancel button. Cancel closes the dialog
        ' through its DialogResult and leaves Ok False.
        LayoutDialog(Me, "New Customer", New Size(340, 250), Layout, bttOk, New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel})
    End Sub

    Public ReadOnly Property CNo As Integer
        Get
            ' Val reads the leading number, so "12a" gives 12 and an empty box gives 0.
            Return CInt(Val(Fields("CNo").Text))
        End Get
    End Property
    Public ReadOnly Property Company As String
        Get
            Return Fields("Company").Text
        End Get
    End Property
    Public ReadOnly Property FirstName As String
        Get
            Return Fields("FirstName").Text
        End Get
    End Property
    Public ReadOnly Property LastName As String
        Get
            Return Fields("LastName").Text
        End Get
    End Property
    Public ReadOnly Property Address As String
        Get
            Return Fields("Address").Text
        End Get
    End Property
    Public ReadOnly Property Phone As String
        Get
            Return Fields("Phone").Text
        End Get
    End Property
    Public ReadOnly Property E_Mail As String
        Get
            Return Fields("E-Mail").Text
        End Get
    End Property

    Private Sub bttOk_Click(sender As Object, e As EventArgs) Handles bttOk.Click
        Ok = True
        ' Setting DialogResult closes a dialog shown modally.
        DialogResult = DialogResult.OK
    End Sub
End Class
