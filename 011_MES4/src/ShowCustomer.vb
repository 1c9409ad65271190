''' <summary>
''' Keeps customer records in tblCustomer through a list view of customers and a set of edit text
''' boxes. Loading fills the list, and selecting a row queries that customer, fills the boxes and
''' records its number in CNoSave. CNoSave also sets the mode: when it is nonzero, OK updates that
''' customer, and when New sets it to zero, OK inserts a row under the typed number after checking
''' that the number is unused. After OK or Cancel, the matching row is selected again, so the
''' selection handler reloads the boxes from the database.
''' </summary>
Public Class ShowCustomer

    ''' <summary>
    ''' Holds the number of the customer being edited, or 0 while a new customer is being entered.
    ''' </summary>
    Private CNoSave As Integer

    Private Sub ShowCustomer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        loadData()

    End Sub

    ''' <summary>
    ''' Rebuilds the list from the table, with the number as item text, then the company, then
    ''' "LastName ,FirstName". Rows with CNo of 0 or less are skipped.
    ''' </summary>
    Public Sub loadData()
        lvCustomer.Items.Clear()

        Dim SQLConnection As New DbCommand
        SQLConnection.Open()
        Dim dtCustomer As DataTable = SQLConnection.SqlCommand("SELECT * FROM tblCustomer WHERE CNo >0")
        SQLConnection.Close()

        For n As Integer = 0 To dtCustomer.Rows.Count - 1

            ' Items are added in row order to a list that was just cleared, so index n of the list
            ' matches row n of the table.
            lvCustomer.Items.Add(dtCustomer.Rows(n).Item("CNo"))
            lvCustomer.Items(n).SubItems.Add(dtCustomer.Rows(n).Item("Company"))
            lvCustomer.Items(n).SubItems.Add(dtCustomer.Rows(n).Item("LastName") & " ," & dtCustomer.Rows(n).Item("FirstName"))

        Next

    End Sub

    Private Sub lvCustomer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvCustomer.SelectedIndexChanged

        ' Clearing or changing the selection can leave nothing selected, and SelectedItems(0) then
        ' throws. The exception is ignored, so the boxes keep their previous values.
        Try

            ' An existing customer's number is locked, because the UPDATE in bttOk_Click keys on
            ' CNoSave, not on the text box.
            CNoTextBox.Enabled = False

            Dim ConData As New DbCommand
            ConData.Open()
            Dim DtCustomer As DataTable = ConData.SqlCommand("SELECT * FROM tblCustomer WHERE CNo = " & lvCustomer.SelectedItems(0).Text)
            ConData.Close()

            CNoTextBox.Text = DtCustomer.Rows(0).Item("CNo").ToString
            FirstNameTextBox.Text = DtCustomer.Rows(0).Item("FirstName").ToString
            LastNameTextBox.Text = DtCustomer.Rows(0).Item("LastName").ToString
            AddressTextBox.Text = DtCustomer.Rows(0).Item("Address").ToString
            PhoneTextBox.Text = DtCustomer.Rows(0).Item("Phone").ToString
            E_MailTextBox.Text = DtCustomer.Rows(0).Item("E-Mail").ToString
            CompanyTextBox.Text = DtCustomer.Rows(0).Item("Company").ToString
            ' The string is converted implicitly to Integer, which puts the form into edit mode
            ' for this customer.
            CNoSave = DtCustomer.Rows(0).Item("CNo").ToString

        Catch Ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reselecting the saved customer re-runs the selection handler, which reloads that customer
    ''' from the database and discards unsaved edits.
    ''' </summary>
    Private Sub bttCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttCancel.Click

        Dim Founded As Boolean = False

        For n As Integer = 0 To lvCustomer.Items.Count - 1
            If lvCustomer.Items(n).Text = CNoSave Then
                lvCustomer.SelectedItems.Clear()
                lvCustomer.Items(n).Selected = True
                lvCustomer.Select()
                Founded = True
            End If
        Next

        ' In new-customer mode CNoSave is 0, which matches no listed row, so the first customer is
        ' shown instead.
        If Founded = False And lvCustomer.Items.Count > 0 Then
            lvCustomer.SelectedItems.Clear()
            lvCustomer.Items(0).Selected = True
            lvCustomer.Select()
        End If

    End Sub

    Private Sub bttOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttOk.Click

        Dim ConData As New DbCommand : Dim SqlString As String

        If CNoTextBox.Text = "" Then
            MsgBox("Please insert a Customer Number (CNo)")
            Exit Sub
        End If

        If CNoSave > 0 Then

            ConData.Open()
            ' Each single quote is doubled so the text stays inside the SQL string literal; for
            ' example, O'Brien is written as O''Brien.
            SqlString = "UPDATE tblCustomer SET FirstName = '" & Replace(FirstNameTextBox.Text, "'", "''") & "', LastName = '" & Replace(LastNameTextBox.Text, "'", "''") & "', " &
                "Address = '" & Replace(AddressTextBox.Text, "'", "''") & "', Phone = '" & Replace(PhoneTextBox.Text, "'", "''") & "', [E-Mail] = '" & Replace(E_MailTextBox.Text, "'", "''") & "', " &
                "Company = '" & Replace(CompanyTextBox.Text, "'", "''") & "' WHERE CNo = " & CNoSave
            ConData.SqlCommand(SqlString)
            ConData.Close()

            loadData()

        Else

            ' The number is parsed here so that only an integer is placed into the SELECT and
            ' INSERT statements.
            Dim CNoValue As Integer
            If Not Integer.TryParse(CNoTextBox.Text, CNoValue) Then
                MsgBox("Please insert a Customer Number (CNo)")
                Exit Sub
            End If

            ConData.Open()
            ' The insert runs only when no row already has this number. On a duplicate, the
            ' connection is closed before leaving.
            If ConData.SqlCommand("SELECT * FROM tblCustomer WHERE CNo = " & CNoValue.ToString()).Rows.Count = 0 Then
                SqlString = "INSERT INTO tblCustomer ( CNo, FirstName, LastName, Address, Phone, [E-Mail], Company ) " &
                    "VALUES (" & CNoValue.ToString() & ", '" & Replace(FirstNameTextBox.Text, "'", "''") & "', '" & Replace(LastNameTextBox.Text, "'", "''") & "', '" & Replace(AddressTextBox.Text, "'", "''") & "', " &
                    "'" & Replace(PhoneTextBox.Text, "'", "''") & "', '" & Replace(E_MailTextBox.Text, "'", "''") & "', '" & Replace(CompanyTextBox.Text, "'", "''") & "' )"
                ConData.SqlCommand(SqlString)
                ' After the insert, the number is locked, just as it is for an existing customer.
                CNoTextBox.Enabled = False
            Else
                MsgBox("The Customer Number is not unique, please change")
                ConData.Close()
                Exit Sub
            End If
            ConData.Close()

            loadData()

        End If

        ' Selecting the saved row runs the selection handler, which reloads the boxes and sets
        ' CNoSave. A newly inserted customer therefore switches to edit mode.
        Dim Founded As Boolean = False

        For n As Integer = 0 To lvCustomer.Items.Count - 1
            If lvCustomer.Items(n).Text = CNoTextBox.Text Then
                lvCustomer.SelectedItems.Clear()
                lvCustomer.Items(n).Selected = True
                lvCustomer.Select()
                Founded = True
            End If
        Next

        If Founded = False Then
            lvCustomer.SelectedItems.Clear()
            lvCustomer.Items(0).Selected = True
            lvCustomer.Select()
        End If

    End Sub

    Private Sub bttNewCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttNewCustomer.Click

        Dim ConData As New DbCommand
        ConData.Open()
        Dim dtCust As DataTable = ConData.SqlCommand("SELECT * FROM tblCustomer ORDER BY CNo DESC")
        ConData.Close()

        ' The suggested number is the highest CNo plus one; for example, if the highest is 17, the
        ' suggestion is 18. An empty table gives 1.
        CNoTextBox.Text = If(dtCust.Rows.Count > 0, dtCust.Rows(0).Item("CNo") + 1, 1)
        CNoTextBox.Enabled = True
        FirstNameTextBox.Text = ""
        LastNameTextBox.Text = ""
        AddressTextBox.Text = ""
        PhoneTextBox.Text = ""
        E_MailTextBox.Text = ""
        CompanyTextBox.Text = ""

        CNoTextBox.Select()

        CNoSave = 0

    End Sub

    Private Sub bttDeleteCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttDeleteCustomer.Click

        ' Nothing happens unless a customer is selected.
        If lvCustomer.Items.Count > 0 And lvCustomer.SelectedItems.Count > 0 Then

            Dim ConData As New DbCommand
            ConData.Open()
            Dim dtFinOrder As DataTable = ConData.SqlCommand("SELECT * FROM tblFinOrder WHERE CNo = " & lvCustomer.SelectedItems(0).Text)
            Dim DtOrder As DataTable = ConData.SqlCommand("SELECT * FROM tblOrder WHERE CNo = " & lvCustomer.SelectedItems(0).Text)

            ' The customer is deleted only when neither tblFinOrder nor tblOrder has rows with its
            ' number.
            If dtFinOrder.Rows.Count = 0 And DtOrder.Rows.Count = 0 Then
                ConData.SqlCommand("DELETE FROM tblCustomer WHERE CNo = " & lvCustomer.SelectedItems(0).Text)
                loadData()
                If lvCustomer.Items.Count > 0 Then
                    lvCustomer.SelectedItems.Clear()
                    lvCustomer.Items(0).Selected = True
                    lvCustomer.Select()
                End If
            Else
                MsgBox("Their are still Orders in the Database with referenzes to this Customer. Please delete them first")
            End If
            ConData.Close()

        End If

    End Sub

    Private Sub CNoTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CNoTextBox.KeyDown
        Select Case e.KeyCode
            ' Codes 48–57 are the top-row digit keys. Those keys, Backspace, the numpad digits and
            ' the decimal key are accepted with no action.
            Case 48 To 57, Keys.Back, Keys.NumPad0 To Keys.NumPad9, Keys.Decimal
            Case Else
                ' NumLock is allowed through so the numpad can be switched; any other key is
                ' suppressed.
                If e.KeyCode <> Keys.NumLock Then
                    e.SuppressKeyPress = True
                End If
        End Select
    End Sub
End Class
