''' <summary>
''' Lists part-number groups from tblPNoGroupDef and shows the parts of the selected group, with
''' thumbnails, in a grid. loadData caches both tables and fills the list; selecting a group filters
''' the cached members by Zone and hands the rows to FillDgvPNoGroup. Edit and Add open
''' EditPNoGroups and, when it returns a positive id, refresh the grid and list and keep that id and
''' description in NewPNoGroupId and NewPNoGroupDesc for Save. Save and Delete write to the database
''' and then call loadData again. Buttons are enabled from ActualUserRights.
''' </summary>
Public Class ShowPNoGroups
    Private dtPNoGroupType As DataTable
    Private dtPNoGroup As DataTable
    ''' <summary>
    ''' Rows currently shown in the grid; Edit passes them to the dialog as its starting data.
    ''' </summary>
    Private drPNoGroup() As DataRow
    ''' <summary>
    ''' Id of the group last returned by the dialog; 0 means nothing is waiting to be saved, and
    ''' Save writes the grid under this id.
    ''' </summary>
    Private NewPNoGroupId As Integer
    Private NewPNoGroupDesc As String
    Private Sub ShowPNoGroups_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call loadData()

        ' Writers and admins get only Add here; Edit and Delete are enabled once a group is
        ' selected.
        Select Case ActualUserRights
            Case UserRights.Schreiben, UserRights.Admin
                bttAddPart.Enabled = True
            Case UserRights.Lesen, UserRights.Kein_Zugriff
                bttAddPart.Enabled = False
                bttDelPart.Enabled = False
                bttEdit.Enabled = False
        End Select
    End Sub
    Private Sub loadData()
        Dim PNoGroup As New DbCommand

        'Reads groups 
        PNoGroup.Open()
        ' 0 is the value Delete writes into tblBufferPos for positions without a group, and only
        ' ids above 0 are listed as groups.
        dtPNoGroupType = PNoGroup.SqlCommand("SELECT tblPNoGroupDef.Id  as Zone, tblPNoGroupDef.Description FROM tblPNoGroupDef WHERE (((tblPNoGroupDef.Id)>0)) ORDER BY tblPNoGroupDef.Id;")
        ' Both queries alias Id as Zone, so the list text and the Select filters use the same
        ' column. The LEFT JOIN keeps members with no tblParts row, leaving Description and
        ' Picture null.
        dtPNoGroup = PNoGroup.SqlCommand("SELECT tblPNoGroup.Id as Zone, tblPNoGroup.PNo, tblParts.Description, tblParts.Picture FROM tblPNoGroup LEFT JOIN tblParts ON tblPNoGroup.PNo = tblParts.PNo ORDER BY tblPNoGroup.PNo;")


        PNoGroup.Close()

        If Not lvGroups.Items Is Nothing Then lvGroups.Items.Clear()
        ' The reloaded list has no group selected, which Edit needs.
        bttEdit.Enabled = False
        ' i points at the item just added, so its description becomes the second column.
        Dim i = 0

        For Each dr As DataRow In dtPNoGroupType.Rows
            lvGroups.Items.Add(dr.Item("Zone"))
            lvGroups.Items(i).SubItems.Add(dr.Item("Description"))
            i += 1
        Next
    End Sub
    Private Sub lvGroups_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvGroups.SelectedIndexChanged
        Try
            Select Case ActualUserRights
                Case UserRights.Schreiben, UserRights.Admin
                    bttEdit.Enabled = lvGroups.SelectedItems.Count > 0
                    ' Delete is enabled even when no item is selected; its own Try handles that
                    ' case.
                    bttDelPart.Enabled = True
            End Select
            ' Save writes the grid to the group last edited or added, so it closes when another group is shown.
            bttSave.Enabled = False

            Dim IdOfGroup As Integer
            ' SelectedIndexChanged also fires when the selection is cleared; SelectedItems(0) then
            ' throws, and the Catch leaves the grid as it was.
            IdOfGroup = lvGroups.SelectedItems(0).Text
            ' Filters the cached table, not the database. For example, list item "3" gives the
            ' filter "Zone = 3".
            drPNoGroup = dtPNoGroup.Select("Zone = " & IdOfGroup)

            Call FillDgvPNoGroup(drPNoGroup)

        Catch ex As Exception
            ' The message appears only when something is selected, so the exception from a cleared
            ' selection stays silent.
            If lvGroups.SelectedItems.Count > 0 Then MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub FillDgvPNoGroup(ByVal Data() As DataRow)
        'fills the group details to the datagridview
        For Each row As DataGridViewRow In dgvGroupDetails.Rows
            ' Column 2 holds the thumbnails; they are disposed before the rows are cleared so
            ' their image resources are released.
            If TypeOf row.Cells(2).Value Is Image Then CType(row.Cells(2).Value, Image).Dispose()
        Next
        dgvGroupDetails.Rows.Clear()
        Dim Tools As New Tools
        For Each dr As DataRow In Data

            ' A null Picture also gives "" here, so that row is added without an image.
            If dr.Item("Picture").ToString = "" Then
                dgvGroupDetails.Rows.Add(
                {
                    dr.Item("PNo"),
                    dr.Item("Description")
                })
            Else
                ' Picture is a file path. The full image is scaled to 40 pixels high and then
                ' disposed, which also releases the file.
                Dim imgStream As Image = Image.FromFile(dr.Item("Picture"))

                Dim TmpPicture As Image
                TmpPicture = Tools.PicResizeByHeight(imgStream, 40)
                imgStream.Dispose()

                dgvGroupDetails.Rows.Add(
                {
                    dr.Item("PNo"),
                    dr.Item("Description"),
                    TmpPicture
                })
            End If
        Next
    End Sub

    Private Sub bttEdit_Click(sender As Object, e As EventArgs) Handles bttEdit.Click
        ' Clearing the pending id first means a cancelled dialog leaves Save disabled.
        NewPNoGroupId = 0
        NewPNoGroupDesc = ""
        bttSave.Enabled = False

        Dim EditPNoGroups As New EditPNoGroups(drPNoGroup, lvGroups.SelectedItems(0).Text, lvGroups.SelectedItems(0).SubItems(1).Text)
        EditPNoGroups.ShowDialog()

        If EditPNoGroups.SendId > 0 Then
            ' Rows without a part number above 0 are dropped before display.
            drPNoGroup = EditPNoGroups.SendData.Select("PNo>0")
            FillDgvPNoGroup(drPNoGroup)
            lvGroups.SelectedItems(0).SubItems(1).Text = EditPNoGroups.SendDescription
            lvGroups.SelectedItems(0).Text = EditPNoGroups.SendId
            NewPNoGroupId = EditPNoGroups.SendId
            NewPNoGroupDesc = EditPNoGroups.SendDescription
            bttSave.Enabled = True
        End If
    End Sub

    Private Sub bttAddPart_Click(sender As Object, e As EventArgs) Handles bttAddPart.Click
        NewPNoGroupId = 0
        NewPNoGroupDesc = ""
        bttSave.Enabled = False

        dgvGroupDetails.Rows.Clear()

        Dim tmpZone As Integer
        Dim drTmp As DataRow()
        ' The next id is the highest existing Zone plus one. For example, groups 1, 2 and 5 give
        ' 6, and no groups give 1.
        drTmp = dtPNoGroupType.Select("Zone > 0", "Zone DESC")

        If drTmp.Count > 0 Then
            tmpZone = drTmp(0).Item("Zone") + 1
        Else
            tmpZone = 1
        End If

        ' Nothing means the group starts empty; the suggested description is, for example, "Group
        ' 6".
        Dim EditPNoGroups As New EditPNoGroups(Nothing, tmpZone, "Group " & tmpZone)
        EditPNoGroups.ShowDialog()

        If EditPNoGroups.SendId > 0 Then
            drPNoGroup = EditPNoGroups.SendData.Select("PNo>0")
            FillDgvPNoGroup(drPNoGroup)
            ' The list item exists only locally until Save writes it.
            lvGroups.Items.Add(CStr(EditPNoGroups.SendId))
            lvGroups.Items(lvGroups.Items.Count - 1).SubItems.Add(EditPNoGroups.SendDescription)
            NewPNoGroupId = EditPNoGroups.SendId
            NewPNoGroupDesc = EditPNoGroups.SendDescription
            bttSave.Enabled = True
        End If
    End Sub

    Private Sub bttDelPart_Click(sender As Object, e As EventArgs) Handles bttDelPart.Click
        'Delete Parts from Zone

        Dim PicBufferPos As Integer
        Try
            ' The group id also identifies the group in the PNoGroup and Zone columns of
            ' tblBufferPos.
            PicBufferPos = lvGroups.SelectedItems(0).Text

            Dim Result As DialogResult

            Result = MessageBox.Show("Are you sure you want to delete the Group '" & lvGroups.SelectedItems(0).SubItems(1).Text & "'?", "Delete?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
            If Result = DialogResult.Cancel Then
                Exit Sub
            ElseIf Result = DialogResult.OK Then
                Dim PNoGroup As New DbCommand
                PNoGroup.Open()
                ' The group's members go first, then its definition, then every buffer position
                ' pointing at it is reset to 0.
                PNoGroup.SqlCommand("DELETE * FROM tblPNoGroup WHERE Id=" & PicBufferPos)
                PNoGroup.SqlCommand("DELETE * FROM tblPNoGroupDef WHERE Id=" & PicBufferPos)
                PNoGroup.SqlCommand("UPDATE tblBufferPos SET PNoGroup = 0 WHERE PNoGroup = " & PicBufferPos)
                PNoGroup.SqlCommand("UPDATE tblBufferPos SET Zone = 0 WHERE Zone = " & PicBufferPos)
                PNoGroup.Close()

                dgvGroupDetails.Rows.Clear()

                Call loadData()
            End If


        Catch ex As Exception

        End Try
    End Sub

    Private Sub bttSave_Click(sender As Object, e As EventArgs) Handles bttSave.Click
        Dim PNoGroup As New DbCommand
        ' Whether the id is already among the cached definitions decides between INSERT and
        ' UPDATE.
        Dim drGroup() As DataRow = dtPNoGroupType.Select("Zone =" & NewPNoGroupId)
        ' Doubling single quotes keeps the description inside the SQL string literal.
        Dim SafeDesc As String = Replace(NewPNoGroupDesc, "'", "''")
        PNoGroup.Open()
        Try
            If drGroup.Count = 0 Then
                PNoGroup.SqlCommand("INSERT INTO tblPNoGroupDef(Id, Description) VALUES(" & NewPNoGroupId & ", '" & SafeDesc & "')")
            Else
                PNoGroup.SqlCommand("UPDATE tblPNOGroupDef SET Description='" & SafeDesc & "' WHERE Id = " & NewPNoGroupId)
            End If

            ' Membership is replaced wholesale: all rows for the id are deleted, then one row is
            ' inserted per grid row, taking PNo from column 0.
            PNoGroup.SqlCommand("DELETE * FROM tblPNoGroup WHERE Id=" & NewPNoGroupId)

            For Each row As DataGridViewRow In dgvGroupDetails.Rows
                PNoGroup.SqlCommand("INSERT INTO tblPNoGroup(Id, PNo) VALUES(" & NewPNoGroupId & ", " & row.Cells(0).Value & ")")
            Next
        Finally
            ' The connection is closed even if a command throws; the exception then skips
            ' loadData.
            PNoGroup.Close()
        End Try
        ' After the reload the group is in dtPNoGroupType, so a second Save updates it instead of
        ' inserting it.
        Call loadData()
    End Sub
End Class
