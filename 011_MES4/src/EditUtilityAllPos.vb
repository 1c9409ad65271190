' Lets the user assign one part to every position of a box at once. The constructor stores the box
' ID, the utility type and the box part number. On load, the part combo box is filled and the
' shared dtProducts table is kept. Changing the selection then shows that part's picture from
' dtProducts, and OK writes the chosen part into the box's tblBoxPos rows.
Imports System.Data.OleDb
Public Class EditUtilityAllPos
    Dim dtProducts As DataTable
    Dim getUtilityId As Integer
    Dim getUtilityType As Integer
    Dim getUtilityPNo As Integer


    Public Sub New(UtilityId As Integer, UtilityType As Integer, UtilityPNo As Integer)
        InitializeComponent()
        getUtilityId = UtilityId
        getUtilityType = UtilityType
        getUtilityPNo = UtilityPNo
    End Sub
    Private Sub EditUtilityAllPos_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim CON As New DbCommand
        Dim strSql As String
        CON.Open()
        Try
            ' Without a type 9 group filter every part is offered, labelled by the computed
            ' DisplayMember, such as "12 | description".
            strSql = "SELECT *, tblParts.PNo & ' | ' & tblParts.Description as DisplayMember   FROM tblParts"

            Select Case getUtilityType
                Case 9
                    ' The row count is the number of positions in this box, but only the first
                    ' row's PNoGroup decides whether filtering happens.
                    Dim dtPNoGroup As DataTable = CON.SqlCommand("SELECT * FROM tblBoxPos WHERE BoxPNo = " & getUtilityPNo & " AND BoxID = " & getUtilityId)
                    Dim numberOfRows As Integer = dtPNoGroup.Rows.Count
                    If Not dtPNoGroup(0)("PNoGroup") = 0 Then
                        ' For each part, counts this box's positions whose group lists it, and
                        ' keeps only parts that reach numberOfRows. With 3 positions, a part
                        ' listed in all 3 groups passes and one listed in 2 does not.
                        Dim dtPNoGroupPNo As DataTable = CON.SqlCommand("SELECT tblPNoGroup.PNo, Count(tblPNoGroup.PNo) AS AnzahlvonPNo FROM tblBoxPos INNER JOIN tblPNoGroup ON tblBoxPos.PNoGroup = tblPNoGroup.PNoGroup GROUP BY tblPNoGroup.PNo, tblBoxPos.BoxPNo, tblBoxPos.BoxID HAVING (((Count(tblPNoGroup.PNo))=" & numberOfRows & ") AND ((tblBoxPos.BoxPNo)=" & getUtilityPNo & ") AND ((tblBoxPos.BoxID)=" & getUtilityId & "));")
                        ' PNo 0 is always kept because it is preselected and its picture read
                        ' below.
                        strSql = strSql + " WHERE PNo = 0"
                        For Each row As DataRow In dtPNoGroupPNo.Rows
                            strSql = strSql + " OR PNo = " & row("PNo")
                        Next
                    End If
            End Select
            dtProducts = CON.SqlCommand(strSql)
            cbPart.DataSource = dtProducts
            cbPart.DisplayMember = "DisplayMember"
            cbPart.ValueMember = "PNo"
            cbPart.SelectedValue = 0
            Dim drP() As DataRow = dtProducts.Select("PNo =0")
            txtBoxId.Text = getUtilityId
            If drP(0)("Picture").ToString = "" Then
                pbPart.ImageLocation = Nothing
            Else
                pbPart.ImageLocation = drP(0)("Picture")
            End If

            pbPart.ImageLocation = drP(0)("Picture")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        CON.Close()
    End Sub

    Private Sub cbPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPart.SelectedIndexChanged
        Try
            ' Looks up the selected part for its picture; any error is swallowed, so the picture
            ' stays unchanged.
            Dim drP() As DataRow = dtProducts.Select("PNo =" & cbPart.SelectedValue)
            If drP(0)("Picture").ToString = "" Then
                pbPart.ImageLocation = Nothing
            Else
                pbPart.ImageLocation = drP(0)("Picture")
            End If
        Catch ex As Exception
        End Try

    End Sub
    Private Sub bttCancel_Click(sender As Object, e As EventArgs) Handles bttCancel.Click
        Close()
    End Sub
    Private Sub bttOk_Click(sender As Object, e As EventArgs) Handles bttOk.Click
        Dim CON As New DbCommand
        CON.Open()
        Try
            ' With no BoxPos condition, every position of the box gets the part and ONo and OPos
            ' become 0; Finally closes the connection even if this throws.
            CON.SqlCommand("UPDATE tblBoxPos SET PNo = " & cbPart.SelectedValue & ", ONo = 0, OPos = 0 WHERE BoxPNo = " & getUtilityPNo & " AND BoxId = " & getUtilityId)
        Finally
            CON.Close()
        End Try
        Me.Close()
    End Sub


End Class
