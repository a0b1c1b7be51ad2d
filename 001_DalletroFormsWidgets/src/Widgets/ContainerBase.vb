' A widget that owns child widgets and stands between them and the host: it forwards mouse input
' to the child under the pointer, paints its children in its own coordinate space, and walks tab
' order through nested containers. Mouse events arrive in the parent's coordinates. Each forward
' subtracts oBounds.X/Y so children receive local points, and painting applies the same shift as a
' transform. oCurrentItem links the mouse handlers: moves and presses set it, and later moves,
' releases, wheel and capture changes go to it. Layout runs on collection changes or lazily on the
' next paint, and SuspendLayout blocks both, along with painting.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports Dalletro.Win32
Namespace Widgets

<Designer(GetType(ContainerWidgetDesigner))> _
Public Class ContainerBase
    Inherits WidgetBase

    ''' <summary>
    ''' Owned by this container (it is passed Me); its ContentChanged event is wired in the
    ''' constructor to re-run layout.
    ''' </summary>
    Protected oChildren As WidgetCollection = New WidgetCollection(Me)
    ''' <summary>
    ''' oCurrentItem is the direct child that receives forwarded mouse events: the one last hovered
    ''' with no button down, or the one last pressed or double-clicked. oActiveWidget is the focused
    ''' child, set through ActiveWidget.
    ''' </summary>
    Protected Friend oCurrentItem, oActiveWidget As WidgetBase
    ''' <summary>
    ''' While True, ChildrenCollectionChanged skips Layout and OnPaint draws nothing at all.
    ''' </summary>
    Protected bLayoutSuspended As Boolean
    ''' <summary>
    ''' Refreshed to equal oBounds on every CalculateBounds.
    ''' </summary>
    Protected oScrollableAreaBounds As Drawing.Rectangle
    ''' <summary>
    ''' Exposed through XOffset/YOffset; nothing in this class changes them from 0.
    ''' </summary>
    Protected iXOffset, iYOffset As Integer

    Public Sub New()
        MyBase.New()
        oActiveWidget = Nothing
        bLayoutSuspended = False
        iXOffset = 0
        iYOffset = 0
        ' Any change to the child list re-runs layout unless layout is suspended.
        AddHandler oChildren.ContentChanged, New System.ComponentModel.CollectionChangeEventHandler(AddressOf Me.ChildrenCollectionChanged)
    End Sub


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property XOffset() As Integer
        Get
            Return iXOffset
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property YOffset() As Integer
        Get
            Return iYOffset
        End Get
    End Property

    Public Sub SuspendLayout()
        bLayoutSuspended = True
    End Sub

    ''' <summary>
    ''' Clears the suspension and sets bLayoutNeeded so the next OnPaint runs InternalLayout before
    ''' drawing; Invalidate requests that paint, so changes made while suspended are laid out once.
    ''' </summary>
    Public Sub ResumeLayout()
        bLayoutSuspended = False
        bLayoutNeeded = True
        Invalidate()
    End Sub

    ''' <summary>
    ''' Recursive through CanGetFocus: a child container counts if any of its descendants can take
    ''' focus.
    ''' </summary>
    Public Function HasFocusableChild() As Boolean
        For Each oWidget As WidgetBase In oChildren
            If CanGetFocus(oWidget) Then Return True
        Next
        Return False
    End Function

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public Overridable ReadOnly Property Children() As WidgetCollection
        Get
            Return oChildren
        End Get
    End Property

    <Browsable(False)> _
    Public Overridable ReadOnly Property ChildrenLayoutImposed() As Boolean
        Get
            Return True
        End Get
    End Property

    Friend Sub RunLayout()
        Layout()
    End Sub

    Protected Overrides Sub CalculateBounds()
        MyBase.CalculateBounds()
        oScrollableAreaBounds = oBounds
    End Sub


    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ActiveWidget() As WidgetBase
        Get
            Return oActiveWidget
        End Get
        Set(ByVal Value As WidgetBase)
            If Not Value Is oActiveWidget Then
                SetActiveWidget(Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Throws the localized exception before touching oActiveWidget, so a hidden, disabled or
    ''' unfocusable target leaves the current active widget unchanged.
    ''' </summary>
    Protected Sub SetActiveWidget(ByVal oWidget As WidgetBase)
        If Not CanGetFocus(oWidget) Then
            Throw New Exception(Language.Strings.GetString(Language.Strings.CANNOT_FOCUS_DISABLED_OR_HIDDEN_WIDGET))
        End If
        oActiveWidget = oWidget
        oWidget.Focus()
    End Sub

    ''' <summary>
    ''' Forward picks the focusable child with the highest TabIndex and backward the lowest,
    ''' matching GetNextTabWidgetInCollection, where forward moves to lower TabIndex values. On
    ''' ties, forward scans from the end with a strict comparison, so the highest collection index
    ''' wins, and backward keeps the lowest. Example: TabIndex values [0, 2, 1] give the 2 forward
    ''' and the 0 backward; the result is Nothing if no child qualifies.
    ''' </summary>
    Public Overridable Function GetFirstChildWidgetInTabOrder(ByVal bForward As Boolean) As WidgetBase
        Dim oCurrentTopRanking As WidgetBase = Nothing
        Dim i As Integer
        If bForward Then
            For i = oChildren.Count - 1 To 0 Step -1
                If oCurrentTopRanking Is Nothing OrElse oCurrentTopRanking.TabIndex < oChildren.Item(i).TabIndex Then
                    If CanGetFocus(oChildren.Item(i)) Then
                        oCurrentTopRanking = oChildren.Item(i)
                    End If
                End If
            Next i
        Else
            For Each oWidget As WidgetBase In oChildren
                If oCurrentTopRanking Is Nothing OrElse oCurrentTopRanking.TabIndex > oWidget.TabIndex Then
                    If CanGetFocus(oWidget) Then
                        oCurrentTopRanking = oWidget
                    End If
                End If
            Next oWidget
        End If
        Return oCurrentTopRanking
    End Function

    ''' <summary>
    ''' A container that takes no focus itself (a Panel, a GroupBox) is still a tab stop while one
    ''' of its children is; GetNextWidget enters it.
    ''' </summary>
    Protected Function CanGetFocus(ByVal oWidget As WidgetBase) As Boolean
        Dim oInner As ContainerBase = TryCast(oWidget, ContainerBase)
        ' The non-short-circuit And evaluates Visible and Enabled even after the focus test fails;
        ' all three conditions must hold.
        Return (oWidget.CanFocus OrElse (oInner IsNot Nothing AndAlso oInner.HasFocusableChild())) And oWidget.Visible And oWidget.Enabled
    End Function

    ''' <summary>
    ''' Works in two passes. The first looks for a sibling with the same TabIndex further along in
    ''' scan direction (lower collection index forward, higher backward). The second takes the
    ''' nearest TabIndex strictly below (forward) or above (backward) the start's. Example: a start
    ''' at TabIndex 3 with focusable siblings at 1, 2 and 5 gives 2 forward and 5 backward; from 1
    ''' going forward it returns Nothing, meaning this container is exhausted.
    ''' </summary>
    Protected Function GetNextTabWidgetInCollection(ByVal oStart As WidgetBase, ByVal bForward As Boolean) As WidgetBase
        Dim i As Integer
        If bForward Then
            For i = oChildren.IndexOf(oStart) - 1 To 0 Step -1
                If oChildren.Item(i).TabIndex = oStart.TabIndex Then
                    If CanGetFocus(oChildren.Item(i)) Then
                        Return oChildren.Item(i)
                    End If
                End If
            Next i
            Dim oCurrentTopRanking As WidgetBase = Nothing
            For i = oChildren.Count - 1 To 0 Step -1
                If oChildren.Item(i).TabIndex < oStart.TabIndex Then
                    If CanGetFocus(oChildren.Item(i)) Then
                        If oCurrentTopRanking Is Nothing Then
                            oCurrentTopRanking = oChildren.Item(i)
                        ElseIf oChildren.Item(i).TabIndex > oCurrentTopRanking.TabIndex Then
                            oCurrentTopRanking = oChildren.Item(i)
                        End If
                    End If
                End If
            Next i
            Return oCurrentTopRanking
        Else
            For i = oChildren.IndexOf(oStart) + 1 To oChildren.Count - 1
                If oChildren.Item(i).TabIndex = oStart.TabIndex Then
                    If CanGetFocus(oChildren.Item(i)) Then
                        Return oChildren.Item(i)
                    End If
                End If
            Next i
            Dim oCurrentTopRanking As WidgetBase = Nothing
            For i = 0 To oChildren.Count - 1
                If oChildren.Item(i).TabIndex > oStart.TabIndex Then
                    If CanGetFocus(oChildren.Item(i)) Then
                        If oCurrentTopRanking Is Nothing Then
                            oCurrentTopRanking = oChildren.Item(i)
                        ElseIf oChildren.Item(i).TabIndex < oCurrentTopRanking.TabIndex Then
                            oCurrentTopRanking = oChildren.Item(i)
                        End If
                    End If
                End If
            Next i
            Return oCurrentTopRanking
        End If
    End Function

    ''' <summary>
    ''' A Nothing start means enter this container: take its first child in order and, if that child
    ''' is a container that cannot focus itself, descend into it.
    ''' </summary>
    Public Overridable Function GetNextWidget(ByVal oStartWidget As WidgetBase, ByVal bForward As Boolean) As WidgetBase
        If oStartWidget Is Nothing Then
            Dim oFirst As WidgetBase = GetFirstChildWidgetInTabOrder(bForward)
            If oFirst IsNot Nothing AndAlso Not oFirst.CanFocus AndAlso TypeOf oFirst Is ContainerBase Then
                Return DirectCast(oFirst, ContainerBase).GetNextWidget(Nothing, bForward)
            End If
            Return oFirst
        End If
        Dim iStartIndex As Integer = oChildren.IndexOf(oStartWidget)
        Dim oNextChild As WidgetBase = GetNextTabWidgetInCollection(oStartWidget, bForward)
        If Not oNextChild Is Nothing Then
            ' Any container sibling is entered, even one that can focus itself, so focus lands on
            ' its first inner child in order.
            Dim oNextContainer As ContainerBase = TryCast(oNextChild, ContainerBase)
            If Not oNextContainer Is Nothing Then
                Return oNextContainer.GetNextWidget(Nothing, bForward)
            Else
                Return oNextChild
            End If
        Else
            ' Siblings are exhausted, so the parent continues from this container; at the top
            ' level the order wraps around to the first widget in this container.
            If Not oContainer Is Nothing Then
                Return oContainer.GetNextWidget(Me, bForward)
            Else
                Return GetNextWidget(Nothing, bForward)
            End If
        End If
    End Function

    Protected Overridable Sub ChildrenCollectionChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)
        If Not bLayoutSuspended Then
            Layout()
        End If
    End Sub

    ''' <summary>
    ''' Subclasses return True for children also listed in FixedWidgets so the ordinary children
    ''' pass below skips them.
    ''' </summary>
    Protected Overridable Function IsFixedWidget(ByVal _Widget As WidgetBase) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Hit-tests only direct children, without descending, using the point shifted into local
    ''' coordinates (a container at (10,20) turns (15,25) into (5,5)). Fixed widgets win first, then
    ''' the current item, so an overlapped hover target keeps the pointer, then children in
    ''' collection order.
    ''' </summary>
    Protected Friend Overridable Function GetImmediateWidgetAtTranslated(ByVal iX As Integer, ByVal iY As Integer) As WidgetBase
        iX -= oBounds.X
        iY -= oBounds.Y
        For Each oWidget As WidgetBase In FixedWidgets
            If Not oWidget Is Nothing Then
                If oWidget.GetHitTestTranslated(New Drawing.Point(iX, iY)) Then
                    Return oWidget
                End If
            End If
        Next oWidget
        If Not oCurrentItem Is Nothing Then
            If oCurrentItem.GetHitTestTranslated(New Drawing.Point(iX, iY)) Then
                Return oCurrentItem
            End If
        End If
        For Each oWidget As WidgetBase In oChildren
            If Not oWidget Is Nothing AndAlso Not IsFixedWidget(oWidget) Then
                If oWidget.GetHitTestTranslated(New Drawing.Point(iX, iY)) Then
                    Return oWidget
                End If
            End If
        Next oWidget
        Return Nothing
    End Function

    ''' <summary>
    ''' Works in surface coordinates, so no shift is applied. Children are scanned last to first,
    ''' the reverse of paint order, so the topmost painted child wins. Containers are searched
    ''' recursively, and a point inside this container but on no child returns Me.
    ''' </summary>
    Protected Friend Overridable Function GetWidgetAtInclude(ByVal iX As Integer, ByVal iY As Integer) As WidgetBase
        Dim i As Integer
        Dim oWidget As WidgetBase
        For i = oChildren.Count - 1 To 0 Step -1
            oWidget = oChildren.Item(i)
            If oWidget.GetHitTest(New Drawing.Point(iX, iY)) Then
                Dim oContainer As ContainerBase = TryCast(oWidget, ContainerBase)
                If Not oContainer Is Nothing Then
                    Return oContainer.GetWidgetAtInclude(iX, iY)
                End If
                Return oWidget
            End If
        Next i
        If BoundsInSurface.Contains(iX, iY) Then
            Return Me
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Empty by default; subclasses list children that must be hit-tested before all others.
    ''' </summary>
    Protected Overridable ReadOnly Property FixedWidgets() As WidgetBase()
        Get
            Return New WidgetBase() {}
        End Get
    End Property

    ''' <summary>
    ''' Like GetImmediateWidgetAtTranslated but recursive: each nested container subtracts its own
    ''' origin again, so the result is the deepest widget under the point. Unlike the immediate
    ''' version, it gives oCurrentItem no priority.
    ''' </summary>
    Protected Friend Overridable Function GetWidgetAtTranslated(ByVal iX As Integer, _
                ByVal iY As Integer) As WidgetBase
        iX -= oBounds.X
        iY -= oBounds.Y
        For Each oWidget As WidgetBase In FixedWidgets
            If oWidget.GetHitTestTranslated(New Drawing.Point(iX, iY)) Then
                Dim oContainer As ContainerBase = Nothing
                oContainer = TryCast(oWidget, ContainerBase)
                If Not oContainer Is Nothing Then
                    Return oContainer.GetWidgetAtTranslated(iX, iY)
                Else
                    Return oWidget
                End If
            End If
        Next
        For Each oWidget As WidgetBase In oChildren
            If Not IsFixedWidget(oWidget) AndAlso _
                    oWidget.GetHitTestTranslated(New Drawing.Point(iX, iY)) Then
                Dim oContainer As ContainerBase = Nothing
                oContainer = TryCast(oWidget, ContainerBase)
                If Not oContainer Is Nothing Then
                    Return oContainer.GetWidgetAtTranslated(iX, iY)
                Else
                    Return oWidget
                End If
            End If
        Next
        Return Nothing
    End Function

    Protected Friend Overrides Sub OnMouseCaptureChanged(ByVal bCapture As Boolean)
        ' Capture changes reach the tracked child before the container's own handling.
        If Not oCurrentItem Is Nothing Then
            oCurrentItem.OnMouseCaptureChanged(bCapture)
        End If
        MyBase.OnMouseCaptureChanged(bCapture)
    End Sub

    Protected Friend Overrides Sub OnMouseLeave()
        MyBase.OnMouseLeave()
        ' Dropping the current item means that on re-entry the next mouse move raises OnMouseEnter
        ' again.
        If Not oCurrentItem Is Nothing Then
            oCurrentItem.OnMouseLeave()
            oCurrentItem = Nothing
        End If
    End Sub

    Protected Friend Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Wheel input goes only to the tracked child; the base handler is not called.
        If Not oCurrentItem Is Nothing Then
            oCurrentItem.OnMouseWheel(e)
        End If
    End Sub

    Protected Friend Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not bEnabled Then Exit Sub
        MyBase.OnMouseMove(e)
        ' Hover tracking runs only with no button down, so during a drag the child that got
        ' MouseDown keeps receiving moves even outside its bounds.
        If e.Button = Windows.Forms.MouseButtons.None Then
            Dim oWidget As WidgetBase = GetImmediateWidgetAtTranslated(e.X, e.Y)
            If Not oWidget Is oCurrentItem Then
                If Not oCurrentItem Is Nothing Then
                    oCurrentItem.OnMouseLeave()
                End If
                oCurrentItem = oWidget
                If Not oCurrentItem Is Nothing Then
                    oCurrentItem.OnMouseEnter()
                End If
            End If
        End If
        If Not oCurrentItem Is Nothing Then
            ' Coordinates are shifted to local space: with oBounds at (10,20), a move at (15,30)
            ' reaches the child as (5,10).
            oCurrentItem.OnMouseMove(New MouseEventArgs(e.Button, e.Clicks, e.X - oBounds.X, e.Y - oBounds.Y, e.Delta))
        End If
    End Sub

    Protected Friend Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not Enabled Then Exit Sub
        ' Hit-tests afresh rather than relying on hover; when a child is hit, the container's own
        ' base handler is skipped.
        oCurrentItem = GetImmediateWidgetAtTranslated(e.X, e.Y)
        If Not oCurrentItem Is Nothing Then
            oCurrentItem.OnMouseDoubleClick( _
                New MouseEventArgs(e.Button, e.Clicks, e.X - oBounds.X, e.Y - oBounds.Y, e.Delta))
            Exit Sub
        End If
        MyBase.OnMouseDoubleClick(e)
    End Sub

    Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not Enabled Then
            Exit Sub
        End If
        ' Recording the pressed child here is what routes the matching OnMouseUp to it, even if
        ' the button is released elsewhere.
        oCurrentItem = GetImmediateWidgetAtTranslated(e.X, e.Y)
        If Not oCurrentItem Is Nothing Then
            oCurrentItem.OnMouseDown( _
                New MouseEventArgs(e.Button, e.Clicks, e.X - oBounds.X, e.Y - oBounds.Y, e.Delta))
            Exit Sub
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Protected Friend Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not Enabled Then
            Exit Sub
        End If
        ' Unlike down and double-click, the base handler always runs and no fresh hit test is
        ' made.
        MyBase.OnMouseUp(e)
        If Not oCurrentItem Is Nothing Then
            oCurrentItem.OnMouseUp( _
                New MouseEventArgs(e.Button, e.Clicks, e.X - oBounds.X, e.Y - oBounds.Y, e.Delta))
        End If
    End Sub


    Protected Friend Overrides Sub OnPaint(ByVal e As PaintWidgetArgs)
        ' Suspended layout suppresses painting entirely, background included.
        If bLayoutSuspended Then
            Exit Sub
        End If
        ' The incoming clip is saved and restored at the end so widgets painted afterwards are not
        ' clipped to this container.
        Dim oClipRectangle As Drawing.RectangleF = e.Graphics.ClipBounds
        e.Graphics.SetClip(Bounds, Drawing2D.CombineMode.Intersect)
        Dim oOldTransform As Drawing2D.Matrix = e.Graphics.Transform
        ' Deferred layout requested by ResumeLayout runs here, with the paint Graphics available
        ' for measuring.
        If bLayoutNeeded Then
            bLayoutNeeded = False
            InternalLayout(e.Graphics)
        End If
        OnDrawBackground(e)
        RaiseDrawBackground(Me, New DrawEventArgs(e.Graphics, oBounds))
        oOldTransform = e.Graphics.Transform
        ' Children paint relative to this container's origin; the transform is restored after the
        ' loop so foreground and adornments draw in parent coordinates.
        e.Graphics.TranslateTransform(oBounds.X, oBounds.Y)
        For Each oWidget As WidgetBase In Children
            ' e.ClipRectangle is compared with the surface-coordinate BoundsInSurface, not the
            ' translated bounds. Zero-size children are skipped, and hidden ones are still painted
            ' in design mode.
            If (DesignMode Or oWidget.Visible) AndAlso e.ClipRectangle.IntersectsWith(oWidget.BoundsInSurface) AndAlso (oWidget.Bounds.Height > 0) AndAlso (oWidget.Bounds.Width > 0) Then
                oWidget.OnPaint(e)
            End If
        Next oWidget
        e.Graphics.Transform = oOldTransform
        OnDrawForeground(e)
        RaiseDrawForeground(Me, New DrawEventArgs(e.Graphics, oBounds))
        DrawDesignerAdornments(e.Graphics)
        e.Graphics.SetClip(oClipRectangle, Drawing2D.CombineMode.Replace)
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property HostSurface() As Control
        Get
            Return oSurface
        End Get
        Set(ByVal Value As Control)
            ' CType throws if Value is another kind of Control; the surface is then pushed down to
            ' every current child.
            oSurface = CType(Value, HostSurfaceBase)
            For Each oWidget As WidgetBase In oChildren
                oWidget.HostSurface = Value
            Next oWidget
        End Set
    End Property

    Public Sub Add(ByVal oWidget As WidgetBase)
        oChildren.Add(oWidget)
    End Sub

    Public Sub Remove(ByVal oWidget As WidgetBase)
        ' Widgets not in this container are ignored; removed ones lose their parent and host
        ' surface links.
        If oChildren.Contains(oWidget) Then
            oChildren.Remove(oWidget)
            oWidget.ParentContainer = Nothing
            oWidget.HostSurface = Nothing
        End If
    End Sub
End Class
End Namespace
