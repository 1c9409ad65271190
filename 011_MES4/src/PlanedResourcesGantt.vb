' Shows a Gantt chart of planned steps when the form loads. LoadData first fills dtSteps with
' every step plus its order position's MainOPos, and Load then needs that table. Load sets the
' chart's date range from all steps with ONo > 0, builds one bar per step on resource 61 and hands
' the bars to GanttChart1. Each bar object is stored as its row value, so MouseMove can read its
' times back for the tooltip.
Imports System.Data.SqlClient

Public Class PlanedResourcesGantt
    Dim dtSteps As DataTable
    Private Sub PlanedResourcesGantt_Load(sender As Object, e As EventArgs) Handles Me.Load

        LoadData()
        ' Index 0 then holds the earliest start and the latest end. If no step has ONo > 0, the
        ' chart keeps its default dates.
        Dim rowsMin = dtSteps.Select("ONo > 0", "PlanedStart ASC")
        Dim rowsMax = dtSteps.Select("ONo > 0", "PlanedEnd DESC")
        With GanttChart1
            If rowsMin.Count > 0 Then .FromDate = CType(rowsMin(0)("PlanedStart"), Date)
            If rowsMax.Count > 0 Then .ToDate = CType(rowsMax(0)("PlanedEnd"), Date)

            Dim ChartBarList As New List(Of BarInformation)
            Dim zS = 0
            ' Sorting by ONo then OPos keeps the steps of one order position next to each other,
            ' which the change check below relies on.
            Dim rowsRes = dtSteps.Select("ResourceID = 61", "ONo, OPos")
            Dim oNoLast = 0
            Dim oPosLast = 0

            For Each rowRes In rowsRes
                Try
                    Dim random As New Random()
                    Dim comboColor As Color

                    ' zS goes up only when the position changes, so rows (1,1), (1,1), (1,2) get
                    ' indexes 1, 1, 2.
                    If oNoLast <> rowRes("ONo") Or oPosLast <> rowRes("OPos") Then
                        ' Rnd() * 15 rounds to 0–15, so it picks one of the 16 QBColor entries,
                        ' drawn fully opaque.
                        comboColor = Color.FromArgb(255, Color.FromArgb(QBColor(Rnd() * 15)))
                        zS = zS + 1
                    End If

                    Dim mainOPos = 0

                    If rowRes("MainOPos") = 0 Then
                        mainOPos = rowRes("OPos")

                        ChartBarList.Add(New BarInformation(rowRes("ONo") & " | " & rowRes("OPos"), rowRes("PlanedStart"), rowRes("PlanedEnd"), comboColor, Color.Gray, zS))
                    Else
                        mainOPos = rowRes("MainOPos")

                        ChartBarList.Add(New BarInformation(rowRes("ONo") & " | " & rowRes("OPos"), rowRes("PlanedStart"), rowRes("PlanedEnd"), comboColor, Color.Gray, zS))
                    End If

                    oNoLast = rowRes("ONo")
                    oPosLast = rowRes("OPos")

                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next

            For Each ChartBar In ChartBarList
                .AddChartBar(ChartBar.RowText, ChartBar, ChartBar.FromTime, ChartBar.ToTime, ChartBar.Color, ChartBar.HoverColor, ChartBar.Index)
            Next
        End With
    End Sub

    Private Sub LoadData()
        Dim MySqlCmd As New DbCommand

        MySqlCmd.Open()

        ' The join matches on both ONo and OPos, because OPos alone does not identify a position.
        dtSteps = MySqlCmd.SqlCommand("SELECT tblStep.*, tblOrderPos.MainOPos FROM tblOrderPos INNER JOIN tblStep ON (tblOrderPos.OPos = tblStep.OPos) AND (tblOrderPos.ONo = tblStep.ONo);")

        MySqlCmd.Close()
    End Sub

    Private Sub GanttChart1_MouseMove(sender As Object, e As MouseEventArgs) Handles GanttChart1.MouseMove
        With GanttChart1
            Dim listTooltip As List(Of String) = New List(Of String)

            ' MouseOverRowText is empty when the pointer is not over a bar, and the tooltip is
            ' then cleared.
            If .MouseOverRowText.Length > 0 Then
                Dim bar As BarInformation = CType(.MouseOverRowValue, BarInformation)
                listTooltip.Add("[b]Time:")
                listTooltip.Add("From " & bar.FromTime.ToString("HH:mm:ss"))
                listTooltip.Add("To " & bar.ToTime.ToString("HH:mm:ss"))
            Else
                listTooltip.Add("")
            End If

            .ToolTipTextTitle = .MouseOverRowText
            .ToolTipText = listTooltip
        End With
    End Sub
End Class
