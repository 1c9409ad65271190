''' <summary>
''' Shows a web page or document (the manual PDF, a resource's web page) in a browser control.
''' </summary>
Public Class Web
    Inherits Form

    Private ReadOnly wbPage As New WebBrowser With {.Dock = DockStyle.Fill}

    Public Sub New(ByVal Url As String)
        Controls.Add(wbPage)
        Text = Url
        Icon = My.Resources.MES4
        ClientSize = New Size(900, 650)
        wbPage.Navigate(Url)
    End Sub
End Class
