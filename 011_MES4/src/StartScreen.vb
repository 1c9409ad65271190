''' <summary>
''' Splash form that shows the application title and version, then runs the licence check when its
''' close timer first ticks. Load fills the labels and starts CloseTimer. The Tick handler stops the
''' timer and checks the licence with Key.chkActulaLicense. It opens Main if the licence is valid,
''' or shows a message and frmLicence if not, and closes the splash in both cases.
''' </summary>
Public NotInheritable Class StartScreen
    Dim License As Boolean
    Private Licensechk As Boolean = False

    Private Sub StartScreen_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' Set them to the information provided in the My.Application.Info.
        If My.Application.Info.Title <> "" Then
            ApplicationTitle.Text = My.Application.Info.Title
        Else
            ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Version.Text = "v " & My.Application.Info.Version.ToString
        Dim LicenceCheck As New Key
        CloseTimer.Enabled = True
    End Sub

    Private Sub CloseTimer_Tick(sender As System.Object, e As System.EventArgs) Handles CloseTimer.Tick
        CloseTimer.Enabled = False

        ' Licensechk lets the check and the follow-up form run at most once, even if Tick fires
        ' again.
        If Licensechk = False Then
            Licensechk = True
            Dim Key As New Key
            License = Key.chkActulaLicense
            If License = True Then
                Me.TopMost = False
                Me.WindowState = FormWindowState.Minimized
                Main.Show()
                Me.Close()
            Else
                Me.TopMost = False
                Me.WindowState = FormWindowState.Minimized
                MessageBox.Show("The actual license is not valid!")
                frmLicence.Show()
                Me.Close()
            End If

        End If
        Me.Close()
    End Sub
End Class
