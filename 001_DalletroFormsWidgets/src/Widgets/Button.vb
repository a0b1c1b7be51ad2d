' Turns the label base into a clickable, focusable push button with centred text and a border, at
' a fixed size by default. Mouse presses and releases drive the widget state through
' OnStateChangedInternal. That method maps each state transition to an animation event for the
' shared renderer, then raises the state-change notification. A click fires when the left button
' is released over the widget, or on the press instead when bRaiseClickOnMouseDown is True. The
' renderer paints the background, and the inherited image-and-text drawing paints the foreground.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Namespace Widgets

    <ToolboxBitmap(GetType(ToolboxImages), "Button.png"), DefaultEvent("Click"), DesignTimeVisible(False), Widget(True)> _
    Public Class Button
        Inherits Label

        ''' <summary>
        ''' Sets the inherited label fields directly: text centred, auto-size off so the given size
        ''' holds, border shown.
        ''' </summary>
        Public Sub New()
            oTextAlign = ContentAlignment.MiddleCenter
            bAutoSize = False
            bShowBorder = True
        End Sub

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Protected Friend Overridable ReadOnly Property RoundedCorners() As Boolean
            Get
                Return True
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Overridable ReadOnly Property IsPopupShown() As Boolean
            Get
                Return False
            End Get
        End Property

        Protected bChecked As Boolean = False

        <DefaultValue(GetType(Boolean), "False")> _
        Public Overridable Property [Checked]() As Boolean
            Get
                Return bChecked
            End Get
            Set(ByVal newValue As Boolean)
                ' Repaints only on an actual change, so assigning the same value costs nothing.
                If Not bChecked = newValue Then
                    bChecked = newValue
                    Invalidate()
                End If
            End Set
        End Property

        Public Overrides ReadOnly Property CanFocus() As Boolean
            Get
                Return True
            End Get
        End Property

        <Category("Layout"), DefaultValue(False)> _
        Public Overrides Property AutoSize() As Boolean
            Get
                Return bAutoSize
            End Get
            Set(ByVal bNewAutoSize As Boolean)
                ' Layout runs again only when the flag actually flips.
                If Not bAutoSize = bNewAutoSize Then
                    bAutoSize = bNewAutoSize
                    Layout()
                End If
            End Set
        End Property

        ''' <summary>
        ''' When True, the left press raises the click and the release does not. It starts False.
        ''' </summary>
        Protected bRaiseClickOnMouseDown As Boolean = False

        Protected Friend Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseMove(e)
        End Sub

        Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseDown(e)

            ' Ignored unless IsInheritedEnabled holds and the pressed button is the left one.
            If IsInheritedEnabled AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
                If bRaiseClickOnMouseDown Then
                    ' The click is raised before the state moves to Pressed.
                    PerformClick()
                End If

                OnStateChangedInternal(WidgetState.Pressed)
            End If
        End Sub

        Protected Friend Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseUp(e)

            If IsInheritedEnabled AndAlso e.Button = Windows.Forms.MouseButtons.Left Then

                ' The release returns the state to Hot before any click is raised, so the pressed
                ' look ends first.
                OnStateChangedInternal(WidgetState.Hot)

                ' A press inside followed by a release outside raises no click, because
                ' GetHitTestTranslated tests the release point.
                If Not bRaiseClickOnMouseDown AndAlso GetHitTestTranslated(New Point(e.X, e.Y)) Then
                    PerformClick()
                End If
            End If
        End Sub

        Protected Overridable Sub ClosePopupIfPopup()
            ' Acts only when the widget sits on a PopupHostSurface. On any other surface, or none,
            ' it does nothing.
            If Not oSurface Is Nothing AndAlso Not TryCast(oSurface, PopupHostSurface) Is Nothing Then
                DirectCast(oSurface, PopupHostSurface).HidePopup()
            End If
        End Sub

        Protected Overrides Sub OnStateChangedInternal(ByVal oNewState As WidgetState)
            ' The previous state is kept to choose the animation. The new state is stored even in
            ' design mode or when disabled.
            Dim oLastState As WidgetState = oState
            oState = oNewState
            If Not DesignMode AndAlso IsInheritedEnabled Then
                ' Hot to Normal gives FromHot, Normal to Hot gives ToHot, Pressed to Hot gives
                ' FromPressed, and any state to Pressed gives ToPressed. Other transitions, such
                ' as Pressed straight to Normal, send no animation event.
                Select Case oNewState
                    Case WidgetState.Normal
                        If oLastState = WidgetState.Hot Then
                            OnStateChanged(Animation.AnimationEvent.FromHot)
                        End If
                    Case WidgetState.Hot
                        If oLastState = WidgetState.Normal Then
                            OnStateChanged(Animation.AnimationEvent.ToHot)
                        ElseIf oLastState = WidgetState.Pressed Then
                            OnStateChanged(Animation.AnimationEvent.FromPressed)
                        End If
                    Case WidgetState.Pressed
                        OnStateChanged(Animation.AnimationEvent.ToPressed)
                End Select
            End If

            ' Raised on every call, whether or not an animation event was sent.
            RaiseStateChanged()
        End Sub

        Protected Overrides Sub OnStateChanged(ByVal oChange As Animation.AnimationEvent)
            If IsInheritedEnabled Then
                ' The renderer singleton receives the event together with this button, so each
                ' animation belongs to one instance.
                ToolkitManager.GetInstance().Renderer.ButtonStateChanged(oChange, Me)
            End If
        End Sub

        <Category("Appearance"), DefaultValue(True)> _
        Public Overrides Property ShowBorder() As Boolean
            Get
                Return bShowBorder
            End Get
            Set(ByVal value As Boolean)
                ' Unlike the Checked and AutoSize setters, this one repaints even when the value
                ' is unchanged.
                bShowBorder = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            DrawImageAndText(e)
        End Sub

        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            ' The renderer draws the whole button background. OnDrawForeground adds only the image
            ' and text.
            e.Renderer.DrawButtonBackground(e.Graphics, Me)
        End Sub

    End Class

End Namespace
