''' <summary>
''' Shows utility parts of types 9 through 19 in a two-level tree and lets users with write rights
''' rebuild the stored instances of boxes, carriers and pallets. Loading caches the type list and
''' the matching parts once. Selecting a part node reads its cached row and the count and position
''' figures from the matching definition table, and records its type in UtilityType. Edit unlocks
''' the count fields, and Save uses that recorded type to delete the part's instance, position and
''' definition rows and reinsert them from the entered numbers. Key and text handlers keep both
''' fields to digits in the range 0 to 100.
''' </summary>
Public Class ConfigUtilities

    Dim dtUtilities As DataTable
    ''' <summary>
    ''' Cached parts of types 9 to 19; LoadData looks parts up here instead of querying again, so it
    ''' reflects tblParts as of the last genTreeview call.
    ''' </summary>
    Dim dtUtilitiesParts As DataTable
    ''' <summary>
    ''' Type of the part last loaded by LoadData; bttSave_Click picks its tables from it, so a save
    ''' must follow a part selection. It stays 0 until then, which matches no Case in the save.
    ''' </summary>
    Dim UtilityType As Integer = 0

    ''' <summary>
    ''' Edit is enabled only for the write and admin levels; any other value of ActualUserRights
    ''' leaves Enabled unchanged.
    ''' </summary>
    Private Sub Utilities_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        genTreeview()
        Select Case ActualUserRights
            Case UserRights.Kein_Zugriff, UserRights.Lesen
                bttEdit.Enabled = False
            Case UserRights.Schreiben, UserRights.Admin
                bttEdit.Enabled = True
        End Select
    End Sub

    Private Sub genTreeview()
        Dim SqlCommand As New DbCommand
        SqlCommand.Open()
        dtUtilities = SqlCommand.SqlCommand("SELECT Type, Description FROM tblPartsType WHERE Type>=9 and Type < 20")
        dtUtilitiesParts = SqlCommand.SqlCommand("SELECT * FROM tblParts WHERE Type>=9 and Type < 20")
        SqlCommand.Close()

        ' Clearing first lets this run again without duplicating nodes.
        tvUtilitys.Nodes.Clear()

        Dim Description, Key As String
        For Each dr As DataRow In dtUtilities.Rows
            Description = CStr(dr("Description"))
            Key = CStr(dr("Type"))
            ' Each root node's Name is its type number as text, which the child loop uses as a
            ' filter and LoadData receives as the type.
            tvUtilitys.Nodes.Add(Key, Description, 1, 1)
        Next

        For Each Node As TreeNode In tvUtilitys.Nodes
            ' Parts are matched to their type through the DataTable filter and sorted by PNo; a
            ' part whose type has no tblPartsType row gets no node.
            For Each dr As DataRow In dtUtilitiesParts.Select("Type =" & Node.Name, "PNo ASC")
                Dim t As String = dr("PNo") & " | " & dr("Description")
                Dim k As String = dr("PNo")
                ' The child node's Name is the PNo, so a selection can find the part again in
                ' dtUtilitiesParts.
                Node.Nodes.Add(k, t, 3, 3)
            Next
        Next


    End Sub


    Private Sub tvUtilitys_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvUtilitys.AfterSelect
        ' Only part nodes have a parent; selecting a type node clears the detail fields instead.
        If tvUtilitys.SelectedNode.Parent IsNot Nothing Then
            Me.LoadData(tvUtilitys.SelectedNode.Name, tvUtilitys.SelectedNode.Parent.Name)
            ' disable turns Edit off too, so the rights check has to come after it to turn Edit
            ' back on for writers.
            Me.disable()
            Select Case ActualUserRights
                Case UserRights.Kein_Zugriff, UserRights.Lesen
                    bttEdit.Enabled = False
                Case UserRights.Schreiben, UserRights.Admin
                    bttEdit.Enabled = True
            End Select
        Else
            pbPart.ImageLocation = Nothing

            txtCount.Text = ""
            txtDescription.Text = ""
            txtPositions.Text = ""
            txtPNo.Text = ""

            disable()
        End If
    End Sub

    ''' <summary>
    ''' Both arguments arrive as node Name strings and are converted to Integer on the call. The
    ''' part row is found because the node was built from the same cached table.
    ''' </summary>
    Private Sub LoadData(ByVal PNo As Integer, ByVal Type As Integer)
        Dim SqlCommand As New DbCommand
        UtilityType = Type
        SqlCommand.Open()
        Dim drArr() As DataRow = dtUtilitiesParts.Select("PNo=" & PNo)
        txtPNo.Text = PNo
        txtDescription.Text = drArr(0)("Description")

        ' Only types 9, 10 and 11 have definition tables here; for any other type the count and
        ' position boxes keep whatever they showed before. Assigning them raises TextChanged, so a
        ' stored Count of 150 shows as 100.
        Select Case Type
            Case 9
                Dim dt As DataTable = SqlCommand.SqlCommand("Select * FROM tblBoxDef WHERE BoxPNo =" & PNo)
                If dt.Rows.Count > 0 Then
                    txtCount.Text = dt(0)("Count")
                    txtPositions.Text = dt(0)("PosCount")
                Else
                    txtCount.Text = 0
                    txtPositions.Text = 0
                End If
            Case 10
                Dim dt As DataTable = SqlCommand.SqlCommand("Select * FROM tblCarrierDef WHERE PNo =" & PNo)
                If dt.Rows.Count > 0 Then
                    txtCount.Text = dt(0)("Count")
                    txtPositions.Text = dt(0)("PosCount")
                Else
                    txtCount.Text = 0
                    txtPositions.Text = 0
                End If
            Case 11
                Dim dt As DataTable = SqlCommand.SqlCommand("Select * FROM tblPalletDef WHERE PalletPNo =" & PNo)
                If dt.Rows.Count > 0 Then
                    txtCount.Text = dt(0)("Count")
                    txtPositions.Text = dt(0)("PosCount")
                Else
                    txtCount.Text = 0
                    txtPositions.Text = 0
                End If

        End Select

        pbPart.ImageLocation = drArr(0)("Picture")

        SqlCommand.Close()
    End Sub

    Private Sub enable()
        txtCount.Enabled = True

        ' The type node's Name is text compared with numbers. Carriers (10) get no position rows,
        ' so their position count stays locked; for other types the box stays as disable left it.
        Select Case tvUtilitys.SelectedNode.Parent.Name
            Case 9, 11
                txtPositions.Enabled = True
            Case 10
                txtPositions.Enabled = False
        End Select

        bttSave.Enabled = True
        bttEdit.Enabled = True
    End Sub

    Private Sub disable()
        txtCount.Enabled = False
        txtPositions.Enabled = False
        bttSave.Enabled = False
        bttEdit.Enabled = False
    End Sub

    Private Sub bttEdit_Click(sender As Object, e As EventArgs) Handles bttEdit.Click
        enable()
    End Sub

    ''' <summary>
    ''' Rebuilds rather than updates: the part's rows are deleted first and then recreated with
    ''' zeroed order fields, so any assignment held by the old rows is lost.
    ''' </summary>
    Private Sub bttSave_Click(sender As Object, e As EventArgs) Handles bttSave.Click
        Dim SqlCommand As New DbCommand
        SqlCommand.Open()

        ' These rely on the boxes holding numbers; the TextChanged handlers reset anything that is
        ' not a number to 0.
        Dim PNo As Integer = CInt(txtPNo.Text)
        Dim Count As Integer = CInt(txtCount.Text)
        Dim PosCount As Integer = CInt(txtPositions.Text)

        Select Case UtilityType
            Case 9
                SqlCommand.SqlCommand("DELETE * FROM tblBox WHERE BoxPNo=" & PNo)
                SqlCommand.SqlCommand("DELETE * FROM tblBoxDef WHERE BoxPNo=" & PNo)
                SqlCommand.SqlCommand("DELETE * FROM tblBoxPos WHERE BoxPNo=" & PNo)
            Case 10
                SqlCommand.SqlCommand("DELETE * FROM tblCarrier WHERE CarrierTypeID=" & PNo)
                SqlCommand.SqlCommand("DELETE * FROM tblCarrierDef WHERE PNo=" & PNo)
            Case 11
                SqlCommand.SqlCommand("DELETE * FROM tblPallet WHERE PalletPNo=" & PNo)
                SqlCommand.SqlCommand("DELETE * FROM tblPalletDef WHERE PalletPNo=" & PNo)
                SqlCommand.SqlCommand("DELETE * FROM tblPalletPos WHERE PalletPNo=" & PNo)
        End Select

        ' Example for type 9 with Count 3 and PosCount 4: tblBox gets BoxId 1 to 3, tblBoxPos gets
        ' 12 rows (positions 1 to 4 per box), and one tblBoxDef row stores 3 and 4. With Count 0,
        ' only the definition row is written.
        Select Case UtilityType
            Case 9
                For i = 1 To Count
                    SqlCommand.SqlCommand("INSERT INTO tblBox(BoxPNo, BoxId, ONo) VALUES(" & PNo & ", " & i & ", 0)")
                    For j = 1 To PosCount
                        SqlCommand.SqlCommand("INSERT INTO tblBoxPos(BoxPos, BoxPNo, BoxId, ONo, OPos, PNo) VALUES(" & j & ", " & PNo & ", " & i & ",0, 0, 0)")
                    Next
                Next


                SqlCommand.SqlCommand("INSERT INTO tblBoxDef(BoxPNo, Count, PosCount) VALUES(" & PNo & ", " & Count & ", " & PosCount & ")")
            Case 10
                For i = 1 To Count
                    SqlCommand.SqlCommand("INSERT INTO tblCarrier(CarrierTypeID, CarrierId, ONo, OPos, PNo) VALUES(" & PNo & ", " & i & ", 0, 0, 0)")
                Next
                ' Carriers store PNo both as the type id and as PNo, and keep PosCount in the
                ' definition even though no position rows are made.
                SqlCommand.SqlCommand("INSERT INTO tblCarrierDef(CarrierTypeID, PNo, Count, PosCount) VALUES(" & PNo & ", " & PNo & ", " & Count & ", " & PosCount & ")")
            Case 11
                For i = 1 To Count
                    SqlCommand.SqlCommand("INSERT INTO tblPallet(PalletPNo, PalletID, ONo, OPos, PNo) VALUES(" & PNo & ", " & i & ", 0, 0, 0)")
                    For j = 1 To PosCount
                        SqlCommand.SqlCommand("INSERT INTO tblPalletPos(PalletPos, PalletPNo, PalletID, ONo, OPos, PNo) VALUES(" & j & ", " & PNo & ", " & i & ",0, 0, 0)")
                    Next
                Next
                SqlCommand.SqlCommand("INSERT INTO tblPalletDef(PalletPNo, Count, PosCount) VALUES(" & PNo & ", " & Count & ", " & PosCount & ")")
        End Select

        ' Locks the fields again after saving; dtUtilitiesParts needs no reload because tblParts
        ' is not changed.
        disable()
        SqlCommand.Close()
    End Sub


    Private Sub txtCount_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCount.KeyDown
        ' Any key pressed with Shift is blocked, so Shift plus a digit cannot type a symbol. Only
        ' top-row digits, Decimal, Delete, Backspace and the left and right arrows pass; numeric
        ' keypad digits are blocked because their KeyCode is not in the list.
        If e.Modifiers <> Keys.Shift Then
            Select Case e.KeyCode
                Case Keys.D0 To Keys.D9, Keys.Decimal, Keys.Delete, Keys.Back, Keys.Left, Keys.Right
                    ': http://msdn.microsoft.com/en-us/library/system.windows.forms.keys.aspx 
                Case Else
                    e.SuppressKeyPress = True ': http://msdn.microsoft.com/de-de/library/system.windows.forms.keyeventargs.suppresskeypress.aspx
            End Select
        Else
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub txtPositions_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPositions.KeyDown
        ' Same filter as txtCount_KeyDown, applied to the position count.
        If e.Modifiers <> Keys.Shift Then
            Select Case e.KeyCode
                Case Keys.D0 To Keys.D9, Keys.Decimal, Keys.Delete, Keys.Back, Keys.Left, Keys.Right
                    ': http://msdn.microsoft.com/en-us/library/system.windows.forms.keys.aspx 
                Case Else
                    e.SuppressKeyPress = True ': http://msdn.microsoft.com/de-de/library/system.windows.forms.keyeventargs.suppresskeypress.aspx
            End Select
        Else
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Values are clamped to 0..100. Example: "250" becomes "100" with the caret at the end. Empty
    ''' text becomes a selected "0" so the next digit replaces it. Setting Text re-raises this event
    ''' once with an in-range value. Text that is not a number throws on the comparison, and the
    ''' Catch sets it to 0.
    ''' </summary>
    Private Sub txtCount_TextChanged(sender As Object, e As EventArgs) Handles txtCount.TextChanged
        Try
            Dim minValue As Integer = 0
            Dim maxValue As Integer = 100

            If txtCount.Text = "" Then
                txtCount.Text = 0
                txtCount.Select()
                txtCount.Focus()
                txtCount.SelectAll()
            End If

            ' The text is converted to a number for the comparison, so "007" counts as 7 and is
            ' left as typed.
            If txtCount.Text > maxValue Then
                txtCount.Text = maxValue.ToString
                txtCount.Select(txtCount.Text.Length, 0)
            ElseIf txtCount.Text < minValue Then
                txtCount.Text = minValue.ToString
                txtCount.Select(txtCount.Text.Length, 0)
            End If
        Catch ex As Exception
            txtCount.Text = 0
        End Try
    End Sub

    ''' <summary>
    ''' Same clamp to 0..100 as txtCount_TextChanged, with the same empty-text and non-number
    ''' handling, applied to the position count.
    ''' </summary>
    Private Sub txtPositions_TextChanged(sender As Object, e As EventArgs) Handles txtPositions.TextChanged
        Try
            Dim minValue As Integer = 0
            Dim maxValue As Integer = 100

            If txtPositions.Text = "" Then
                txtPositions.Text = 0
                txtPositions.Select()
                txtPositions.Focus()
                txtPositions.SelectAll()
            End If

            If txtPositions.Text > maxValue Then
                txtPositions.Text = maxValue.ToString
                txtPositions.Select(txtPositions.Text.Length, 0)
            ElseIf txtPositions.Text < minValue Then
                txtPositions.Text = minValue.ToString
                txtPositions.Select(txtPositions.Text.Length, 0)
            End If
        Catch ex As Exception
            txtPositions.Text = 0
        End Try
    End Sub
End Class
