''' <summary>
''' Form for editing one or more selected buffer positions. On load it shows the pallet and box ID
''' fields only for admin rights, and shows a message when the selected entries carry different part
''' numbers. It also fills the part combo box, limited to the part group of the first selected
''' position, and shows that part's picture. Choosing another part updates the picture from the
''' loaded table. OK writes the chosen part and IDs to every selected position, clears its order,
''' calls EventBuf for each position and closes.
''' </summary>
Public Class EditBufferPos

    Private dtProducts As DataTable
    ''' <summary>
    ''' Selected positions, read late-bound; entry 0 serves as the reference, so the list must not
    ''' be empty when the form loads.
    ''' </summary>
    Private GetArrayList As ArrayList

    Public Sub New(ByVal SelPos As ArrayList)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        GetArrayList = SelPos

    End Sub
    Private Sub EditBufferPos_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        lMessage.Visible = False

        Select Case ActualUserRights
            Case UserRights.Admin
                lPalletID.Visible = True
                lBoxId.Visible = True
                txtPalletID.Visible = True
                txtBoxID.Visible = True
            Case UserRights.Kein_Zugriff
            Case UserRights.Lesen
            Case UserRights.Schreiben
        End Select

        ' Counts entries whose PNo differs from the first; PNos 5, 5, 7 give temp = 1, so the
        ' message is shown.
        Dim pno As Integer = GetArrayList(0).PNo
        Dim temp As Integer = 0
        For i As Integer = 0 To GetArrayList.Count - 1
            If GetArrayList(i).PNo <> pno Then
                temp = temp + 1
            End If
        Next
        If temp > 0 Then
            lMessage.Visible = True
        End If

        Dim SelectCmd As New DbCommand
        SelectCmd.Open()

        Try

            Dim SqlText As String = "SELECT *, tblParts.PNo & ' | ' & tblParts.Description as DisplayMember   FROM tblParts"
            Dim dtGroup As DataTable = SelectCmd.SqlCommand("SELECT tblBufferPos.PNoGroup FROM tblBufferPos WHERE (((tblBufferPos.ResourceId)=" & GetArrayList(0).ResourceID & ") AND ((tblBufferPos.BufNo)=" & GetArrayList(0).BufNo & ") AND ((tblBufferPos.BufPos)=" & GetArrayList(0).BufPos & "));")

            ' A group id of 0 means no restriction, and every part is listed.
            If dtGroup(0).Item("PNoGroup") <> 0 Then
                Dim PNoTable As DataTable = SelectCmd.SqlCommand("SELECT tblPNoGroup.PNo FROM tblPNoGroup WHERE (((tblPNoGroup.Id)= " & dtGroup(0).Item("PNoGroup") & "));")

                ' "PNo = 0" seeds the filter so each group member can be appended with OR; members
                ' 3 and 8 give "WHERE tblParts.PNo = 0 OR tblParts.PNo = 3 OR tblParts.PNo = 8".
                SqlText = SqlText & " WHERE tblParts.PNo = 0"
                For Each dr As DataRow In PNoTable.Rows
                    SqlText = SqlText & " OR tblParts.PNo = " & dr.Item("PNo")
                Next
            End If

            dtProducts = SelectCmd.SqlCommand(SqlText)

            cbPart.DataSource = dtProducts
            cbPart.DisplayMember = "DisplayMember"
            cbPart.ValueMember = "PNo"
            cbPart.SelectedValue = GetArrayList(0).PNo


            Dim dtRow() As DataRow
            dtRow = dtProducts.Select("PNo =" & GetArrayList(0).PNo)
            ' A part without picture, or not in the list, must not stop the fields below.
            If dtRow.Length > 0 Then pbPart.ImageLocation = dtRow(0).Item("Picture").ToString

            ' With several positions, the IDs default to 0 and OK writes them to all of them
            ' unless they are edited.
            If GetArrayList.Count = 1 Then
                txtBufPos.Text = GetArrayList(0).BufPos
                txtBoxID.Text = GetArrayList(0).BoxID
                txtPalletID.Text = GetArrayList(0).PalletID
            Else
                txtBufPos.Text = ""
                txtBoxID.Text = "0"
                txtPalletID.Text = "0"
            End If

        Catch ex As Exception

        End Try
        SelectCmd.Close()

    End Sub
    Private Sub cbPart_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbPart.SelectedIndexChanged
        Try

            Dim dtRow() As DataRow
            dtRow = dtProducts.Select("PNo =" & cbPart.SelectedValue)
            ' If the selected part has no row, dtRow(0) throws and the catch leaves the picture
            ' unchanged.
            If dtRow(0).Item("Picture").ToString = "" Then
                pbPart.ImageLocation = Nothing
            Else
                pbPart.ImageLocation = dtRow(0).Item("Picture")
            End If

        Catch ex As Exception

        End Try

    End Sub
    Private Sub bttOk_Click(sender As System.Object, e As System.EventArgs) Handles bttOk.Click

        Dim FunctionsClass As New Functions
        Dim SqlCommand As New DbCommand
        SqlCommand.Open()

        Dim palletId As Long = 0
        ' TryParse sets 0 on non-numeric text, so an invalid ID is stored as 0.
        Long.TryParse(txtPalletID.Text, palletId)
        Dim boxId As Long = 0
        Long.TryParse(txtBoxID.Text, boxId)

        For i As Integer = 0 To GetArrayList.Count - 1

            ' Sets ONo and OPos to 0, detaching each position from its order.
            SqlCommand.SqlCommand("UPDATE tblBufferPos SET PNo = " & cbPart.SelectedValue & ", ONo = 0, OPos = 0, [TimeStamp] = NOW(), PalletID = " & palletId & ", BoxID = " & boxId & " WHERE ResourceId = " & GetArrayList(i).ResourceID & " AND BufNo = " & GetArrayList(i).BufNo & " AND BufPos = " & GetArrayList(i).BufPos)
            Try
                ' An EventBuf failure is ignored, so the remaining positions are still processed.
                FunctionsClass.EventBuf(SqlCommand, GetArrayList(i).ResourceID, GetArrayList(i).BufNo, GetArrayList(i).BufPos)
            Catch ex As Exception

            End Try

        Next
        SqlCommand.Close()
        Me.Close()
    End Sub
    Private Sub bttCancel_Click(sender As System.Object, e As System.EventArgs) Handles bttCancel.Click
        Me.Close()
    End Sub
End Class
