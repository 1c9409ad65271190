''' <summary>
''' One bar of the GanttChart: a row text, the planned time span, its colours and the row index.
''' </summary>
Public Class BarInformation
    Public RowText As String
    Public FromTime As Date
    Public ToTime As Date
    Public Color As Color
    Public HoverColor As Color
    Public Index As Integer

    Public Sub New(ByVal RowText As String, ByVal FromTime As Date, ByVal ToTime As Date, ByVal Color As Color, ByVal HoverColor As Color, ByVal Index As Integer)
        Me.RowText = RowText
        Me.FromTime = FromTime
        Me.ToTime = ToTime
        Me.Color = Color
        Me.HoverColor = HoverColor
        Me.Index = Index
    End Sub
End Class

''' <summary>
''' Gantt chart of planned steps: one row per bar index, a time scale from FromDate to ToDate, the
''' bar under the mouse in its hover colour and a tool tip that the MouseMove handler fills.
''' </summary>
Public Class GanttChart
    Inherits Control

    ''' <summary>
    ''' Pairs a bar with the caller's row value and the rectangle where OnPaint last drew it.
    ''' OnMouseMove hit-tests against that Area, so a bar cannot be hovered until it has been
    ''' painted once.
    ''' </summary>
    Private Class ChartBar
        Public Bar As BarInformation
        Public RowValue As Object
        Public Area As Rectangle
    End Class

    Private ReadOnly Bars As New List(Of ChartBar)
    Private ReadOnly Tip As New ToolTip
    ''' <summary>
    ''' The bar under the mouse, or Nothing. OnPaint fills it with its HoverColor, and
    ''' MouseOverRowText and MouseOverRowValue read from it.
    ''' </summary>
    Private HoverBar As ChartBar
    Private _ToolTipText As New List(Of String)

    Public Property AllowManualEditBar As Boolean
    Public Property DateFont As Font = New Font("Verdana", 8.0!)
    Public Property RowFont As Font = New Font("Verdana", 8.0!)
    Public Property TimeFont As Font = New Font("Verdana", 8.0!)
    Public Property FromDate As Date
    Public Property ToDate As Date
    Public Property ToolTipTextTitle As String = ""
    Public ReadOnly Property MouseOverRowText As String
        Get
            If HoverBar Is Nothing Then Return ""
            Return HoverBar.Bar.RowText
        End Get
    End Property
    Public ReadOnly Property MouseOverRowValue As Object
        Get
            If HoverBar Is Nothing Then Return Nothing
            Return HoverBar.RowValue
        End Get
    End Property

    Public Property ToolTipText As List(Of String)
        Get
            Return _ToolTipText
        End Get
        Set(value As List(Of String))
            ' Assigning Nothing stores an empty list, so OnMouseMove can always join the lines.
            _ToolTipText = If(value, New List(Of String))
        End Set
    End Property

    Public Sub New()
        ' Double buffering stops flicker from the repaint on each hover change. ResizeRedraw
        ' repaints the whole control on resize because bar positions scale with the width.
        DoubleBuffered = True
        ResizeRedraw = True
    End Sub

    Public Sub AddChartBar(ByVal RowText As String, ByVal RowValue As Object, ByVal FromTime As Date, ByVal ToTime As Date, ByVal Color As Color, ByVal HoverColor As Color, ByVal Index As Integer)
        ' Duplicates are accepted: a second bar with the same Index is drawn in the same row and
        ' overlaps the first.
        Bars.Add(New ChartBar With {.Bar = New BarInformation(RowText, FromTime, ToTime, Color, HoverColor, Index), .RowValue = RowValue})
        Invalidate()
    End Sub

    Private Function RowHeight() As Integer
        ' The extra 6 pixels leave room for the 2-pixel inset above and below each bar.
        Return RowFont.Height + 6
    End Function

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        ' The header has room for one date line and one time line, plus 6 pixels.
        Dim headerHeight As Integer = DateFont.Height + TimeFont.Height + 6
        Dim rowTextWidth As Integer = 80
        ' The row text column is at least 80 pixels wide and widens to the longest row text plus
        ' 8. For example, a 120-pixel text gives 128.
        For Each cb In Bars
            rowTextWidth = Math.Max(rowTextWidth, CInt(g.MeasureString(cb.Bar.RowText, RowFont).Width) + 8)
        Next
        Dim chartWidth As Integer = Math.Max(1, ClientSize.Width - rowTextWidth - 4)
        ' The span is held at least 1 second so the divisions below never divide by zero when
        ' ToDate is not after FromDate.
        Dim span As Double = Math.Max(1, (ToDate - FromDate).TotalSeconds)

        ' Time scale: about one tick per 100 pixels, the date above the time.
        Dim ticks As Integer = Math.Max(1, chartWidth \ 100)
        ' Draws ticks + 1 grid lines, one at each end. For example, a 450-pixel chart gives 4
        ' ticks, 112 pixels apart.
        For i As Integer = 0 To ticks
            Dim x As Integer = rowTextWidth + CInt(chartWidth * i / ticks)
            Dim t As Date = FromDate.AddSeconds(span * i / ticks)
            g.DrawLine(Pens.LightGray, x, headerHeight, x, ClientSize.Height)
            g.DrawString(t.ToShortDateString, DateFont, Brushes.Black, x, 2)
            g.DrawString(t.ToString("HH:mm:ss"), TimeFont, Brushes.Black, x, 2 + DateFont.Height)
        Next

        ' Rows are counted from the smallest Index, so that bar sits directly under the header.
        ' Gaps between indices leave empty rows.
        Dim minIndex As Integer = If(Bars.Count > 0, Bars.Min(Function(b) b.Bar.Index), 0)
        For Each cb In Bars
            Dim y As Integer = headerHeight + (cb.Bar.Index - minIndex) * RowHeight()
            ' Time maps linearly to x. A bar starting a quarter into the span on a 400-pixel chart
            ' starts 100 pixels right of the row text column. Times outside FromDate to ToDate are
            ' not clipped.
            Dim x1 As Integer = rowTextWidth + CInt(chartWidth * (cb.Bar.FromTime - FromDate).TotalSeconds / span)
            Dim x2 As Integer = rowTextWidth + CInt(chartWidth * (cb.Bar.ToTime - FromDate).TotalSeconds / span)
            ' A width of at least 2 keeps zero-length and reversed bars visible and hoverable.
            cb.Area = New Rectangle(x1, y + 2, Math.Max(2, x2 - x1), RowHeight() - 4)
            g.DrawString(cb.Bar.RowText, RowFont, Brushes.Black, 2, y + 3)
            Using brush As New SolidBrush(If(cb Is HoverBar, cb.Bar.HoverColor, cb.Bar.Color))
                g.FillRectangle(brush, cb.Area)
            End Using
            g.DrawRectangle(Pens.Black, cb.Area)
        Next
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        ' Where bars overlap, the earliest added wins the hover, although the latest added is
        ' drawn on top.
        Dim found As ChartBar = Bars.FirstOrDefault(Function(b) b.Area.Contains(e.Location))
        Dim changed As Boolean = found IsNot HoverBar
        HoverBar = found
        ' The MouseMove handlers read MouseOverRowText/Value and set the tool tip texts.
        MyBase.OnMouseMove(e)
        ' The tool tip is reset and the control repainted only when the hovered bar changes, using
        ' the texts the handlers just set. Lines are joined with CRLF and "[b]" markers removed.
        If changed Then
            Tip.ToolTipTitle = ToolTipTextTitle
            Tip.SetToolTip(Me, String.Join(vbCrLf, ToolTipText).Replace("[b]", ""))
            Invalidate()
        End If
    End Sub
End Class
