' Designer for a status bar. It adds two scroll-arrow glyphs and changes the bar's
' WidgetsInExtension count. Clicks inside arrowNext or arrowPrev change the count directly.
' SetExpanded changes it between component change notifications. CanExpand and CanCollapse keep it
' between 0 and one less than the number of children.
Imports System.Drawing.Design
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms.Design.Behavior
Imports System.Windows.Forms.Design
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Widgets.Widgets.Ribbon

Friend NotInheritable Class StatusBarDesigner : Inherits MovableToolBarDesigner

    ''' <summary>
    ''' Hit areas of the next and previous arrows, tested against the location given to the mouse
    ''' handlers.
    ''' </summary>
    Dim arrowNext, arrowPrev As Rectangle

    Public Overrides ReadOnly Property ProposedChildTypes() As System.Type()
        Get
            Return {GetType(StatusBarButtonGroup), GetType(Hyperlink), GetType(Label), _
                    GetType(ProgressBar), GetType(ToolBarButton), GetType(ToolBarSeparator), _
                    GetType(TrackBar)}
        End Get
    End Property

    Protected Friend Overrides Sub OnMouseMove(location As System.Drawing.Point)
        MyBase.OnMouseMove(location)
        If arrowNext.Contains(location) Then
            ' The hand cursor appears only over the next arrow; the previous arrow keeps the
            ' cursor the base set.
            Cursor.Current = Cursors.Hand
        End If
    End Sub

    Protected Friend Overrides Sub OnMouseDown(location As System.Drawing.Point)
        MyBase.OnMouseDown(location)
        ' Unlike SetExpanded, this path raises no change notifications around the count change.
        If arrowNext.Contains(location) Then
            With DirectCast(oWidget, StatusBar)
                .WidgetsInExtension += 1
            End With
        ElseIf arrowPrev.Contains(location) Then
            With DirectCast(oWidget, StatusBar)
                .WidgetsInExtension -= 1
            End With
        End If
    End Sub

    ''' <summary>
    ''' The limit is one short of the child count: with 5 children, counts 0 to 3 allow expanding,
    ''' so 4 is the highest reached. With no children, the limit is -1 and expanding is never
    ''' allowed.
    ''' </summary>
    Friend Function CanExpand() As Boolean
        Dim statusbar As StatusBar = TryCast(oWidget, StatusBar)
        Return (Not statusbar Is Nothing AndAlso statusbar.WidgetsInExtension < statusbar.Children.Count - 1)
    End Function

    Friend Function CanCollapse() As Boolean
        Dim statusbar As StatusBar = TryCast(oWidget, StatusBar)
        ' Any positive count can collapse; a missing widget, or one that is not a StatusBar, gives
        ' False.
        Return (Not statusbar Is Nothing AndAlso statusbar.WidgetsInExtension > 0)
    End Function

    ''' <summary>
    ''' atEnd True adds one and False removes one. No range check is made here, so CanExpand and
    ''' CanCollapse supply the limits.
    ''' </summary>
    Friend Sub SetExpanded(atEnd As Boolean)
        Dim statusbar As StatusBar = TryCast(oWidget, StatusBar)
        If Not statusbar Is Nothing Then
            RaiseComponentChanging(ComponentModel.TypeDescriptor.GetProperties(statusbar)("WidgetsInExtension"))
            If atEnd Then statusbar.WidgetsInExtension += 1 Else statusbar.WidgetsInExtension -= 1
            RaiseComponentChanged(ComponentModel.TypeDescriptor.GetProperties(statusbar)("WidgetsInExtension"), Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The base glyphs are kept and one ScrollArrowGlyph is added for each direction, each given
    ''' this designer and the widget.
    ''' </summary>
    Public Overrides Function GetGlyphs(ByVal behaviorService As System.Windows.Forms.Design.Behavior.BehaviorService, ByVal invalidate As Boolean) As System.Collections.Generic.List(Of System.Windows.Forms.Design.Behavior.Glyph)
        Dim l As System.Collections.Generic.List(Of System.Windows.Forms.Design.Behavior.Glyph) = MyBase.GetGlyphs(behaviorService, invalidate)
        l.Add(New ScrollArrowGlyph(behaviorService, oWidget, Me, StatusBarGlyphKind.ShowNext))
        l.Add(New ScrollArrowGlyph(behaviorService, oWidget, Me, StatusBarGlyphKind.ShowPrev))
        Return l
    End Function
End Class
