''' <summary>
''' Shows the machine-state grid bound to Main.dtMachineStates and remembers the form's size and
''' position in Main.dtWindowsPos, keyed by the form's Name. Load restores the saved geometry and
''' FormClosed writes it back. A right-click on a cell looks up that row's resource in tblResource
''' and keeps its web page and browser choice in the WebPage and DefaultBrowser fields. The menu
''' click handler then reads those fields, so it acts on whichever row was last right-clicked.
''' </summary>
Public Class ShowResourcesStates

    Private WebPage As String
    Private DefaultBrowser As Boolean = False
    Dim selResourceId As Integer

    Private Sub ShowResourcesStates_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Position Form
        Dim r = Main.dtWindowsPos.Select("Name='" & Me.Name & "'")
        ' With no saved row, the form keeps its designer size and location.
        If r.Count > 0 Then
            Me.Height = r(0)("Height")
            Me.Width = r(0)("Width")
            Me.Location = New Point(r(0)("X"), r(0)("Y"))
        End If

        dgvStates.DataSource = Main.dtMachineStates
    End Sub

    Private Sub dgvStates_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvStates.MouseDown

        If e.Button = MouseButtons.Right Then

            Dim hti = dgvStates.HitTest(e.X, e.Y)
            If hti.Type = DataGridViewHitTestType.Cell Then

                'Identifica la riga selezionata
                dgvStates.CurrentCell = dgvStates(hti.ColumnIndex, hti.RowIndex)
                dgvStates.CurrentCell.Selected = True

                'Richiama la tabella risorse per prendere l'eventualle webpage
                selResourceId = dgvStates.SelectedRows(0).Cells(1).Value
                Dim dc As New DbCommand
                dc.Open()
                Dim table = dc.SqlCommand("SELECT tblResource.WebPage, tblResource.DefaultBrowser  FROM tblResource WHERE (((tblResource.ResourceID)=" & selResourceId & "));")
                dc.Close()

                ' An empty WebPage disables the menu item, so a page stored by an earlier
                ' right-click can't be opened for this resource.
                If table(0)("WebPage").ToString() <> "" Then
                    WebPage = table(0)("WebPage").ToString()
                    OpenWebPageToolStripMenuItem.Enabled = True
                    DefaultBrowser = table(0)("DefaultBrowser")
                Else
                    OpenWebPageToolStripMenuItem.Enabled = False
                    DefaultBrowser = False
                End If

            End If

        End If

    End Sub

    Private Sub OpenWebPageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenWebPageToolStripMenuItem.Click
        ' Under Mono, whose shell execute does not reach the default browser, Web hands the page to it.
        If DefaultBrowser And Type.GetType("Mono.Runtime") Is Nothing Then
            Process.Start(WebPage)
        Else
            Dim frm As New Web(WebPage)
            ' The Web form is hosted as an MDI child of Main instead of opening as its own window.
            frm.TopLevel = False
            frm.MdiParent = Main
            frm.BringToFront()
            frm.Show()
        End If
    End Sub

    Private Sub ShowResourcesStates_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        'Salva posizione
        Dim r = Main.dtWindowsPos.Select("Name='" & Me.Name & "'")
        ' The first close adds a row with values in the order Name, Height, Width, X, Y, and later
        ' closes update that row in place.
        If r.Count = 0 Then
            Main.dtWindowsPos.Rows.Add(Me.Name, Me.Size.Height, Me.Size.Width, Me.Location.X, Me.Location.Y)
        Else
            r(0)("Height") = Me.Size.Height
            r(0)("Width") = Me.Size.Width
            r(0)("X") = Me.Location.X
            r(0)("Y") = Me.Location.Y
        End If
    End Sub
End Class
