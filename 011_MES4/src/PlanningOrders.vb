''' <summary>
''' A form for rescheduling the main positions of orders whose Enabled flag is False, listed by
''' planned start with the selected row bound to edit controls. Changing the start picker moves the
''' end by the duration captured when the selection changed, so a position keeps its length. On OK,
''' each edited position whose start differs from the stored one is shifted by that difference in
''' seconds, together with its sub-positions and steps, and the order's span is reset from the
''' listed rows. Window size and location are restored on load and saved on close through the shared
''' dtWindowsPos table.
''' </summary>
Public Class PlanningOrders

    Dim dtOrderPos As DataTable
    Dim bsOrderPos As BindingSource
    Dim TimeDiff As TimeSpan

    Private Sub PlanningOrders_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' Looks up this form's saved geometry by name; with no match the designer size and
        ' position stay.
        Dim drSize As DataRow() = dtWindowsPos.Select("Name='" & Me.Name & "'")

        If drSize.Count > 0 Then

            Me.Height = drSize(0).Item("Height")
            Me.Width = drSize(0).Item("Width")
            Me.Location = New Point(drSize(0).Item("X"), drSize(0).Item("Y"))

        End If

        ' Both objects must exist before LoadData, which binds the grid and controls to them.
        dtOrderPos = New DataTable
        bsOrderPos = New BindingSource

        Me.dtPlanedStart.CustomFormat = DateTimeFormat
        Me.dtPlanedEnd.CustomFormat = DateTimeFormat


        LoadData()

    End Sub

    Private Sub LoadData()

        ' Unbinding and clearing columns first lets the grid regenerate its columns from the
        ' freshly loaded table.
        Me.dgvOrdersPos.DataSource = Nothing
        Me.dgvOrdersPos.Rows.Clear()
        Me.dgvOrdersPos.Columns.Clear()

        Dim db As New DbCommand
        db.Open()
        ' Only rows with MainOPos = 0 are listed; sub-positions are not shown and are moved along
        ' with their main position when saving.
        dtOrderPos = db.SqlCommand("SELECT tblOrderPos.ONo, tblOrderPos.OPos, tblOrderPos.PlanedStart, tblOrderPos.PlanedEnd, tblOrderPos.PNo, tblParts.Description, tblOrder.CNo, tblCustomer.Company, tblParts.Picture " & _
                   "FROM (tblOrder INNER JOIN (tblOrderPos INNER JOIN tblParts ON tblOrderPos.PNo = tblParts.PNo) ON tblOrder.ONo = tblOrderPos.ONo) INNER JOIN tblCustomer ON tblOrder.CNo = tblCustomer.CNo " & _
                   "WHERE (((tblOrder.Enabled)=False) AND ((tblOrderPos.MainOPos)=0)) " & _
                   "ORDER BY tblOrderPos.PlanedStart;")
        db.Close()

        bsOrderPos.DataSource = dtOrderPos

        Me.dgvOrdersPos.DataSource = bsOrderPos
        Me.dgvOrdersPos.Columns("Picture").Visible = False

        ' Bindings are cleared before each Add because binding the same control property twice
        ' raises an error when LoadData runs again.
        Me.txtOPos.DataBindings.Clear()
        Me.txtOPos.DataBindings.Add("Text", bsOrderPos, "OPos")

        Me.txtONo.DataBindings.Clear()
        Me.txtONo.DataBindings.Add("Text", bsOrderPos, "ONo")

        Me.dtPlanedStart.DataBindings.Clear()
        Me.dtPlanedStart.DataBindings.Add("Text", bsOrderPos, "PlanedStart")

        Me.dtPlanedEnd.DataBindings.Clear()
        Me.dtPlanedEnd.DataBindings.Add("Text", bsOrderPos, "PlanedEnd")

        bsOrderPos.Sort = "PlanedStart"

    End Sub

    Private Sub bttCancel_Click(sender As System.Object, e As System.EventArgs) Handles bttCancel.Click
        Me.Close()
    End Sub

    Private Sub bttOk_Click(sender As System.Object, e As System.EventArgs) Handles bttOk.Click
        ChkTimesAndWrite()
    End Sub

    Private Sub ChkTimesAndWrite()

        ' Commits any pending control edit into dtOrderPos so the loop below sees it.
        bsOrderPos.EndEdit()

        Dim db As New DbCommand
        db.Open()
        Try

            For Each i As DataRow In dtOrderPos.Rows

                Dim ONo As Integer = i("ONo")
                Dim OPos As Integer = i("OPos")
                Dim ePlanedStart As Date = i("PlanedStart")
                Dim ePlanedEnd As Date = i("PlanedEnd")

                Dim PlanedDuration = ePlanedEnd - ePlanedStart

                ' Builds an Access date literal in #MM/dd/yy HH:mm:ss# form, so the query returns
                ' a row only when the stored start differs from the edited one.
                Dim PlanedStartString As String = "#" & (ePlanedStart.ToString("MM")) & "/" & _
                                                  ePlanedStart.ToString("dd") & "/" & _
                                                  ePlanedStart.ToString("yy") & " " & _
                                                  ePlanedStart.ToString("HH:mm:ss") & "#"

                Dim strSQL As String = "SELECT PlanedStart FROM tblOrderPos WHERE ONo = " & ONo & " AND OPos = " & OPos & " AND PlanedStart <> " & PlanedStartString

                Dim dt As DataTable = db.SqlCommand(strSQL)

                If dt.Rows.Count > 0 Then

                    Dim ePlanedStart_DB As Date = dt(0).Item("PlanedStart")
                    ' Example: edited start 10:30:00, stored 10:00:00, so int_diff is 1800 and
                    ' every DateAdd below moves start and end 30 minutes later.
                    Dim Diffrence As TimeSpan = ePlanedStart - ePlanedStart_DB
                    Dim int_diff As Integer = CInt(Diffrence.TotalSeconds)

                    ' Shifts the position and every sub-position whose MainOPos points at it;
                    ' their steps are shifted separately below.
                    db.SqlCommand("UPDATE tblOrderPos SET PlanedStart = DateAdd('s'," & int_diff & " , PlanedStart )," & _
                                  " PlanedEnd = DateAdd('s'," & int_diff & " , PlanedEnd ) WHERE ONo = " & ONo & " AND (OPos = " & OPos & " OR MainOPos =" & OPos & ") ")

                    db.SqlCommand("UPDATE tblStep SET PlanedStart = DateAdd('s'," & int_diff & " , PlanedStart )," & _
                                  " PlanedEnd = DateAdd('s'," & int_diff & " , PlanedEnd ) WHERE ONo = " & ONo & " AND OPos = " & OPos)

                    Dim dtSub As DataTable = db.SqlCommand("SELECT tblOrderPos.OPos" & _
                           " FROM tblOrderPos" & _
                           " WHERE (((tblOrderPos.MainOPos) = " & OPos & ") AND ((tblOrderPos.ONo) = " & ONo & "));")

                    ' Steps of each sub-position get the same shift as the main position.
                    For Each j As DataRow In dtSub.Rows

                        db.SqlCommand("UPDATE tblStep SET PlanedStart = DateAdd('s'," & int_diff & " , PlanedStart )," & _
                                      " PlanedEnd = DateAdd('s'," & int_diff & " , PlanedEnd ) WHERE ONo = " & ONo & _
                                      " AND OPos = " & j("OPos"))

                    Next


                    ' The order span comes from the in-memory main positions of this order:
                    ' earliest PlanedStart and latest PlanedEnd.
                    Dim dvStart As DataRow() = dtOrderPos.Select("ONo = " & ONo, "PlanedStart ASC")
                    Dim dvEnd As DataRow() = dtOrderPos.Select("ONo = " & ONo, "PlanedEnd DESC")

                    db.SqlCommand("UPDATE tblOrder SET PlanedStart = '" & dvStart(0)("PlanedStart") & _
                                  "', PlanedEnd = '" & dvEnd(0)("PlanedEnd") & "' WHERE ONo = " & ONo)


                End If

            Next

        Finally
            db.Close()
        End Try

        ' Flag read elsewhere to learn that the database was changed.
        bDBChanges = True

        Me.Close()

    End Sub

    ''' <summary>
    ''' Example: a position 08:00–10:00 gives TimeDiff 2 h; setting the start to 09:15 sets the end
    ''' to 11:15. Text that fails to parse is ignored.
    ''' </summary>
    Private Sub dtPlanedStart_ValueChanged(sender As System.Object, e As System.EventArgs) Handles dtPlanedStart.ValueChanged

        Try

            Dim t As Date = dtPlanedStart.Text
            dtPlanedEnd.Text = t + TimeDiff

        Catch ex As Exception

        End Try


    End Sub

    Private Sub dtPlanedStart_Validated(sender As System.Object, e As System.EventArgs) Handles dtPlanedStart.Validated

        ' The end picker is disabled and never validates, so the end is written with the start.
        dtPlanedEnd.DataBindings("Text").WriteValue()

    End Sub

    Private Sub dgvOrdersPos_SelectionChanged(sender As System.Object, e As System.EventArgs) Handles dgvOrdersPos.SelectionChanged

        ' Reads the current row of the binding source, which follows the grid selection, to keep
        ' its duration for the start picker handler.
        Dim t1 As Date = bsOrderPos.Item(bsOrderPos.Position)("PlanedStart")
        Dim t2 As Date = bsOrderPos.Item(bsOrderPos.Position)("PlanedEnd")

        TimeDiff = t2 - t1

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        PlanedResourcesGantt.Show()
    End Sub

    Private Sub PlanningOrders_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Saves geometry: adds a row when this form has none, otherwise updates it; Rows.Add
        ' values follow Name, Height, Width, X, Y.
        Dim drSize As DataRow() = dtWindowsPos.Select("Name='" & Me.Name & "'")

        If drSize.Count = 0 Then

            dtWindowsPos.Rows.Add(Me.Name, Me.Size.Height, Me.Size.Width, Me.Location.X, Me.Location.Y)

        Else

            drSize(0).Item("Height") = Me.Size.Height
            drSize(0).Item("Width") = Me.Size.Width
            drSize(0).Item("X") = Me.Location.X
            drSize(0).Item("Y") = Me.Location.Y

        End If

    End Sub
End Class
