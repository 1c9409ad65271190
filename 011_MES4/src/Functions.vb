' Creates and removes production orders and sends buffer event messages to PLCs.
' InitTablesForOrders loads step, parameter, resource and part definitions into the class's
' DataTable fields, together with empty order-position, step and step-parameter tables.
' createOrderWithOutParameters fills those empty tables in memory, calls calculateTimes to plan
' start and end times, writes the rows to the database and empties the tables again, so
' InitTablesForOrders must run first on the same instance. GenerateOrdersCyclic checks the
' automatic-order rules and creates orders through OrderManagement. The delete methods remove
' order rows and reset references to them, and EventBuf sends a 30-byte message to each PLC booked
' on a buffer.
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.Win32
Imports System.Threading.Tasks
Imports System.Net.Mail
Public Class Functions
    ''' <summary>
    ''' Working copies of order positions, steps and step parameters for the order being built. They
    ''' are loaded with an ONo=0 filter and then emptied, so they hold only the column layout until
    ''' createOrderWithOutParameters adds rows.
    ''' </summary>
    Private dtOrderPos As DataTable
    Private dtSteps As DataTable
    Private dtStepsParameter As DataTable
    ''' <summary>
    ''' Rows of tblResourceOperation, looked up by ResourceID and OpNo to get WorkingTime and
    ''' OffsetTime in seconds.
    ''' </summary>
    Private dtResWT As DataTable
    ''' <summary>
    ''' Rows of tblResource, read for the ParallelProcessing flag of a resource.
    ''' </summary>
    Private dtResources As DataTable
    ''' <summary>
    ''' Step definitions per WPNo, used as the template that is copied into dtSteps for each order
    ''' position.
    ''' </summary>
    Private dtDefSteps As DataTable
    Private dtDefStepsParameter As DataTable
    ''' <summary>
    ''' Parts table, used to find the WPNo of a PNo when the caller passes WPNo 0.
    ''' </summary>
    Private dtParts As DataTable
    ''' <summary>
    ''' Set by calculateTimes to the offset time reached after planning the first step of the last
    ''' position.
    ''' </summary>
    Private PosOffsetTime As DateTime
    Private dtWorkingTimes As DataTable


    ''' <summary>
    ''' Must run before createOrderWithOutParameters, which adds rows to these tables by position in
    ''' the column order selected here.
    ''' </summary>
    Public Sub InitTablesForOrders()
        Dim db As DbCommand = New DbCommand

        db.Open()

        dtDefStepsParameter = db.SqlCommand("SELECT tblStepParameterDef.WPNo, tblStepParameterDef.StepNo, tblStepParameterDef.ParameterNo, tblStepParameterDef.Parameter, tblStepParameterDef.ParameterType FROM tblStepParameterDef;")
        dtDefSteps = db.SqlCommand("SELECT tblStepDef.WPNo, tblStepDef.StepNo, tblStepDef.Description, tblStepDef.OpNo, tblStepDef.NextStepNo, tblStepDef.FirstStep, tblStepDef.ErrorStepNo, tblStepDef.NewPNo, tblStepDef.OpNoType, tblStepDef.ResourceID, tblStepDef.TransportTime FROM tblStepDef;")
        ' Filtering on ONo 0 keeps the load small. The rows are cleared afterwards, so only the
        ' schema is kept.
        dtOrderPos = db.SqlCommand("SELECT tblOrderPos.ONo, tblOrderPos.OPos, tblOrderPos.PlanedStart, tblOrderPos.PlanedEnd, tblOrderPos.WPNo, tblOrderPos.StepNo, tblOrderPos.MainOPos, tblOrderPos.State, tblOrderPos.ResourceID, tblOrderPos.OpNo, tblOrderPos.WONo, tblOrderPos.PNo, tblOrderPos.subOrderBlocked FROM tblOrderPos WHERE (((tblOrderPos.ONo)=0));")
        dtSteps = db.SqlCommand("SELECT tblStep.WPNo, tblStep.StepNo, tblStep.ONo, tblStep.OPos, tblStep.Description, tblStep.OpNo, tblStep.NextStepNo, tblStep.FirstStep, tblStep.ErrorStepNo, tblStep.NewPNo, tblStep.PlanedStart, tblStep.PlanedEnd, tblStep.OpNoType, tblStep.ResourceID, tblStep.TransportTime FROM tblStep WHERE (((tblStep.ONo)=0));")
        dtStepsParameter = db.SqlCommand("SELECT tblStepParameter.WPNo, tblStepParameter.StepNo, tblStepParameter.ONo, tblStepParameter.OPos, tblStepParameter.ParameterNo, tblStepParameter.Parameter FROM tblStepParameter WHERE (((tblStepParameter.ONo)=0));")
        dtResWT = db.SqlCommand("SELECT * FROM tblResourceOperation")
        dtResources = db.SqlCommand("SELECT * FROM tblResource")
        dtParts = db.SqlCommand("SELECT * FROM tblParts")
        db.Close()

        ' Clearing makes sure no rows that already exist with ONo 0 are written out again as part
        ' of a new order.
        dtOrderPos.Rows.Clear()
        dtSteps.Rows.Clear()
        dtStepsParameter.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Builds one order with Quantity positions for a part, all sharing the reserved order number,
    ''' and writes it to the database.
    ''' </summary>
    Public Sub createOrderWithOutParameters(ByVal PNo As Integer, ByVal WPNo As Integer, ByVal Quantity As Integer, ByVal Enabled As Boolean)
        Dim iTmpValue As Integer

        ' Takes the current NextONo as this order's number before the counter is moved on.
        iTmpValue = CInt(Main.dtConfigONo.Rows(0)("NextONo"))

        ' Advances the counter by Step, or wraps it to minONo. Example: with NextONo 1999, Step 1
        ' and maxONo 2000, the sum 2000 is not below 2000, so NextONo becomes minONo while this
        ' order keeps 1999. A NextONo below minONo is also reset to minONo.
        If ((Main.dtConfigONo.Rows(0)("NextONo") + Main.dtConfigONo.Rows(0)("Step")) < Main.dtConfigONo.Rows(0)("maxONo")) And (Main.dtConfigONo.Rows(0)("NextONo") >= Main.dtConfigONo.Rows(0)("minONo")) Then
            Main.dtConfigONo.Rows(0)("NextONo") = Main.dtConfigONo.Rows(0)("NextONo") + Main.dtConfigONo.Rows(0)("Step")
        Else
            Main.dtConfigONo.Rows(0)("NextONo") = Main.dtConfigONo.Rows(0)("minONo")
        End If


        ' WPNo 0 means the work plan comes from the part. If no part row matches, the lookup
        ' fails, the error is ignored and WPNo stays 0.
        If WPNo = 0 Then
            Try
                WPNo = dtParts.Select("PNo = " & CStr(PNo))(0)("WPNo")
            Catch ex As Exception
            End Try
        End If

        Dim dr_DefSteps = dtDefSteps.Select("WPNo = " & CStr(WPNo))
        Dim dr_DefStepsParameter = dtDefStepsParameter.Select("WPNo = " & CStr(WPNo))
        ' The first-step definition gives each new position its starting StepNo, ResourceID and
        ' OpNo. At least one such row is needed, or the index (0) below throws.
        Dim dr_DefFirstStep = dtDefSteps.Select("WPNo = " & CStr(WPNo) & " AND FirstStep =  TRUE")

        Dim OPos As Integer

        ' Both values hold the current moment as text. They go into tblOrder unchanged, and
        ' calculateTimes replaces the per-position times.
        Dim PlanedStart As String = Now()
        Dim PlanedEnd As String = Now

        Dim State As Integer = 0

        Dim MainOPos As Integer = 0
        Dim ResourceId As Integer = dr_DefFirstStep(0)("ResourceID")
        Dim StepNo As Integer = dr_DefFirstStep(0)("StepNo")
        Dim OpNo As Integer = dr_DefFirstStep(0)("OpNo")
        Dim WONo As Integer = 0

        ' Positions are numbered from 1. Example: Quantity 3 gives OPos 1, 2 and 3, and each gets
        ' its own copy of every step and parameter of the work plan. With Quantity 0, only the
        ' tblOrder row is written.
        For OPos = 0 To Quantity - 1 Step 1

            Dim OPosTmp As Integer = OPos + 1

            ' Values must follow the column order of the SELECT in InitTablesForOrders. MainOPos 0
            ' makes calculateTimes treat each position as a main position.
            dtOrderPos.Rows.Add(iTmpValue, OPosTmp, PlanedStart, PlanedEnd, WPNo, StepNo, MainOPos, State, ResourceId, OpNo, WONo, PNo, False)

            For Each row As DataRow In dr_DefSteps
                dtSteps.Rows.Add(WPNo, row("StepNo"), iTmpValue, OPosTmp, row("Description"), row("OpNo"), row("NextStepNo"), row("FirstStep"), row("ErrorStepNo"), row("NewPNo"), PlanedStart, PlanedEnd, row("OpNoType"), row("ResourceID"), row("TransportTime"))
            Next

            For Each row As DataRow In dr_DefStepsParameter
                dtStepsParameter.Rows.Add(WPNo, row("StepNo"), iTmpValue, OPosTmp, row("ParameterNo"), row("Parameter"))
            Next

        Next

        ' Must run before the inserts, because it overwrites PlanedStart and PlanedEnd on the
        ' dtOrderPos and dtSteps rows that are written below.
        calculateTimes()

        Dim db As DbCommand = New DbCommand
        db.Open()
        Try
            Dim BlockSize As Integer = dtOrderPos.Rows.Count * 20
            ' Enabled is turned into the text True or False by CStr. The order's Release time is
            ' set to its planned start.
            db.SqlCommand("INSERT INTO tblOrder(ONo, PlanedStart, PlanedEnd, CNo, State, Enabled, Release) VALUES(" & CStr(iTmpValue) & ", '" & PlanedStart & "', '" & PlanedEnd & "', 0, 0, " & CStr(Enabled) & ", '" & PlanedStart & "' )")
            For Each row As DataRow In dtOrderPos.Rows
                ' State and WONo are always written as 0, whatever the in-memory rows hold.
                db.SqlCommand("INSERT INTO tblOrderPos(ONo, OPos, PlanedStart, PlanedEnd, WPNo, StepNo, MainOPos, State, ResourceID, OpNo, WONo, PNo, subOrderBlocked) VALUES(" & CStr(iTmpValue) & ", " & row("OPos") & ", '" & row("PlanedStart") & "', '" & row("PlanedEnd") & "', " & row("WPNo") & ", " & row("StepNo") & ", " & row("MainOPos") & ", 0, " & row("ResourceID") & ", " & row("OpNo") & ", 0, " & row("PNo") & ", " & row("subOrderBlocked") & ")")
            Next
            For Each row As DataRow In dtSteps.Rows
                ' Single quotes in the description are doubled so that the text stays inside its
                ' SQL string literal.
                db.SqlCommand("INSERT INTO tblStep(WPNo, StepNo, ONo, OPos, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, PlanedStart, PlanedEnd, OpNoType, ResourceID, TransportTime) VALUES(" & row("WPNo") & ", " & row("StepNo") & ", " & iTmpValue & ", " & row("OPos") & ", '" & Replace(row("Description").ToString(), "'", "''") & "', " & row("OpNo") & ", " & row("NextStepNo") & ", " & row("FirstStep") & ", " & row("ErrorStepNo") & ", " & row("NewPNo") & ", '" & row("PlanedStart") & "', '" & row("PlanedEnd") & "' , " & row("OpNoType") & ", " & row("ResourceID") & ", " & row("TransportTime") & ")")
            Next
            For Each row As DataRow In dtStepsParameter.Rows
                ' Parameter is inserted without quotes, so its value must read as a number in SQL.
                db.SqlCommand("INSERT INTO tblStepparameter(WPNo, StepNo, ONo, OPos, ParameterNo, Parameter) VALUES(" & row("WPNo") & ", " & row("StepNo") & ", " & iTmpValue & ", " & row("OPos") & ", " & row("ParameterNo") & ", " & row("Parameter") & ")")
            Next

            ' The tables are cleared only after every insert has succeeded. After a failure their
            ' rows stay in the shared tables.
            dtOrderPos.Rows.Clear()
            dtSteps.Rows.Clear()
            dtStepsParameter.Rows.Clear()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        db.Close()
    End Sub

    ''' <summary>
    ''' Plans start and end times for every position in dtOrderPos, one after another, by walking
    ''' each position's step chain through NextStepNo. All durations are seconds taken from dtResWT.
    ''' Any error ends the planning quietly, and rows already updated keep their new times.
    ''' </summary>
    Private Sub calculateTimes()
        Dim gStepNo As Integer
        Dim gResourceId As Integer
        Dim gOpNo As Integer
        Dim MoldingStart As DateTime
        Dim offsetTime As DateTime
        Dim plannedEnd As DateTime
        Dim gWorkingTime As Integer = 0
        Dim gOPos As Integer
        Dim firstSubOrderEnd As DateTime
        Dim lastEnd As DateTime = Now
        Dim InOut As Boolean

        Try
            ' offsetTime is the earliest start for the next position. After the first step of each
            ' position it moves forward by that step's WorkingTime, or by OffsetTime when the
            ' resource has ParallelProcessing. Example: with WorkingTime 60 and OffsetTime 20, the
            ' second position starts 20 s after the first on a parallel resource, otherwise 60 s
            ' after it.
            offsetTime = Now()

            For Each dr_OrderPos As DataRow In dtOrderPos.Rows
                InOut = True
                dr_OrderPos("PlanedStart") = offsetTime
                'Nur ausgabepositionen sind von reihenfolge der aufträge abhängig
                Dim dr_Step As DataRow() = dtSteps.Select("OPos = " & dr_OrderPos("OPos") & " AND FirstStep = TRUE")
                ' dr_Step starts as the position's first step. The loop below replaces it with
                ' each following step.
                gStepNo = dr_Step(0)("StepNo")
                gResourceId = dr_Step(0)("ResourceID")
                gOpNo = dr_Step(0)("OpNo")
                plannedEnd = dr_OrderPos("PlanedStart")
                gOPos = dr_OrderPos("OPos")
                'Eingabepositionen
                Dim dr_FirstStep As DataRow() = dtSteps.Select("OPos=" & gOPos & " AND FirstStep = True")
                Dim gWorkingTimeTmp As Integer = 0
                MoldingStart = dr_OrderPos("PlanedStart")

                Dim MainOPos As Integer = dr_OrderPos("MainOPos")

                ' MainOPos greater than 0 marks a sub-order position whose OPos is MainOPos*100
                ' plus a sub index. Example: MainOPos 2 and OPos 203 give SubOrderOPos 3. The
                ' position then starts at the PlanedStart of the main position's step whose
                ' parameter 3 equals 3.
                If MainOPos > 0 Then
                    Dim SubOrderOPos As Integer
                    Dim SubOrderStepNo As Integer
                    SubOrderOPos = gOPos - (MainOPos * 100)

                    SubOrderStepNo = CInt(dtStepsParameter.Select("OPos=" & MainOPos & "AND ParameterNo=3 AND Parameter=" & SubOrderOPos)(0)("StepNo"))

                    MoldingStart = CDate(dtSteps.Select("OPos=" & MainOPos & "AND StepNo=" & SubOrderStepNo)(0)("PlanedStart"))
                    dr_OrderPos("PlanedStart") = MoldingStart
                Else
                    dr_OrderPos("PlanedStart") = offsetTime
                End If

                ' When the first step has OpNo 1010, its duration is the summed time of a
                ' sub-order instead of a single resource time.
                If dr_FirstStep(0)("OpNo") = 1010 Then
                    Dim SubStepNo As Integer = dr_FirstStep(0)("StepNo")
                    Dim dr_ParameterRows As DataRow() = dtStepsParameter.Select("OPos=" & gOPos & " AND StepNo = " & SubStepNo)
                    ' The third parameter row of the step (index 2) gives the sub index. Example:
                    ' OPos 1 with parameter 4 gives sub-order OPos 104.
                    Dim SubOPos As Integer = (gOPos * 100) + dr_ParameterRows(2)("Parameter")
                    gWorkingTime = SumWorkingTime(SubOPos)
                    plannedEnd = MoldingStart.AddSeconds(gWorkingTime)
                    dr_FirstStep(0)("PlanedEnd") = plannedEnd
                    dr_FirstStep(0)("PlanedStart") = MoldingStart

                    ' The first step of the sub-order decides which resource and operation set the
                    ' offset for the next position.
                    Dim dr_LastStep As DataRow() = dtSteps.Select("FirstStep = TRUE AND OPos =" & SubOPos)

                    Dim dr_ResWtRow As DataRow() = dtResources.Select("ResourceID =" & dr_LastStep(0)("ResourceID"))

                    gResourceId = dr_LastStep(0)("ResourceID")
                    gOpNo = dr_LastStep(0)("OpNo")
                    'For Injection with parallel processing
                    If dr_ResWtRow(0)("ParallelProcessing") Then
                        Dim dr_ResOpRows As DataRow() = dtResWT.Select("ResourceID =" & dr_LastStep(0)("ResourceID") & " AND OpNo =" & dr_LastStep(0)("OpNo"))
                        Dim iOffsetTime As Integer = dr_ResOpRows(0)("OffsetTime")
                        offsetTime = MoldingStart.AddSeconds(iOffsetTime)
                        plannedEnd = MoldingStart.AddSeconds(dr_ResOpRows(0)("WorkingTime"))
                        'Injection without parallel processing
                    Else
                        Dim dr_ResOpRows As DataRow() = dtResWT.Select("ResourceID =" & dr_LastStep(0)("ResourceID") & " AND OpNo =" & dr_LastStep(0)("OpNo"))
                        offsetTime = MoldingStart.AddSeconds(dr_ResOpRows(0)("WorkingTime"))
                        plannedEnd = MoldingStart.AddSeconds(dr_ResOpRows(0)("WorkingTime"))
                    End If
                Else
                    'Select the WorkingTime for the Resource and the Operation
                    gWorkingTimeTmp = dtResWT.Select("ResourceID=" & dr_Step(0)("ResourceID") & " AND OpNo=" & dr_Step(0)("OpNo"))(0)("WorkingTime")
                    plannedEnd = MoldingStart.AddSeconds(gWorkingTimeTmp)
                    dr_Step(0)("PlanedEnd") = plannedEnd
                    dr_Step(0)("PlanedStart") = MoldingStart
                    gResourceId = dr_Step(0)("ResourceID")
                    gOpNo = dr_Step(0)("OpNo")
                    'Injectionsmaschine Parallele Bearbeitung
                    If dtResources.Select("ResourceID =" & dr_Step(0)("ResourceID"))(0)("ParallelProcessing") Then
                        Dim dr_ResWtRow As DataRow() = dtResWT.Select("ResourceID =" & dr_Step(0)("ResourceID") & " AND OpNo =" & dr_Step(0)("OpNo"))
                        offsetTime = MoldingStart.AddSeconds(dr_ResWtRow(0)("OffsetTime"))
                        plannedEnd = MoldingStart.AddSeconds(dr_ResWtRow(0)("WorkingTime"))
                        'alle anderen Maschinen und Operationen
                    Else
                        Dim dr_ResWtRow As DataRow() = dtResWT.Select("ResourceID =" & dr_Step(0)("ResourceID") & " AND OpNo =" & dr_Step(0)("OpNo"))
                        offsetTime = MoldingStart.AddSeconds(dr_ResWtRow(0)("WorkingTime"))
                        plannedEnd = MoldingStart.AddSeconds(dr_ResWtRow(0)("WorkingTime"))
                    End If
                End If
                ' firstSubOrderEnd tracks when the resource of the previous step becomes free. A
                ' following step on the same resource starts from it.
                firstSubOrderEnd = offsetTime
                PosOffsetTime = offsetTime
                'Ausgabeposition
                'Select the next OpNo for the PNo
                While dr_Step(0)("NextStepNo") > 0
                    Dim stepNo As Integer = dr_Step(0)("NextStepNo")
                    Dim currentOpNo As Integer = dr_Step(0)("OpNo")
                    dr_Step = dtSteps.Select("OPos=" & dr_OrderPos("OPos") & " AND StepNo = " & stepNo)
                    If dr_Step.Count > 0 Then
                        gWorkingTimeTmp = 0
                        Select Case dr_Step(0)("OpNo")
                            ' Same sub-order calculation as for a first step with OpNo 1010: the
                            ' sub-order OPos is OPos*100 plus the third parameter, and the
                            ' duration comes from SumWorkingTime.
                            Case 1010   'injection
                                'Berechnen der Endzeit für Tiefziehen
                                Dim TmpStepNo As Integer = dr_Step(0)("StepNo")
                                Dim dr_rows As DataRow() = dtStepsParameter.Select("OPos=" & dr_OrderPos("OPos") & " AND StepNo = " & TmpStepNo)
                                Dim tmpOPOS As Integer = (dr_OrderPos("OPos") * 100) + dr_rows(2)("Parameter")
                                gWorkingTime = SumWorkingTime(tmpOPOS)

                                Dim dr_LastStep As DataRow() = dtSteps.Select("FirstStep = TRUE AND OPos =" & tmpOPOS)
                                Dim LastTransportTime As Integer = dr_LastStep(0)("TransportTime")
                                Dim newResourceID As Object = dr_LastStep(0)("ResourceID")
                                Dim dr_ResWtRow As DataRow() = dtResources.Select("ResourceID =" & dr_LastStep(0)("ResourceID"))

                                ' On the same resource, the step waits for the resource to be
                                ' free; otherwise it waits for the previous step to end. Example:
                                ' the previous end is 100 s, firstSubOrderEnd is 40 s and
                                ' TransportTime is 10. The step starts at 50 s if the resource is
                                ' the same, otherwise at 110 s.
                                If newResourceID = gResourceId Then
                                    MoldingStart = firstSubOrderEnd.AddSeconds(LastTransportTime)
                                Else
                                    MoldingStart = plannedEnd.AddSeconds(LastTransportTime)
                                End If

                                dr_Step(0)("PlanedStart") = MoldingStart

                                plannedEnd = MoldingStart.AddSeconds(gWorkingTime)
                                dr_Step(0)("PlanedEnd") = plannedEnd


                                gResourceId = dr_LastStep(0)("ResourceID")
                                gOpNo = dr_LastStep(0)("OpNo")
                                'For Injection with parallel processing
                                If dr_ResWtRow(0)("ParallelProcessing") Then
                                    Dim dr_ResOpRows As DataRow() = dtResWT.Select("ResourceID =" & dr_LastStep(0)("ResourceID") & " AND OpNo =" & dr_LastStep(0)("OpNo"))
                                    Dim iOffsetTime As Integer = dr_ResOpRows(0)("OffsetTime")
                                    firstSubOrderEnd = MoldingStart.AddSeconds(iOffsetTime)
                                    plannedEnd = MoldingStart.AddSeconds(dr_ResOpRows(0)("WorkingTime"))
                                    'Injection without parallel processing
                                Else
                                    Dim dr_ResOpRows As DataRow() = dtResWT.Select("ResourceID =" & dr_LastStep(0)("ResourceID") & " AND OpNo =" & dr_LastStep(0)("OpNo"))
                                    firstSubOrderEnd = MoldingStart.AddSeconds(dr_ResOpRows(0)("WorkingTime"))
                                    plannedEnd = MoldingStart.AddSeconds(dr_ResOpRows(0)("WorkingTime"))
                                End If

                                ' Both branches move offsetTime to firstSubOrderEnd, so the next
                                ' position cannot start before this injection resource is free.
                                ' InOut stays true only while a 1010 step directly follows another
                                ' 1010 step.
                                If currentOpNo = 1010 And InOut Then
                                    offsetTime = firstSubOrderEnd
                                Else
                                    InOut = False
                                    offsetTime = firstSubOrderEnd
                                End If


                            ' A deep-drawing step takes no time of its own. It starts and ends at
                            ' the PlanedEnd of the step in this position whose parameter 3 equals
                            ' this step's first parameter.
                            Case 1020   'deep drawing
                                Dim SubOPos As Integer
                                Dim TmpStepNo As Integer = dr_Step(0)("StepNo")
                                Dim SubOrderStepNo As Integer
                                ' Uses the first parameter row (index 0), while the 1010 case uses
                                ' the third.
                                SubOPos = CInt(dtStepsParameter.Select("OPos=" & dr_OrderPos("OPos") & " AND StepNo = " & TmpStepNo)(0)("Parameter"))

                                SubOrderStepNo = CInt(dtStepsParameter.Select("OPos=" & dr_OrderPos("OPos") & " AND ParameterNo=3 AND Parameter=" & SubOPos)(0)("StepNo"))

                                Dim DeepDrawingPlanedEnd As Object = dtSteps.Select("OPos=" & dr_OrderPos("OPos") & " AND StepNo = " & SubOrderStepNo)(0)("PlanedEnd")

                                dr_Step(0)("PlanedEnd") = dtSteps.Select("OPos=" & dr_OrderPos("OPos") & " AND StepNo = " & SubOrderStepNo)(0)("PlanedEnd")
                                dr_Step(0)("PlanedStart") = dtSteps.Select("OPos=" & dr_OrderPos("OPos") & " AND StepNo = " & SubOrderStepNo)(0)("PlanedEnd")
                                firstSubOrderEnd = DeepDrawingPlanedEnd
                                plannedEnd = DeepDrawingPlanedEnd
                                MoldingStart = DeepDrawingPlanedEnd
                            ' Any other operation adds its TransportTime and then its WorkingTime,
                            ' using the same same-resource rule as the 1010 case.
                            Case Else
                                Dim dr_ResWtRow As DataRow() = dtResWT.Select("ResourceID=" & dr_Step(0)("ResourceID") & " AND OpNo=" & dr_Step(0)("OpNo"))
                                gWorkingTimeTmp = dr_ResWtRow(0)("WorkingTime")
                                Dim LastTransportTime As Integer = dr_Step(0)("TransportTime")
                                Dim newResourceID As Object = dr_Step(0)("ResourceID")
                                If newResourceID = gResourceId Then
                                    MoldingStart = firstSubOrderEnd.AddSeconds(LastTransportTime)
                                Else
                                    MoldingStart = plannedEnd.AddSeconds(LastTransportTime)
                                End If
                                dr_Step(0)("PlanedStart") = MoldingStart
                                plannedEnd = MoldingStart.AddSeconds(gWorkingTimeTmp)
                                dr_Step(0)("PlanedEnd") = plannedEnd
                                ' Marks when this resource is free for a following step on the
                                ' same resource.
                                firstSubOrderEnd = plannedEnd
                        End Select
                    End If
                End While
                ' A position ends at the end of the last step planned in its chain.
                dr_OrderPos("PlanedEnd") = plannedEnd
                If plannedEnd > lastEnd Then lastEnd = plannedEnd
            Next
            Dim abc = Now()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the total seconds of a sub-order: TransportTime plus WorkingTime for every step with
    ''' that OPos. Example: two steps with transport 5 and 10 and working times 30 and 40 give 85.
    ''' An OPos without steps gives 0.
    ''' </summary>
    Private Function SumWorkingTime(ByVal OPos As Integer) As Integer
        Dim value As Integer = 0
        Dim dr_OtherWorkingTimes As DataRow()
        'Sum the workingtime of the sub order
        For Each dr_Row As DataRow In dtSteps.Select("OPos = " & OPos)
            Dim transportTime As Integer = dr_Row("TransportTime")
            value += dr_Row("TransportTime")

            ' A step with a resource needs an exact ResourceID and OpNo row, or the lookup throws.
            ' A step without a resource uses the first row for its OpNo, or adds 0 if there is
            ' none.
            If dr_Row("ResourceID") > 0 Then
                dr_OtherWorkingTimes = dtResWT.Select("ResourceID=" & dr_Row("ResourceID") & " AND OpNo=" & dr_Row("OpNo"))
                value += dr_OtherWorkingTimes(0)("WorkingTime")
            Else
                dr_OtherWorkingTimes = dtResWT.Select("OpNo=" & dr_Row("OpNo"))
                If dr_OtherWorkingTimes.Count > 0 Then
                    value += dr_OtherWorkingTimes(0)("WorkingTime")
                Else
                    value += 0
                End If
            End If
        Next
        Return value
    End Function

    ''' <summary>
    ''' Runs the active automatic-order rules that have MClass 0 and MNo 0, creating orders through
    ''' startAutoOrder.
    ''' </summary>
    Public Sub GenerateOrdersCyclic(ByVal OrderEnabled As Boolean)
        Dim db As DbCommand = New DbCommand
        Dim bGenerateFirstPos As Boolean = False

        db.Open()
        Dim dr_tblautomaticorder As DataTable
        dr_tblautomaticorder = db.SqlCommand("SELECT * FROM tblAutomaticOrder WHERE tblAutomaticOrder.[Active]=True AND MClass=0 AND MNo=0;")
        If dr_tblautomaticorder IsNot Nothing Then

            For Each dr_row As DataRow In dr_tblautomaticorder.Rows
                Dim WPNo As Integer = dr_row("WPNo")
                Dim ResourceId As Integer = dr_row("ResourceId")
                Dim BufNo As Integer = dr_row("BufNo")
                Dim HighLimit As Integer = dr_row("HighLimit")
                Dim LowLimit As Integer = dr_row("LowLimit")
                Dim AutoOrderPNo As Integer = dr_row("PNo")
                Dim AutoOrderType As Integer = dr_row("AutoOrderType")
                Dim PNoChk As Integer = CInt(dr_row("PNoChk"))
                Dim Dispo As Boolean = CBool(dr_row("Dispo"))

                ' With both limits at 0, a rule of AutoOrderType 10 orders one piece on every
                ' call, without checking stock.
                If HighLimit = 0 And LowLimit = 0 Then
                    If (AutoOrderType = 10) Then
                        startAutoOrder(AutoOrderPNo, WPNo, 1, Dispo)
                        bGenerateFirstPos = True
                    End If
                Else
                    ' Stock is the number of buffer places on the rule's resource and buffer that
                    ' hold the part PNoChk.
                    Dim dr_BufferPos As DataTable = db.SqlCommand("SELECT Count(PNo) AS QuantityPNo FROM tblBufferPos WHERE ResourceID= " & ResourceId & " AND BufNo= " & BufNo & " AND PNo= " & PNoChk)
                    Dim dr_OrderPos As DataTable
                    If WPNo = 0 Then
                        ' Without a WPNo, open positions are counted through the parts whose PNo
                        ' is the rule's PNo, with State below 99. With a WPNo they are counted
                        ' directly, with State below 90.
                        dr_OrderPos = db.SqlCommand("SELECT Count([tblOrderPos].[WPNo]) AS QuantityPONo FROM tblParts INNER JOIN tblOrderPos ON tblParts.WPNo = tblOrderPos.WPNo WHERE (((tblOrderPos.[State])<99) AND ((tblParts.[PNo])=" & AutoOrderPNo & "));")
                    Else
                        dr_OrderPos = db.SqlCommand("SELECT Count(WPNo) AS QuantityPONo FROM tblOrderPos WHERE State < 90 AND WPNo = " & WPNo)
                    End If
                    Dim CountBufferPos As Integer = CInt(dr_BufferPos.Rows(0)("QuantityPNo"))
                    Dim CountOrderPos As Integer = CInt(dr_OrderPos.Rows(0)("QuantityPONo"))
                    Dim SumBufferPosOrderPos As Integer = CountBufferPos + CountOrderPos

                    ' Refills up to HighLimit when stock plus open positions falls below LowLimit.
                    ' Example: LowLimit 3, HighLimit 10, one buffered and one open gives a sum of
                    ' 2, so 8 pieces are ordered. A sum of 3 orders nothing.
                    If LowLimit > SumBufferPosOrderPos Then
                        startAutoOrder(AutoOrderPNo, WPNo, HighLimit - SumBufferPosOrderPos, Dispo)
                        bGenerateFirstPos = True
                    End If
                End If
            Next
            ' Sets Main.bDBChanges once when at least one order was created in this run.
            If bGenerateFirstPos Then
                Main.bDBChanges = True
                bGenerateFirstPos = False
            End If
        End If
        db.Close()
    End Sub


    ''' <summary>
    ''' Builds, plans and writes one order through OrderManagement, starting from the current time.
    ''' </summary>
    Private Sub startAutoOrder(ByVal PNo As Integer, ByVal WPNo As Integer, ByVal Quantity As Integer, ByVal bDispo As Boolean)
        Dim oMgmt As OrderManagement = New OrderManagement
        oMgmt.InitOrderManagement()
        oMgmt.calcStartTimes()
        Dim ds As DataSet = oMgmt.GetTablesForPNo(PNo, WPNo, 1, Quantity, Nothing, 0)

        ds = oMgmt.CalculateTimes(ds, Now)

        ' Reserves the order number after the times are calculated and before writing, and
        ' advances NextONo with the same wrap rule as createOrderWithOutParameters.
        Dim iONo As Integer = CInt(Main.dtConfigONo.Rows(0)("NextONo"))

        If ((Main.dtConfigONo.Rows(0)("NextONo") + Main.dtConfigONo.Rows(0)("Step")) < Main.dtConfigONo.Rows(0)("maxONo")) And (Main.dtConfigONo.Rows(0)("NextONo") >= Main.dtConfigONo.Rows(0)("minONo")) Then
            Main.dtConfigONo.Rows(0)("NextONo") = Main.dtConfigONo.Rows(0)("NextONo") + Main.dtConfigONo.Rows(0)("Step")
        Else
            Main.dtConfigONo.Rows(0)("NextONo") = Main.dtConfigONo.Rows(0)("minONo")
        End If

        oMgmt.WriteOrders(ds, True, iONo, Now, Now, 0)

        ' Disposition runs only for rules whose Dispo flag is set, after the order has been
        ' written.
        If bDispo Then oMgmt.Disposition()
    End Sub


    ''' <summary>
    ''' Removes every row of one order from the step-parameter, step, order and order-position
    ''' tables. It then resets ONo and OPos to 0 in buffer, box and pallet places that still point
    ''' to that order.
    ''' </summary>
    Public Sub deleteSpecOrder(ByVal iONo As Integer)
        Dim db As DbCommand = New DbCommand
        Dim sSQL1 As String = "DELETE FROM tblStepParameter WHERE ONo = " + CStr(iONo)
        Dim sSQL2 As String = "DELETE FROM tblStep WHERE ONo = " + CStr(iONo)
        Dim sSQL3 As String = "DELETE FROM tblOrder WHERE ONo = " + CStr(iONo)
        Dim sSQL4 As String = "DELETE FROM tblOrderPos WHERE ONo = " + CStr(iONo)

        Dim sSQL5 As String = "UPDATE tblBufferPos SET tblBufferPos.ONo = 0, tblBufferPos.OPos = 0 WHERE (((tblBufferPos.ONo)=" & iONo & "));"
        Dim sSQL6 As String = "UPDATE tblBoxPos SET tblBoxPos.ONo = 0, tblBoxPos.OPos = 0 WHERE (((tblBoxPos.ONo)=" & iONo & "));"
        Dim sSQL7 As String = "UPDATE tblBox SET tblBox.ONo = 0, tblBox.OPos = 0 WHERE (((tblBox.ONo)=" & iONo & "));"
        Dim sSQL8 As String = "UPDATE tblPalletPos SET tblPalletPos.ONo = 0, tblPalletPos.OPos = 0 WHERE (((tblPalletPos.ONo)=" & iONo & "));"
        Dim sSQL9 As String = "UPDATE tblPallet SET tblPallet.ONo = 0, tblPallet.OPos = 0 WHERE (((tblPallet.ONo)=" & iONo & "));"
        db.Open()
        db.SqlCommand(sSQL1)
        db.SqlCommand(sSQL2)
        db.SqlCommand(sSQL3)
        db.SqlCommand(sSQL4)
        db.SqlCommand(sSQL5)
        db.SqlCommand(sSQL6)
        db.SqlCommand(sSQL7)
        db.SqlCommand(sSQL8)
        db.SqlCommand(sSQL9)
        db.Close()

        Main.bDBChanges = True
    End Sub

    ''' <summary>
    ''' Removes all orders with ONo above 0 whose Enabled flag equals OrderEnabled, and resets the
    ''' buffer, box and pallet places that point to them.
    ''' </summary>
    Public Sub deleteAllOrders(ByVal iONo As Integer, ByVal OrderEnabled As Boolean)
        Dim db As DbCommand = New DbCommand
        ' OrderEnabled is placed in the SQL as the text True or False.
        Dim sSQL1 As String = "DELETE tblStepParameter.* FROM tblOrder INNER JOIN tblStepParameter ON tblOrder.ONo = tblStepParameter.ONo WHERE (((tblStepParameter.ONo)>0) AND ((tblOrder.Enabled)=" & OrderEnabled & ")); "
        Dim sSQL2 As String = "DELETE tblStep.* FROM tblOrder INNER JOIN tblStep ON tblOrder.ONo = tblStep.ONo WHERE (((tblStep.ONo)>0) AND ((tblOrder.Enabled)=" & OrderEnabled & "));"
        Dim sSQL3 As String = "DELETE FROM tblOrder WHERE ONo >0 AND Enabled=" & OrderEnabled
        Dim sSQL4 As String = "DELETE tblOrderPos.* FROM tblOrder INNER JOIN tblOrderPos ON tblOrder.ONo = tblOrderPos.ONo WHERE (((tblOrder.Enabled)=" & OrderEnabled & ") AND ((tblOrderPos.ONo)>0));"

        Dim sSQL5 As String = "UPDATE tblBufferPos INNER JOIN tblOrder ON tblBufferPos.ONo = tblOrder.ONo SET tblBufferPos.ONo = 0, tblBufferPos.OPos = 0 WHERE (((tblBufferPos.ONo)>0) AND ((tblOrder.Enabled)=" & OrderEnabled & "));"
        Dim sSQL6 As String = "UPDATE tblBoxPos INNER JOIN tblOrder ON tblBoxPos.ONo = tblOrder.ONo SET tblBoxPos.ONo = 0, tblBoxPos.OPos = 0 WHERE (((tblBoxPos.ONo)>0) AND ((tblOrder.Enabled)=" & OrderEnabled & "));"
        Dim sSQL7 As String = "UPDATE tblBox INNER JOIN tblOrder ON tblBox.ONo = tblOrder.ONo SET tblBox.ONo = 0, tblBox.OPos = 0 WHERE (((tblBox.ONo)>0) AND ((tblOrder.Enabled)=" & OrderEnabled & "));"
        Dim sSQL8 As String = "UPDATE tblPalletPos INNER JOIN tblOrder ON tblPalletPos.ONo = tblOrder.ONo SET tblPalletPos.ONo = 0, tblPalletPos.OPos = 0 WHERE (((tblPalletPos.ONo)>0) AND ((tblOrder.Enabled)=" & OrderEnabled & "));"
        Dim sSQL9 As String = "UPDATE tblPallet INNER JOIN tblOrder ON tblPallet.ONo = tblOrder.ONo SET tblPallet.ONo = 0, tblPallet.OPos = 0 WHERE (((tblPallet.ONo)>0) AND ((tblOrder.Enabled)=" & OrderEnabled & "));"
        db.Open()
        ' Every statement except the last joins on tblOrder to test Enabled, so tblOrder (sSQL3)
        ' must be deleted last. Deleting it earlier would leave the joined rows unmatched and in
        ' place.
        db.SqlCommand(sSQL5)
        db.SqlCommand(sSQL6)
        db.SqlCommand(sSQL7)
        db.SqlCommand(sSQL8)
        db.SqlCommand(sSQL9)
        db.SqlCommand(sSQL1)
        db.SqlCommand(sSQL2)
        db.SqlCommand(sSQL4)
        db.SqlCommand(sSQL3)
        db.Close()
        Main.bDBChanges = True
    End Sub

    ''' <summary>
    ''' Tells each PLC booked on a buffer place which order, part and next resource are now at that
    ''' place.
    ''' </summary>
    Public Sub EventBuf(ByVal db As DbCommand, ByVal ResourceId As Integer, ByVal BufNo As Integer, ByVal BufPos As Integer)
        Try
            ' A booking matches the exact BufPos, or BufPos 0 for every place of the buffer.
            ' Nothing is sent when no booking matches.
            Dim dr_BookedBuf As DataRow() = Main.dtBookedBuf.Select("ResourceId = " & CStr(ResourceId) & " AND BufNo = " & CStr(BufNo) & " AND (BufPos = " & CStr(BufPos) & " or BufPos = 0)")
            If dr_BookedBuf.Count > 0 Then
                Dim EventCode As Short = 22
                ' CShort throws for values outside the Short range. The catch then ends the call
                ' without sending.
                Dim ResourceIdSend As Short = CShort(ResourceId)
                Dim BufNoSend As Short = CShort(BufNo)
                Dim BufPosSend As Short = CShort(BufPos)
                ' The RIGHT JOIN returns the buffer place even when no order position matches. In
                ' that case NextRescId and OpNo are empty.
                Dim dt As DataTable = db.SqlCommand("SELECT tblBufferPos.ResourceId, tblBufferPos.BufNo, tblBufferPos.BufPos, tblBufferPos.ONo, tblBufferPos.PNo, tblBufferPos.OPos, tblOrderPos.ResourceID AS NextRescId, tblOrderPos.OpNo, tblBufferPos.PalletID, tblBufferPos.BoxID FROM tblOrderPos RIGHT JOIN tblBufferPos ON (tblOrderPos.OPos = tblBufferPos.OPos) AND (tblOrderPos.ONo = tblBufferPos.ONo) WHERE (((tblBufferPos.ResourceId)=" & CStr(ResourceId) & ") AND ((tblBufferPos.BufNo)=" & CStr(BufNo) & ") AND ((tblBufferPos.BufPos)=" & CStr(BufPos) & "));")

                Dim NextRescId As Short = 0
                Dim NextOPos As Short = 0
                Dim NextONo As Integer = 0
                Dim NextOpNo As Integer = 0
                Dim PNo As Integer = 0
                Dim PalletID As Short = 0

                ' The check is on columns, not rows. If the buffer place has no row, dt(0) throws
                ' and the catch ends the call with nothing sent.
                If dt.Columns.Count > 0 Then
                    ' Empty text stands for a missing joined value, which is then sent as 0.
                    If dt(0)("NextRescId").ToString <> "" Then
                        NextRescId = CShort(dt(0)("NextRescId"))
                    End If
                    NextOPos = CShort(dt(0)("OPos"))
                    NextONo = CInt(dt(0)("ONo"))
                    If dt(0)("OpNo").ToString <> "" Then
                        NextOpNo = CInt(dt(0)("OpNo"))
                    End If
                    PNo = CInt(dt(0)("PNo"))
                    PalletID = CShort(dt(0)("PalletID"))

                End If


                ' One message per matching booking. Each booking supplies its own EventPos,
                ' PlcType and IP.
                For Each row As DataRow In dr_BookedBuf
                    Dim EventPlc As Short = row("EventPos")
                    ' Layout: bytes 0-1 are fixed, 2-3 event code, 4-5 EventPos, 6-7 ResourceId,
                    ' 8-9 BufNo, 10-11 BufPos, 12-13 next resource, 14-15 OPos, 16-19 ONo, 20-23
                    ' OpNo, 24-27 PNo and 28-29 PalletID.
                    Dim Msg(29) As Byte
                    Msg(0) = 66
                    Msg(1) = 66
                    ' PlcType 1 copies each field in the byte order BitConverter returns. PlcType
                    ' 2 reverses each field. Example: ONo 258 gives 02 01 00 00 on a little-endian
                    ' host, and PlcType 2 sends 00 00 01 02. Any other PlcType sends only bytes
                    ' 0-1 set, with the rest zero.
                    If row("PlcType") = 1 Then
                        Msg(2) = BitConverter.GetBytes(EventCode)(0)
                        Msg(3) = BitConverter.GetBytes(EventCode)(1)
                        Msg(4) = BitConverter.GetBytes(EventPlc)(0)
                        Msg(5) = BitConverter.GetBytes(EventPlc)(1)
                        Msg(6) = BitConverter.GetBytes(ResourceIdSend)(0)
                        Msg(7) = BitConverter.GetBytes(ResourceIdSend)(1)
                        Msg(8) = BitConverter.GetBytes(BufNoSend)(0)
                        Msg(9) = BitConverter.GetBytes(BufNoSend)(1)
                        Msg(10) = BitConverter.GetBytes(BufPosSend)(0)
                        Msg(11) = BitConverter.GetBytes(BufPosSend)(1)
                        Msg(12) = BitConverter.GetBytes(NextRescId)(0)
                        Msg(13) = BitConverter.GetBytes(NextRescId)(1)
                        Msg(14) = BitConverter.GetBytes(NextOPos)(0)
                        Msg(15) = BitConverter.GetBytes(NextOPos)(1)

                        Msg(16) = BitConverter.GetBytes(NextONo)(0)
                        Msg(17) = BitConverter.GetBytes(NextONo)(1)
                        Msg(18) = BitConverter.GetBytes(NextONo)(2)
                        Msg(19) = BitConverter.GetBytes(NextONo)(3)

                        Msg(20) = BitConverter.GetBytes(NextOpNo)(0)
                        Msg(21) = BitConverter.GetBytes(NextOpNo)(1)
                        Msg(22) = BitConverter.GetBytes(NextOpNo)(2)
                        Msg(23) = BitConverter.GetBytes(NextOpNo)(3)

                        Msg(24) = BitConverter.GetBytes(PNo)(0)
                        Msg(25) = BitConverter.GetBytes(PNo)(1)
                        Msg(26) = BitConverter.GetBytes(PNo)(2)
                        Msg(27) = BitConverter.GetBytes(PNo)(3)

                        Msg(28) = BitConverter.GetBytes(PalletID)(0)
                        Msg(29) = BitConverter.GetBytes(PalletID)(1)

                    ElseIf row("PlcType") = 2 Then
                        Msg(2) = BitConverter.GetBytes(EventCode)(1)
                        Msg(3) = BitConverter.GetBytes(EventCode)(0)
                        Msg(4) = BitConverter.GetBytes(EventPlc)(1)
                        Msg(5) = BitConverter.GetBytes(EventPlc)(0)
                        Msg(6) = BitConverter.GetBytes(ResourceIdSend)(1)
                        Msg(7) = BitConverter.GetBytes(ResourceIdSend)(0)
                        Msg(8) = BitConverter.GetBytes(BufNoSend)(1)
                        Msg(9) = BitConverter.GetBytes(BufNoSend)(0)
                        Msg(10) = BitConverter.GetBytes(BufPosSend)(1)
                        Msg(11) = BitConverter.GetBytes(BufPosSend)(0)
                        Msg(12) = BitConverter.GetBytes(NextRescId)(1)
                        Msg(13) = BitConverter.GetBytes(NextRescId)(0)
                        Msg(14) = BitConverter.GetBytes(NextOPos)(1)
                        Msg(15) = BitConverter.GetBytes(NextOPos)(0)

                        Msg(16) = BitConverter.GetBytes(NextONo)(3)
                        Msg(17) = BitConverter.GetBytes(NextONo)(2)
                        Msg(18) = BitConverter.GetBytes(NextONo)(1)
                        Msg(19) = BitConverter.GetBytes(NextONo)(0)

                        Msg(20) = BitConverter.GetBytes(NextOpNo)(3)
                        Msg(21) = BitConverter.GetBytes(NextOpNo)(2)
                        Msg(22) = BitConverter.GetBytes(NextOpNo)(1)
                        Msg(23) = BitConverter.GetBytes(NextOpNo)(0)

                        Msg(24) = BitConverter.GetBytes(PNo)(3)
                        Msg(25) = BitConverter.GetBytes(PNo)(2)
                        Msg(26) = BitConverter.GetBytes(PNo)(1)
                        Msg(27) = BitConverter.GetBytes(PNo)(0)

                        Msg(28) = BitConverter.GetBytes(PalletID)(1)
                        Msg(29) = BitConverter.GetBytes(PalletID)(0)

                    End If
                    ' Sent to the IP stored with the booking, once per booking row.
                    Main.CyclicServer.SendStream(Msg, row("IP"))
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
