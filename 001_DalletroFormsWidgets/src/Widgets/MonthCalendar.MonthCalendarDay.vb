' Holds one cell of the month grid: its date, the rectangle used for painting and hit-testing, and
' whether the date falls in the month on display. MonthCalendar creates 42 of these for each month
' shown and reads them both to paint cells and to find the date under the mouse.
Namespace Widgets
	Public Class MonthCalendarDay
		Private oDay As DateTime
        Private oDayRect As Rectangle
		Private bInMonth As Boolean

		#Region "Constructor"
        Public Sub New(_Day As DateTime, _Bounds As Rectangle, _InMonth As Boolean)
            oDay = _Day
            oDayRect = _Bounds
            bInMonth = _InMonth
        End Sub
		#End Region

		#Region "Properties"
		Public Property Day() As DateTime
			Get
				Return oDay
			End Get
			Set (value As DateTime)
				oDay = value
			End Set
		End Property
		
		Public Property Bounds() As Rectangle
			Get
				Return oDayRect
			End Get
			Set (value As Rectangle)
				oDayRect = value
			End Set
		End Property
		
		Public Property InCurrentMonth() As Boolean
			Get
				Return bInMonth
			End Get
			Set (value As Boolean)
				bInMonth = value
			End Set
		End Property
		#End Region
	End Class
End Namespace
