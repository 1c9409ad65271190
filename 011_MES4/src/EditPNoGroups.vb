''' <summary>
''' A dialog for choosing the parts of a group. It lists every part with PNo above zero in a grid,
''' with a thumbnail where a picture path exists, and ticks the parts in the rows passed in. On OK
''' it reloads the ticked parts from the database and keeps them with the description and group id
''' for the caller to read through the Send properties after closing. Cancel leaves SendId at 0, and
''' SendData stays Nothing unless OK was pressed.
''' </summary>
Public Class EditPNoGroups


    Private _send_data As DataTable = Nothing
    Private _sendDescription As String = Nothing
    Private _sendId As Int32 = 0


    ''' <summary>
    ''' Set in the constructor and read only during Load.
    ''' </summary>
    Private getData As DataRow() = Nothing
    Private getGroupId As Int32 = 0
    Private getDescription As String = Nothing

    Public Sub New(ByVal Data As DataRow(), ByVal GroupId As Int32, ByVal Description As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        getData = Data
        getGroupId = GroupId
        getDescription = Description

    End Sub

    Private Sub EditPNoGroups_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The grid must be filled first, because chkSelectedParts can only tick rows that already
        ' exist.
        fillDgv()
        If getData IsNot Nothing Then
            chkSelectedParts()
        End If
        ' A group id of 0 means a new group, so the id box stays editable; otherwise it shows the
        ' existing id, locked.
        If getGroupId <> 0 Then
            txtDescription.Text = getDescription
            txtGrpId.Text = getGroupId
            txtGrpId.Enabled = False
        Else
            txtGrpId.Enabled = True
        End If
    End Sub

    Private Sub fillDgv()

        Dim DbCmd As New DbCommand
        DbCmd.Open()
        Dim dataTable As DataTable = DbCmd.SqlCommand("SELECT tblParts.PNo, tblParts.Description, tblParts.Picture" & _
                                                      " FROM tblParts" & _
                                                      " WHERE tblParts.PNo>0" & _
                                                      " ORDER BY tblParts.PNo;")
        DbCmd.Close()

        dgvGroupDetails.Rows.Clear()
        Dim Tools As New Tools

        For Each row As DataRow In dataTable.Rows
            ' An empty picture path adds a row with no image cell value.
            If row("Picture").ToString = "" Then
                dgvGroupDetails.Rows.Add(row("PNo"), row("Description"))
            Else
                Dim img As Image = Image.FromFile(CType(row("Picture"), String))
                ' Each picture is scaled to a 40-pixel-high thumbnail before it is added to the
                ' grid.
                Dim thumbnail As Image = Tools.PicResizeByHeight(img, 40)
                dgvGroupDetails.Rows.Add(row("PNo"), row("Description"), thumbnail)
            End If
        Next
    End Sub

    Private Sub chkSelectedParts()

        ' Compares every passed row with every grid row, so the work grows with the product of
        ' both counts.
        For Each row As DataRow In getData
            For Each rowview As DataGridViewRow In dgvGroupDetails.Rows
                '0 = PNo
                If rowview.Cells(0).Value = row("PNo") Then
                    '3 = Selected Checkbox
                    rowview.Cells(3).Value = True
                End If
            Next
        Next
    End Sub

    Private Sub bttOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttOk.Click

        ' The PNo < 0 condition gives the OR terms below a base to append to; with nothing ticked,
        ' only rows with negative PNo can match.
        Dim sqlParts As String = "SELECT tblParts.PNo, tblParts.Description, tblParts.Picture" & _
                             " FROM tblParts" & _
                             " WHERE PNo < 0"


        For Each rowview As DataGridViewRow In dgvGroupDetails.Rows
            If rowview.Cells(3).Value = True Then
                sqlParts = sqlParts & " OR PNo = " & rowview.Cells(0).Value
            End If
        Next

        Dim DbCmd As New DbCommand
        DbCmd.Open()
        _send_data = DbCmd.SqlCommand(sqlParts)
        DbCmd.Close()
        _sendDescription = txtDescription.Text
        ' The text is converted to Int32 by VB's implicit conversion.
        _sendId = txtGrpId.Text
        Me.Close()
    End Sub

    Public ReadOnly Property SendData() As DataTable
        Get
            Return _send_data
        End Get
    End Property

    Public ReadOnly Property SendDescription() As String
        Get
            Return _sendDescription
        End Get
    End Property

    Public ReadOnly Property SendId() As Int32
        Get
            Return _sendId
        End Get
    End Property

    Private Sub bttCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttCancel.Click
        ' A SendId of 0 tells the caller the dialog was cancelled.
        _sendId = 0
        Me.Close()
    End Sub
End Class
