''' <summary>
''' Layout shared by the small dialogs (licence, user, customer, SQL): content above a row of
''' buttons; the first button is the accept button, the second the cancel button.
''' </summary>
Friend Module DialogForms
    Friend Sub LayoutDialog(ByVal Dialog As Form, ByVal Title As String, ByVal ClientSize As Size, ByVal Content As Control, ByVal ParamArray Buttons() As Button)
        Dim pnlButtons As New Panel With {.Dock = DockStyle.Bottom, .Height = 30, .Padding = New Padding(4)}
        For Each Button As Button In Buttons
            Button.Dock = DockStyle.Right
            pnlButtons.Controls.Add(Button)
        Next
        Content.Dock = DockStyle.Fill
        Dialog.Controls.Add(Content)
        Dialog.Controls.Add(pnlButtons)
        Dialog.AcceptButton = Buttons(0)
        If Buttons.Length > 1 Then Dialog.CancelButton = Buttons(1)
        Dialog.Text = Title
        Dialog.ClientSize = ClientSize
        Dialog.StartPosition = FormStartPosition.CenterParent
    End Sub
End Module
