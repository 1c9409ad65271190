Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' The program's main window behind the licence check: the default instance Main, shown on a UI
''' thread of its own as StartScreen shows it, with its message loop running. It reads and writes
''' Configuration\ and Pictures\ in a work directory (the current directory), its two servers on
''' free ports. Message boxes are answered with OK and their texts kept in Boxes, so no test waits
''' on one; Run fails when an action does not come back in time.
''' </summary>
Public NotInheritable Class MainWindow
    Inherits WorkDirectory

    Public ReadOnly Port1 As Integer = FreePort()
    Public ReadOnly Port2 As Integer = FreePort()
    Public ReadOnly Boxes As New List(Of String)
    ''' <summary>Exceptions that reached the UI thread's message loop (Mono would end the program on them).</summary>
    Public ReadOnly Errors As New List(Of Exception)
    Public Form As MES4.Main
    Private ReadOnly UiThread As Thread
    Private ReadOnly Shown As New ManualResetEventSlim

    Public Sub New(Optional ByVal User As Integer = 2)
        AccessDbStandIn.EnsureStarted()
        Dim Configuration As New MES4.dsConfig
        Configuration.ReadXml("Configuration/Config.xml")
        Configuration.Tables("Config").Rows(0)("Port1") = Port1
        Configuration.Tables("Config").Rows(0)("Port2") = Port2
        Configuration.Tables("Config").Rows(0)("User") = User
        ' Orders of earlier runs and other tests keep their numbers: this one numbers on from them.
        Configuration.Tables("ConfigONo").Rows(0)("nextONo") = Math.Max(CInt(Configuration.Tables("ConfigONo").Rows(0)("minONo")), NextONo())
        Configuration.WriteXml("Configuration/Config.xml")

        AddHandler Application.ThreadException, AddressOf Failed
        UiThread = New Thread(
            Sub()
                Dim BoxTimer As New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
                AddHandler BoxTimer.Tick, AddressOf AnswerBoxes
                Form = MES4.My.MyProject.Forms.Main
                AddHandler Form.Load, Sub() Shown.Set()
                Application.Run(Form)
                BoxTimer.Dispose()
            End Sub)
        UiThread.SetApartmentState(ApartmentState.STA)
        UiThread.Start()
        Assert.True(Shown.Wait(TimeSpan.FromSeconds(60)), "Main does not show")
    End Sub

    Private Sub Failed(sender As Object, e As ThreadExceptionEventArgs)
        Errors.Add(e.Exception)
    End Sub

    Private Shared Function FreePort() As Integer
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        FreePort = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Listener.Stop()
    End Function

    ''' <summary>Answers the dialogs a test drives (Dialog), and each message box as its OK button would.</summary>
    Public Dialog As Action(Of Form)
    Private ReadOnly Answered As New HashSet(Of Form)

    Private Sub AnswerBoxes(sender As Object, e As EventArgs)
        For Each Box As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Box.Modal AndAlso Dialog IsNot Nothing AndAlso Box.GetType().Name <> "MessageBoxForm" Then
                ' Answered from the dialog's own loop, so that a box it opens is answered in turn.
                If Answered.Add(Box) Then Box.BeginInvoke(Sub() Dialog(Box))
            ElseIf Box.GetType().Name = "MessageBoxForm" Then
                SyncLock Boxes
                    Boxes.Add(CStr(Box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Box)))
                End SyncLock
                Box.DialogResult = DialogResult.OK
            End If
        Next
    End Sub

    ''' <summary>Answers the file dialogs of these choosers (Mono's own forms) as a user does: types FileName and opens or saves.</summary>
    Public Sub AnswerFileDialogs(ByVal FileName As String, ByVal ParamArray Choosers As FileDialog())
        Dialog = Sub(DialogForm)
                     For Each Chooser As FileDialog In Choosers
                         If Field(Chooser, "form") Is DialogForm Then
                             CType(Field(Chooser, "fileNameComboBox"), ComboBox).Text = FileName
                             CType(Field(Chooser, "openSaveButton"), Button).PerformClick()
                         End If
                     Next
                 End Sub
    End Sub

    Private Shared Function Field(ByVal Owner As Object, ByVal Name As String) As Object
        Dim Type As Type = Owner.GetType()
        Do Until Type.GetField(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) IsNot Nothing
            Type = Type.BaseType
        Loop
        Return Type.GetField(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Owner)
    End Function

    ''' <summary>Runs one statement through the program's DbCommand.</summary>
    Public Shared Function Sql(ByVal Statement As String) As DataTable
        AccessDbStandIn.EnsureStarted()
        Dim Db As New MES4.DbCommand
        Db.Open()
        Sql = Db.SqlCommand(Statement)
        Db.Close()
        Assert.True(Sql IsNot Nothing, Statement)
    End Function

    ''' <summary>Waits until a condition holds (the program's timers and threads work meanwhile).</summary>
    Public Shared Sub WaitFor(ByVal Condition As Func(Of Boolean), ByVal What As String, Optional ByVal Seconds As Integer = 30)
        Dim Until As Date = Now.AddSeconds(Seconds)
        Do Until Condition()
            Assert.True(Now < Until, What)
            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>The number after the highest order number, current or finished (1 with none).</summary>
    Public Shared Function NextONo() As Integer
        Dim LastONo As Object = Sql("SELECT Max(ONo) AS LastONo FROM (SELECT ONo FROM tblOrder UNION SELECT ONo FROM tblFinOrder) AS Orders").Rows(0)("LastONo")
        Return If(IsDBNull(LastONo), 0, CInt(LastONo)) + 1
    End Function

    ''' <summary>Deletes an order with its positions, steps and step parameters.</summary>
    Public Shared Sub DeleteOrder(ByVal ONo As Integer)
        For Each Table As String In {"tblStepParameter", "tblStep", "tblOrderPos", "tblOrder"}
            Sql("DELETE FROM " & Table & " WHERE ONo = " & ONo)
        Next
    End Sub

    ''' <summary>Presses the right mouse button on a control at X, Y, as the user does before its menu opens.</summary>
    Public Shared Sub RightClick(ByVal Target As Control, ByVal X As Integer, ByVal Y As Integer)
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Target, {New MouseEventArgs(MouseButtons.Right, 1, X, Y, 0)})
    End Sub

    ''' <summary>Clicks the node of Main's tree with this name, as the user does.</summary>
    Public Sub OpenNode(ByVal Name As String)
        Run(Sub()
                Dim Node As TreeNode = Form.tvMainMenu.Nodes.Find(Name, True)(0)
                Node.Parent.Expand()
                Dim Click As New TreeNodeMouseClickEventArgs(Node, MouseButtons.Left, 1, Node.Bounds.X + 2, Node.Bounds.Y + 2)
                GetType(TreeView).GetMethod("OnNodeMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Form.tvMainMenu, {Click})
            End Sub)
    End Sub

    ''' <summary>Runs an action on the UI thread and returns its result.</summary>
    Public Function Run(Of T)(ByVal Action As Func(Of T), Optional ByVal Seconds As Integer = 60) As T
        Dim Result As IAsyncResult = Form.BeginInvoke(Action)
        Assert.True(Result.AsyncWaitHandle.WaitOne(TimeSpan.FromSeconds(Seconds)), "the UI thread does not come back")
        Return CType(Form.EndInvoke(Result), T)
    End Function

    Public Sub Run(ByVal Action As Action, Optional ByVal Seconds As Integer = 60)
        Run(Function()
                Action()
                Return True
            End Function, Seconds)
    End Sub

    ''' <summary>Closes Main as Data › Exit does; its closing stops the servers and the message loop.</summary>
    Public Sub Close()
        If Form IsNot Nothing AndAlso Not Form.IsDisposed Then
            Form.BeginInvoke(New Action(AddressOf Form.Close))
            Assert.True(UiThread.Join(TimeSpan.FromSeconds(60)), "Main does not close")
        End If
        Assert.Empty(Errors)
    End Sub

    Public Overrides Sub Dispose()
        Try
            Close()
        Finally
            RemoveHandler Application.ThreadException, AddressOf Failed
            MyBase.Dispose()
        End Try
    End Sub
End Class
