' A window that lists the stored positions of one buffer, or of every buffer of a resource, in a
' grid and reloads it on each timer tick while the auto-refresh flag is set. The constructor keeps
' the resource and buffer number, and LoadData uses them to pick one of two queries. Each reload
' rebuilds the grid's columns, adds a zoomed picture for every row and puts back the previously
' selected row by its index. In the all-buffers view, rows are also banded in alternating colors
' by buffer number.
Imports System.Data.SqlClient

Public Class BufferWatchWindow

    ''' <summary>
    ''' Resource ID, used as the ResourceId filter in both queries and shown in the window title.
    ''' </summary>
    Private getRsc As Integer
    ''' <summary>
    ''' A value above zero limits the grid to that buffer; zero or below lists every buffer of the
    ''' resource.
    ''' </summary>
    Private getBufNo As Integer

    ''' <summary>
    ''' Only stores the keys; the grid stays empty until a timer tick finds the refresh flag set and
    ''' calls LoadData.
    ''' </summary>
    Public Sub New(ByVal Resource As Integer, ByVal BufNo As Integer)
        InitializeComponent()
        getRsc = Resource
        getBufNo = BufNo
    End Sub

    Private Sub BufferWatchWindow_Load(sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If getBufNo = 0 Then
            Me.Text = "Resource: " & getRsc
        Else
            Me.Text = "ResourceID: " & getRsc & "; BufNo: " & getBufNo
        End If
        ' bDBChanges is not declared in this class, so setting it here is visible to code outside
        ' the form.
        bDBChanges = True
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from nothing on each call, so column settings made elsewhere do not
    ''' survive a reload. The grid is disabled during the rebuild and re-enabled at the end; an
    ''' exception in between leaves it disabled.
    ''' </summary>
    Private Sub LoadData()
        dgvBuffer.Enabled = False
        ' The pictures of the last load are released, as the rebuilt grid gets new ones.
        For Each row As DataGridViewRow In dgvBuffer.Rows
            ' Dispose is called on every row's image value without a check, so each row must have
            ' one; both fill loops below set an image for every row.
            row.Cells("MyImageColumn").Value.Dispose()
        Next

        If getBufNo > 0 Then
            Dim intRow As Integer = 0
            Dim blnRowSelected As Boolean = False
            ' The selected index is read before Columns.Clear, because clearing the columns also
            ' drops the rows.
            If dgvBuffer.SelectedRows.Count > 0 Then
                blnRowSelected = True
                intRow = dgvBuffer.SelectedRows(0).Index
            End If

            dgvBuffer.Columns.Clear()

            Dim intBufNo As Integer = getBufNo
            Dim intResourceID As Integer = getRsc

            Dim dbc As New DbCommand
            dbc.Open()
            ' The LEFT JOIN keeps positions whose PNo is not in tblParts; their Description,
            ' Picture and BasePallet come back null.
            Dim dtBuffer As DataTable = dbc.SqlCommand("SELECT tblBufferPos.BufPos, tblBufferPos.PNo, tblParts.Description, tblParts.Picture, tblBufferPos.ONo, tblBufferPos.OPos, tblBufferPos.TimeStamp, tblBufferPos.PalletID, tblBufferPos.BoxID, tblParts.BasePallet FROM tblBufferPos LEFT JOIN tblParts ON tblBufferPos.PNo = tblParts.PNo WHERE (((tblBufferPos.ResourceId)=" & intResourceID & ") AND ((tblBufferPos.BufNo)=" & intBufNo & ")) ORDER BY tblBufferPos.BufPos;")
            dbc.Close()

            dgvBuffer.DataSource = dtBuffer
            ' Index 3 is Picture in this query's column order; the raw value is hidden and shown
            ' as an image instead.
            dgvBuffer.Columns(3).Visible = False
            dgvBuffer.Columns("BasePallet").Visible = False

            dgvBuffer.Columns("ONo").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("OPos").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("BufPos").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("Description").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("PNo").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("TimeStamp").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("PalletID").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("BoxID").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("Picture").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            Dim col As New DataGridViewImageColumn
            col.ImageLayout = DataGridViewImageCellLayout.Zoom
            col.HeaderText = "Image"
            col.Name = "MyImageColumn"
            dgvBuffer.Columns.Add(col)

            Dim CounterRow As Integer = 0
            ' The grid rows follow the DataTable's row order, so CounterRow maps each DataRow to
            ' the grid row with the same index. A null Picture gives "" from ToString, so it gets
            ' the default picture.
            For Each mRow As DataRow In dtBuffer.Rows
                If (mRow.Item("Picture").ToString <> "") Then
                    Dim img As Image = Tools.PictureOrDefault(CStr(mRow.Item("Picture")))
                    dgvBuffer.Rows.Item(CounterRow).Cells("MyImageColumn").Value = img
                Else
                    ' The relative path is resolved against the process's working directory.
                    Dim img As Image = Image.FromFile("Pictures/Default/empty.png")
                    dgvBuffer.Rows.Item(CounterRow).Cells("MyImageColumn").Value = img
                End If
                CounterRow = CounterRow + 1
            Next

            If blnRowSelected = True Then
                Try
                    ' If the new table has fewer rows than the saved index, Item throws and the
                    ' selection stays at the default.
                    dgvBuffer.CurrentCell = dgvBuffer.Item(0, intRow)
                Catch ex As Exception
                    'no row selected
                End Try
            End If
        Else

            Dim intRow As Integer = 0
            Dim blnRowSelected As Boolean = False
            If dgvBuffer.SelectedRows.Count > 0 Then
                blnRowSelected = True
                intRow = dgvBuffer.SelectedRows(0).Index
            End If

            dgvBuffer.Columns.Clear()

            Dim intResourceID As Integer = getRsc


            Dim dbc As New DbCommand
            dbc.Open()
            Dim dtBuffer As DataTable = dbc.SqlCommand("SELECT tblBufferPos.BufNo, tblBufferPos.BufPos, tblBufferPos.PNo, tblParts.Description, tblParts.Picture, tblBufferPos.ONo, tblBufferPos.OPos, tblBufferPos.TimeStamp, tblBufferPos.PalletID, tblBufferPos.BoxID, tblParts.BasePallet FROM tblBufferPos LEFT JOIN tblParts ON tblBufferPos.PNo = tblParts.PNo WHERE (((tblBufferPos.ResourceId)=" & intResourceID & ") ) ORDER BY tblBufferPos.BufNo, tblBufferPos.BufPos ;")
            dbc.Close()

            dgvBuffer.DataSource = dtBuffer
            ' BufNo comes first in this query, which moves Picture to index 4.
            dgvBuffer.Columns(4).Visible = False
            dgvBuffer.Columns("BasePallet").Visible = False

            dgvBuffer.Columns("ONo").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("OPos").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("BufNo").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("BufPos").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("Description").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            dgvBuffer.Columns("PNo").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("TimeStamp").AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            dgvBuffer.Columns("PalletID").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("BoxID").AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
            dgvBuffer.Columns("Picture").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            Dim col As New DataGridViewImageColumn
            col.ImageLayout = DataGridViewImageCellLayout.Zoom
            col.HeaderText = "Image"
            col.Name = "MyImageColumn"
            dgvBuffer.Columns.Add(col)
            Dim CounterRow As Integer = 0
            For Each mRow As DataRow In dtBuffer.Rows
                If (mRow.Item("Picture").ToString <> "") Then
                    Dim img As Image = Tools.PictureOrDefault(CStr(mRow.Item("Picture")))
                    ' The 11 bound columns take indexes 0 to 10, so the appended MyImageColumn is
                    ' index 11.
                    dgvBuffer.Rows.Item(CounterRow).Cells(11).Value = img
                Else
                    Dim img As Image = Image.FromFile("Pictures/Default/empty.png")
                    dgvBuffer.Rows.Item(CounterRow).Cells(11).Value = img
                End If
                CounterRow = CounterRow + 1
            Next

            If blnRowSelected = True Then
                Try
                    Me.dgvBuffer.CurrentCell = dgvBuffer.Item(0, intRow)
                Catch ex As Exception
                    'no row selected
                End Try
            End If

            'Highlighting each new stock wherehouse in a new color
            If dgvBuffer.Rows.Count > 0 Then
                ' The band color flips between white and light gray each time BufNo differs from
                ' the previous row's. For example, BufNo values 1, 1, 2, 3, 3 give white, white,
                ' gray, white, white.
                Dim intLastStock As Integer = CInt(dgvBuffer.Rows(0).Cells("BufNo").Value.ToString)
                Dim clrCellFarbe As Color = Color.White
                For CounterRow = 0 To dgvBuffer.RowCount - 1
                    'Highlighting each new stock wherehouse in a new col
                    If dgvBuffer.Rows(CounterRow).Cells("BufNo").Value <> intLastStock Then
                        intLastStock = CInt(dgvBuffer.Rows(CounterRow).Cells("BufNo").Value.ToString)
                        If clrCellFarbe = Color.White Then
                            clrCellFarbe = Color.LightGray
                        Else
                            clrCellFarbe = Color.White
                        End If
                    End If
                    dgvBuffer.Rows(CounterRow).DefaultCellStyle.BackColor = clrCellFarbe
                Next
            End If


        End If
        ' Sorting is turned off so rows keep the query's BufNo/BufPos order. The color bands and
        ' the index-based restoring of the selection both depend on that order.
        For Each col As DataGridViewColumn In dgvBuffer.Columns
            col.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        dgvBuffer.Enabled = True
    End Sub


    Private Sub Timer1_Tick(sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' When the flag is off, the grid keeps whatever the last load produced.
        If bAutoResfreshDetailes Then
            LoadData()
        End If
    End Sub
End Class
