''' <summary>
''' A form that draws the chain of work steps for one order number and position as a vertical column
''' of boxes joined by arrows. The constructor stores the two keys, and every Paint reloads the step
''' rows with their resource names into dtWP and then redraws the whole diagram from them. Drawing
''' starts at the row flagged FirstStep and then follows NextStepNo from row to row until no
''' matching StepNo is found.
''' </summary>
Public Class ShowWpDiagram
    Private getONo As Integer
    Private getOPos As Integer
    ''' <summary>
    ''' Step rows for the stored order and position; loadData must fill it before DrawDiagram reads
    ''' it.
    ''' </summary>
    Private dtWP As DataTable

    Public Sub New(ONo As Integer, OPos As Integer)
        InitializeComponent()

        getONo = ONo
        getOPos = OPos

    End Sub

    Private Sub ShowWpDiagram_Load(sender As Object, e As EventArgs) Handles Me.Load


    End Sub


    Sub loadData()
        Dim dc As New DbCommand
        dc.Open()
        ' Each row holds all tblStep columns plus the ResourceName of the resource whose
        ' ResourceID matches.
        dtWP = dc.SqlCommand("SELECT tblStep.*, tblResource.ResourceName FROM tblResource INNER JOIN tblStep ON tblResource.ResourceID = tblStep.ResourceID WHERE (((tblStep.ONo)=" & getONo & ") AND ((tblStep.OPos)=" & getOPos & "));")
        dc.Close()

    End Sub

    Private Sub DrawDiagram()
        ' Draws straight onto the form surface; Clear wipes the previous picture first.
        Dim g As Graphics = CreateGraphics()

        g.Clear(BackColor)
        'draw arrow
        Dim arrowCap As New System.Drawing.Drawing2D.AdjustableArrowCap(5, 5)
        Dim arrow As New Pen(Color.Black, 2)
        Dim arrowMain As New Pen(Color.YellowGreen, 2)
        Dim arrowInspection As New Pen(Color.FromArgb(0, 145, 220), 2)

        arrow.CustomEndCap = arrowCap

        arrowMain.CustomEndCap = arrowCap

        arrowMain.CustomEndCap = arrowCap

        Dim BorderColor As Pen = New Pen(Color.Black, 2)
        Dim bMainBorderColor As Pen = New Pen(Color.YellowGreen, 2)
        Dim bInspectionBorderColor As Pen = New Pen(Color.FromArgb(0, 145, 220), 2)

        Dim FontString = New Font("Arial", 8)
        Try
            ' Boxes are 150 wide and 50 high at left 50; the first box sits at top 50.
            Dim Lt As Integer = 50
            Dim Tp As Integer = 50
            Dim width As Integer = 150
            Dim height As Integer = 50

            ' Only the first row flagged FirstStep starts the chain; with none, nothing is drawn.
            Dim drs As DataRow() = dtWP.Select("FirstStep = True")
            If drs.Length = 0 Then Exit Sub


            g.DrawRectangle(BorderColor, Lt, Tp, width, height)
            g.DrawString(drs(0).Item("StepNo") & vbCrLf & drs(0).Item("Description") & vbCrLf & drs(0).Item("ResourceName"), FontString, Brushes.Black, New Point(Lt + 2, Tp + 2))

            Dim nextStep As Integer = drs(0).Item("NextStepNo")



            ' The loop variable only caps the passes at the row count; each pass looks up the row
            ' by nextStep instead.
            For Each row As DataRow In dtWP.Rows

                Try
                    Dim ndr() As DataRow = dtWP.Select("StepNo= " & nextStep)

                    ' A NextStepNo with no matching StepNo ends the chain and leaves the whole
                    ' method.
                    If ndr.Count = 0 Then Exit Sub
                    ' Each box moves down two heights, one for the box and one for the arrow gap:
                    ' the second box gets Tp 150, and its arrow runs from y 100 to 150 at x 50 +
                    ' 75 = 125.
                    Tp = Tp + (2 * height)
                    Dim arrowX As Integer = Lt + (width / 2)

                    g.DrawLine(arrow, arrowX, Tp - height, arrowX, Tp)
                    g.DrawRectangle(BorderColor, Lt, Tp, width, height)

                    nextStep = ndr(0).Item("NextStepNo")
                    g.DrawString(ndr(0).Item("StepNo") & vbCrLf & ndr(0).Item("Description") & vbCrLf & ndr(0).Item("ResourceName"), FontString, Brushes.Black, New Point(Lt + 2, Tp + 2))
                Catch ex As Exception

                End Try

            Next
        Finally
            ' Finally releases the graphics, pens, cap and font even after an early Exit Sub.
            g.Dispose()
            arrowCap.Dispose()
            arrow.Dispose()
            arrowMain.Dispose()
            arrowInspection.Dispose()
            BorderColor.Dispose()
            bMainBorderColor.Dispose()
            bInspectionBorderColor.Dispose()
            FontString.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Every repaint queries the database again before drawing.
    ''' </summary>
    Private Sub ShowWpDiagram_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        loadData()
        DrawDiagram()

    End Sub
End Class
