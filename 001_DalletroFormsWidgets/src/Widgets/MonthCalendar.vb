' Shows one month as a six-week grid, with arrows to step between months, a month-and-year line
' and a link back to today. The shared state is dateSelected, which is any date in the month on
' display. Each layout pass, and each arrow, link or out-of-month click, reuses or changes it and
' calls RaiseDatePopupAutoFill, which rebuilds the 42 day cells that painting and hit-testing both
' read. A mouse press highlights one date through selectedDates, and a double-click on a cell
' raises DateDoubleClicked with that date.
#Region "Imports"
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Imports Dalletro.Forms.Common
#End Region

Namespace Widgets

<Widget(True)> <Designer(GetType(MoveableWidgetDesigner))> _
<ToolboxBitmap(GetType(ToolboxImages), "monthcal-icon.png")> _
Partial Public Class MonthCalendar
	Inherits ContainerBase

	#Region "Fields"
	''' <summary>
	''' Arrow buttons in the header; their Click handlers move dateSelected by one month.
	''' </summary>
	Private prevMonth, nextMonth As ScrollWidget
	Private monthHeaderRect As Rectangle
	''' <summary>
	''' Only the year and month of this date decide the grid; its day is carried along through
	''' AddMonths.
	''' </summary>
	Private dateSelected As System.DateTime = Now
	''' <summary>
	''' Rebuilt with 42 entries, row by row from the top-left, on every refill; the first seven also
	''' give the weekday order for the header row.
	''' </summary>
	Private dayCells As New List(Of MonthCalendarDay)
	Private contentRect As Rectangle
	Private todayLink As Hyperlink
	Private monthYearLine As Label
	''' <summary>
	''' Dates drawn as selected; OnMouseDown leaves at most one entry here.
	''' </summary>
	Private selectedDates As New List(Of DateTime)

	Public Event DateDoubleClicked(sender As Object, dSelectedDate As DateTime)
	#End Region

	#Region "Constructor"
	Public Sub New()
		prevMonth = New ScrollWidget
		prevMonth.ButtonType = GlyphButtonType.LeftArrow
		nextMonth = New ScrollWidget
		nextMonth.ButtonType = GlyphButtonType.RightArrow
		Add(prevMonth)
		Add(nextMonth)
		nextMonth.ButtonType = GlyphButtonType.RightArrow
		prevMonth.ButtonType = GlyphButtonType.LeftArrow
		AddHandler nextMonth.Click, _
				AddressOf OnClickNextMonth
		AddHandler prevMonth.Click, _
				AddressOf OnClickPreviousMonth

		todayLink = New Hyperlink
		todayLink.Effect = HyperlinkEffect.NormalOnHot
		todayLink.ForeColor = Color.Blue
		todayLink.AutoSize = False
		' The link text is built once, here, with the current culture's date format, so it names
		' the date on which the control was created.
		todayLink.Text = ToolkitLanguage.Today & ": " & Now.Date
		todayLink.TextAlign = ContentAlignment.MiddleCenter
		Add(todayLink)

		monthYearLine = New Label
		monthYearLine.AutoSize = False
		Add(monthYearLine)

		monthYearLine.TextAlign = ContentAlignment.MiddleCenter
		AddHandler todayLink.Click, _
				AddressOf OnClickToday
		oBackColor = Color.White
	End Sub
	#End Region

	#Region "Properties"
	<DefaultValue(True), Category("Layout")> _
	Public Overridable Property AutoSize() As Boolean
		Get
			Return bAutoSize
		End Get
		Set(ByVal value As Boolean)
			If bAutoSize <> value Then
				bAutoSize = value
				PreferedSizeChanging()
			End If
		End Set
	End Property
	#End Region

	#Region "Methods"
	''' <summary>
	''' 170 by 176: the 7 x 24 grid is 168 pixels wide, plus one pixel on each side.
	''' </summary>
	Public Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
		Get
			Return New Size(170, 176)
		End Get
	End Property

	''' <summary>
	''' Places the header strip, its arrows and month line, the day grid and the today link, then
	''' fills the grid for the month shown. All rectangles are in the container's coordinates.
	''' </summary>
	Protected Overrides Sub InternalLayout(ByVal g As Graphics)
		MyBase.InternalLayout(g)
		monthHeaderRect = New Rectangle(oBounds.Left, oBounds.Top, oBounds.Width, 30)
		' The arrows sit 4 pixels in from each side of the 30-pixel header, and the month line
		' spans the gap between them, from x = 22 to Width - 22.
		prevMonth.SetBoundsCore(4, 7, 16, 16, BoundsSpecified.All)
		nextMonth.SetBoundsCore(oBounds.Width - 20, 7, 16, 16, BoundsSpecified.All)
		monthYearLine.SetBoundsCore(22, 5, oBounds.Width - 44, 20, BoundsSpecified.All)
		todayLink.SetBoundsCore(1, oBounds.Height - 17, oBounds.Width - 2, 16, BoundsSpecified.All)
		' Six weeks of 24 x 18 cells below the 16-pixel row of day names.
		contentRect = New Rectangle(oBounds.Left + 1, oBounds.Top + 46, 7 * 24, 6 * 18)
		' Every layout refills the grid so the cell rectangles follow the new contentRect.
		RaiseDatePopupAutoFill(dateSelected)
	End Sub

	''' <summary>
	''' Shows the month of dMonth: the month line names it and the grid holds six weeks of days
	''' from the culture's first weekday.
	''' </summary>
	Private Sub RaiseDatePopupAutoFill(ByVal dMonth As DateTime)
		monthYearLine.Text = dMonth.ToString("MMMM yyyy")
		dayCells.Clear()
		' Worked case: if the 1st is a Wednesday and the culture starts weeks on Monday, the grid
		' opens two days earlier, on the previous month's Monday, and those two cells are marked
		' as outside the month.
		Dim dDay As DateTime = GetFirstDayOfWeek(dMonth)
		For iRow As Integer = 0 To 5
			For iColumn As Integer = 0 To 6
				' The cell at column c and row r sits at (contentRect.Left + 24c, contentRect.Top
				' + 18r). Comparing months alone is enough, because 42 consecutive days never
				' reach the same month number again.
				dayCells.Add(New MonthCalendarDay(dDay, New Rectangle(contentRect.Left + iColumn * 24, contentRect.Top + iRow * 18, 24, 18), dDay.Month = dMonth.Month))
				dDay = dDay.AddDays(1)
			Next
		Next
	End Sub

	Private Sub OnClickToday(e As Object, g As EventArgs)
		dateSelected = Now.Date
		RaiseDatePopupAutoFill(dateSelected)
		Me.Invalidate()
	End Sub

	Private Sub OnClickPreviousMonth(e As Object, g As EventArgs)
		' AddMonths clamps the day to the length of the target month, so 31 March steps back to 28
		' or 29 February.
		dateSelected = dateSelected.AddMonths(-1)
		RaiseDatePopupAutoFill(dateSelected)
		Me.Invalidate()
	End Sub

	Private Sub OnClickNextMonth(e As Object, g As EventArgs)
		dateSelected = dateSelected.AddMonths(1)
		RaiseDatePopupAutoFill(dateSelected)
		Me.Invalidate()
	End Sub

	#Region "Drawing"
	Public Overrides ReadOnly Property CanFocus() As Boolean
		Get
			Return False
		End Get
	End Property

	Public Overrides Function GetPreferedSize(g As System.Drawing.Graphics) As System.Drawing.Size
		Return New Size With {.Width = 170, .Height = 176}
	End Function

	Protected Overloads Overrides Sub OnDrawBackground(e As PaintWidgetArgs)
		e.Renderer.DrawDefaultBackground(e.Graphics, Me)

		Using b As New SolidBrush(Color.FromArgb(221, 231, 238))
			e.Graphics.FillRectangle(b, _
					Me.monthHeaderRect)
		End Using
		' Everything below the 30-pixel header is filled white, then a border line closes off the
		' header.
		e.Graphics.FillRectangle(Brushes.White, _
				New Rectangle(Me.oBounds.Left, Me.oBounds.Top + 30, Me.oBounds.Width, Me.oBounds.Height - 30))
		e.Graphics.DrawLine(e.Renderer.GetBorderPen, Me.monthHeaderRect.Left, _
				Me.monthHeaderRect.Bottom - 1, _
				Me.monthHeaderRect.Right - 1, Me.monthHeaderRect.Bottom - 1)
	End Sub

	Protected Overloads Overrides Sub OnDrawForeground(e As PaintWidgetArgs)
		e.Graphics.DrawLine(e.Renderer.GetBorderPen, Me.monthHeaderRect.Left, _
				Me.contentRect.Bottom - 1, _
				Me.monthHeaderRect.Right - 1, Me.contentRect.Bottom - 1)

		' This line sits 18 pixels above the bottom, just over the today link placed at Height -
		' 17.
		e.Graphics.DrawLine(e.Renderer.GetBorderPen, Me.oBounds.Left, _
				Me.oBounds.Bottom - 18, _
				Me.oBounds.Right - 1, Me.oBounds.Bottom - 18)

		For Each oCell As MonthCalendarDay In dayCells
			Dim rectDayCell As Rectangle = oCell.Bounds
			rectDayCell.Offset(Me.oBounds.Left, Me.oBounds.Top)

			' The renderer receives the selection state and whether the cell is today; the day
			' number is then drawn in black for the month shown and in gray for neighbouring
			' months.
			e.Renderer.DrawMonthCalendarDay(e.Graphics, _
					Me.Font, _
					oCell.Bounds, selectedDates.Contains(oCell.Day.Date), _
					oCell.Day.Date = Now.Date)

			TextRenderer.DrawText(e.Graphics, _
				CStr(oCell.Day.Day), Me.Font, oCell.Bounds, _
				CType(IIf(oCell.InCurrentMonth, Color.Black, Color.Gray), Color), _
				TextFormatFlags.HorizontalCenter Or _
				TextFormatFlags.VerticalCenter Or _
				TextFormatFlags.PreserveGraphicsClipping Or _
				TextFormatFlags.PreserveGraphicsTranslateTransform)
		Next

		Dim sDayName As String
		For nDayColumn As Integer = 0 To 6
			' Header names come from the first row's cells, so they follow the same culture first
			' weekday that was used to start the grid.
			sDayName = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.AbbreviatedDayNames( _
					Me.dayCells(nDayColumn).Day.DayOfWeek)

			TextRenderer.DrawText(e.Graphics, _
					sDayName, _
					Me.Font, _
					New Point(Me.oBounds.Left + nDayColumn * 24, Me.oBounds.Top + 30), _
					Color.DarkBlue, _
					TextFormatFlags.PreserveGraphicsClipping Or _
					TextFormatFlags.PreserveGraphicsTranslateTransform)
		Next

		DrawBorder(e)
	End Sub
    #End Region

    Private Function GetDateTimeFromPosition(oLocation As Point) As DateTime
        For Each oCell As MonthCalendarDay In dayCells
            If oCell.Bounds.Contains(oLocation) = True Then
                Return oCell.Day.Date
            End If
        Next

        ' Nothing for a DateTime is its default value, the minimum date, and the mouse handlers
        ' test for it to mean no cell was hit.
        Return Nothing
    End Function

    Protected Friend Overrides Sub OnMouseDoubleClick(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)

        Dim dDay As DateTime = GetDateTimeFromPosition(New Point(e.X, e.Y))

        If dDay = Nothing Then
            Return
        End If

        RaiseEvent DateDoubleClicked(Me, dDay)
    End Sub

    Protected Friend Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        Dim dDay As DateTime = GetDateTimeFromPosition(New Point(e.X, e.Y))

        If dDay = Nothing Then
            Return
        End If

        selectedDates.Clear()
        selectedDates.Add(dDay)
        ' Clicking a gray day from a neighbouring month makes that month the one on display.
        If dDay.Month <> dateSelected.Month Then
            dateSelected = dDay
            RaiseDatePopupAutoFill(dateSelected)
        End If

        Invalidate()
    End Sub

    Private Function GetFirstDayOfWeek(oMonth As DateTime) As DateTime
        Dim oDayOfWeek As DayOfWeek = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
        Dim ofdow As DateTime = DateSerial(oMonth.Year, oMonth.Month, 1)
        ' Steps back from the 1st one day at a time until the culture's first weekday is reached,
        ' which takes at most six steps; if the 1st already matches, it is returned unchanged.
        ' Example: a Sunday-first culture and a Tuesday 1st give the Sunday two days before.
        For Each i As Int32 In Enumerable.Range(0, 8)
            If ofdow.DayOfWeek = oDayOfWeek Then
                Exit For
            End If
            ofdow = ofdow.AddDays(-1)
        Next
        Return ofdow
    End Function
    #End Region
End Class
End Namespace
