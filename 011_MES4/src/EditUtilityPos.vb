' Lets the user change the part at a single box position. The constructor identifies the box, the
' position, its current part and the utility type. On load, the part list is built and the current
' part is preselected. The selection handler updates the picture from dtProducts, and OK writes
' the choice back to that one tblBoxPos row.
Imports System.Data.OleDb
Public Class EditUtilityPos
    Dim dtProducts As DataTable
    Dim getUtilityPos As Integer
    Dim getPNo As Integer
    Dim getUtilityId As Integer
    Dim getUtilityType As Integer
    Dim getUtilityPNo As Integer
    Public Sub New(PNo As Integer, UtilityId As Integer, UtilityPos As Integer, UtilityType As Integer, UtilityPNo As Integer)
        InitializeComponent()
        getPNo = PNo
        getUtilityId = UtilityId
        getUtilityPos = UtilityPos
        getUtilityType = UtilityType
        getUtilityPNo = UtilityPNo
    End Sub
    Private Sub EditUtilityPos_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim CON As New DbCommand
        Dim strSql As String
        CON.Open()
        Try
            strSql = "SELECT *, tblParts.PNo & ' | ' & tblParts.Description as DisplayMember   FROM tblParts"

            Select Case getUtilityType
                Case 9
                    ' For type 9 only this position's row is read, and its PNoGroup alone decides
                    ' which parts are allowed.
                    Dim dtPNonGroup As DataTable = CON.SqlCommand("SELECT * FROM tblBoxPos WHERE BoxPNo = " & getUtilityPNo & " AND BoxID = " & getUtilityId & " AND BoxPos = " & getUtilityPos)
                    If Not dtPNonGroup(0)("PNoGroup") = 0 Then
                        ' No counting across positions is needed here: every part in this
                        ' position's group is offered, plus PNo 0, which is added below.
                        Dim dtPNoGroupPNo As DataTable = CON.SqlCommand("SELECT tblPNoGroup.PNo FROM tblPNoGroup WHERE (((tblPNoGroup.PNoGroup)= " & dtPNonGroup(0)("PNoGroup") & "));")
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

            ' Preselects the current part; if group filtering dropped it from the list, drP is
            ' empty and the Length check clears the picture instead of failing.
            cbPart.SelectedValue = getPNo
            Dim drP() As DataRow = dtProducts.Select("PNo =" & getPNo)
            txtPos.Text = getUtilityPos
            If drP.Length = 0 OrElse drP(0)("Picture").ToString = "" Then
                pbPart.ImageLocation = Nothing
            Else
                pbPart.ImageLocation = drP(0)("Picture")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        CON.Close()
    End Sub

    Private Sub cbPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPart.SelectedIndexChanged
        Try
            ' Shows the picture of the newly selected part; errors are ignored and leave the
            ' picture as it was.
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
            ' The BoxPos condition limits the update to this position; ONo and OPos are reset to
            ' 0, and Finally closes the connection even on failure.
            CON.SqlCommand("UPDATE tblBoxPos SET PNo = " & cbPart.SelectedValue & ", ONo = 0, OPos = 0 WHERE BoxPos = " & getUtilityPos & " AND BoxPNo = " & getUtilityPNo & " AND BoxId = " & getUtilityId)
        Finally
            CON.Close()
        End Try
        Me.Close()
    End Sub


End Class
