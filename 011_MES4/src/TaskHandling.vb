''' <summary>
''' Advances order positions through their steps on a worker thread by reading and writing the order
''' tables through one shared DbCommand. StartCyclicTaskHandling starts a thread that opens the
''' connection, runs the handlers for operation numbers 1010, 1020, 1110 and 1120 once in that
''' order, then closes it. Each handler selects positions with ResourceID 0, State below 10,
''' PlanedStart not later than now and its own operation number. It then moves them on to their next
''' step in tblStep, marks them finished or, for 1120, sends them back to their first step. Handlers
''' record their writes in bSetDbChanges, which becomes Main.bDBChanges after all four have run, and
''' Main.bAutohandling stays True until then.
''' </summary>
Public Class TaskHandling
    ''' <summary>
    ''' Worker thread, created anew on each start; CyclicTaskHandling runs on it.
    ''' </summary>
    Dim ThreadTaskHandling As Threading.Thread
    ''' <summary>
    ''' Set by any handler that wrote to the order tables; CyclicTaskHandling copies it to
    ''' Main.bDBChanges and resets it once per pass.
    ''' </summary>
    Dim bSetDbChanges As Boolean
    ''' <summary>
    ''' Connection opened and closed by CyclicTaskHandling and used by every handler, so the
    ''' handlers rely on it being open when they run.
    ''' </summary>
    Dim db As DbCommand

    ''' <summary>
    ''' Returns as soon as the thread is started, and bAutohandling is raised here so it reads True
    ''' even before the worker reaches its first handler. A failure to create or start the thread is
    ''' only shown in a message box.
    ''' </summary>
    Public Sub StartCyclicTaskHandling()
        Try
            ThreadTaskHandling = New Threading.Thread(AddressOf CyclicTaskHandling)
            ThreadTaskHandling.Start()
            Main.bAutohandling = True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs one pass, not a loop: the thread ends once the four handlers have run and the
    ''' connection is closed.
    ''' </summary>
    Private Sub CyclicTaskHandling()
        db = New DbCommand
        db.Open()

        ' The order matters within a pass: a position that 1010 moves to a 1020 step with
        ' ResourceID 0 already matches the 1020 query, so it can be handled in this same pass.
        CyclicTaskHandling_1010()
        CyclicTaskHandling_1020()
        CyclicTaskHandling_1110()
        CyclicTaskHandling_1120()

        ' Cleared only after all handlers have run, even though each handler sets it True again on
        ' entry.
        Main.bAutohandling = False
        ' bDBChanges is raised once per pass rather than once per write, and only if some handler
        ' changed rows.
        If bSetDbChanges = True Then
            Main.bDBChanges = True
            bSetDbChanges = False
        End If
        db.Close()

    End Sub
    ''' <summary>
    ''' Handles positions whose current step has operation 1010: it runs the step definition's
    ''' SqlWrite template, unblocks a sub-order position, then advances the step. It is Public but
    ''' uses the db field, so it needs the connection opened by CyclicTaskHandling.
    ''' </summary>
    Public Sub CyclicTaskHandling_1010()
        Dim sSqlCommand As String
        Dim dt As DataTable
        Dim dt2 As DataTable
        Dim dataRowCommands() As DataRow
        Dim dataRowStepDef As DataTable

        ' Each pass handles only the first row, the earliest PlanedStart. The loop ends when the
        ' query returns no rows, so every pass has to move its position out of the result. A pass
        ' that fails ends the loop too, since it would fail again on the same row.
        While (1)
            ' The join yields one row per step parameter, so one position appears several times;
            ' ordering by ParameterNo keeps its parameters in sequence.
            sSqlCommand = "SELECT tblOrderPos.ONo, tblOrderPos.Start, tblOrderPos.StepNo, tblOrderPos.OPos, tblOrderPos.WPNo, tblOrderPos.ResourceID, tblOrderPos.OpNo, tblStepParameter.ParameterNo, tblStepParameter.Parameter FROM tblOrder INNER JOIN (tblOrderPos INNER JOIN tblStepParameter ON (tblOrderPos.StepNo = tblStepParameter.StepNo) AND (tblOrderPos.ONo = tblStepParameter.ONo) AND (tblOrderPos.OPos = tblStepParameter.OPos) AND (tblOrderPos.WPNo = tblStepParameter.WPNo)) ON (tblStepParameter.ONo = tblOrder.ONo) AND (tblOrder.ONo = tblOrderPos.ONo) WHERE(((tblOrderPos.ResourceID) = 0) And ((tblOrderPos.OpNo) = 1010) And ((tblOrderPos.PlanedStart) <= Now()) And ((tblOrderPos.State) < 10) And ((tblOrder.Enabled) = True))  ORDER BY tblOrderPos.PlanedStart, tblOrderPos.OPos, tblStepParameter.ParameterNo;"
            Main.bAutohandling = True
            Try
                dt = db.SqlCommand(sSqlCommand)
                If dt.Rows.Count <> 0 Then
                    Dim ONo As Integer = CInt(dt.Rows(0).Item("ONo"))
                    Dim OPos As Integer = CInt(dt.Rows(0).Item("OPos"))
                    Dim OpNo As Integer = CInt(dt.Rows(0).Item("OpNo"))

                    ' Collects this position's parameter rows in ParameterNo order, the order
                    ' StepList below depends on.
                    dataRowCommands = dt.Select("ONo = " & ONo & "AND OPos = " & OPos & "AND OpNo = " & OpNo, "ParameterNo")
                    'Get Command Sql Instruction
                    dataRowStepDef = db.SqlCommand("Select tblStepDef.* FROM tblStepDef WHERE tblStepDef.WPNo = " & dt.Rows(0).Item("WPNo") & " AND tblStepDef.StepNo =" & dt.Rows(0).Item("StepNo"))
                    ' SqlWrite is an optional template per work plan and step; a missing column or
                    ' a null value leaves stmp empty, and the template is then skipped.
                    If dataRowStepDef.Rows.Count > 0 Then
                        Dim stmp As String = ""
                        Try
                            stmp = dataRowStepDef.Rows(0).Item("SqlWrite")
                        Catch ex As Exception

                        End Try
                        If Len(stmp) > 0 Then
                            Try
                                ' Placeholders are replaced by plain text substitution, so the
                                ' values land in the SQL unquoted.
                                stmp = stmp.Replace("#ONo", ONo)
                                stmp = stmp.Replace("#OPos", OPos)
                                stmp = stmp.Replace("#StepNo", dt.Rows(0).Item("StepNo"))
                                stmp = stmp.Replace("#ResourceID", dt.Rows(0).Item("ResourceID"))
                                stmp = stmp.Replace("#WPNo", dt.Rows(0).Item("WPNo"))
                                'Replace Parameter Tags
                                If stmp.Contains("#Parameter") Then
                                    ' Each #Parameter tag followed by a ParameterNo is replaced
                                    ' with that parameter's value, for example #Parameter2 with
                                    ' the value stored under ParameterNo 2.
                                    dt2 = db.SqlCommand("SELECT tblStepParameter.ParameterNo, tblStepParameter.Parameter FROM tblStepParameter WHERE (((tblStepParameter.ONo)=" & ONo & ") AND ((tblStepParameter.OPos)=" & OPos & ") AND ((tblStepParameter.StepNo)=" & dt.Rows(0).Item("StepNo") & "));")
                                    For Each r As DataRow In dt2.Rows
                                        stmp = stmp.Replace("#Parameter" & r.Item("ParameterNo"), r.Item("Parameter"))
                                    Next
                                End If
                                ' execute commands
                                Dim stmpArray() As String
                                ' A template may hold several statements separated by semicolons,
                                ' and each runs on its own; empty pieces and pieces containing
                                ' moveBox or #fillFifo are not executed here.
                                stmpArray = stmp.Split(";")
                                For i = 0 To stmpArray.Length - 1
                                    If Len(stmpArray(i)) > 0 AndAlso Not stmpArray(i).Contains("moveBox") AndAlso Not stmpArray(i).Contains("#fillFifo") Then
                                        db.SqlCommand(stmpArray(i))
                                    End If
                                Next
                            Catch ex As Exception
                                ' A failing template statement is only reported: the statements
                                ' before it stay applied, and the step below is still advanced.
                                MsgBox(ex.Message)
                            End Try
                        End If
                    End If
                    ' Parameter values in ParameterNo order. At least three are needed, otherwise
                    ' StepList(2) throws and the outer Catch ends the loop.
                    Dim StepList As New ArrayList
                    For i = 0 To dataRowCommands.Length - 1
                        StepList.Add(CInt(dataRowCommands(i).Item("Parameter")))
                    Next
                    Dim FirstStep As Integer = CInt(StepList(0))
                    Dim SecoundStep As Integer = CInt(StepList(1))
                    ' The third parameter names a sub-order position numbered OPos times 100 plus
                    ' that value; for OPos 2 and a parameter of 5 this unblocks position 205 of
                    ' the same order.
                    Dim NextOPosStep As Integer = StepList(2) + (OPos * 100)
                    db.SqlCommand("UPDATE tblOrderPos SET subOrderBlocked = False WHERE ONo=" & ONo & " AND OPos=" & NextOPosStep)
                    ' Reads the tblStep row that is the position's current step, to learn whether
                    ' a next step exists.
                    dt2 = db.SqlCommand("SELECT tblStep.* FROM tblOrderPos INNER JOIN tblStep ON (tblOrderPos.OPos = tblStep.OPos) AND (tblOrderPos.ONo = tblStep.ONo) WHERE (((tblStep.StepNo)=[tblOrderPos]![StepNo]) AND ((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & "));")
                    If dt2.Rows.Count <> 0 Then
                        If dt2.Rows(0).Item("NextStepNo") = 0 Then
                            ' NextStepNo 0 marks the last step: the position gets State 100 and an
                            ' End time, and StepNo, ResourceID and OpNo are zeroed, so none of
                            ' these handler queries matches it again.
                            db.SqlCommand("UPDATE tblOrderPos SET tblOrderPos.StepNo = 0, tblOrderPos.End = NOW(), tblOrderPos.State = 100, tblOrderPos.ResourceID = 0, tblOrderPos.OpNo = 0 WHERE ((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & ") ;")
                            ''*** I do change an table give messagebox to Handling becauseof the actuelisation of Table and Texboxes
                            bSetDbChanges = True
                        Else
                            ' Copies StepNo, ResourceID and OpNo from the step named by the
                            ' current step's NextStepNo and sets State to 1; this moves the row
                            ' out of the 1010 result unless the next step is again 1010 with
                            ' ResourceID 0.
                            db.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep ON (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) SET tblOrderPos.StepNo = tblStep.[StepNo], tblOrderPos.State = 1, tblOrderPos.ResourceID = tblStep.[ResourceID], tblOrderPos.OpNo = tblStep.[OpNo] WHERE (((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & ") AND ((tblStep.StepNo)=(SELECT NextStepNo FROM tblStep WHERE ONo= " & ONo & " AND OPos =  " & OPos & " AND StepNo = tblOrderPos.StepNo)));")

                            ''*** I do change an table give messagebox to Handling becauseof the actualisatino of Table and Texboxes
                            bSetDbChanges = True
                        End If
                    End If
                Else
                    Exit While
                End If
                ' Yields briefly between passes.
                Threading.Thread.Sleep(1)

                Catch ex As Exception
                    MsgBox(ex.Message)
                    Exit While
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Handles positions at operation 1020, which wait for a sub-order position to finish before
    ''' moving on, and archives the whole order when its last position completes. Every matching row
    ''' is visited in one call, and a position whose sub-order is still running is left for a later
    ''' pass.
    ''' </summary>
    Private Sub CyclicTaskHandling_1020()
        Dim sSqlCommand As String
        Dim dt As DataTable
        Dim dt2 As DataTable
        Dim dt3 As DataTable
        Dim dataRowCommands() As DataRow

        ' There is no tblOrder join here, so positions of disabled orders are included, unlike in
        ' 1010 and 1120.
        sSqlCommand = "SELECT tblOrderPos.ONo, tblOrderPos.OPos, tblOrderPos.WPNo, tblOrderPos.ResourceID, tblOrderPos.OpNo, tblStepParameter.ParameterNo, tblStepParameter.Parameter FROM tblOrderPos INNER JOIN tblStepParameter ON (tblOrderPos.WPNo = tblStepParameter.WPNo) AND (tblOrderPos.OPos = tblStepParameter.OPos) AND (tblOrderPos.ONo = tblStepParameter.ONo) AND (tblOrderPos.StepNo = tblStepParameter.StepNo) WHERE(((tblOrderPos.ResourceID) = 0) And ((tblOrderPos.OpNo) = 1020) And ((tblOrderPos.PlanedStart) <= Now()) And ((tblOrderPos.State) < 10)) ORDER BY tblOrderPos.PlanedStart, tblOrderPos.Start, tblOrderPos.OPos, tblStepParameter.ParameterNo;"
        Main.bAutohandling = True
        ' Any exception ends the call without a message and leaves the remaining rows for the next
        ' pass.
        Try
            dt = db.SqlCommand(sSqlCommand)
            If dt.Rows.Count <> 0 Then
                For j = 0 To dt.Rows.Count - 1
                    Dim ONo As Integer = CInt(dt.Rows(j).Item("ONo"))
                    Dim OPos As Integer = CInt(dt.Rows(j).Item("OPos"))
                    Dim OpNo As Integer = CInt(dt.Rows(j).Item("OpNo"))

                    dataRowCommands = dt.Select("ONo = " & ONo & "AND OPos = " & OPos & "AND OpNo = " & OpNo, "ParameterNo")
                    Dim StepList As New ArrayList
                    For i = 0 To dataRowCommands.Length - 1
                        StepList.Add(CInt(dataRowCommands(i).Item("Parameter")))
                    Next
                    ' The first parameter gives the sub-order position: OPos 3 with a parameter of
                    ' 2 refers to position 302.
                    Dim NextOPosStep As Integer = StepList(0) + (OPos * 100)

                    dt3 = db.SqlCommand("SELECT * FROM tblOrderPos WHERE ONo = " & ONo & " AND OPos = " & NextOPosStep)


                    ' If no such sub-order position exists, the step is advanced at once in the
                    ' Else branch below.
                    If dt3.Rows.Count > 0 Then
                        ' A sub-order position counts as done above 90, which the finish branch
                        ' reaches by setting State 100; at 90 or below nothing happens and the
                        ' position is checked again on the next pass.
                        If dt3.Rows(0).Item("State") > 90 Then
                            dt2 = db.SqlCommand("SELECT tblStep.* FROM tblOrderPos INNER JOIN tblStep ON (tblOrderPos.OPos = tblStep.OPos) AND (tblOrderPos.ONo = tblStep.ONo) WHERE (((tblStep.StepNo)=[tblOrderPos]![StepNo]) AND ((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & "));")
                            If dt2.Rows.Count <> 0 Then
                                If dt2.Rows(0).Item("NextStepNo") = 0 Then
                                    db.SqlCommand("UPDATE tblOrderPos SET tblOrderPos.StepNo = 0, tblOrderPos.End = NOW(), tblOrderPos.State = 100, tblOrderPos.ResourceID = 0, tblOrderPos.OpNo = 0 WHERE ((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & ") ;")
                                    '''*** I do change an table give messagebox to Handling becauseof the actuelisation of Table and Texboxes
                                    Dim dtt As DataTable = db.SqlCommand("Select * FROM tblOrderPos WHERE State < 90 AND ONo=" & ONo & ";")
                                    ' This position was set to 100 just above, so only other
                                    ' positions still below 90 keep the order open; zero rows
                                    ' means the whole order is done.
                                    If dtt.Rows.Count = 0 Then
                                        db.SqlCommand("UPDATE tblOrder SET tblOrder.State = 100, tblOrder.End = NOW() WHERE tblOrder.ONo=" & ONo)

                                        ' The copies come before the deletes, because deleting
                                        ' first would leave nothing to copy into the tblFin
                                        ' tables.
                                        db.SqlCommand("Insert Into tblFinOrder (ONo) Select * FROM tblOrder WHERE ONo=" & ONo)
                                        db.SqlCommand("Insert Into tblFinOrderPos (ONo) Select * FROM tblOrderPos WHERE ONo=" & ONo)
                                        db.SqlCommand("Insert Into tblFinStep (ONo) Select * FROM tblStep WHERE ONo=" & ONo)
                                        db.SqlCommand("Insert Into tblFinStepParameter (ONo) Select * FROM tblStepParameter WHERE ONo=" & ONo)

                                        ' Removing the order from the active tables drops all its
                                        ' positions from every handler query.
                                        db.SqlCommand("DELETE FROM tblOrder WHERE ONo=" & ONo)
                                        db.SqlCommand("DELETE FROM tblOrderPos WHERE ONo=" & ONo)
                                        db.SqlCommand("DELETE FROM tblStepParameter WHERE ONo=" & ONo)
                                        db.SqlCommand("DELETE FROM tblStep WHERE ONo=" & ONo)


                                    End If
                                    ''*** I do change an table give messagebox to Handling becauseof the actuelisation of Table and Texboxes
                                    bSetDbChanges = True
                                Else
                                    db.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep ON (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) SET tblOrderPos.StepNo = tblStep.[StepNo], tblOrderPos.State = 1, tblOrderPos.ResourceID = tblStep.[ResourceID], tblOrderPos.OpNo = tblStep.[OpNo] WHERE (((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & ") AND ((tblStep.StepNo)=(SELECT NextStepNo FROM tblStep WHERE ONo= " & ONo & " AND OPos =  " & OPos & " AND StepNo = tblOrderPos.StepNo)));")
                                    ''*** I do change an table give messagebox to Handling becauseof the actuelisation of Table and Texboxes
                                    bSetDbChanges = True
                                End If
                            End If
                        End If
                    Else

                        ' With no sub-order position to wait for, the step advances without a
                        ' state check.
                        db.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep ON (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) SET tblOrderPos.StepNo = tblStep.[StepNo], tblOrderPos.State = 1, tblOrderPos.ResourceID = tblStep.[ResourceID], tblOrderPos.OpNo = tblStep.[OpNo] WHERE (((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & ") AND ((tblStep.StepNo)=(SELECT NextStepNo FROM tblStep WHERE ONo= " & ONo & " AND OPos =  " & OPos & " AND StepNo = tblOrderPos.StepNo)));")
                        ''*** I do change an table give messagebox to Handling becauseof the actuelisation of Table and Texboxes
                        bSetDbChanges = True
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Handles timed steps at operation 1110. The first visit stamps the step's Start, and later
    ''' visits advance the step once the first parameter, in seconds, has elapsed since then. An
    ''' order still at State 0 is marked as started here.
    ''' </summary>
    Private Sub CyclicTaskHandling_1110()
        Main.bAutohandling = True

        Dim sSqlCommand As String
        Dim dt As DataTable
        Dim dt2 As DataTable
        Dim dataRowCommands() As DataRow
        Dim StartTime As DateTime = Nothing

        ' tblOrder.State is selected so that an order can be marked as started when it reaches a
        ' timed step.
        sSqlCommand = "SELECT tblOrderPos.ONo, tblOrderPos.OPos, tblOrderPos.WPNo, tblOrderPos.ResourceID, tblOrderPos.OpNo, tblStepParameter.ParameterNo, tblStepParameter.Parameter, tblOrder.State FROM tblOrder INNER JOIN (tblOrderPos INNER JOIN tblStepParameter ON (tblOrderPos.StepNo = tblStepParameter.StepNo) AND (tblOrderPos.ONo = tblStepParameter.ONo) AND (tblOrderPos.OPos = tblStepParameter.OPos) AND (tblOrderPos.WPNo = tblStepParameter.WPNo)) ON tblOrder.ONo = tblOrderPos.ONo WHERE (((tblOrderPos.ResourceID)=0) AND ((tblOrderPos.OpNo)=1110) AND ((tblOrderPos.PlanedStart)<=Now()) AND ((tblOrderPos.State)<10)) ORDER BY tblOrderPos.Start, tblOrderPos.PlanedStart, tblOrderPos.OPos, tblStepParameter.ParameterNo;"
        ' An exception, such as a current step with no tblStep row, ends the call without a
        ' message and skips the remaining rows.
        Try
            dt = db.SqlCommand(sSqlCommand)
            If dt.Rows.Count <> 0 Then

                For j = 0 To dt.Rows.Count - 1
                    Dim ONo As Integer = CInt(dt.Rows(j).Item("ONo"))
                    Dim OPos As Integer = CInt(dt.Rows(j).Item("OPos"))
                    Dim OpNo As Integer = CInt(dt.Rows(j).Item("OpNo"))


                    ' Start of the position's current step, which stays null until the first visit
                    ' below stamps it.
                    dt2 = db.SqlCommand("SELECT tblStep.Start FROM tblOrderPos INNER JOIN tblStep ON (tblOrderPos.StepNo = tblStep.StepNo) AND (tblOrderPos.OPos = tblStep.OPos) AND (tblOrderPos.ONo = tblStep.ONo) WHERE (((tblStep.ONo)= " & ONo & ") AND ((tblStep.OPos)= " & OPos & "));")


                    If dt(j).Item("state") = 0 Then
                        ' Only an order still at State 0 is set to 1 with a start time, so later
                        ' visits keep the first time.
                        db.SqlCommand("UPDATE tblOrder SET tblOrder.State = 1, tblOrder.Start = NOW() WHERE tblOrder.ONo= " & ONo.ToString)
                    End If

                    ' A null Start turns into an empty string and marks the first visit; this pass
                    ' only stamps the times and does not advance.
                    If dt2.Rows(0).Item("Start").ToString = "" Then
                        ' The position's own Start is set only while it is still empty, so it
                        ' keeps the earliest time.
                        If db.SqlCommand("SELECT tblOrderPos.Start, tblOrderPos.ONo, tblOrderPos.OPos FROM tblOrderPos WHERE (((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & "));")(0).Item("Start").ToString = "" Then
                            db.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep ON (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) SET tblOrderPos.[Start] = now() WHERE (((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & ")) ")
                        End If
                        db.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep ON (tblOrderPos.StepNo = tblStep.StepNo) AND (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) SET tblStep.[Start] = Now() WHERE (((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & "));")
                        bSetDbChanges = True
                    Else
                        StartTime = CDate(dt2.Rows(0).Item("Start"))

                        dataRowCommands = dt.Select("ONo = " & ONo & "AND OPos = " & OPos & "AND OpNo = " & OpNo, "ParameterNo")
                        Dim StepList As New ArrayList
                        For i = 0 To dataRowCommands.Length - 1
                            StepList.Add(CInt(dataRowCommands(i).Item("Parameter")))
                        Next


                        ' The wait time in seconds comes from the first parameter: with a step
                        ' Start of 10:00:00 and a value of 30, the step ends on the first pass at
                        ' or after 10:00:30.
                        Dim SecoundStep As Integer = CInt(StepList(0))
                        Dim NewDate As DateTime = StartTime
                        NewDate = NewDate.AddSeconds(SecoundStep)
                        If Now >= NewDate Then
                            Dim dt3 As DataTable = db.SqlCommand("SELECT tblStep.* FROM tblOrderPos INNER JOIN tblStep ON (tblOrderPos.OPos = tblStep.OPos) AND (tblOrderPos.ONo = tblStep.ONo) WHERE (((tblStep.StepNo)=[tblOrderPos]![StepNo]) AND ((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & "));")
                            If dt3.Rows.Count <> 0 Then
                                ' The step's End is stamped before the position moves on, because
                                ' this join uses the current StepNo and would hit the next step
                                ' afterwards.
                                db.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep ON (tblOrderPos.StepNo = tblStep.StepNo) AND (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) SET tblStep.[End] = Now() WHERE (((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & "));")
                                bSetDbChanges = True
                                If dt3.Rows(0).Item("NextStepNo") = 0 Then
                                    db.SqlCommand("UPDATE tblOrderPos SET tblOrderPos.StepNo = 0, tblOrderPos.End = NOW(), tblOrderPos.State = 100, tblOrderPos.ResourceID = 0, tblOrderPos.OpNo = 0 WHERE ((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & ") ;")
                                    ''*** I do change an table give messagebox to Handling becauseof the actualisatino of Table and Texboxes
                                    bSetDbChanges = True
                                Else
                                    db.SqlCommand("UPDATE tblOrderPos INNER JOIN tblStep ON (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) SET tblOrderPos.StepNo = tblStep.[StepNo], tblOrderPos.State = 1, tblOrderPos.ResourceID = tblStep.[ResourceID], tblOrderPos.OpNo = tblStep.[OpNo] WHERE (((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & ") AND ((tblStep.StepNo)=(SELECT NextStepNo FROM tblStep WHERE ONo= " & ONo & " AND OPos =  " & OPos & " AND StepNo = tblOrderPos.StepNo)));")
                                    ''*** I do change an table give messagebox to Handling becauseof the actualisatino of Table and Texboxes
                                    bSetDbChanges = True
                                End If
                            End If
                        End If
                    End If


                Next

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Handles operation 1120 by sending the position back to its first step and freeing its
    ''' carrier. Positions are taken one at a time, earliest PlanedStart first, until none match.
    ''' </summary>
    Private Sub CyclicTaskHandling_1120()
        Dim sSqlCommand As String
        Dim dt As DataTable
        Dim dt2 As DataTable
        While (1)
            Try
                'get OPos of Order which has actualy the OpNo of veryfy box location
                sSqlCommand = "SELECT tblOrderPos.ONo, tblOrderPos.Start, tblOrderPos.OPos, tblOrderPos.WPNo, tblOrderPos.ResourceID, tblOrderPos.OpNo FROM tblOrder INNER JOIN tblOrderPos ON tblOrder.ONo = tblOrderPos.ONo WHERE (((tblOrderPos.ResourceID)=0) AND ((tblOrderPos.OpNo)=1120) AND ((tblOrderPos.PlanedStart)<=Now()) AND ((tblOrderPos.State)<10) AND ((tblOrder.Enabled)=True)) ORDER BY tblOrderPos.PlanedStart, tblOrderPos.OPos;"
                Main.bAutohandling = True

                dt = db.SqlCommand(sSqlCommand)
                If dt.Rows.Count <> 0 Then
                    Dim ONo As Integer = CInt(dt.Rows(0).Item("ONo"))
                    Dim OPos As Integer = CInt(dt.Rows(0).Item("OPos"))
                    Dim OpNo As Integer = CInt(dt.Rows(0).Item("OpNo"))

                    ' The step flagged FirstStep defines where the position restarts.
                    dt2 = db.SqlCommand("SELECT tblStep.StepNo,tblStep.OpNo, tblStep.ResourceID FROM tblStep WHERE (((tblStep.ONo)=" & ONo & ") AND ((tblStep.OPos)=" & OPos & ") AND ((tblStep.FirstStep)=True));")

                    If dt2.Rows.Count > 0 Then
                        ' The new OpNo takes the row out of this query, which lets the loop end;
                        ' Start is cleared so that 1110 stamps it again on its next first visit.
                        db.SqlCommand("UPDATE tblOrderPos SET tblOrderPos.StepNo = " & dt2(0).Item("StepNo") & ", tblOrderPos.State = 0, tblOrderPos.OpNo = " & dt2(0).Item("OpNo") & ", tblOrderPos.Start = Null, tblOrderPos.ResourceID = " & dt2(0).Item("ResourceID") & " WHERE (((tblOrderPos.ONo)=" & ONo & ") AND ((tblOrderPos.OPos)=" & OPos & "));")
                        ' Any carrier still bound to this position is released by zeroing its ONo
                        ' and OPos.
                        db.SqlCommand("UPDATE tblCarrier SET tblCarrier.ONo = 0, tblCarrier.OPos = 0 WHERE (((tblCarrier.ONo)=" & ONo & ") AND ((tblCarrier.OPos)=" & OPos & "));")
                    End If
                    ''*** I do change an table give messagebox to Handling becauseof the actuelisation of Table and Texboxes
                    bSetDbChanges = True
                Else
                    Exit While
                End If
            Catch ex As Exception
                ' Errors end the loop without a message, unlike in 1010.
                Exit While
            End Try
            ' Yields briefly between passes.
            Threading.Thread.Sleep(1)
        End While
    End Sub


End Class
