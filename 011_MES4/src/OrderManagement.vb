''' <summary>
''' Plans production orders for the parts and work plans defined in the database.
''' InitOrderManagement loads parts, work plans, step and parameter definitions, resource operations
''' and resources into private DataTables once, and the other methods read these caches instead of
''' querying again, so it must run before them. GetTablesForPNo builds an order DataSet with
''' OrderPos, Step and StepParameter tables, and recurses into sub-positions numbered OPos*100 plus
''' a parameter for steps with OpNo 1010. CalculateTimes fills planned start and end times from
''' resource working, offset and transport times, and WriteOrders inserts the result into the order
''' tables. CalculateDemand turns open orders, stock, safety stock and lot sizes into quantities,
''' and Disposition feeds them through the same build, time and write path.
''' </summary>
Public Class OrderManagement

    ''' <summary>
    ''' Parts joined to their work plan's Type (as WPType), plus a DisplayMember column of part
    ''' number and description; used for pictures, default work plans, bill of materials rows and
    ''' demand parameters (MrpType, SafetyStock, LotSize).
    ''' </summary>
    Private dtParts As DataTable
    Private dtWorkPlans As DataTable
    ''' <summary>
    ''' Rows keyed by ResourceID and OpNo holding WorkingTime and OffsetTime in seconds, plus
    ''' ElectricEnergy and CompressedAir; nearly every timing lookup here selects from this table
    ''' and takes element 0, so a missing pair raises IndexOutOfRangeException.
    ''' </summary>
    Private dtResourceOperations As DataTable
    Private dtResources As DataTable
    Private dtDefSteps As DataTable
    ''' <summary>
    ''' Step parameter definitions joined with the operation parameter's ValueType and the step's
    ''' OpNo; values of ValueType 2 are added as extra seconds of working time, and values of
    ''' ValueType 3 are counted as part numbers in the bill of materials.
    ''' </summary>
    Private dtDefStepsParameter As DataTable
    ''' <summary>
    ''' Busy intervals rebuilt on each call of calcStartTimes and returned to the caller.
    ''' </summary>
    Private dtWorkingTimes As DataTable
    ''' <summary>
    ''' Set by CalculateTimes to the time at which the next position may start; getPossibleStarttime
    ''' takes a parameter with the same name, which hides this field inside that method.
    ''' </summary>
    Private PosOffsetTime As DateTime

    ''' <summary>
    ''' Leaves every cache at Nothing; InitOrderManagement fills them.
    ''' </summary>
    Public Sub New()

    End Sub


    ''' <summary>
    ''' Runs the six loading queries on one connection and replaces every cache table, so calling it
    ''' again picks up changed definitions; earlier references handed out by GetPNosForWPType keep
    ''' pointing to the old table.
    ''' </summary>
    Sub InitOrderManagement()
        Dim DBC As New MES4.DbCommand
        DBC.Open()
        ' Uses Access SQL syntax (& for string concatenation, bracketed names); the LEFT JOIN
        ' keeps parts without a work plan, whose WPType is then null.
        dtParts = DBC.SqlCommand("SELECT [tblParts].[PNo] & ' | ' & [tblParts].[Description] AS DisplayMember, tblParts.*, tblWorkPlanDef.Type as WPType FROM tblParts LEFT JOIN tblWorkPlanDef ON tblParts.WPNo = tblWorkPlanDef.WPNo ORDER BY tblParts.PNo;")
        dtWorkPlans = DBC.SqlCommand("SELECT tblWorkPlanDef.WPNo, tblWorkPlanDef.Description, tblWorkPlanDef.Type, tblWorkPlanDef.Short, tblWorkPlanDef.PictureNo, tblWorkPlanDef.PNo FROM tblWorkPlanDef;")
        dtDefSteps = DBC.SqlCommand("SELECT * FROM tblStepDef")
        ' The two inner joins drop any step parameter whose step or operation parameter definition
        ' is missing, so such parameters are neither copied into new orders nor counted in working
        ' time or materials.
        dtDefStepsParameter = DBC.SqlCommand("SELECT tblStepParameterDef.*, tblOperationParameter.ValueType , tblStepDef.OpNo FROM (tblStepParameterDef INNER JOIN tblStepDef ON (tblStepParameterDef.StepNo = tblStepDef.StepNo) AND (tblStepParameterDef.WPNo = tblStepDef.WPNo)) INNER JOIN tblOperationParameter ON (tblOperationParameter.ParameterNo = tblStepParameterDef.ParameterNo) AND (tblStepDef.OpNo = tblOperationParameter.OpNo);")
        dtResourceOperations = DBC.SqlCommand("SELECT * FROM tblResourceOperation")
        dtResources = DBC.SqlCommand("SELECT * FROM tblResource")
        DBC.Close()
    End Sub

    ''' <summary>
    ''' Builds an ImageList with one 32-pixel-high image per part, keyed by the part number as text,
    ''' so callers look pictures up by the PNo string.
    ''' </summary>
    Public Function GetPicturelistPNo() As ImageList
        Dim Picturelist As New ImageList
        Dim tools As New Tools
        GetPicturelistPNo = Nothing

        For Each DataRow As DataRow In dtParts.Rows
            Dim Image As Image
            Dim Pno As Integer = DataRow.Item("PNo")
            Try
                ' Any failure to load the stored picture path, including a null or missing file,
                ' falls back to the default picture; if that file is also missing, the exception
                ' leaves the method.
                Image = Image.FromFile(DataRow.Item("Picture"))
            Catch ex As Exception
                Image = Image.FromFile("Pictures/Default/empty.png")
            End Try
            Image = tools.PicResizeByHeight(Image, 32)
            ' The Integer part number converts implicitly to the String key of
            ' ImageCollection.Add; a duplicate PNo adds a second image with the same key.
            Picturelist.Images.Add(Pno, Image)
        Next
        Return Picturelist
    End Function

    ''' <summary>
    ''' Returns the cached table itself rather than a copy, so rows a caller changes also change the
    ''' bill of materials and demand results.
    ''' </summary>
    Function GetPNosForWPType() As DataTable
        Return dtParts
    End Function

    ''' <summary>
    ''' Totals the seconds of every step of one position: transport time plus the operation's
    ''' working time on the step's resource. A step without a resource (ResourceID 0 or less) uses
    ''' the first resource operation with its OpNo, or nothing if none exists. Example: steps with
    ''' transport 5 and 3 and working times 20 and 30 give 58.
    ''' </summary>
    Private Function SumWorkingTime(ByVal OPos As Integer, ByVal dtSetSteps As DataTable) As Integer
        Dim tWorkingTime As Integer = 0
        For Each datarow As DataRow In dtSetSteps.Select("OPos = " & OPos)
            Dim TransportTime As Integer = datarow.Item("TransportTime")
            tWorkingTime += datarow.Item("TransportTime")
            If datarow.Item("ResourceID") > 0 Then
                Dim SearchQuery As String = "ResourceID=" & datarow.Item("ResourceID") & " AND OpNo=" & datarow.Item("OpNo")
                Dim datarowResOP() As DataRow = dtResourceOperations.Select(SearchQuery)
                ' A step whose resource has no row for its OpNo raises here; only the Try in
                ' CalculateTimes catches it.
                tWorkingTime += datarowResOP(0).Item("WorkingTime")
            Else
                Dim SearchQuery As String = "OpNo=" & datarow.Item("OpNo")
                Dim datarowResource() As DataRow = dtResourceOperations.Select(SearchQuery)
                If datarowResource.Count > 0 Then
                    tWorkingTime += datarowResource(0).Item("WorkingTime")
                Else
                    tWorkingTime += 0
                End If
            End If
        Next
        Return tWorkingTime
    End Function

    ''' <summary>
    ''' Fills PlanedStart and PlanedEnd of positions and steps in dsOrder in place, starting at
    ''' dtPlanedStart. Positions are handled in ascending OPos order; PosStartTimeasup carries the
    ''' time the following position may start. For each position the first step is timed, then the
    ''' NextStepNo chain is followed. Any exception stops the work and returns dsOrder with the
    ''' remaining positions untimed and no message shown.
    ''' </summary>
    Function CalculateTimes(ByVal dsOrder As DataSet, ByVal dtPlanedStart As DateTime) As DataSet
        Dim WorkingTime As Integer = 0
        Dim PosStartTime As DateTime = dtPlanedStart
        Dim PosStartTimeasup, StepStartTime, StepEndTime As DateTime
        Dim Set_start As Boolean
        Dim dublicateOpNo As Integer
        Dim lastEndtime As DateTime
        Try
            PosStartTimeasup = dtPlanedStart
            ' Sub-positions have OPos = main OPos * 100 + n. Example: main positions 1 to 3 and
            ' subs 101 and 201 sort as 1, 2, 3, 101, 201, so main steps are timed before a sub
            ' reads their PlanedStart below.
            For Each datarowOrderPos As DataRow In dsOrder.Tables("OrderPos").Select("OPos>0", "OPos ASC")
                Set_start = True
                datarowOrderPos.Item("PlanedStart") = PosStartTimeasup
                Dim datrowFirstStep As DataRow() = dsOrder.Tables("Step").Select("OPos = " & datarowOrderPos.Item("OPos") & " AND FirstStep = TRUE")
                Dim StepNo As Integer = datrowFirstStep(0).Item("StepNo")
                Dim ResourceID As Integer = datrowFirstStep(0).Item("ResourceID")
                Dim OpNo As Integer = datrowFirstStep(0).Item("OpNo")
                Dim Start As DateTime = datarowOrderPos.Item("PlanedStart")
                Dim OPos As Integer = datarowOrderPos.Item("OPos")
                ' FirstStep is later reassigned to each step along the NextStepNo chain; a
                ' position without a row flagged FirstStep raises at the (0) index and ends the
                ' calculation.
                Dim FirstStep As DataRow() = dsOrder.Tables("Step").Select("OPos=" & OPos & " AND FirstStep = True")
                WorkingTime = 0
                StepStartTime = datarowOrderPos.Item("PlanedStart")
                ' A sub-position does not follow the running start time; it starts when the branch
                ' step in its main position starts.
                Dim MainOPos As Integer = datarowOrderPos.Item("MainOPos")
                If MainOPos > 0 Then
                    'Wenn Position ein Subauftrag geht die geplante Start zeit auf den Start des Hauptauftrages.
                    Dim substepNo As Integer = OPos - (MainOPos * 100)
                    ' The sub number is OPos minus MainOPos*100. Example: OPos 203 with MainOPos 2
                    ' gives 3. The main position's StepParameter row with ParameterNo 3 and value
                    ' 3 names the branch step whose PlanedStart is used.
                    Dim MainsubstepNo As Integer = dsOrder.Tables("StepParameter").Select("OPos=" & MainOPos & "AND ParameterNo=3 AND Parameter=" & substepNo)(0).Item("StepNo")
                    StepStartTime = dsOrder.Tables("Step").Select("OPos=" & MainOPos & "AND StepNo=" & MainsubstepNo)(0).Item("PlanedStart")
                    datarowOrderPos.Item("PlanedStart") = StepStartTime
                Else
                    datarowOrderPos.Item("PlanedStart") = PosStartTimeasup
                End If

                ' OpNo 1010 marks a branch step whose StepParameter rows are read by index 0, 1
                ' and 2 of the unsorted Select result, so their order in the StepParameter table
                ' decides which value is which.
                If FirstStep(0).Item("OpNo") = 1010 Then
                    Dim NewOPos As Integer
                    Dim NewStepNo As Integer = FirstStep(0).Item("StepNo")
                    Dim dtNewSteps As DataRow() = dsOrder.Tables("StepParameter").Select("OPos=" & OPos & " AND StepNo = " & NewStepNo)
                    ' With both of the first two values 0 there is no sub-order, so the step takes
                    ' no time and the next position may start at the same moment.
                    If dtNewSteps(0).Item("Parameter") = 0 And dtNewSteps(1).Item("Parameter") = 0 Then
                        FirstStep(0).Item("PlanedEnd") = StepStartTime
                        FirstStep(0).Item("PlanedStart") = StepStartTime
                        PosStartTimeasup = StepStartTime
                        StepEndTime = StepStartTime
                    Else
                        ' Example: OPos 2 with a third value of 1 gives sub-position 201. The
                        ' branch step lasts the total transport and working time of all steps of
                        ' that sub-position.
                        NewOPos = (OPos * 100) + dtNewSteps(2).Item("Parameter")
                        WorkingTime = SumWorkingTime(NewOPos, dsOrder.Tables("Step"))
                        StepEndTime = StepStartTime.AddSeconds(WorkingTime)
                        FirstStep(0).Item("PlanedEnd") = StepEndTime
                        FirstStep(0).Item("PlanedStart") = StepStartTime
                        Dim datarowStep() As DataRow = dsOrder.Tables("Step").Select("FirstStep = TRUE AND OPos =" & NewOPos)
                        Dim datarowDefResMainStep() As DataRow = dtResources.Select("ResourceID =" & datarowStep(0).Item("ResourceID"))
                        ' dublicateOpNo holds a ResourceID. A later step on that same resource
                        ' starts from HauptProzesStart, the other steps from the previous
                        ' StepEndTime.
                        dublicateOpNo = datarowStep(0).Item("ResourceID")
                        Dim MainStepOpNo As Integer = datarowStep(0).Item("OpNo")
                        ' On a resource with ParallelProcessing the next position may start
                        ' OffsetTime seconds after this start rather than after the full working
                        ' time. Example: start 08:00:00, OffsetTime 10 s and WorkingTime 60 s give
                        ' the next position 08:00:10 and StepEndTime 08:01:00; without parallel
                        ' processing both would be 08:01:00.
                        If datarowDefResMainStep(0).Item("ParallelProcessing") Then
                            Dim datarowDefResOpMainStep() As DataRow = dtResourceOperations.Select("ResourceID =" & datarowStep(0).Item("ResourceID") & " AND OpNo =" & datarowStep(0).Item("OpNo"))
                            Dim OffsetTime As Integer = datarowDefResOpMainStep(0).Item("OffsetTime")
                            PosStartTimeasup = StepStartTime.AddSeconds(OffsetTime)
                            ' StepEndTime is reset to the sub's first-step working time, while the
                            ' PlanedEnd already written keeps the full sub-position total.
                            StepEndTime = StepStartTime.AddSeconds(datarowDefResOpMainStep(0).Item("WorkingTime"))
                        Else
                            Dim datarowDefResOpMainStep() As DataRow = dtResourceOperations.Select("ResourceID =" & datarowStep(0).Item("ResourceID") & " AND OpNo =" & datarowStep(0).Item("OpNo"))
                            PosStartTimeasup = StepStartTime.AddSeconds(datarowDefResOpMainStep(0).Item("WorkingTime"))
                            StepEndTime = StepStartTime.AddSeconds(datarowDefResOpMainStep(0).Item("WorkingTime"))
                        End If
                    End If
                Else
                    ' An ordinary first step takes its resource operation's WorkingTime; the
                    ' PlanedEnd written below uses only this base time.
                    Dim datarowDefResOpFristStep() As DataRow = dtResourceOperations.Select("ResourceID=" & FirstStep(0).Item("ResourceID") & " AND OpNo=" & FirstStep(0).Item("OpNo"))
                    WorkingTime = datarowDefResOpFristStep(0).Item("WorkingTime")
                    StepEndTime = StepStartTime.AddSeconds(WorkingTime)
                    FirstStep(0).Item("PlanedEnd") = StepEndTime
                    FirstStep(0).Item("PlanedStart") = StepStartTime
                    dublicateOpNo = FirstStep(0).Item("ResourceID")
                    Dim MainStepOpNo As Integer = FirstStep(0).Item("OpNo")
                    If dtResources.Select("ResourceID =" & FirstStep(0).Item("ResourceID"))(0).Item("ParallelProcessing") Then
                        Dim datarowDefResOpFristStep1() As DataRow = dtResourceOperations.Select("ResourceID =" & FirstStep(0).Item("ResourceID") & " AND OpNo =" & FirstStep(0).Item("OpNo"))
                        PosStartTimeasup = StepStartTime.AddSeconds(datarowDefResOpFristStep1(0).Item("OffsetTime"))
                        StepEndTime = StepStartTime.AddSeconds(datarowDefResOpFristStep1(0).Item("WorkingTime"))
                    Else
                        Dim datarowDefResOpFristStep1() As DataRow = dtResourceOperations.Select("ResourceID =" & FirstStep(0).Item("ResourceID") & " AND OpNo =" & FirstStep(0).Item("OpNo"))
                        ' On a non-parallel resource, the values of the step's ValueType 2
                        ' parameters are added as seconds. Example: WorkingTime 30 with parameters
                        ' 5 and 10 moves the next position and StepEndTime 45 s after the start. A
                        ' parameter definition with no matching StepParameter row raises at the
                        ' (0) index.
                        Dim datarowStepDefParameter() As DataRow = dtDefStepsParameter.Select("StepNo =" & FirstStep(0).Item("StepNo") & "AND WPNo =" & FirstStep(0).Item("WPNo") & " AND ValueType = 2")
                        Dim tWorkingtime As Integer = 0
                        For Each dtrowStepParameter As DataRow In datarowStepDefParameter
                            Dim datarowGotParameter As DataRow() = dsOrder.Tables("StepParameter").Select("OPos=" & OPos & " AND StepNo = " & FirstStep(0).Item("StepNo") & " AND WPNo =" & FirstStep(0).Item("WPNo") & " AND ParameterNo = " & dtrowStepParameter.Item("ParameterNo"))
                            tWorkingtime += datarowGotParameter(0).Item("Parameter")
                        Next
                        PosStartTimeasup = StepStartTime.AddSeconds(datarowDefResOpFristStep1(0).Item("WorkingTime") + tWorkingtime)
                        StepEndTime = StepStartTime.AddSeconds(datarowDefResOpFristStep1(0).Item("WorkingTime") + tWorkingtime)
                    End If
                End If

                'Zeiten Nachfolgender Arbeitsschritte berechnen
                Dim HauptProzesStart As DateTime = PosStartTimeasup
                'Jede Positionsstartzeit auf die Variable PosOffsetTime anpassen
                PosOffsetTime = PosStartTimeasup
                ' Walks the step chain until NextStepNo is 0 or less; if a NextStepNo names no
                ' step, FirstStep becomes empty and the next test of this condition raises, ending
                ' the calculation.
                Do While FirstStep(0).Item("NextStepNo") > 0
                    Dim NextNextStepNo As Integer = FirstStep(0).Item("NextStepNo")
                    Dim lastOpno As Integer = FirstStep(0).Item("OpNo")
                    FirstStep = dsOrder.Tables("Step").Select("OPos=" & datarowOrderPos.Item("OPos") & " AND StepNo = " & NextNextStepNo)
                    If FirstStep.Count > 0 Then
                        WorkingTime = 0
                        Select Case FirstStep(0).Item("OpNo")
                            ' A branch step inside the chain is timed like a first-step branch but
                            ' starts after a transport time, and it moves HauptProzesStart to the
                            ' point from which a step on the same resource may follow.
                            Case 1010
                                Dim NewOPos As Integer
                                Dim NewStepNo As Integer = FirstStep(0).Item("StepNo")
                                Dim dtNewSteps As DataRow() = dsOrder.Tables("StepParameter").Select("OPos=" & OPos & " AND StepNo = " & NewStepNo)
                                ' With no sub-order the step gets zero length at the current
                                ' StepStartTime, and PosStartTimeasup is pulled back to that time.
                                If dtNewSteps(0).Item("Parameter") = 0 And dtNewSteps(1).Item("Parameter") = 0 Then
                                    FirstStep(0).Item("PlanedEnd") = StepStartTime
                                    FirstStep(0).Item("PlanedStart") = StepStartTime
                                    PosStartTimeasup = StepStartTime
                                    StepEndTime = StepStartTime
                                Else
                                    NewOPos = (OPos * 100) + dtNewSteps(2).Item("Parameter")
                                    WorkingTime = SumWorkingTime(NewOPos, dsOrder.Tables("Step"))
                                    Dim datarowStep() As DataRow = dsOrder.Tables("Step").Select("FirstStep = TRUE AND OPos =" & NewOPos)
                                    Dim TransportTime As Integer = datarowStep(0).Item("TransportTime")
                                    ' If the sub's first step uses the resource that set
                                    ' HauptProzesStart, the step starts from there; otherwise it
                                    ' starts after the previous step ends. In both cases the
                                    ' transport seconds are added.
                                    If datarowStep(0).Item("ResourceID") = dublicateOpNo Then
                                        StepStartTime = HauptProzesStart.AddSeconds(TransportTime)
                                    Else
                                        StepStartTime = StepEndTime.AddSeconds(TransportTime)
                                    End If
                                    FirstStep(0).Item("PlanedStart") = StepStartTime
                                    StepEndTime = StepStartTime.AddSeconds(WorkingTime)
                                    FirstStep(0).Item("PlanedEnd") = StepEndTime
                                    Dim datarowDefResMainStep() As DataRow = dtResources.Select("ResourceID =" & datarowStep(0).Item("ResourceID"))
                                    dublicateOpNo = datarowStep(0).Item("ResourceID")
                                    Dim MainStepOpNo As Integer = datarowStep(0).Item("OpNo")
                                    If datarowDefResMainStep(0).Item("ParallelProcessing") Then
                                        Dim datarowDefResOpMainStep() As DataRow = dtResourceOperations.Select("ResourceID =" & datarowStep(0).Item("ResourceID") & " AND OpNo =" & datarowStep(0).Item("OpNo"))
                                        Dim OffsetTime As Integer = datarowDefResOpMainStep(0).Item("OffsetTime")
                                        HauptProzesStart = StepStartTime.AddSeconds(OffsetTime)
                                        StepEndTime = StepStartTime.AddSeconds(datarowDefResOpMainStep(0).Item("WorkingTime"))
                                    Else
                                        Dim datarowDefResOpMainStep() As DataRow = dtResourceOperations.Select("ResourceID =" & datarowStep(0).Item("ResourceID") & " AND OpNo =" & datarowStep(0).Item("OpNo"))
                                        HauptProzesStart = StepStartTime.AddSeconds(datarowDefResOpMainStep(0).Item("WorkingTime"))
                                        StepEndTime = StepStartTime.AddSeconds(datarowDefResOpMainStep(0).Item("WorkingTime"))
                                    End If
                                    'Setzen der PosEndtime - erste Step beenden
                                    If lastOpno = 1010 And Set_start Then
                                        PosStartTimeasup = HauptProzesStart
                                    Else
                                        Set_start = False
                                        PosStartTimeasup = HauptProzesStart
                                    End If
                                End If
                            ' OpNo 1020 joins a branch back in. The first StepParameter value of
                            ' this step is a sub number, and the branch step in the same position
                            ' whose ParameterNo 3 equals it supplies its PlanedEnd. The join step
                            ' starts and ends at that moment, and later steps continue from it.
                            ' Example: a branch step that ended at 08:05 gives the join 08:05 to
                            ' 08:05.
                            Case 1020
                                Dim NewOPos As Integer
                                Dim NewStepNo As Integer = FirstStep(0).Item("StepNo")
                                NewOPos = dsOrder.Tables("StepParameter").Select("OPos=" & OPos & " AND StepNo = " & NewStepNo)(0).Item("Parameter")
                                Dim datarowStep() As DataRow = dsOrder.Tables("StepParameter").Select("OPos=" & OPos & " AND ParameterNo=3 AND Parameter=" & NewOPos)
                                Dim MainOPosStepNo As Integer = datarowStep(0).Item("StepNo")
                                Dim datarowMainOposStep() As DataRow = dsOrder.Tables("Step").Select("OPos=" & OPos & " AND StepNo = " & MainOPosStepNo)
                                Dim _end As Object = datarowMainOposStep(0).Item("PlanedEnd")
                                FirstStep(0).Item("PlanedEnd") = datarowMainOposStep(0).Item("PlanedEnd")
                                FirstStep(0).Item("PlanedStart") = datarowMainOposStep(0).Item("PlanedEnd")
                                HauptProzesStart = _end
                                StepEndTime = _end
                                StepStartTime = _end

                            ' Any other operation takes the resource working time plus its
                            ' ValueType 2 parameter seconds, starts after a transport time, and
                            ' moves HauptProzesStart to its end, so a following step on the same
                            ' resource queues behind it.
                            Case Else
                                Dim datarowDefResOpFristStep() As DataRow = dtResourceOperations.Select("ResourceID=" & FirstStep(0).Item("ResourceID") & " AND OpNo=" & FirstStep(0).Item("OpNo"))

                                Dim datarowStepDefParameter() As DataRow = dtDefStepsParameter.Select("StepNo =" & FirstStep(0).Item("StepNo") & "AND WPNo =" & FirstStep(0).Item("WPNo") & " AND ValueType = 2")
                                Dim tWorkingtime As Integer = 0
                                For Each dtrowStepParameter As DataRow In datarowStepDefParameter
                                    Dim datarowGotParameter As DataRow() = dsOrder.Tables("StepParameter").Select("OPos=" & OPos & " AND StepNo = " & FirstStep(0).Item("StepNo") & " AND WPNo =" & FirstStep(0).Item("WPNo") & " AND ParameterNo = " & dtrowStepParameter.Item("ParameterNo"))
                                    tWorkingtime += datarowGotParameter(0).Item("Parameter")
                                Next
                                WorkingTime = datarowDefResOpFristStep(0).Item("WorkingTime") + tWorkingtime

                                Dim TransportTime As Integer = FirstStep(0).Item("TransportTime")
                                If FirstStep(0).Item("ResourceID") = dublicateOpNo Then
                                    StepStartTime = HauptProzesStart.AddSeconds(TransportTime)
                                Else
                                    StepStartTime = StepEndTime.AddSeconds(TransportTime)
                                End If
                                FirstStep(0).Item("PlanedStart") = StepStartTime
                                StepEndTime = StepStartTime.AddSeconds(WorkingTime)
                                FirstStep(0).Item("PlanedEnd") = StepEndTime
                                HauptProzesStart = StepEndTime
                        End Select
                    End If
                    ' Adds a pause of at least 1 ms for each step visited, so long chains and many
                    ' positions slow the calculation.
                    Threading.Thread.Sleep(1)
                Loop
                ' The position ends when the last step of its chain ends.
                datarowOrderPos.Item("PlanedEnd") = StepEndTime
                'Neue Projektlaufzeit
                If StepEndTime > PosStartTime Then
                    PosStartTime = StepEndTime
                End If
            Next

            CalculateTimes = dsOrder
        Catch ex As Exception
            CalculateTimes = dsOrder
        End Try
    End Function

    ''' <summary>
    ''' Writes a timed order DataSet as a new order number ONo: one tblOrder row, then one row per
    ''' position, step and step parameter. Main.bBusyCycle is held for the whole write and is
    ''' cleared after both success and failure; an exception shows a message box, and the inserts
    ''' already made remain in the database.
    ''' </summary>
    Sub WriteOrders(ByVal dsOrder As DataSet, ByVal Enable As Boolean, ByVal ONo As Integer, ByVal dtPlanedStart As DateTime, ByVal dtDelivery As DateTime, Optional ByVal CNo As Integer = 0)
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Waits in 1 ms steps until Main.bBusyCycle is False, then sets it; other code that
        ' honours this flag cannot run its own cycle during the write.
        While Main.bBusyCycle
            Threading.Thread.Sleep(1)
        End While
        Main.bBusyCycle = True
        Try
            Dim DBC As New MES4.DbCommand
            DBC.Open()
            ' Order release is set 20 s per position before delivery. Example: 3 positions give a
            ' Release 60 s before dtDelivery.
            Dim TimeDif As Integer = dsOrder.Tables("OrderPos").Rows.Count * 20
            ' Sorted by PlanedEnd descending, so row 0 is the latest position end; an OrderPos
            ' table with no rows raises here and nothing is written.
            Dim datarowdelivery() As DataRow = dsOrder.Tables("OrderPos").Select("", "PlanedEnd DESC")
            ' A latest end at or after the requested delivery replaces it; an untimed (empty) end
            ' replaces the delivery with Now. An earlier end leaves the requested date unchanged.
            If datarowdelivery(0).Item("PlanedEnd").ToString.Length > 0 Then
                If datarowdelivery(0).Item("PlanedEnd") >= dtDelivery Then
                    '20 sec Puffer für Produktion
                    dtDelivery = datarowdelivery(0).Item("PlanedEnd")
                End If
            Else
                dtDelivery = Now
            End If
            ' Values are joined into the SQL text. Dates become strings through the current
            ' culture's default DateTime conversion, and Enable is written as True or False text.
            DBC.SqlCommand("INSERT INTO tblOrder(ONo, PlanedStart, PlanedEnd, CNo, State, Enabled, Release) VALUES(" & ONo & ", '" & dtPlanedStart & "', '" & dtDelivery & "', " & CNo & ", 0, " & Enable & ",  DateAdd('s'," & (0 - TimeDif) & " , '" & dtDelivery & "' ) )")

            'Write OrderPos to DB
            For Each datarow As DataRow In dsOrder.Tables("OrderPos").Rows
                ' The position row stores the StepNo, ResourceID and OpNo of its first step; a
                ' position without one raises here.
                Dim datarowFirstSteps() As DataRow = dsOrder.Tables("Step").Select("OPos = " & datarow.Item("OPos") & " AND FirstStep = TRUE")
                Dim StepNo As Integer = datarowFirstSteps(0).Item("StepNo")
                Dim ResourceID As Integer = datarowFirstSteps(0).Item("ResourceID")
                Dim OpNo As Integer = datarowFirstSteps(0).Item("OpNo")
                Dim PlanedStartTemp As DateTime
                Dim PlanedEndTemp As DateTime
                ' A position whose times were never filled (null) is written with Now as both
                ' start and end.
                Try
                    PlanedStartTemp = datarow.Item("PlanedStart")
                    PlanedEndTemp = datarow.Item("PlanedEnd")
                Catch ex As Exception
                    PlanedStartTemp = Now
                    PlanedEndTemp = Now
                End Try
                Dim PlanedStart As String = PlanedStartTemp
                Dim PlanedEnd As String = PlanedEndTemp
                DBC.SqlCommand("INSERT INTO tblOrderPos(ONo, OPos, PlanedStart, PlanedEnd, WPNo, StepNo, MainOPos, State, ResourceID, OpNo, WONo, PNo, subOrderBlocked) VALUES(" & ONo & ", " & datarow.Item("OPos") & ", '" & PlanedStart & "', '" & PlanedEnd & "', " & datarow.Item("WPNo") & ", " & StepNo & ", " & datarow.Item("MainOPos") & ", 0, " & ResourceID & ", " & OpNo & ", " & 0 & ", " & datarow.Item("PNo") & ", " & datarow.Item("subOrderBlocked") & ")")
            Next

            'Write Steps to DB
            For Each datarow As DataRow In dsOrder.Tables("Step").Rows
                Dim Electric_energy As Integer = 0
                Dim Compressed_air As Integer = 0

                Dim datarowOpnoElect() As DataRow = dtResourceOperations.Select("OpNo =" & datarow.Item("OpNo") & "  AND ResourceID =" & datarow.Item("ResourceID"))
                If datarowOpnoElect.Length > 0 Then
                    Try
                        ' Electric energy is the operation's ElectricEnergy times the step length
                        ' in seconds, while compressed air is copied unscaled. Example: a 45 s
                        ' step with ElectricEnergy 2 gives 90. Any failure, such as an empty time,
                        ' leaves both at 0.
                        Dim StepWorkingtime As Integer = DateDiff("s", datarow.Item("PlanedStart"), datarow.Item("PlanedEnd"))
                        Electric_energy = datarowOpnoElect(0).Item("ElectricEnergy") * StepWorkingtime


                        Compressed_air = datarowOpnoElect(0).Item("CompressedAir")
                    Catch ex As Exception

                    End Try
                End If

                ' Only Description has its single quotes doubled for the SQL literal; the other
                ' values are inserted as they convert to text.
                DBC.SqlCommand("INSERT INTO tblStep(WPNo, StepNo, ONo, OPos, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, PlanedStart, PlanedEnd, OpNoType, ResourceID, TransportTime, ErrorStep, ElectricEnergyCalc, CompressedAirCalc) VALUES(" & datarow.Item("WPNo") & ", " & datarow.Item("StepNo") & ", " & ONo & ", " & datarow.Item("OPos") & ", '" & Replace(datarow.Item("Description").ToString, "'", "''") & "', " & datarow.Item("OpNo") & ", " & datarow.Item("NextStepNo") & ", " & datarow.Item("FirstStep") & ", " & datarow.Item("ErrorStepNo") & ", " & datarow.Item("NewPNo") & ", '" & datarow.Item("PlanedStart") & "', '" & datarow.Item("PlanedEnd") & "' , " & datarow.Item("OpNoType") & ", " & datarow.Item("ResourceID") & ", " & datarow.Item("TransportTime") & ", " & datarow.Item("ErrorStep") & ", " & Electric_energy & " , " & Compressed_air & ")")
            Next

            'Write StepParameter to DB
            For Each datarow As DataRow In dsOrder.Tables("StepParameter").Rows
                DBC.SqlCommand("INSERT INTO tblStepparameter(WPNo, StepNo, ONo, OPos, ParameterNo, Parameter) VALUES(" & datarow.Item("WPNo") & ", " & datarow.Item("StepNo") & ", " & ONo & ", " & datarow.Item("OPos") & ", " & datarow.Item("ParameterNo") & ", " & datarow.Item("Parameter") & ")")
            Next

            DBC.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Main.bBusyCycle = False
    End Sub

    ''' <summary>
    ''' Builds a fresh order DataSet with Quantity consecutive positions from startOPos for one
    ''' part. With WPNo 0 the part's default work plan is used; otherwise PNo is taken from the work
    ''' plan. Each position copies all step and parameter definitions of the plan. dtGotParameter,
    ''' with StepNo, ParameterNo and Value columns, overrides parameter values. Branch steps add
    ''' sub-positions through recursion, marked subOrderBlocked and linked by MainOPos. A Quantity
    ''' of 0 or less returns empty tables.
    ''' </summary>
    Function GetTablesForPNo(ByVal PNo As Integer, ByVal WPNo As Integer, ByVal startOPos As Integer, ByVal Quantity As Integer, Optional ByVal dtGotParameter As DataTable = Nothing, Optional ByVal MainOPos As Integer = 0) As DataSet
        Dim dsNewOrder As New dsNewOrder
        If WPNo = 0 Then
            ' An unknown PNo or WPNo raises IndexOutOfRangeException to the caller; there is no
            ' Try here.
            WPNo = dtParts.Select("PNo = " & PNo)(0).Item("WPNo")
        Else
            PNo = dtWorkPlans.Select("WPNo = " & WPNo)(0).Item("PNo")
        End If
        Dim datarowsDefSteps() As DataRow = dtDefSteps.Select("WPNo = " & WPNo)
        Dim datarowsDefStepsParameter() As DataRow = dtDefStepsParameter.Select("WPNo = " & WPNo)
        Dim CountPos As Integer = 0
        'Start des Programmschrittes in den Positionen (Paletten) des GA.
        Dim OPos As Integer = startOPos
        For i = 0 To Quantity - 1
            Dim StepNoTemp As Integer = 0
            Dim OpNoFirstStep As Integer = 0
            Dim ResourceIDFirstStep As Integer = 0
            'get Parameters for Position
            For Each datarowDefStepsParameter As DataRow In datarowsDefStepsParameter
                If dtGotParameter Is Nothing Then
                    dsNewOrder.Tables("StepParameter").Rows.Add(datarowDefStepsParameter.Item("WPNo"), datarowDefStepsParameter.Item("StepNo"), CountPos, OPos, datarowDefStepsParameter.Item("ParameterNo"), datarowDefStepsParameter.Item("Parameter"))
                Else
                    ' An override matches on ParameterNo and StepNo only; without a match the
                    ' defined default is kept.
                    Dim datarowGetParas() As DataRow = dtGotParameter.Select("ParameterNo = " & datarowDefStepsParameter.Item("ParameterNo") & " AND StepNo = " & datarowDefStepsParameter.Item("StepNo"))
                    Dim ParameterValue As Integer = datarowDefStepsParameter.Item("Parameter")
                    If datarowGetParas.Count > 0 Then
                        ParameterValue = datarowGetParas(0).Item("Value")
                    End If
                    dsNewOrder.Tables("StepParameter").Rows.Add(datarowDefStepsParameter.Item("WPNo"), datarowDefStepsParameter.Item("StepNo"), CountPos, OPos, datarowDefStepsParameter.Item("ParameterNo"), ParameterValue)
                End If
            Next
            'get Steps for Position
            For Each datarowDefStep As DataRow In datarowsDefSteps
                ' Start and end are set to Now until CalculateTimes replaces them.
                dsNewOrder.Tables("Step").Rows.Add(datarowDefStep.Item("WPNo"), datarowDefStep.Item("StepNo"), CountPos, OPos, datarowDefStep.Item("Description"), datarowDefStep.Item("OpNo"), datarowDefStep.Item("NextStepNo"), datarowDefStep.Item("FirstStep"), datarowDefStep.Item("ErrorStepNo"), datarowDefStep.Item("NewPNo"), Now, Now, Nothing, Nothing, datarowDefStep.Item("OpnoType"), datarowDefStep.Item("ResourceID"), datarowDefStep.Item("TransportTime"), datarowDefStep.Item("ErrorStep"))
                'Wenn OpNo = 1010 Verweigungsschritt
                If datarowDefStep.Item("FirstStep") = True Then
                    ' If several steps are flagged FirstStep, the last one seen supplies the
                    ' position's StepNo, OpNo and ResourceID.
                    StepNoTemp = datarowDefStep.Item("StepNo")
                    OpNoFirstStep = datarowDefStep.Item("OPNo")
                    ResourceIDFirstStep = datarowDefStep.Item("ResourceID")
                End If
                If datarowDefStep.Item("OPNo") = 1010 Then
                    ' Sorted by ParameterNo, so the three lowest parameter numbers give branch-in,
                    ' branch-out and the sub number; fewer than three rows raise.
                    Dim datarowsDefStepsParameterVerzweigung() As DataRow = dtDefStepsParameter.Select("WPNo = " & WPNo & " and StepNo = " & datarowDefStep.Item("StepNo"), "ParameterNo asc")
                    Dim BranchInStep As Integer = datarowsDefStepsParameterVerzweigung(0).Item("Parameter")
                    Dim BranchOutStep As Integer = datarowsDefStepsParameterVerzweigung(1).Item("Parameter")
                    ' Default sub-position number is OPos*100 plus the third value, for example
                    ' 201 for OPos 2 and value 1; an override for parameter 3 below replaces this
                    ' number outright.
                    Dim CreateOPos As Integer = datarowsDefStepsParameterVerzweigung(2).Item("Parameter") + (OPos * 100)
                    If dtGotParameter IsNot Nothing Then
                        Dim datarowGotParamters() As DataRow = dtGotParameter.Select("StepNo = " & datarowDefStep.Item("StepNo"))
                        For Each datarowParameter As DataRow In datarowGotParamters
                            Select Case datarowParameter.Item("ParameterNo")
                                Case 1
                                    BranchInStep = datarowParameter.Item("Value")
                                Case 2
                                    BranchOutStep = datarowParameter.Item("Value")
                                Case 3
                                    CreateOPos = datarowParameter.Item("Value")
                            End Select
                        Next
                    End If
                    ' And binds tighter than Or, so a sub-order is built only when exactly one
                    ' value is non-zero. Example: BranchOut 5 and BranchIn 0 build one position of
                    ' part 5 with its default plan; BranchOut 0 and BranchIn 7 use work plan 7.
                    ' Both 0 or both non-zero build nothing.
                    If BranchOutStep > 0 And BranchInStep = 0 Or BranchOutStep = 0 And BranchInStep > 0 Then
                        ' The recursive call takes default parameters and can itself branch, so
                        ' nested subs are numbered from CreateOPos*100.
                        Dim dsNewSubOrder As DataSet = GetTablesForPNo(BranchOutStep, BranchInStep, CreateOPos, 1, Nothing, OPos)
                        For Each dtRowDelRows As DataRow In dsNewSubOrder.Tables("StepParameter").Rows
                            dsNewOrder.Tables("StepParameter").ImportRow(dtRowDelRows)
                        Next
                        For Each dtRowDelRows As DataRow In dsNewSubOrder.Tables("Step").Rows
                            dsNewOrder.Tables("Step").ImportRow(dtRowDelRows)
                        Next
                        For Each dtRowDelRows As DataRow In dsNewSubOrder.Tables("OrderPos").Rows
                            dtRowDelRows.Item("subOrderBlocked") = True
                            dsNewOrder.Tables("OrderPos").ImportRow(dtRowDelRows)
                        Next
                    End If
                End If
            Next
            ' Values follow the column order of the dsNewOrder OrderPos table; the position keeps
            ' times empty until CalculateTimes.
            dsNewOrder.Tables("OrderPos").Rows.Add(CountPos, OPos, Nothing, Nothing, Nothing, Nothing, WPNo, StepNoTemp, MainOPos, 0, ResourceIDFirstStep, OpNoFirstStep, 0, PNo, False, False)
            OPos += 1
        Next
        GetTablesForPNo = dsNewOrder


    End Function

    ''' <summary>
    ''' Collects busy intervals from the first steps of order positions that have not yet ended
    ''' (PlanedEnd after Now), ordered by planned start. Each step's end is extended by its
    ''' operation's OffsetTime, and overlapping steps merge into one interval. Example: 08:00 to
    ''' 08:01 and 08:00:30 to 08:02 merge into 08:00 to 08:02, and a step starting 08:05 closes that
    ''' interval and opens the next. An exception shows a message and returns what was collected.
    ''' </summary>
    Function calcStartTimes() As DataTable
        Try
            Dim dataColum_ResID As New DataColumn("ResourceID")
            dataColum_ResID.DataType = GetType(Integer)
            Dim dataColum_OpNo As New DataColumn("OpNo")
            dataColum_OpNo.DataType = GetType(Integer)
            Dim dataColum_StartWorkingTime As New DataColumn("StartWorkingTime")
            dataColum_StartWorkingTime.DataType = GetType(DateTime)
            dataColum_StartWorkingTime.ColumnName = "StartWorkingTime"
            Dim dataColum_EndWorkingTime As New DataColumn("EndWorkingTime")
            dataColum_EndWorkingTime.DataType = GetType(DateTime)
            dataColum_EndWorkingTime.ColumnName = "EndWorkingTime"
            dtWorkingTimes = New DataTable
            dtWorkingTimes.TableName = "PartsReport"
            dtWorkingTimes.Columns.Add(dataColum_ResID)
            dtWorkingTimes.Columns.Add(dataColum_OpNo)
            dtWorkingTimes.Columns.Add(dataColum_StartWorkingTime)
            dtWorkingTimes.Columns.Add(dataColum_EndWorkingTime)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Try
            Dim DBC As New MES4.DbCommand
            DBC.Open()
            ' This query only decides whether any order still ends in the future; its rows are not
            ' used further.
            Dim dtCheckorders As DataTable = DBC.SqlCommand("SELECT * FROM tblOrder WHERE PlanedEnd > NOW()")
            If dtCheckorders.Rows.Count > 0 Then
                Dim dtErfSteps As DataTable = DBC.SqlCommand("SELECT tblStep.* FROM tblOrderPos INNER JOIN tblStep ON (tblOrderPos.ONo = tblStep.ONo) AND (tblOrderPos.OPos = tblStep.OPos) WHERE (((tblOrderPos.PlanedEnd)>Now()) AND ((tblStep.[FirstStep])=True)) ORDER BY tblStep.PlanedStart;")
                If dtErfSteps.Rows.Count > 0 Then
                    Dim lastStartstepTime As New DateTime
                    Dim lastEndstepTime As New DateTime
                    Dim Resid, OpNo As Integer
                    lastStartstepTime = Nothing
                    lastEndstepTime = Nothing
                    Resid = 0
                    OpNo = 0

                    For Each datarow As DataRow In dtErfSteps.Rows
                        Dim newStartstepTime As DateTime = datarow.Item("PlanedStart")
                        Dim newEndstepTime As DateTime = datarow.Item("PlanedEnd")

                        Resid = datarow.Item("ResourceID")
                        OpNo = datarow.Item("OpNo")
                        Dim Searchquery As String = "ResourceID = " & Resid & " AND OpNo = " & OpNo
                        Dim dtDefStep As DataRow() = dtResourceOperations.Select(Searchquery)
                        Dim OffsetWorkingTime As Integer = 0
                        ' A missing resource operation row raises here and ends the scan.
                        If dtDefStep(0).Item("OffsetTime") > 0 Then
                            OffsetWorkingTime = dtDefStep(0).Item("OffsetTime")
                            newEndstepTime = newEndstepTime.AddSeconds(OffsetWorkingTime)
                        End If

                        ' Comparing with Nothing compares with the default DateTime, so this is
                        ' true only before the first row is taken.
                        If lastStartstepTime = Nothing And lastEndstepTime = Nothing Then
                            lastStartstepTime = newStartstepTime
                            lastEndstepTime = newEndstepTime
                        Else
                            ' A step starting inside the current interval extends it when it ends
                            ' later; a step wholly inside it changes nothing.
                            If newStartstepTime >= lastStartstepTime And newStartstepTime <= lastEndstepTime Then
                                If newEndstepTime >= lastEndstepTime Then
                                    lastEndstepTime = newEndstepTime
                                    Continue For
                                End If
                            ElseIf newStartstepTime >= lastEndstepTime Then
                                ' The closed interval is stored with the ResourceID and OpNo of
                                ' the step that opens the next one.
                                dtWorkingTimes.Rows.Add(Resid, OpNo, lastStartstepTime, lastEndstepTime)
                                lastStartstepTime = newStartstepTime
                                lastEndstepTime = newEndstepTime
                                Continue For
                            End If
                        End If
                    Next
                    ' Stores the interval still open after the last row.
                    dtWorkingTimes.Rows.Add(Resid, OpNo, lastStartstepTime, lastEndstepTime)
                End If
            End If

            DBC.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        Return dtWorkingTimes
    End Function

    ''' <summary>
    ''' Picks a start for a window from PlanedStart to PosOffsetTime against the busy intervals of
    ''' calcStartTimes. It keeps PlanedStart or moves it to the end of a busy interval. Rows are
    ''' read in table order, which calcStartTimes fills by ascending start.
    ''' </summary>
    Function getPossibleStarttime(ByVal PlanedStart As DateTime, ByVal PosOffsetTime As DateTime, ByVal PosStartTimes As DataTable) As DateTime
        Dim erg As DateTime
        erg = PlanedStart
        ' Window length; a PosOffsetTime before PlanedStart gives a negative span that fits every
        ' gap below.
        Dim tSpanOffsetTime As New TimeSpan(PosOffsetTime.Ticks - PlanedStart.Ticks)

        Try
            If PosStartTimes.Rows.Count < 2 Then
                If PosStartTimes.Rows.Count = 1 Then
                    ' With one interval, a start inside it moves to its end. Example: interval
                    ' 07:59 to 08:01 and start 08:00 give 08:01. An interval beginning inside the
                    ' window also gives its end; other placements keep PlanedStart.
                    If PosStartTimes.Rows(0)("EndWorkingTime") > PlanedStart And PosStartTimes.Rows(0)("StartWorkingTime") < PlanedStart Then
                        erg = PosStartTimes.Rows(0)("EndWorkingTime")
                        Return erg
                    ElseIf PosStartTimes.Rows(0)("StartWorkingTime") > PlanedStart And PosStartTimes.Rows(0)("StartWorkingTime") < PosOffsetTime Then
                        erg = PosStartTimes.Rows(0)("EndWorkingTime")
                        Return erg
                    ElseIf PosStartTimes.Rows(0)("StartWorkingTime") < PlanedStart And PosStartTimes.Rows(0)("EndWorkingTime") > PosOffsetTime Then
                        erg = PosStartTimes.Rows(0)("EndWorkingTime")
                        Return erg
                    ElseIf PosStartTimes.Rows(0)("StartWorkingTime") > PlanedStart And PosStartTimes.Rows(0)("EndWorkingTime") > PosOffsetTime Then
                        erg = PlanedStart
                        Return erg
                    ElseIf PosStartTimes.Rows(0)("StartWorkingTime") < PlanedStart And PosStartTimes.Rows(0)("StartWorkingTime") < PosOffsetTime Then
                        erg = PlanedStart
                        Return erg
                    Else
                        erg = PlanedStart
                        Return erg
                    End If
                Else
                    erg = PlanedStart
                    Return erg
                End If
            End If
            ' A start whose window meets no interval already fits and is kept.
            If Not PosStartTimes.Select.Any(Function(w) w("StartWorkingTime") < PosOffsetTime And w("EndWorkingTime") > PlanedStart) Then Return erg
            ' Scans gaps between neighbouring intervals. The first gap longer than the window that
            ' begins after PlanedStart supplies the start. Example: start 08:00 with a 30 s window
            ' and intervals 07:59 to 08:01 and 08:02 to 08:03 give the 60 s gap from 08:01, so
            ' 08:01.
            For pos = 0 To PosStartTimes.Rows.Count - 2
                Dim StartTimeOffset As DateTime = PosStartTimes(pos)("EndWorkingTime")
                Dim NextEndTimeOfset As DateTime = PosStartTimes(pos + 1)("StartWorkingTime")
                Dim tSpaneEnd As New TimeSpan(NextEndTimeOfset.Ticks - StartTimeOffset.Ticks)
                If tSpanOffsetTime < tSpaneEnd Then
                    If StartTimeOffset > PlanedStart Then
                        erg = (StartTimeOffset)
                        Exit For
                    End If
                End If
                ' Reached only when the gap did not qualify, so if no gap fits, the result is
                ' PlanedStart.
                erg = PlanedStart

            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        getPossibleStarttime = erg
    End Function


    ''' <summary>
    ''' Deletes each non-zero OPos in Pos with its steps, parameters and sub-positions, then shifts
    ''' higher top-level positions down by one. Their subs move down by 100 and their MainOPos down
    ''' by one. Pos is changed in place so later entries still name the intended positions. Example:
    ''' Pos {2, 4} deletes 2, renumbers 3 to 2 and 4 to 3 (sub 401 to 301), turns Pos into {2, 3}
    ''' and then deletes the original 4. Rows are only marked Deleted; Select skips them.
    ''' </summary>
    Function delPositions(ByVal dsOrder As DataSet, ByVal Pos As Integer()) As DataSet
        For i As Integer = 0 To Pos.Count - 1
            If Pos(i) <> 0 Then
                Dim delOPos As Integer = Pos(i)
                ' A position number that is not present raises IndexOutOfRangeException.
                dsOrder.Tables("OrderPos").Select("OPos = " & delOPos)(0).Delete()
                Dim datarowSteptoDel() As DataRow = dsOrder.Tables("Step").Select("OPos = " & delOPos)
                For y As Integer = 0 To datarowSteptoDel.Count - 1
                    datarowSteptoDel(y).Delete()
                Next
                Dim datarowStepParametertoDel() As DataRow = dsOrder.Tables("StepParameter").Select("OPos = " & delOPos)
                For y As Integer = 0 To datarowStepParametertoDel.Count - 1
                    datarowStepParametertoDel(y).Delete()
                Next
                'Löschen der Subauftäge einer zu löschenden Position
                Dim datarowSuborders() As DataRow = dsOrder.Tables("OrderPos").Select("MainOPos = " & delOPos)
                For y As Integer = 0 To datarowSuborders.Count - 1
                    Dim datarowSuborder As DataRow = datarowSuborders(y)
                    Dim SuborderOPos As Integer = datarowSuborder.Item("OPos")
                    Dim datarowSubordersteps() As DataRow = dsOrder.Tables("Step").Select("OPos = " & SuborderOPos)
                    For z As Integer = 0 To datarowSubordersteps.Count - 1
                        datarowSubordersteps(z).Delete()
                    Next
                    Dim datarowSuborderstepsParameter() As DataRow = dsOrder.Tables("StepParameter").Select("OPos = " & SuborderOPos)
                    For z As Integer = 0 To datarowSuborderstepsParameter.Count - 1
                        datarowSuborderstepsParameter(z).Delete()
                    Next
                    datarowSuborder.Delete()
                Next

                ' Only top-level positions (MainOPos 0) are shifted directly; their subs are
                ' renumbered in the inner loop.
                Dim datarowOposGreater() As DataRow = dsOrder.Tables("OrderPos").Select("OPos > " & delOPos & " AND MainOPos = 0")
                For y As Integer = 0 To datarowOposGreater.Count - 1
                    Dim datarowMainOPos As DataRow = datarowOposGreater(y)
                    Dim oldOpos As Integer = datarowMainOPos.Item("OPos")
                    datarowMainOPos.Item("OPos") -= 1
                    'Resort Steps after Delete Opos
                    Dim datarowStepSelect() As DataRow = dsOrder.Tables("Step").Select("OPos = " & oldOpos)
                    For z As Integer = 0 To datarowStepSelect.Count - 1
                        Dim datarowStep As DataRow = datarowStepSelect(z)
                        datarowStep.Item("OPos") -= 1
                    Next
                    Dim datarowStepParameterSelect() As DataRow = dsOrder.Tables("StepParameter").Select("OPos = " & oldOpos)
                    For z As Integer = 0 To datarowStepParameterSelect.Count - 1
                        Dim datarowStepParameter As DataRow = datarowStepParameterSelect(z)
                        datarowStepParameter.Item("OPos") -= 1
                    Next
                    'Resort SubOrder after delete OPos
                    Dim datarowSubOrderSelect() As DataRow = dsOrder.Tables("OrderPos").Select("MainOPos = " & oldOpos)
                    For z As Integer = 0 To datarowSubOrderSelect.Count - 1
                        Dim datarowSubOrder As DataRow = datarowSubOrderSelect(z)
                        Dim oldsubOpos As Object = datarowSubOrder.Item("OPos")
                        Dim datarowSubOrderStepSelect() As DataRow = dsOrder.Tables("Step").Select("OPos = " & oldsubOpos)
                        For y1 As Integer = 0 To datarowSubOrderStepSelect.Count - 1
                            Dim datarowsubOrderStep As DataRow = datarowSubOrderStepSelect(y1)
                            datarowsubOrderStep.Item("OPos") -= 100
                        Next
                        Dim datarowSubOrderStepParameterSelect() As DataRow = dsOrder.Tables("StepParameter").Select("OPos = " & oldsubOpos)
                        For y1 As Integer = 0 To datarowSubOrderStepParameterSelect.Count - 1
                            Dim datarowsubOrderStep As DataRow = datarowSubOrderStepParameterSelect(y1)
                            datarowsubOrderStep.Item("OPos") -= 100

                        Next
                        datarowSubOrder.Item("MainOPos") -= 1
                        datarowSubOrder.Item("OPos") -= 100

                    Next
                Next
                'Resort Selected Pos to Delete
                For y As Integer = 0 To Pos.Count - 1
                    ' Entries above the deleted number are decremented so they follow the
                    ' renumbering; entries equal to or below it are left unchanged.
                    If Pos(y) > delOPos Then
                        Pos(y) -= 1
                    End If
                Next
            End If
        Next
        Return dsOrder
    End Function

    ''' <summary>
    ''' Counts, per part number, how many parameter values in dtStepParameter name that part. Only
    ''' parameters defined with ValueType 3 and not on OpNo 201 count, matched by WpNo, StepNo and
    ''' ParameterNo, and each value above 0 adds one. Values naming no known part are ignored.
    ''' Example: three positions each with value 17 give PNo 17 with Quantity 3. The result holds
    ''' parts with a quantity above 0, sorted by PNo.
    ''' </summary>
    Function GetBillOfMaterialsForDS(ByVal dtStepParameter As DataTable) As DataTable
        Dim dtEndBillOfmaterials As DataTable = Nothing
        Dim dtSortBillOfMaterials As New DataTable

        Dim DataColumnPno As New DataColumn("PNo")
        DataColumnPno.DataType = GetType(Integer)
        Dim DataColumnQuantity As New DataColumn("Quantity")
        DataColumnQuantity.DataType = GetType(Integer)
        Dim DataColumnDescription As New DataColumn("Description")
        DataColumnDescription.DataType = GetType(String)

        dtEndBillOfmaterials = New DataTable
        dtEndBillOfmaterials.TableName = "PartsReport"
        dtEndBillOfmaterials.Columns.Add(DataColumnPno)
        dtEndBillOfmaterials.Columns.Add(DataColumnQuantity)
        dtEndBillOfmaterials.Columns.Add(DataColumnDescription)

        ' A second set of columns is needed because a DataColumn can belong to one DataTable only.
        Dim DataColumnPno1 As New DataColumn("PNo")
        DataColumnPno1.DataType = GetType(Integer)
        Dim DataColumnQuantity1 As New DataColumn("Quantity")
        DataColumnQuantity1.DataType = GetType(Integer)
        Dim DataColumnDescription1 As New DataColumn("Description")
        DataColumnDescription1.DataType = GetType(String)

        dtSortBillOfMaterials.TableName = "PartsReport"
        dtSortBillOfMaterials.Columns.Add(DataColumnPno1)
        dtSortBillOfMaterials.Columns.Add(DataColumnQuantity1)
        dtSortBillOfMaterials.Columns.Add(DataColumnDescription1)


        For Each datarow As DataRow In dtParts.Rows
            ' Every known part starts at 0 with its DisplayMember as description, so counts are
            ' only kept for parts present in dtParts.
            dtSortBillOfMaterials.Rows.Add(datarow.Item("PNo"), 0, datarow.Item("DisplayMember"))
        Next

        For Each datarow As DataRow In dtDefStepsParameter.Select("ValueType = 3 AND OPNO <> 201")
            Dim datarowGotParas As DataRow() = dtStepParameter.Select("WpNo = " & datarow.Item("WpNo") & " AND StepNo = " & datarow.Item("StepNo") & "AND ParameterNo = " & datarow.Item("ParameterNo"))
            For Each datarowGotPara As DataRow In datarowGotParas
                If datarowGotPara.Item("Parameter") > 0 Then
                    Dim datarowstockPno() As DataRow = dtSortBillOfMaterials.Select("PNo = " & datarowGotPara.Item("Parameter"))
                    If datarowstockPno.Count > 0 Then
                        datarowstockPno(0).Item("Quantity") += 1
                    End If
                End If
            Next
        Next

        For Each dtSortRows As DataRow In dtSortBillOfMaterials.Select("Quantity > 0", "PNo ASC")
            dtEndBillOfmaterials.Rows.Add(dtSortRows.Item("PNo"), dtSortRows.Item("Quantity"), dtSortRows.Item("Description"))
        Next
        GetBillOfMaterialsForDS = dtEndBillOfmaterials
    End Function

    ''' <summary>
    ''' Works out order quantities for parts with MrpType 2 or 3. The requirement from open
    ''' positions (State 0), plus SafetyStock, minus stock is rounded up to a multiple of LotSize,
    ''' and negative results become 0. Example: requirement 7, safety 2 and stock 3 give 6, and with
    ''' LotSize 4 give 8. Any part whose arithmetic fails, such as a LotSize of 0, is left out of
    ''' the result.
    ''' </summary>
    Function CalculateDemand() As DataTable
        'Bedarf Berechnung

        Dim dtDem As New DataTable
        Dim DataColumnPno As New DataColumn("PNo")
        DataColumnPno.DataType = GetType(Integer)
        Dim DataColumnQuantity As New DataColumn("Quantity")
        DataColumnQuantity.DataType = GetType(Integer)
        Dim DataColumnMrpType As New DataColumn("MrpType")
        DataColumnMrpType.DataType = GetType(Integer)

        dtDem.TableName = "PartsReport"
        dtDem.Columns.Add(DataColumnPno)
        dtDem.Columns.Add(DataColumnQuantity)
        dtDem.Columns.Add(DataColumnMrpType)

        Dim DBC As New DbCommand
        DBC.Open()
        Dim dtOpenOrderPosSteps As DataTable = DBC.SqlCommand("SELECT tblStepParameter.* FROM tblOrderPos INNER JOIN tblStepParameter ON (tblOrderPos.OPos = tblStepParameter.OPos) AND (tblOrderPos.ONo = tblStepParameter.ONo) WHERE (((tblOrderPos.State)=0));")
        ' Stock is counted from buffer places holding a part (PNo above 0) with ONo and OPos 0,
        ' giving one count per part number.
        Dim dtSubOrders As DataTable = DBC.SqlCommand("SELECT tblBufferPos.PNo, Count(tblBufferPos.PNo) AS Quantity FROM tblBufferPos GROUP BY tblBufferPos.PNo, tblBufferPos.ONo, tblBufferPos.OPos HAVING (((tblBufferPos.PNo)>0) AND ((tblBufferPos.ONo)=0) AND ((tblBufferPos.OPos)=0)) ORDER BY tblBufferPos.PNo;")
        ' Every order position whose work plan Type is 1 counts per part, regardless of its State,
        ' and is added to stock below.
        Dim dtProductions As DataTable = DBC.SqlCommand("SELECT tblOrderPos.PNo, Count(tblOrderPos.PNo) AS Quantity FROM tblOrderPos INNER JOIN tblWorkPlanDef ON tblOrderPos.WPNo = tblWorkPlanDef.WPNo GROUP BY tblOrderPos.PNo, tblWorkPlanDef.Type HAVING (((tblWorkPlanDef.Type)=1)) ORDER BY tblOrderPos.PNo;")
        DBC.Close()

        Dim dtBillOfmaterials As DataTable = GetBillOfMaterialsForDS(dtOpenOrderPosSteps)

        'Bestand ermitteln
        Dim dtPartsInArea As New DataTable

        Dim dclPno As New DataColumn("PNo")
        dclPno.DataType = GetType(Integer)
        Dim dclquantity As New DataColumn("Quantity")
        dclquantity.DataType = GetType(Integer)

        dtPartsInArea.TableName = "PartsInSystem"
        dtPartsInArea.Columns.Add(dclPno)
        dtPartsInArea.Columns.Add(dclquantity)

        For Each dtPartsStock As DataRow In dtSubOrders.Rows
            dtPartsInArea.Rows.Add(dtPartsStock.Item("PNo"), dtPartsStock.Item("Quantity"))
        Next

        For Each dtPartsOrders As DataRow In dtProductions.Rows
            Dim dtPartsStockDataRow As DataRow() = dtPartsInArea.Select("PNo = " & dtPartsOrders.Item("PNo"))
            If dtPartsStockDataRow.Count > 0 Then
                dtPartsStockDataRow(0).Item("Quantity") += dtPartsOrders.Item("Quantity")
            Else
                dtPartsInArea.Rows.Add(dtPartsOrders.Item("PNo"), dtPartsOrders.Item("Quantity"))
            End If
        Next

        For Each dtPartsdef As DataRow In dtParts.Select("MrpType = 2 OR MrpType = 3")
            Dim dtPartsStockDataRow As DataRow() = dtPartsInArea.Select("PNo = " & dtPartsdef.Item("PNo"))
            Dim stockQuantity As Integer = 0
            If dtPartsStockDataRow.Count > 0 Then
                stockQuantity = dtPartsStockDataRow(0).Item("Quantity")
            End If
            Dim dtRowDemand As DataRow() = dtBillOfmaterials.Select("PNo = " & dtPartsdef.Item("PNo"))
            If dtRowDemand.Count > 0 Then
                Try
                    Dim tempQuantity As Integer = dtRowDemand(0).Item("Quantity") + dtPartsdef.Item("SafetyStock") - stockQuantity
                    ' Integer division truncates toward zero. Example: 6 \ 4 = 1 gives 4, and the
                    ' remainder 2 adds one more lot for 8. For -5 the result is -4 with remainder
                    ' -1, which is then clamped to 0.
                    Dim DemandSize As Integer = (tempQuantity \ dtPartsdef.Item("LotSize")) * dtPartsdef.Item("LotSize")
                    If tempQuantity Mod dtPartsdef.Item("LotSize") > 0 Then
                        DemandSize += dtPartsdef.Item("LotSize")
                    End If
                    Dim finalSize As Integer = DemandSize
                    If finalSize < 0 Then
                        finalSize = 0
                    End If
                    dtDem.Rows.Add(dtPartsdef.Item("PNo"), finalSize, dtPartsdef.Item("MrpType"))
                Catch ex As Exception

                End Try
            Else
                ' A part with no requirement from open orders is still ordered up to its safety
                ' stock, rounded up to full lots.
                Dim NoDemQuantity As Integer = dtPartsdef.Item("SafetyStock") - stockQuantity
                Try
                    Dim DemandSize As Integer = (NoDemQuantity \ dtPartsdef.Item("LotSize")) * dtPartsdef.Item("LotSize")
                    If NoDemQuantity Mod dtPartsdef.Item("LotSize") > 0 Then
                        DemandSize += dtPartsdef.Item("LotSize")
                    End If
                    Dim finalSize As Integer = DemandSize
                    If finalSize < 0 Then
                        finalSize = 0
                    End If
                    dtDem.Rows.Add(dtPartsdef.Item("PNo"), finalSize, dtPartsdef.Item("MrpType"))
                Catch ex As Exception

                End Try
            End If
        Next
        Return dtDem
    End Function

    ''' <summary>
    ''' Creates up to two orders from CalculateDemand: one for MrpType 3 parts, written enabled, and
    ''' one for MrpType 2 parts, written not enabled. Each order gets one position per unit needed,
    ''' is timed from Now and takes its number from Main.dtConfigONo, and Main.bDBChanges is set
    ''' after each write.
    ''' </summary>
    Sub Disposition()
        Dim dtDem As DataTable = CalculateDemand()

        'Einkaufsdisposition
        Dim dtBuys As DataRow() = dtDem.Select("MrpType = 3 AND Quantity > 0")
        If dtBuys.Count > 0 Then
            Dim dsNewOrder As New dsNewOrder
            Dim CoutnPos As Integer = 1
            For Each datarow As DataRow In dtBuys
                ' Positions are numbered consecutively across parts. Example: part A with quantity
                ' 2 takes positions 1 and 2, and part B with quantity 3 takes 3 to 5.
                Dim ds As DataSet = GetTablesForPNo(datarow.Item("PNo"), 0, CoutnPos, datarow.Item("Quantity"))
                For Each dtRowDelRows As DataRow In ds.Tables("StepParameter").Rows
                    dsNewOrder.Tables("StepParameter").ImportRow(dtRowDelRows)
                Next
                For Each dtRowDelRows As DataRow In ds.Tables("Step").Rows
                    dsNewOrder.Tables("Step").ImportRow(dtRowDelRows)
                Next
                For Each dtRowDelRows As DataRow In ds.Tables("OrderPos").Rows
                    dsNewOrder.Tables("OrderPos").ImportRow(dtRowDelRows)
                Next
                CoutnPos += datarow.Item("Quantity")
            Next
            dsNewOrder = CalculateTimes(dsNewOrder, Now)
            Dim neuONo As Integer = Main.dtConfigONo.Rows(0).Item("NextONo")
            ' The order number advances by Step while the result stays below maxONo and the
            ' current value is not below minONo; otherwise it restarts at minONo. Example: min
            ' 1000, max 2000, step 10 and next 1995 use 1995 and then reset to 1000.
            If Main.dtConfigONo.Rows(0).Item("NextONo") + Main.dtConfigONo.Rows(0).Item("Step") < Main.dtConfigONo.Rows(0).Item("maxONo") And Main.dtConfigONo.Rows(0).Item("NextONo") >= Main.dtConfigONo.Rows(0).Item("minONo") Then
                Main.dtConfigONo.Rows(0).Item("NextONo") += Main.dtConfigONo.Rows(0).Item("Step")
            Else
                Main.dtConfigONo.Rows(0).Item("NextONo") = Main.dtConfigONo.Rows(0).Item("minONo")
            End If
            ' Delivery is passed as Now, so WriteOrders replaces it with the latest planned
            ' position end when that is not earlier.
            WriteOrders(dsNewOrder, True, neuONo, Now, Now)
            Main.bDBChanges = True
        End If

        'Produktionsdisposition
        Dim dtProds As DataRow() = dtDem.Select("MrpType = 2 AND Quantity > 0")
        If dtProds.Count > 0 Then
            Dim dsNewOrder As New dsNewOrder
            Dim CoutnPos As Integer = 1
            For Each datarow As DataRow In dtProds
                Dim ds As DataSet = GetTablesForPNo(datarow.Item("PNo"), 0, CoutnPos, datarow.Item("Quantity"))
                For Each dtRowDelRows As DataRow In ds.Tables("StepParameter").Rows
                    dsNewOrder.Tables("StepParameter").ImportRow(dtRowDelRows)
                Next
                For Each dtRowDelRows As DataRow In ds.Tables("Step").Rows
                    dsNewOrder.Tables("Step").ImportRow(dtRowDelRows)
                Next
                For Each dtRowDelRows As DataRow In ds.Tables("OrderPos").Rows
                    dsNewOrder.Tables("OrderPos").ImportRow(dtRowDelRows)
                Next
                CoutnPos += datarow.Item("Quantity")
            Next
            dsNewOrder = CalculateTimes(dsNewOrder, Now)
            Dim neuONo As Integer = Main.dtConfigONo.Rows(0).Item("NextONo")
            If Main.dtConfigONo.Rows(0).Item("NextONo") + Main.dtConfigONo.Rows(0).Item("Step") < Main.dtConfigONo.Rows(0).Item("maxONo") And Main.dtConfigONo.Rows(0).Item("NextONo") >= Main.dtConfigONo.Rows(0).Item("minONo") Then
                Main.dtConfigONo.Rows(0).Item("NextONo") += Main.dtConfigONo.Rows(0).Item("Step")
            Else
                Main.dtConfigONo.Rows(0).Item("NextONo") = Main.dtConfigONo.Rows(0).Item("minONo")
            End If
            WriteOrders(dsNewOrder, False, neuONo, Now, Now)
            Main.bDBChanges = True
        End If


    End Sub

End Class
