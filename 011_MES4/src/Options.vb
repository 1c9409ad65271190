''' <summary>
''' Edits the program's settings: on load it copies the first row of the Config and ConfigONo tables
''' from Configuration\Config.xml into the form's controls, and it fills the user combo from
''' tblUserControl through DbCommand. Ok copies the control values back into those same rows and
''' writes the whole dataset to the same file. Because one dataset field is shared by load and save,
''' columns the form never shows are written back unchanged. The browse button fills the
''' startup-windows path, and the repair box fills or clears the database path.
''' </summary>
Public Class Options

    ''' <summary>
    ''' Lives as long as the form, so bttOk_Click saves exactly the rows Options_Load read.
    ''' </summary>
    Dim dsConfiguration As New dsConfig

    Private Sub Options_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The path is relative to the current directory. Every read below takes Rows(0), so an
        ' empty Config or ConfigONo table makes Load throw.
        dsConfiguration.ReadXml("Configuration\Config.xml")

        chkCommunication.Checked = dsConfiguration.Tables("Config").Rows(0).Item("CommunicateOnStart")
        chkGenOrdersAct.Checked = dsConfiguration.Tables("Config").Rows(0).Item("GenOrdersActive")
        chkDeleteFinOrders.Checked = dsConfiguration.Tables("Config").Rows(0).Item("DeleteOrderFin")
        chkDeleteOrders.Checked = dsConfiguration.Tables("Config").Rows(0).Item("DeleteOrders")
        txtNextONo.Text = dsConfiguration.Tables("ConfigONo").Rows(0).Item("nextONo")
        txtMinONo.Text = dsConfiguration.Tables("ConfigONo").Rows(0).Item("minONo")
        txtMaxONo.Text = dsConfiguration.Tables("ConfigONo").Rows(0).Item("maxONo")
        txtStep.Text = dsConfiguration.Tables("ConfigONo").Rows(0).Item("step")
        cbLogfile.Checked = dsConfiguration.Tables("Config").Rows(0).Item("Logfile")
        ' Shows the live timer interval rather than the stored RefreshTime, so the field matches
        ' what is running now.
        txtRefreshTime.Text = Main.tRefreshUi.Interval
        txtServer1Clients.Text = dsConfiguration.Tables("Config").Rows(0).Item("Clients1")
        txtServer1Port.Text = dsConfiguration.Tables("Config").Rows(0).Item("Port1")
        txtServer2Clients.Text = dsConfiguration.Tables("Config").Rows(0).Item("Clients2")
        txtServer2Port.Text = dsConfiguration.Tables("Config").Rows(0).Item("Port2")
        txtPath.Text = dsConfiguration.Tables("Config").Rows(0).Item("StartWindows")
        txtPathDB.Text = dsConfiguration.Tables("Config").Rows(0).Item("dbPath")
        ' Setting Checked to True raises cbRepair_CheckedChanged, which replaces the dbPath just
        ' loaded on the previous line with DbCommand.getDestination.
        cbRepair.Checked = dsConfiguration.Tables("Config").Rows(0).Item("RepairDatabase")

        Dim SqlCommand As New DbCommand
        SqlCommand.Open()
        ' Only roles with UserLevel below 3 are offered. The returned table is bound after Close,
        ' so the combo does not need the open connection.
        Dim dt As DataTable = SqlCommand.SqlCommand("SELECT * FROM tblUserControl WHERE UserLevel < 3")
        SqlCommand.Close()
        cbUser.DataSource = dt
        cbUser.DisplayMember = "RoleName"
        cbUser.ValueMember = "UserLevel"
        ' Set after ValueMember, so the stored level is matched against UserLevel rather than
        ' RoleName.
        cbUser.SelectedValue = dsConfiguration.Tables("Config").Rows(0).Item("User")

    End Sub

    Private Sub bttOk_Click(sender As Object, e As EventArgs) Handles bttOk.Click
        If dsConfiguration.Tables("Config").Rows.Count = 0 Then
            ' Positional values fill the first six columns in schema order. The lines below then
            ' overwrite the named columns.
            dsConfiguration.Tables("Config").Rows.Add(False, False, False, False, 0, 0)
        End If
        ' These four run before the Try, so they are already in the dataset if a later line fails.
        ' They reach the file only on a later successful Ok.
        dsConfiguration.Tables("Config").Rows(0).Item("CommunicateOnStart") = chkCommunication.Checked
        dsConfiguration.Tables("Config").Rows(0).Item("GenOrdersActive") = chkGenOrdersAct.Checked
        dsConfiguration.Tables("Config").Rows(0).Item("DeleteOrderFin") = chkDeleteFinOrders.Checked
        dsConfiguration.Tables("Config").Rows(0).Item("DeleteOrders") = chkDeleteOrders.Checked
        ' CInt throws on non-numeric text and the timer refuses an interval below 1, so then the
        ' message shows, nothing below is stored and the file is not written. The new interval
        ' applies at once; the other settings wait for the restart.
        Try
            Main.tRefreshUi.Interval = CInt(txtRefreshTime.Text)
            dsConfiguration.Tables("Config").Rows(0).Item("RefreshTime") = txtRefreshTime.Text
            dsConfiguration.Tables("ConfigONo").Rows(0).Item("nextONo") = txtNextONo.Text
            dsConfiguration.Tables("ConfigONo").Rows(0).Item("minONo") = txtMinONo.Text
            dsConfiguration.Tables("ConfigONo").Rows(0).Item("maxONo") = txtMaxONo.Text
            dsConfiguration.Tables("ConfigONo").Rows(0).Item("step") = txtStep.Text
            dsConfiguration.Tables("Config").Rows(0).Item("Logfile") = cbLogfile.Checked
            dsConfiguration.Tables("Config").Rows(0).Item("Clients1") = txtServer1Clients.Text
            dsConfiguration.Tables("Config").Rows(0).Item("Port1") = txtServer1Port.Text
            dsConfiguration.Tables("Config").Rows(0).Item("Clients2") = txtServer2Clients.Text
            dsConfiguration.Tables("Config").Rows(0).Item("Port2") = txtServer2Port.Text
            dsConfiguration.Tables("Config").Rows(0).Item("StartWindows") = txtPath.Text
            dsConfiguration.Tables("Config").Rows(0).Item("dbPath") = txtPathDB.Text
            dsConfiguration.Tables("Config").Rows(0).Item("RepairDatabase") = cbRepair.Checked
            dsConfiguration.Tables("Config").Rows(0).Item("User") = cbUser.SelectedValue
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        ' Writes every table of the dataset, not only the edited rows.
        dsConfiguration.WriteXml("Configuration\Config.xml")
        MessageBox.Show("please restart the software")
        Close()
    End Sub

    Private Sub bttCancel_Click(sender As Object, e As EventArgs) Handles bttCancel.Click
        Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim defaultBinPath As String
        ' The file dialog opens in the InitData folder beside the executable.
        defaultBinPath = Application.StartupPath & "\InitData"
        ofdStartupWindows.InitialDirectory = defaultBinPath
        ofdStartupWindows.Filter = " (*.xml)|*.xml"
        ' The dialog restores the current directory on closing: Ok writes Configuration\Config.xml relative to it.
        ofdStartupWindows.RestoreDirectory = True

        If ofdStartupWindows.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If

        Dim fullpath As String
        fullpath = ofdStartupWindows.FileName
        ' Example: with the exe in C:\App\, choosing C:\App\InitData\w.xml stores InitData\w.xml.
        ' A file outside that folder keeps its full path.
        Dim pathbin As String = IO.Path.GetDirectoryName(Application.ExecutablePath) & "\"
        If fullpath.Contains(pathbin) Then
            fullpath = fullpath.Replace(pathbin, "")
        End If
        txtPath.Text = fullpath

    End Sub

    Private Sub cbRepair_CheckedChanged(sender As Object, e As EventArgs) Handles cbRepair.CheckedChanged
        ' Checking the box fetches the database destination from DbCommand. Unchecking it empties
        ' the field, so an empty dbPath is what gets saved.
        If cbRepair.Checked Then
            Dim sqlCommand As New DbCommand
            sqlCommand.Open()
            txtPathDB.Text = sqlCommand.getDestination
            sqlCommand.Close()
        Else
            txtPathDB.Text = ""
        End If
    End Sub
End Class
