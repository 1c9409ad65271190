''' <summary>
''' Shows a web page or document (the manual PDF, a resource's web page) in a browser control.
''' Mono's browser control has no engine and stays blank: there the system's viewer shows the
''' address instead (an empty one is handed to none), and the window closes once it has handed it over.
''' </summary>
Public Class Web
    Inherits Form

    Private ReadOnly wbPage As New WebBrowser With {.Dock = DockStyle.Fill}

    Public Sub New(ByVal Url As String)
        Controls.Add(wbPage)
        Text = Url
        Icon = My.Resources.MES4
        ClientSize = New Size(900, 650)
        If Type.GetType("Mono.Runtime") Is Nothing Then
            wbPage.Navigate(Url)
        ElseIf Url <> "" Then
            Try
                ' Mono's shell execute does not reach the viewer (xdg-open) by itself, and MONO_IOMAP maps the
                ' backslashes of a file path for file APIs only.
                Process.Start("xdg-open", """" & Url.Replace("\"c, IO.Path.DirectorySeparatorChar) & """")
                ' The viewer shows the address; this window has nothing to show.
                AddHandler Shown, Sub() Close()
            Catch ex As ComponentModel.Win32Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub
End Class
