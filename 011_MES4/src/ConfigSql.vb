' A Windows Forms editor for stored SQL query records, keyed by MClass and MNo, and for the
' parameter lists they refer to. On load it reads two header tables from XML and fills the list
' views and combo boxes from the database. Selecting a query copies its fields into the text
' boxes, breaks its SQL over several lines and colors keywords and header parameter names.
' iMClass/iMNo and iParId hold the key of the record being edited; zero marks a new record, so
' saving inserts instead of updating under the old key. Every save reloads the affected list and
' reinitializes the FIFO buffer in Main.TcpMessageHandling.
Imports System.Text.RegularExpressions

Public Class ConfigSql
    ''' <summary>
    ''' Holds every query row loaded by LoadSqlQuerrys; LoadSelOrder filters it instead of querying
    ''' the database again.
    ''' </summary>
    Dim dtMessages As DataTable
    ''' <summary>
    ''' Data source of dgvParameters; the parameter save handler writes its rows back to
    ''' tblSqlQueryParameter.
    ''' </summary>
    Dim dtParameters As New DataTable
    ''' <summary>
    ''' Id of the parameter list being edited; 0 means a new list, so the next parameter save
    ''' inserts.
    ''' </summary>
    Dim iParId As Integer = 0
    ''' <summary>
    ''' Together with iMNo, the key of the query being edited; both 0 means a new query.
    ''' </summary>
    Dim iMClass As Integer = 0
    Dim iMNo As Integer = 0
    ''' <summary>
    ''' dtHeaderGet supplies the parameter names that MarkAll colors red.
    ''' </summary>
    Dim dtHeaderGet, dtHeaderSend As DataTable

    Private Sub ConfigSql_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dsHeader1 As New dsHeader
        Dim dsHeader2 As New dsHeader

        ' Each table comes from its own dsHeader instance, so the two XML files fill separate
        ' tables. Both are read before anything calls MarkAll, which reads dtHeaderGet.
        dtHeaderGet = dsHeader2.dtHeader
        dtHeaderGet.ReadXml("Configuration\HeaderGet.xml")
        dtHeaderSend = dsHeader1.dtHeader
        dtHeaderSend.ReadXml("Configuration\HeaderSend.xml")

        ' The combo boxes are bound here, before any selection sets their SelectedValue in
        ' LoadSelOrder.
        LoadSqlQuerrys()
        LoadComboBoxData()
        LoadParameterList()
    End Sub

    Private Sub LoadParameterList()
        lvParameters.Items.Clear()

        Dim pc As New DbCommand
        Dim dttemp As DataTable

        pc.Open()
        ' Only lists with an id above 0 are shown here, unlike the combo boxes, which get every
        ' list.
        dttemp = pc.SqlCommand("SELECT tblSqlQueryParameterList.* FROM tblSqlQueryParameterList WHERE tblSqlQueryParameterList.ParameterListId > 0;")
        pc.Close()

        For Each dtRow As DataRow In dttemp.Rows
            ' A row whose values cannot be added is skipped and the remaining rows are still
            ' listed.
            Try
                lvParameters.Items.Add(dtRow("ParameterListId"))
                lvParameters.Items(lvParameters.Items.Count - 1).SubItems.Add(dtRow("ParameterListName"))
            Catch ex As Exception
            End Try
        Next
    End Sub

    Private Sub MarkAll()
        ' SelectAll and Mark move the selection, so the caret position is saved and restored at
        ' the end.
        Dim i As Integer = txtEditor.SelectionStart

        txtEditor.SelectAll()
        txtEditor.SelectionColor = Color.Black

        ' Each keyword includes its trailing space, so a match needs a space after it; Mark
        ' ignores case.
        Mark(txtEditor, "AND ", Color.Blue)
        Mark(txtEditor, "SELECT ", Color.Blue)
        Mark(txtEditor, "FROM ", Color.Blue)
        Mark(txtEditor, "WHERE ", Color.Blue)
        Mark(txtEditor, "OR ", Color.Blue)
        Mark(txtEditor, "UPDATE ", Color.Blue)
        Mark(txtEditor, "INSERT INTO ", Color.Blue)
        Mark(txtEditor, "INNER JOIN ", Color.Blue)
        Mark(txtEditor, "LEFT JOIN ", Color.Blue)
        Mark(txtEditor, "RIGHT JOIN ", Color.Blue)
        Mark(txtEditor, "ORDER BY ", Color.Blue)
        Mark(txtEditor, "SET ", Color.Blue)
        Mark(txtEditor, "DELETE ", Color.Blue)
        Mark(txtEditor, "IIF ", Color.Blue)

        'Mark Params
        Dim dtRow As DataRow
        ' Parameter names are colored after the keywords, so where both match the same text, red
        ' is the color that remains.
        For Each dtRow In dtHeaderGet.Rows
            Mark(txtEditor, dtRow("ParameterName"), Color.Red)
        Next

        txtEditor.SelectionStart = i
    End Sub

    ''' <summary>
    ''' The word is used as a regular expression pattern on the lowercased text, so characters such
    ''' as "." or "(" in it act as regex syntax. ToLower keeps the string length, so match indexes
    ''' line up with the box's own text.
    ''' </summary>
    Private Sub Mark(ByVal rtb As RichTextBox, ByVal word As String, _
                    ByVal color As Color)
        Dim mc As MatchCollection = System.Text.RegularExpressions.Regex.Matches _
            (rtb.Text.ToLower(), word.ToLower())

        For Each m As Match In mc
            rtb.[Select](m.Index, m.Length)
            rtb.SelectionColor = color
            ' After each match the selection collapses to the end with black, so further typing is
            ' not colored.
            rtb.[Select](rtb.Text.Length, 0)
            rtb.SelectionColor = Color.Black
        Next m
    End Sub


    Private Sub LoadSqlQuerrys()
        lvMessages.Items.Clear()

        Dim pc As New DbCommand
        pc.Open()
        ' Rows are ordered by MClass and then MNo, which is the order of the list view.
        dtMessages = pc.SqlCommand("SELECT tblSqlQuery.MClass, tblSqlQuery.MNo, tblSqlQuery.Short, " & _
                           "tblSqlQuery.Description, tblSqlQuery.SqlString, " & _
                           "tblSqlQuery.AnswerParameterList, tblSqlQuery.QueryParameterList  " & _
                           "FROM tblSqlQuery " & _
                           "ORDER BY tblSqlQuery.MClass, tblSqlQuery.MNo;")
        pc.Close()

        For Each dtRow As DataRow In dtMessages.Rows
            Try
                lvMessages.Items.Add(dtRow("MClass"))
                lvMessages.Items(lvMessages.Items.Count - 1).SubItems.Add(dtRow("MNo"))
                lvMessages.Items(lvMessages.Items.Count - 1).SubItems.Add(dtRow("Short"))
                lvMessages.Items(lvMessages.Items.Count - 1).SubItems.Add(dtRow("Description"))
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Each combo box gets its own DataTable from a separate query; two controls bound to one table
    ''' would share one binding position, so choosing in one would move the other.
    ''' </summary>
    Private Sub LoadComboBoxData()
        Dim pc As New DbCommand
        Dim dtRequest As DataTable
        Dim dtAnswer As DataTable

        pc.Open()
        dtRequest = pc.SqlCommand("SELECT tblSqlQueryParameterList.* FROM tblSqlQueryParameterList;")
        dtAnswer = pc.SqlCommand("SELECT tblSqlQueryParameterList.* FROM tblSqlQueryParameterList;")

        pc.Close()
        cbAnswer.DataSource = dtAnswer
        cbAnswer.DisplayMember = "ParameterListName"
        cbAnswer.ValueMember = "ParameterListID"

        cbRequest.DataSource = dtRequest
        cbRequest.DisplayMember = "ParameterListName"
        cbRequest.ValueMember = "ParameterListID"

    End Sub

    Private Sub lvMessages_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvMessages.SelectedIndexChanged
        ' Order matters: the editor is cleared, refilled from the selected row, then recolored.
        txtEditor.Clear()
        LoadSelOrder()
        MarkAll()
    End Sub

    ''' <summary>
    ''' The key comes from the selected list item's text (MClass in the first column, MNo in the
    ''' second) and is converted implicitly to Integer before filtering dtMessages.
    ''' </summary>
    Private Sub LoadSelOrder()
        Dim dr() As DataRow
        Dim sTemp As String
        Dim iSearchIndex As Integer

        ' SelectedIndexChanged also fires when the selection becomes empty; SelectedItems(0) then
        ' throws and the exception is swallowed, leaving the cleared editor empty.
        Try
            iMClass = lvMessages.SelectedItems(0).Text
            iMNo = lvMessages.SelectedItems(0).SubItems.Item(1).Text

            dr = dtMessages.Select("MNo =" & iMNo & " AND MClass =" & iMClass)

            txtMClass.Text = dr(0).Item("MClass").ToString
            txtMNo.Text = dr(0).Item("MNo").ToString
            txtDescription.Text = dr(0).Item("Description").ToString
            txtShort.Text = dr(0).Item("Short").ToString
            cbAnswer.SelectedValue = dr(0).Item("AnswerParameterList")
            cbRequest.SelectedValue = dr(0).Item("QueryParameterList")

            sTemp = dr(0).Item("SqlString").ToString
            ' A line break goes before the first occurrence only of each keyword, matched
            ' case-insensitively as a substring. For example "SELECT * FROM t WHERE a=1" becomes
            ' three lines starting "SELECT * ", "FROM t " and "WHERE a=1". The save handler turns
            ' these breaks back into spaces.
            iSearchIndex = sTemp.ToLower.IndexOf("where")
            If iSearchIndex <> -1 Then sTemp = sTemp.Insert(iSearchIndex, vbNewLine)
            iSearchIndex = sTemp.ToLower.IndexOf("order by")
            If iSearchIndex <> -1 Then sTemp = sTemp.Insert(iSearchIndex, vbNewLine)
            iSearchIndex = sTemp.ToLower.IndexOf("from")
            If iSearchIndex <> -1 Then sTemp = sTemp.Insert(iSearchIndex, vbNewLine)
            iSearchIndex = sTemp.ToLower.IndexOf("values")
            If iSearchIndex <> -1 Then sTemp = sTemp.Insert(iSearchIndex, vbNewLine)

            txtEditor.Text = sTemp
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bttDel_Click(sender As Object, e As EventArgs) Handles bttDel.Click
        ' The key to delete is read from the list selection, not from the text fields.
        iMClass = lvMessages.SelectedItems(0).Text
        iMNo = lvMessages.SelectedItems(0).SubItems.Item(1).Text

        Dim dlg As DialogResult = MessageBox.Show("Are you sure that you want to delete the Message (MClass:" & iMClass & " MNo:" & iMNo, "Delete?", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
        If dlg = DialogResult.Cancel Then
            Exit Sub
        ElseIf dlg = DialogResult.OK Then
            Dim pc As New DbCommand

            pc.Open()
            pc.SqlCommand("DELETE * FROM tblSqlQuery WHERE MClass=" & iMClass & " AND MNo=" & iMNo)
            pc.Close()
        End If
    End Sub

    Private Sub bttAdd_Click(sender As Object, e As EventArgs) Handles bttAdd.Click
        ' Clearing the fields and zeroing iMClass and iMNo makes the next save an INSERT.
        txtMClass.Text = Nothing
        txtMNo.Text = Nothing
        txtDescription.Text = Nothing
        txtShort.Text = Nothing
        txtEditor.Text = Nothing
        cbAnswer.SelectedValue = 0
        cbRequest.SelectedValue = 0
        iMClass = 0
        iMNo = 0
    End Sub

    Private Sub bttSave_Click(sender As Object, e As EventArgs) Handles bttSave.Click
        Dim sTemp As String = ""

        If txtEditor.Text <> "" Then
            ' Line breaks become spaces, one pass halves runs of double spaces, and single quotes
            ' are doubled for the SQL string literal. For example "SELECT * \r\nFROM t" becomes
            ' "SELECT *  FROM t" and then "SELECT * FROM t".
            sTemp = Replace(txtEditor.Text, vbNewLine, " ")
            sTemp = sTemp.Replace("  ", " ")
            sTemp = Replace(sTemp, "'", "''")
        End If

        Dim pc As New DbCommand
        pc.Open()
        Try
            ' Otherwise the UPDATE finds the record by its previous key, so MClass and MNo can
            ' themselves be changed.
            If iMClass = 0 And iMNo = 0 Then
                pc.SqlCommand("INSERT INTO tblSqlQuery(MClass, MNo, Description, [Short], AnswerParameterList, " & _
                              "QueryParameterList, SqlString) VALUES(" & CInt(txtMClass.Text) & _
                              ", " & CInt(txtMNo.Text) & ", " & "'" & txtDescription.Text.Replace("'", "''") & "', " & _
                              "'" & txtShort.Text.Replace("'", "''") & "', " & cbAnswer.SelectedValue & _
                              ", " & cbRequest.SelectedValue & ", '" & sTemp & "')")
            Else
                pc.SqlCommand("UPDATE tblSqlQuery SET MClass =" & _
                              CInt(txtMClass.Text) & ", MNo=" & CInt(txtMNo.Text) & " , Description ='" & _
                              txtDescription.Text.Replace("'", "''") & "',  tblSqlQuery.[Short] ='" & txtShort.Text.Replace("'", "''") & "', AnswerParameterList = " & _
                              cbAnswer.SelectedValue & " , QueryParameterList= " & cbRequest.SelectedValue & " , SqlString ='" & sTemp & _
                              "' WHERE MClass =" & iMClass & " AND MNo=" & iMNo)
            End If
            ' After success the key becomes the saved values, so a second save updates this record
            ' instead of inserting again.
            iMNo = txtMNo.Text
            iMClass = txtMClass.Text
            LoadSqlQuerrys()
        Catch ex As Exception
            ' Any failure, such as CInt on an empty or non-numeric text box, is shown here and
            ' leaves the key unchanged.
            MsgBox(ex.Message)
        End Try

        pc.Close()
        ' The buffer is reinitialized after the connection closes, whether or not the save
        ' succeeded.
        Main.TcpMessageHandling.InitFifoDB() 'reinitialize the fifo buffer (add new params or delete params
    End Sub

    Private Sub lvParameters_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvParameters.SelectedIndexChanged
        LoadParameters()
    End Sub

    Private Sub LoadParameters()
        Try
            ' As in LoadSelOrder, an empty selection throws and is ignored, leaving the grid as it
            ' was.
            iParId = lvParameters.SelectedItems(0).Text
            txtParDescription.Text = lvParameters.SelectedItems(0).SubItems.Item(1).Text
            txtParId.Text = lvParameters.SelectedItems(0).Text

            Dim pc As New DbCommand
            pc.Open()
            dtParameters = pc.SqlCommand("SELECT tblSqlQueryParameter.ParameterId, " & _
                   "tblSqlQueryParameter.ParameterListId, " & _
                   "tblSqlQueryParameter.ParameterName, " & _
                   "tblSqlQueryParameter.Type, " & _
                   "tblSqlQueryParameter.StringLength, " & _
                   "tblSqlQueryParameter.CoDeSysV3_Address, " & _
                   "tblSqlQueryParameter.Step7_Address " & _
                   "FROM tblSqlQueryParameter " & _
                   "WHERE (((tblSqlQueryParameter.ParameterListId)=" & iParId & ")); ")
            pc.Close()

            dgvParameters.DataSource = dtParameters
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bttAddParList_Click(sender As Object, e As EventArgs) Handles bttAddParList.Click
        ' Zeroing iParId makes the next parameter save insert a new list.
        iParId = 0
        txtParDescription.Text = Nothing
        txtParId.Text = Nothing

        Dim pc As New DbCommand
        pc.Open()
        ' Only rows whose ParameterId is 0 are fetched; the result gives the grid the table's
        ' columns so new rows can be entered.
        dtParameters = pc.SqlCommand("SELECT tblSqlQueryParameter.ParameterId, " & _
                       "tblSqlQueryParameter.ParameterListId, " & _
                       "tblSqlQueryParameter.ParameterName, " & _
                       "tblSqlQueryParameter.Type, " & _
                       "tblSqlQueryParameter.StringLength, " & _
                       "tblSqlQueryParameter.CoDeSysV3_Address, " & _
                       "tblSqlQueryParameter.Step7_Address " & _
                       "FROM tblSqlQueryParameter " & _
                       "WHERE (((tblSqlQueryParameter.ParameterId)=0)); ")
        pc.Close()

        dgvParameters.DataSource = dtParameters
    End Sub


    Private Sub bttDelParList_Click(sender As Object, e As EventArgs) Handles bttDelParList.Click
        ' The list deleted is the one in iParId, set by the last selection or save.
        Dim dlg As DialogResult = MessageBox.Show("Are you sure that you want to delete this parameter list", "Delete?", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
        If dlg = DialogResult.Cancel Then
            Exit Sub
        ElseIf dlg = DialogResult.OK Then
            Dim pc As New DbCommand

            pc.Open()
            pc.SqlCommand("DELETE * FROM tblSqlQueryParameterList WHERE ParameterListId=" & iParId)
            pc.Close()
        End If
    End Sub

    Private Sub bttSaveParameter_Click(sender As Object, e As EventArgs) Handles bttSaveParameter.Click
        Dim pc As New DbCommand
        pc.Open()
        Try
            If iParId = 0 Then
                ' A Nothing result from SqlCommand is treated as failure and stops the save before
                ' any parameter is inserted.
                If pc.SqlCommand("INSERT INTO tblSqlQueryParameterList(ParameterListId, ParameterListName) VALUES(" & CInt(txtParId.Text) & ", '" & txtParDescription.Text.Replace("'", "''") & "')") Is Nothing Then Throw New Exception("The parameter list could not be saved under id " & txtParId.Text & ".")

                ' Each row is written under the list's id from txtParId, whatever its grid cell holds.
                For Each dtRow As DataRow In dtParameters.Rows
                    ' Only ParameterName is quoted; the other cells are written as bare literals.
                    pc.SqlCommand("INSERT INTO tblSqlQueryParameter(" & _
                                  "ParameterId, " & _
                                  "ParameterListId, " & _
                                  "ParameterName, " & _
                                  "Type, " & _
                                  "StringLength, " & _
                                  "CoDeSysV3_Address, " & _
                                  "Step7_Address" & _
                                  ") VALUES(" & _
                                  dtRow("ParameterId") & ", " & _
                                  CInt(txtParId.Text) & ", '" & _
                                  dtRow("ParameterName").ToString.Replace("'", "''") & "', " & _
                                  dtRow("Type") & ", " & _
                                  dtRow("StringLength") & ", " & _
                                  dtRow("CoDeSysV3_Address") & ", " & _
                                  dtRow("Step7_Address") & ")")
                Next

            Else
                ' The list row is renamed first (an id taken by another list stops the save here). Its
                ' parameters are then deleted under the old id and all grid rows are inserted under the
                ' new id, so the grid replaces the whole list.
                If pc.SqlCommand("UPDATE tblSqlQueryParameterList SET ParameterListId =" & _
                             CInt(txtParId.Text) & ", ParameterListName='" & txtParDescription.Text.Replace("'", "''") & "' WHERE ParameterListId =" & iParId) Is Nothing Then Throw New Exception("The parameter list could not be saved under id " & txtParId.Text & ".")

                'Delete All
                pc.SqlCommand("DELETE * FROM tblSqlQueryParameter WHERE ParameterListId=" & iParId)

                'Insert the new list
                For Each dtRow As DataRow In dtParameters.Select()
                    ' Select() without arguments returns only current rows, so grid rows the user
                    ' deleted, which stay in Rows in Deleted state, are not inserted again.
                    pc.SqlCommand("INSERT INTO tblSqlQueryParameter(" & _
                                  "ParameterId, " & _
                                  "ParameterListId, " & _
                                  "ParameterName, " & _
                                  "Type, " & _
                                  "StringLength, " & _
                                  "CoDeSysV3_Address, " & _
                                  "Step7_Address" & _
                                  ") VALUES(" & _
                                  dtRow("ParameterId") & ", " & _
                                  CInt(txtParId.Text) & ", '" & _
                                  dtRow("ParameterName").ToString.Replace("'", "''") & "', " & _
                                  dtRow("Type") & ", " & _
                                  dtRow("StringLength") & ", " & _
                                  dtRow("CoDeSysV3_Address") & ", " & _
                                  dtRow("Step7_Address") & ")")
                Next

            End If
            ' The list's new id becomes the edited id, so a later save updates it.
            iParId = txtParId.Text
            LoadParameterList()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        pc.Close()
        Main.TcpMessageHandling.InitFifoDB()      'reinitialize the fifo buffer (add new params or delete params
    End Sub

    Private Sub txtEditor_KeyUp(sender As Object, e As KeyEventArgs) Handles txtEditor.KeyUp
        ' The whole text is recolored on every key release.
        MarkAll()
    End Sub
End Class
