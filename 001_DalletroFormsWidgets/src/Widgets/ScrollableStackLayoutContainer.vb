' Stack layout with previous and next scroll buttons held as fixed children outside the content
' flow. ScrollH and ScrollV scroll the content by shifting every content child's bounds and
' tracking the total in iXOffset and iYOffset. UpdateScrollButtons then enables each button while
' the first or last content child is not fully inside the scrollable area. Painting clips content
' to that area, defers an active TabButton so it lands over its neighbours, and draws the fixed
' buttons afterwards. Hit-testing checks the fixed buttons first and ignores partly visible
' content. InternalLayout runs the base layout, then LayoutFixedWidgets, then UpdateScrollButtons.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Namespace Widgets

    Public Class ScrollableStackLayoutContainer
        Inherits StackLayoutContainer
        Implements IScrollableContainer

#Region "Members"

        ''' <summary>
        ''' Fixed children are left out of content layout, scrolling and the scrollable clip; their
        ''' clicks go to OnPrevious and OnNext.
        ''' </summary>
        Protected oPreviousButton As New ScrollWidget
        Protected oNextButton As New ScrollWidget
        Protected oFirstVisibleWidget As WidgetBase
        ''' <summary>
        ''' When True, an active TabButton is painted after all other content so it overlaps its
        ''' neighbours.
        ''' </summary>
        Protected bDrawActiveWidgetAtTheEnd As Boolean = True

#End Region

#Region "Constructors"

        Public Sub New()
            Add(oPreviousButton)
            oPreviousButton.ButtonType = GlyphButtonType.LeftArrow

            oNextButton.ButtonType = GlyphButtonType.RightArrow
            Add(oNextButton)


            AddHandler oPreviousButton.Click, AddressOf OnPrevious
            AddHandler oNextButton.Click, AddressOf OnNext
        End Sub

#End Region

#Region "Properties"

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Protected Overrides ReadOnly Property FixedWidgets() As WidgetBase()
            Get
                ' A new array is built on each call, previous first; hit-testing checks the
                ' buttons in this order.
                Dim oFixedWidgets(1) As WidgetBase
                oFixedWidgets(0) = oPreviousButton
                oFixedWidgets(1) = oNextButton

                Return oFixedWidgets
            End Get
        End Property

        <DefaultValue(GetType(StackLayoutType), "HorizontalLtoR")> _
        Public Overrides Property LayoutType() As StackLayoutType
            Get
                Return oLayoutType
            End Get
            Set(ByVal value As StackLayoutType)
                If oLayoutType <> value Then
                    oLayoutType = value

                    ' Only the horizontal left-to-right and vertical layouts change the arrow
                    ' glyphs; other layout types keep the current glyphs but still relay out.
                    Select Case value
                        Case StackLayoutType.HorizontalLtoR
                            oPreviousButton.ButtonType = GlyphButtonType.LeftArrow
                            oNextButton.ButtonType = GlyphButtonType.RightArrow
                            Exit Select

                        Case StackLayoutType.Vertical
                            oPreviousButton.ButtonType = GlyphButtonType.SmallUpArrow
                            oNextButton.ButtonType = GlyphButtonType.SmallDownArrow
                            Exit Select
                    End Select

                    Layout()
                End If
            End Set
        End Property

#End Region

#Region "Overrides"

        Protected Overrides Function IsFixedWidget(ByVal _Widget As WidgetBase) As Boolean
            ' Identity test, so only these two button instances count as fixed.
            Return _Widget Is oPreviousButton OrElse _Widget Is oNextButton
        End Function

        Public ReadOnly Property ScrollableAreaBounds() As Rectangle
            Get
                Return oScrollableAreaBounds
            End Get
        End Property

        ''' <summary>
        ''' Returns the content child just before the first fully visible one, the next item to
        ''' bring into view backwards; e.g. with A partly off the left edge and B fully inside, it
        ''' returns A. It returns Nothing when the first content child is already fully visible or
        ''' when none is.
        ''' </summary>
        Protected Overridable Function GetFirstInvisibleWidget() As WidgetBase
            Dim oItem As WidgetBase
            Dim oPreviousItem As WidgetBase

            Dim oArea As Rectangle = ScrollableAreaBounds

            For Each oCurrentItem As WidgetBase In Children
                If Not IsFixedWidget(oCurrentItem) Then
                    oPreviousItem = oItem
                    oItem = oCurrentItem

                    If oArea.Contains(oCurrentItem.Bounds) Then
                        Return oPreviousItem
                    End If
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' First content child lying wholly inside the scrollable area, or Nothing.
        ''' </summary>
        Protected Overridable Function GetFirstVisibleWidget() As WidgetBase
            Dim oArea As Rectangle = ScrollableAreaBounds

            For Each oCurrentItem As WidgetBase In Children
                If Not IsFixedWidget(oCurrentItem) Then
                    If oArea.Contains(oCurrentItem.Bounds) Then
                        Return oCurrentItem
                    End If
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' The base only refreshes the button states; subclasses do the actual scrolling.
        ''' </summary>
        Protected Overridable Sub OnPrevious(ByVal sender As Object, ByVal e As EventArgs)
            UpdateScrollButtons()
        End Sub

        Protected Overridable Sub OnNext(ByVal sender As Object, ByVal e As EventArgs)
            UpdateScrollButtons()
        End Sub

        Protected Overridable Sub LayoutPreviousNextButtons()
        End Sub

        ''' <summary>
        ''' A positive amount moves content right while the fixed buttons stay put; bounds are
        ''' shifted directly without a relayout, then the container repaints and rechecks the
        ''' buttons.
        ''' </summary>
        Public Overridable Sub ScrollH(ByVal iVal As Integer) Implements IScrollableContainer.ScrollH
            iXOffset += iVal

            For Each oCurrentItem As WidgetBase In oChildren
                If Not IsFixedWidget(oCurrentItem) Then
                    oCurrentItem.SetBoundsCore(oCurrentItem.Bounds.Left + iVal, oCurrentItem.Bounds.Top, oCurrentItem.Bounds.Width, _
                        oCurrentItem.Bounds.Height, BoundsSpecified.All)
                End If
            Next

            Invalidate()
            UpdateScrollButtons()
        End Sub

        ''' <summary>
        ''' Same as ScrollH on the vertical axis; a positive amount moves content down.
        ''' </summary>
        Public Overridable Sub ScrollV(ByVal iVal As Integer) Implements IScrollableContainer.ScrollV
            iYOffset += iVal

            For Each oCurrentItem As WidgetBase In oChildren
                If Not IsFixedWidget(oCurrentItem) Then
                    oCurrentItem.SetBoundsCore(oCurrentItem.Bounds.Left, oCurrentItem.Bounds.Top + iVal, oCurrentItem.Bounds.Width, _
                        oCurrentItem.Bounds.Height, BoundsSpecified.All)
                End If
            Next

            Invalidate()
            UpdateScrollButtons()
        End Sub

        Protected Friend Overrides Function GetWidgetAtTranslated(ByVal iX As Integer, ByVal iY As Integer) As WidgetBase
            ' Converts the point into coordinates relative to this container, the space that child
            ' bounds use.
            iX -= oBounds.X
            iY -= oBounds.Y

            ' Fixed buttons are tested first, so they win over content lying beneath them.
            For Each oCurrentWidget As WidgetBase In FixedWidgets
                If oCurrentWidget.GetHitTestTranslated(New Point(iX, iY)) Then
                    Dim oContainer As ContainerBase = Nothing

                    oContainer = TryCast(oCurrentWidget, ContainerBase)
                    If Not oContainer Is Nothing Then
                        ' Container children are searched further with the same container-relative
                        ' point.
                        Return oContainer.GetWidgetAtTranslated(iX, iY)
                    End If

                    Return oCurrentWidget
                End If
            Next

            For Each oCurrentWidget As WidgetBase In oChildren
                ' Only fully visible content can be hit, so a clipped part of a child cannot be
                ' clicked.
                If Not IsFixedWidget(oCurrentWidget) AndAlso oCurrentWidget.GetHitTestTranslated(New Point(iX, iY)) AndAlso IsFullyVisible(oCurrentWidget) Then
                    Dim oContainer As ContainerBase = Nothing

                    oContainer = TryCast(oCurrentWidget, ContainerBase)
                    If Not oContainer Is Nothing Then
                        Return oContainer.GetWidgetAtTranslated(iX, iY)
                    End If

                    Return oCurrentWidget
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Like GetWidgetAtTranslated, but returns the direct child without searching inside
        ''' containers.
        ''' </summary>
        Protected Friend Overrides Function GetImmediateWidgetAtTranslated(ByVal iX As Integer, ByVal iY As Integer) As WidgetBase
            iX -= oBounds.X
            iY -= oBounds.Y

            For Each oCurrentWidget As WidgetBase In FixedWidgets
                If oCurrentWidget.GetHitTestTranslated(New Point(iX, iY)) Then
                    Return oCurrentWidget
                End If
            Next

            ' oCurrentItem is tried before the other content children, so it takes precedence
            ' where children overlap.
            If Not oCurrentItem Is Nothing AndAlso oCurrentItem.GetHitTestTranslated(New Point(iX, iY)) AndAlso IsFullyVisible(oCurrentItem) Then
                Return oCurrentItem
            End If

            For Each oCurrentWidget As WidgetBase In oChildren
                If Not IsFixedWidget(oCurrentWidget) AndAlso oCurrentWidget.GetHitTestTranslated(New Point(iX, iY)) AndAlso IsFullyVisible(oCurrentWidget) Then
                    Return oCurrentWidget
                End If
            Next

            Return Nothing
        End Function

#End Region

        Protected Overridable Function IsFullyVisible(ByVal oWidget As WidgetBase) As Boolean
            ' The whole bounds must lie inside the scrollable area; touching the edge from inside
            ' counts, but any overhang does not.
            Return oScrollableAreaBounds.Contains(oWidget.Bounds)
        End Function

        Protected Function IsLastWidgetVisible() As Boolean
            Dim currentWidget As WidgetBase
            Dim oLastWidget As WidgetBase = Nothing

            ' Iterate backwards.
            For i As Integer = oChildren.Count - 1 To 0 Step -1
                ' Scans from the end for the last content child, skipping the fixed buttons.
                currentWidget = oChildren(i)

                If Not IsFixedWidget(currentWidget) Then
                    oLastWidget = currentWidget
                    Exit For
                End If
            Next

            ' With no content child this reports visible, so the Next button ends up disabled.
            Return oLastWidget Is Nothing OrElse oScrollableAreaBounds.Contains(oLastWidget.Bounds)
        End Function

        Protected Function IsFirstWidgetVisible() As Boolean
            Dim oFirstWidget As WidgetBase = Nothing

            For Each currentWidget As WidgetBase In oChildren
                If Not IsFixedWidget(currentWidget) Then
                    oFirstWidget = currentWidget
                    Exit For
                End If
            Next

            ' Likewise, an empty container disables the Previous button.
            Return oFirstWidget Is Nothing OrElse oScrollableAreaBounds.Contains(oFirstWidget.Bounds)
        End Function

#Region "Overridables"

        Protected Overridable Sub UpdateScrollButtons()
            ' Each button stays enabled while its end of the content reaches outside the
            ' scrollable area.
            oPreviousButton.Enabled = Not IsFirstWidgetVisible()
            oNextButton.Enabled = Not IsLastWidgetVisible()
        End Sub

#End Region

#Region "Base Class Overrides"

        Protected Friend Overrides Sub OnPaint(ByVal e As PaintWidgetArgs)
            ' Nothing is painted while layout is suspended, not even the background.
            If bLayoutSuspended Then
                Return
            End If

            Dim oSelectedWidget As WidgetBase
            Dim oAreaF As RectangleF
            Dim oClipBounds As RectangleF
            Dim oCurrentTransform As Matrix

            ' The incoming clip is saved here and restored at the very end.
            oClipBounds = e.Graphics.ClipBounds

            ' Clip to this container's bounds.
            e.Graphics.SetClip(Bounds, CombineMode.Intersect)
            oCurrentTransform = e.Graphics.Transform

            ' Layout runs lazily on the first paint after it was requested, and the flag is
            ' cleared first.
            If bLayoutNeeded Then
                bLayoutNeeded = False

                InternalLayout(e.Graphics)
            End If

            ' First, draw backgound.
            OnDrawBackground(e)
            RaiseDrawBackground(Me, New DrawEventArgs(e.Graphics, oBounds))

            ' This clip, limited to the container's bounds and taken before the content clip, is
            ' restored after the content so the fixed buttons can draw outside the scrollable
            ' area.
            oAreaF = e.Graphics.ClipBounds

            ' Scrollable area coordinates are relative to the content box, so margin, padding and
            ' the container origin are added; e.g. bounds Left 10, margin 2, padding 3 and area
            ' Left 0 clip from x 15.
            e.Graphics.SetClip(New Rectangle(ScrollableAreaBounds.Left + oMargin.Left + oPadding.Left + oBounds.Left, ScrollableAreaBounds.Top + oMargin.Top + _
                oPadding.Top + oBounds.Top, ScrollableAreaBounds.Width, ScrollableAreaBounds.Height), CombineMode.Intersect)

            For Each oCurrentItem As WidgetBase In Children
                If Not IsFixedWidget(oCurrentItem) Then
                    ' The active tab is set aside and drawn after the loop so it ends up on top.
                    If bDrawActiveWidgetAtTheEnd AndAlso TypeOf oCurrentItem Is TabButton AndAlso CType(oCurrentItem, TabButton).IsActive Then
                        oSelectedWidget = oCurrentItem
                        Continue For
                    End If

                    ' In design mode every content child is drawn, even hidden ones or ones partly
                    ' scrolled out.
                    If DesignMode Or (oCurrentItem.Visible And IsFullyVisible(oCurrentItem)) Then
                        oCurrentTransform = e.Graphics.Transform
                        ' Child bounds are container-relative, so the origin is translated in, and
                        ' the transform is restored after each child.
                        e.Graphics.TranslateTransform(oBounds.X, oBounds.Y)

                        ' Children outside the invalid rectangle, or with zero width or height,
                        ' are skipped.
                        If e.ClipRectangle.IntersectsWith(oCurrentItem.BoundsInSurface) Then
                            If oCurrentItem.Bounds.Height > 0 AndAlso oCurrentItem.Bounds.Width > 0 Then
                                oCurrentItem.OnPaint(e)
                            End If
                        End If

                        e.Graphics.Transform = oCurrentTransform
                    End If
                End If
            Next

            ' The deferred active tab is drawn with the same checks as the other content.
            If bDrawActiveWidgetAtTheEnd AndAlso Not oSelectedWidget Is Nothing Then
                If DesignMode Or (oSelectedWidget.Visible AndAlso IsFullyVisible(oSelectedWidget)) Then
                    oCurrentTransform = e.Graphics.Transform
                    e.Graphics.TranslateTransform(oBounds.X, oBounds.Y)

                    If e.ClipRectangle.IntersectsWith(oSelectedWidget.BoundsInSurface) Then
                        If oSelectedWidget.Bounds.Height > 0 AndAlso oSelectedWidget.Bounds.Width > 0 Then
                            oSelectedWidget.OnPaint(e)
                        End If
                    End If

                    e.Graphics.Transform = oCurrentTransform
                End If
            End If

            ' Reset.
            e.Graphics.SetClip(oAreaF, CombineMode.Replace)

            ' Fixed buttons are drawn last among the children and are clipped only to the
            ' container bounds.
            For Each oCurrentItem As WidgetBase In FixedWidgets
                If DesignMode Or oCurrentItem.Visible Then
                    oCurrentTransform = e.Graphics.Transform
                    e.Graphics.TranslateTransform(oBounds.X, oBounds.Y)

                    If e.ClipRectangle.IntersectsWith(oCurrentItem.BoundsInSurface) Then
                        If oCurrentItem.Bounds.Height > 0 AndAlso oCurrentItem.Bounds.Width > 0 Then
                            oCurrentItem.OnPaint(e)
                        End If
                    End If

                    e.Graphics.Transform = oCurrentTransform
                End If
            Next

            ' The foreground paints over both the content and the buttons.
            OnDrawForeground(e)
            RaiseDrawForeground(Me, New DrawEventArgs(e.Graphics, oBounds))

            ' Let container draw an addorner.
            DrawDesignerAdornments(e.Graphics)

            ' Reset.
            e.Graphics.SetClip(oClipBounds, CombineMode.Replace)
        End Sub

        ''' <summary>
        ''' Hook for subclasses to place the fixed buttons; it does nothing here.
        ''' </summary>
        Protected Overridable Sub LayoutFixedWidgets(ByVal g As Graphics)
        End Sub

        Protected Overrides Sub InternalLayout(ByVal g As Graphics)
            ' Order matters: content is placed first, then the fixed buttons, and only then are
            ' the button states derived from the final bounds.
            MyBase.InternalLayout(g)

            LayoutFixedWidgets(g)
            UpdateScrollButtons()
        End Sub

#End Region

    End Class

End Namespace
