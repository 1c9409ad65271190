''' <summary>
''' A popup form that runs a SQL query and fills the list view with one entry per result row,
''' showing the "DisplayMember" column. It preselects the row whose "ValueMember" equals the value
''' it was given. When the user picks a row, it raises PNoChoosen with that row's value and the
''' caller's row index, then closes. The constructor only stores its arguments, and the Load handler
''' queries and fills the list. The form also closes whenever it loses focus, is left or is
''' deactivated.
''' </summary>
Public Class getPart

    Public Shared bclose As Boolean = False
    Dim GetSql As String
    Dim GetImagelist As ImageList
    Dim GetValue As Integer
    Dim GetRowIndex As Integer
    ''' <summary>
    ''' Chooses where each item's image key comes from: 3 uses ValueMember directly, 4 looks up a
    ''' part number through the work plan table, and any other value shows no image.
    ''' </summary>
    Dim GetValueType As Integer
    Dim getDtWorkplans As DataTable

    Public Sub New(ByVal SqlString As String, ByVal shownImagelist As ImageList, ByVal Value As Integer, ByVal RowIndex As Integer, ByVal ValueType As Integer, ByVal dtWorkPlans As DataTable)

        ' Dieser Aufruf ist für Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        GetSql = SqlString
        GetImagelist = shownImagelist
        GetValue = Value
        GetRowIndex = RowIndex
        GetValueType = ValueType
        getDtWorkplans = dtWorkPlans

    End Sub

    Private bLoaded As Boolean = False
    Private dt As DataTable

    Private Sub getPart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Loads the Partnumbers via sql-statement
        Dim dba As New DbCommand
        dba.Open()
        ' The query must return "DisplayMember" and "ValueMember" columns, since every branch
        ' below reads both.
        dt = dba.SqlCommand(GetSql)
        dba.Close()

        Dim item As ListViewItem
        lvParts.SmallImageList = GetImagelist
        Select Case GetValueType
            Case 3

                For Each dr As DataRow In dt.Rows
                    item = New ListViewItem
                    item.SubItems.Add(dr("DisplayMember"))
                    ' Here the image key is the ValueMember text, for example "17", so an icon
                    ' appears only if the image list holds that key.
                    item.ImageKey = dr("ValueMember").ToString
                    If dr("ValueMember") = GetValue Then
                        item.Selected = True
                    End If
                    lvParts.Items.Add(item)
                Next

            Case 4
                Dim drWorkplan() As DataRow
                For Each dr As DataRow In dt.Rows
                    item = New ListViewItem
                    item.SubItems.Add(dr("DisplayMember"))
                    ' With a ValueMember of 12 the filter is "WPNo = 12", and the first match's
                    ' PNo becomes the key. Each value therefore needs a matching work plan row, or
                    ' indexing (0) throws and loading stops.
                    drWorkplan = getDtWorkplans.Select("WPNo = " & dr("ValueMember"))
                    item.ImageKey = drWorkplan(0)("PNo").ToString
                    If dr("ValueMember") = GetValue Then
                        item.Selected = True
                    End If
                    lvParts.Items.Add(item)
                Next

            Case Else

                For Each dr As DataRow In dt.Rows
                    item = New ListViewItem
                    item.SubItems.Add(dr("DisplayMember"))
                    If dr("ValueMember") = GetValue Then
                        item.Selected = True
                    End If
                    lvParts.Items.Add(item)
                Next
        End Select
        ' Until this point the selection handler ignores changes, so the preselection does not
        ' count as a choice.
        bLoaded = True
    End Sub

    '1.Ereignis PnoChoosen 
    Public Event PNoChoosen(ByVal Value As Integer, ByVal RowIndex As Integer)
    Private Sub lvParts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvParts.SelectedIndexChanged
        bclose = False
        Try
            If bLoaded Then
                ' List item indexes equal table row indexes because items were added in row order.
                ' If no item is selected, Item(0) throws and the empty Catch ignores it.
                RaiseEvent PNoChoosen(dt.Rows(lvParts.SelectedItems.Item(0).Index).Item("ValueMember"), GetRowIndex)
                Me.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private _PNo As Integer
    ReadOnly Property PNo As Integer
        Get
            Return _PNo
        End Get
    End Property
    Private _Done As Boolean
    ReadOnly Property Done As Boolean
        Get
            Return _Done
        End Get
    End Property

    Private Sub getPart_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ' Once disposal has begun, the Disposing check skips Close.
        If Not Disposing Then Close()
    End Sub

    Private Sub getPart_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        If Not Disposing Then Close()
    End Sub

    Private Sub lvParts_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvParts.Leave
        If Not Disposing Then Close()
    End Sub

    Private Sub lvParts_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvParts.LostFocus
        If Not Disposing Then Close()
    End Sub

    Private Sub getPart_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        If Not Disposing Then Close()

    End Sub

End Class
