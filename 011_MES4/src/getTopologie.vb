''' <summary>
''' Shows a pick list of resources that have a topology type, or the resource with ID 0, so the user
''' can choose one. Load reads the rows from tblResource and adds one list entry per position, so
''' some resources appear twice as P1 and P2. Choosing an entry raises RscTopChoosen with that
''' entry's text and the row index given to the constructor, then closes the form. Losing focus or
''' deactivating also closes the form, so it behaves like a dropdown popup.
''' </summary>
Public Class getTopologie

    Public Shared bclose As Boolean = False

    Private GetValue As String
    Private GetRowIndex As Integer
    Private bLoaded As Boolean = False
    Private dt As DataTable

    '################# RESOURCE CHOOSEN EVENT #################
    Event RscTopChoosen(ByVal Value As String, ByVal RowIndex As Integer) 'Define the event
    '##########################################################

    Sub New(ByVal Value As String, ByVal RowIndex As Integer)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        GetValue = Value
        ' The row index is only stored so it can be passed back with the event, letting the caller
        ' match the choice to its own row.
        GetRowIndex = RowIndex

    End Sub

    Private Sub getTopologie_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim s = "SELECT tblResource.ResourceID, tblResource.ResourceName, tblResource.TopologyType, tblResource.Picture FROM tblResource WHERE (((tblResource.TopologyType)>0) or ResourceID = 0);"
        Dim _DbCommand As New DbCommand
        _DbCommand.Open()
        dt = _DbCommand.SqlCommand(s)
        _DbCommand.Close()

        For Each r As DataRow In dt.Rows
            Try
                ' Types 2 and 3 add two entries: ID 7 named X gives "7 | X | P1 " and "7 | X | P2
                ' ". Other values not listed here add nothing. A value that won't convert to
                ' Integer skips the row through the empty Catch.
                Select Case CInt(r.Item("TopologyType"))
                    Case 0
                        Me.lvResourceTop.Items.Add(r.Item("ResourceID") & " | " & r.Item("ResourceName"))
                    Case 1
                        Me.lvResourceTop.Items.Add(r.Item("ResourceID") & " | " & r.Item("ResourceName") & " | P1 ")
                    Case 2
                        Me.lvResourceTop.Items.Add(r.Item("ResourceID") & " | " & r.Item("ResourceName") & " | P1 ")
                        Me.lvResourceTop.Items.Add(r.Item("ResourceID") & " | " & r.Item("ResourceName") & " | P2 ")
                    Case 3
                        Me.lvResourceTop.Items.Add(r.Item("ResourceID") & " | " & r.Item("ResourceName") & " | P1 ")
                        Me.lvResourceTop.Items.Add(r.Item("ResourceID") & " | " & r.Item("ResourceName") & " | P2 ")
                    Case 5
                        Me.lvResourceTop.Items.Add(r.Item("ResourceID") & " | " & r.Item("ResourceName") & " | P1 ")
                    Case 6
                        Me.lvResourceTop.Items.Add(r.Item("ResourceID") & " | " & r.Item("ResourceName") & " | P1 ")
                End Select

            Catch ex As Exception

            End Try

        Next

        bLoaded = True
    End Sub

    Private Sub lvResourceTop_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvResourceTop.SelectedIndexChanged
        bclose = False
        Try
            If bLoaded Then
                ' The event text is the whole entry, with its " | P1 " suffix. When the selection
                ' is cleared, SelectedItems(0) throws, and the Catch stops the event.
                RaiseEvent RscTopChoosen(Me.lvResourceTop.SelectedItems(0).Text, GetRowIndex)
                Close()
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private _Value As String = ""
    Public ReadOnly Property Value() As String
        Get
            Return _Value
        End Get
    End Property

    Private _Done As Boolean = False
    Public ReadOnly Property Done() As Boolean
        Get
            Return _Done
        End Get
    End Property

    Private Sub getTopologie_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        ' The Disposing check keeps Close from running while the form is already being torn down.
        If Not Disposing Then Close()
    End Sub

    Private Sub lvResourceTop_Leave(sender As Object, e As EventArgs) Handles lvResourceTop.Leave
        If Not Disposing Then Close()
    End Sub

    Private Sub lvResourceTop_LostFocus(sender As Object, e As EventArgs) Handles lvResourceTop.LostFocus
        If Not Disposing Then Close()
    End Sub

    Private Sub getTopologie_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        If Not Disposing Then Close()
    End Sub
End Class
