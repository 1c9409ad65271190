''' <summary>
''' Lets the user change which part, order number and order position are assigned to one carrier
''' record. The constructor stores the carrier's keys and current values, and Load uses them to fill
''' and preselect the form. Load reads the part list once into dtProducts. For utility type 10, that
''' list is narrowed to the carrier's part-number group. The selection handler reuses the cached
''' table to show pictures, and OK writes the choices back to tblCarrier using the same two keys.
''' </summary>
Public Class EditUtility

    Dim dtProducts As DataTable
    Private getPNo As Integer
    Private getONo As Integer
    Private getOPos As Integer
    Private getUtilityId As Integer
    Private getUtilityType As Integer
    Private getUtilityPNo As Integer

    Public Sub New(PNo As Integer, ONo As Integer, OPos As Integer, UtilityId As Integer, UtilityType As Integer, UtilityPNo As Integer)
        InitializeComponent()
        getPNo = PNo
        getONo = ONo
        getOPos = OPos
        getUtilityId = UtilityId
        getUtilityType = UtilityType
        getUtilityPNo = UtilityPNo
    End Sub

    Private Sub EditUtility_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim cm As New DbCommand
        cm.Open()

        Try
            Dim sql As String = "SELECT *, tblParts.PNo & ' | ' & tblParts.Description as DisplayMember   FROM tblParts"

            'Check if Utility has a PartNoGroup
            Select Case getUtilityType
                Case 10
                    Dim dtCarrier As DataTable = cm.SqlCommand("SELECT * FROM tblCarrier WHERE CarrierTypeID = " & getUtilityPNo & " AND CarrierID = " & getUtilityId)
                    ' A group of 0 leaves the query unfiltered, so every part is offered; only
                    ' type 10 looks at the group.
                    If Not dtCarrier(0)("PNoGroup") = 0 Then
                        Dim dtPNogroup As DataTable = cm.SqlCommand("SELECT tblPNoGroup.PNo FROM tblPNoGroup WHERE (((tblPNoGroup.PNoGroup)= " & dtCarrier(0)("PNoGroup") & "));")
                        ' Starting with "PNo = 0" lets each member be appended with OR; a group
                        ' holding parts 5 and 7 yields "WHERE PNo = 0 OR PNo = 5 OR PNo = 7".
                        sql = sql & " WHERE PNo = 0"
                        For Each row As DataRow In dtPNogroup.Rows
                            sql = sql & " OR PNo = " & row("PNo")
                        Next
                    End If
            End Select

            ' Kept in a field so the selection handler can look up pictures without querying the
            ' database again.
            dtProducts = cm.SqlCommand(sql)

            cbPart.DataSource = dtProducts
            cbPart.DisplayMember = "DisplayMember"
            cbPart.ValueMember = "PNo"
            cbPart.SelectedValue = getPNo

            Dim rows As DataRow() = dtProducts.Select("PNo =" & getPNo)

            txtPos.Text = getUtilityId
            txtONo.Text = getONo
            txtOPos.Text = getOPos

            ' An empty Picture clears the box; otherwise the stored value becomes the image
            ' location.
            If rows(0)("Picture").ToString = "" Then
                pbPart.ImageLocation = Nothing
            Else
                pbPart.ImageLocation = rows(0)("Picture")
            End If

        Catch ex As Exception
            ' Only a failed part query disables OK; errors after the table loaded leave the form
            ' usable.
            If dtProducts Is Nothing Then
                MsgBox("The part list could not be loaded: " & ex.Message)
                bttOk.Enabled = False
            End If
        End Try

        cm.Close()

    End Sub

    Private Sub cbPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPart.SelectedIndexChanged

        Try
            Dim rows As DataRow() = dtProducts.Select("PNo =" & cbPart.SelectedValue)

            If rows(0)("Picture").ToString = "" Then
                pbPart.ImageLocation = Nothing
            Else
                pbPart.ImageLocation = rows(0)("Picture")
            End If

        Catch ex As Exception

        End Try

    End Sub
    

    Private Sub bttCancel_Click(sender As Object, e As EventArgs) Handles bttCancel.Click
        Me.Close()
    End Sub

    Private Sub bttOk_Click(sender As Object, e As EventArgs) Handles bttOk.Click
        Dim oNo As Integer
        Dim oPos As Integer
        ' Both numbers must parse before the database is opened; otherwise the dialog stays open.
        If Not Integer.TryParse(txtONo.Text, oNo) OrElse Not Integer.TryParse(txtOPos.Text, oPos) Then
            MsgBox("Please enter valid numbers for ONo and OPos.")
            Exit Sub
        End If
        Dim cm As New DbCommand
        cm.Open()
        ' Keyed exactly like the load query, with getUtilityPNo as CarrierTypeID and getUtilityId
        ' as CarrierID.
        cm.SqlCommand("UPDATE tblCarrier SET PNo = " & cbPart.SelectedValue & ", ONo = " & oNo & ", OPos = " & oPos & " WHERE CarrierTypeID = " & getUtilityPNo & " AND CarrierID = " & getUtilityId)
        cm.Close()
        Me.Close()
    End Sub

End Class
