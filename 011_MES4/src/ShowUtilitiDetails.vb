''' <summary>
''' Shows one box: the constructor stores a type id and a box id, and on Load the form queries that
''' part's row and the box's positions joined with part pictures. It then shows the part description
''' and picture, adds an image column to the positions table and fills it with each position's
''' picture scaled to 44 pixels high. Finally it binds the grid and hides the picture-path column.
''' </summary>
Public Class ShowUtilitiDetails

    Dim dtPositions As DataTable

    Dim GetTypeId As Integer
    Dim GetUtilityId As Integer

    Public Sub New(ByVal TypeId As Integer, ByVal UtilityId As Integer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.GetTypeId = TypeId
        Me.GetUtilityId = UtilityId
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub ShowUtilitiDetails_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadData()
    End Sub


    Private Sub LoadData()
        Dim DB As New DbCommand
        ' The box's part number is its type, and the box id the utility's id.
        Dim _PNo = Me.GetTypeId
        Dim _BoxId = Me.GetUtilityId
        txtPNo.Text = _PNo

        Me.Text = "Box No.: " & _BoxId

        Me.dgvPositions.Columns.Clear()

        DB.Open()

        Dim dtParts As DataTable = DB.SqlCommand("SELECT * FROM tblParts WHERE PNo = " & _PNo)
        ' Positions are limited to this box id and a box definition whose BoxPNo equals the type
        ' id, sorted by BoxPos. The selected order puts Picture at column index 4.
        dtPositions = DB.SqlCommand("SELECT tblBoxPos.BoxPos, tblBoxPos.ONo, tblBoxPos.OPos, tblBoxPos.PNo, tblParts.Picture FROM tblParts INNER JOIN (tblBoxDef INNER JOIN tblBoxPos ON tblBoxDef.BoxPNo = tblBoxPos.BoxPNo) ON tblParts.PNo = tblBoxPos.PNo WHERE (((tblBoxPos.BoxId)=" & _BoxId & ") AND ((tblBoxDef.BoxPNo)=" & _PNo & ")) ORDER BY tblBoxPos.BoxPos;")

        DB.Close()



        ' An unknown type id gives an empty table, so reading row 0 raises an error here.
        txtDescription.Text = dtParts(0)("Description")

        ' A DBNull picture also gives "" through ToString, so it falls back to the default image.
        If dtParts(0)("Picture").ToString = "" Then
            Dim NoImage As Image = Image.FromFile("Pictures/Default/empty.png")
            PictureBox1.Image = NoImage
        Else
            Dim ImageFileName As Image = Image.FromFile(dtParts(0)("Picture"))
            PictureBox1.Image = ImageFileName
        End If

        Dim ImgCol As DataColumn = New DataColumn("Image")
        ImgCol.DataType = GetType(Bitmap)
        dtPositions.Columns.Add(ImgCol)


        Dim Tools As New Tools
        For Each dr As DataRow In dtPositions.Rows
            Try
                Dim file_name As String
                file_name = dr("Picture").ToString
                If file_name = "" Then
                    Dim NoImage As Image = Tools.PicResizeByHeight(Image.FromFile("Pictures/Default/empty.png"), 44)
                    dr("Image") = NoImage
                Else
                    Dim ImageFileName As Image = Tools.PicResizeByHeight(Image.FromFile(file_name), 44)
                    dr("Image") = ImageFileName
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Next


        dgvPositions.DataSource = dtPositions

        ' Index 4 is the Picture path, which the added Image column replaces on screen.
        dgvPositions.Columns(4).Visible = False

        For Each column As DataGridViewColumn In dgvPositions.Columns
            ' Sorting is turned off so the rows stay in BoxPos order.
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next


    End Sub

End Class
