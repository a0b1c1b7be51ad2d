' Stores the range, current value and label settings of a progress bar widget and hands all
' drawing to the toolkit renderer. The renderer receives the widget itself, so it reads these
' properties directly. Each setter stores the new value and repaints only when the value actually
' changes, so assigning the same value again costs no redraw.
Imports System.ComponentModel

Imports System.Drawing

Namespace Widgets
    <ToolboxBitmap(GetType(ToolboxImages), "progressbar.png")> _
    Public Class ProgressBar
        Inherits WidgetBase

        ''' <summary>
        ''' Lower bound, left at the Integer default of zero, which matches the DefaultValue on
        ''' Minimum.
        ''' </summary>
        Private iMin As Integer
        Private iMax As Integer
        Private iValue As Integer
        Private bShowPercentage As Boolean
        Private sUnit As String

        ''' <summary>
        ''' Starts at the values the DefaultValue attributes name, which the designer leaves out.
        ''' </summary>
        Public Sub New()
            iMax = 100
            iValue = 60
            sUnit = "%"
            bShowPercentage = True
        End Sub

        ''' <summary>
        ''' The designer writes Unit into generated code only when it differs from this "%". If the
        ''' attribute and the constructor disagreed, a default-looking unit would be dropped from
        ''' the code while the widget starts with another value.
        ''' </summary>
        <DefaultValue(GetType(String), "%")> _
        Public Property Unit() As String
            Get
                Return sUnit
            End Get
            Set(ByVal value As String)
                If sUnit <> value Then
                    sUnit = value
                    Invalidate()
                End If
            End Set
        End Property

        <DefaultValue(GetType(Integer), "0")> _
        Public Property Minimum() As Integer
            Get
                Return iMin
            End Get
            Set(ByVal value As Integer)
                If iMin <> value Then
                    iMin = value
                    Invalidate()
                End If
            End Set
        End Property

        <DefaultValue(GetType(Integer), "100")> _
        Public Property Maximum() As Integer
            Get
                Return iMax
            End Get
            Set(ByVal value As Integer)
                If iMax <> value Then
                    iMax = value
                    Invalidate()
                End If
            End Set
        End Property

        <DefaultValue(GetType(Integer), "60")> _
        Public Property Value() As Integer
            Get
                Return iValue
            End Get
            Set(ByVal value As Integer)
                If value <> iValue Then
                    iValue = value
                    Invalidate()
                End If
            End Set
        End Property

        <DefaultValue(GetType(Boolean), "true")> _
        Public Property ShowPercentage() As Boolean
            Get
                Return bShowPercentage
            End Get
            Set(ByVal value As Boolean)
                If bShowPercentage <> value Then
                    bShowPercentage = value
                    Invalidate()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Returns the current Size instead of measuring content, so a layout asking for the
        ''' preferred size keeps whatever size the bar already has.
        ''' </summary>
        Public Overrides Function GetPreferedSize(ByVal g As Graphics) As System.Drawing.Size
            Return Size
        End Function

        ''' <summary>
        ''' Returning False keeps the bar out of focus handling; it only displays a value.
        ''' </summary>
        Public Overrides ReadOnly Property CanFocus() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
            Get
                Return New Size(120, 16)
            End Get
        End Property

        ''' <summary>Raises DrawBackground event.</summary>
        ''' <param name="e">Event parameter.</param>
        Protected Overrides Sub OnDrawBackground(ByVal e As Dalletro.Forms.Widgets.Widgets.PaintWidgetArgs)
            ' Background drawing is delegated entirely to the renderer, which can read Minimum,
            ' Maximum, Value, Unit and ShowPercentage from the widget passed in.
            e.Renderer.DrawProgressBar(e.Graphics, Me)
        End Sub
    End Class
End Namespace
