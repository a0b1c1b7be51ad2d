' A Panel with a caption whose size is measured from its text and optional image during layout;
' its foreground is drawn by the renderer. Widget state changes are translated into animation
' events for the toolkit's global renderer, after which StateChanged is raised.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.Widgets.Animation
Imports System
Namespace Widgets

<System.Drawing.ToolboxBitmap(GetType(ToolboxImages), "GroupBox-icon.png")> _
<Designer(GetType(PanelContentDesigner))> _
Public Class GroupBox
    Inherits Panel


    Protected oCaptionSize As Size

    Public ReadOnly Property CaptionSize() As Size
        Get
            Return oCaptionSize
        End Get
    End Property

    Public Overrides Property Padding() As System.Windows.Forms.Padding
        Get
            Return oPadding
        End Get
        Set(ByVal Value As System.Windows.Forms.Padding)
            ' Re-lays out only on a real change.
            If oPadding <> Value Then
                oPadding = Value
                Layout()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The caption tab is sized to the text, with the image and its 2 px gap before it.
    ''' </summary>
    Protected Overrides Sub InternalLayout(ByVal g As Graphics)
        ' Without a Font, the previous caption size is kept.
        If Font IsNot Nothing Then oCaptionSize = TextRenderer.MeasureText(Text, Font)
        If oImage IsNot Nothing Then oCaptionSize = New Size(oCaptionSize.Width + oImage.Width + 2, Math.Max(oCaptionSize.Height, oImage.Height))
        MyBase.InternalLayout(g)
    End Sub

    Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
        e.Renderer.DrawGroupBoxForeground(e.Graphics, Me)
    End Sub


    Protected Overrides Sub OnStateChanged(ByVal oChange As AnimationEvent)
        ' Uses the renderer from the ToolkitManager instance, not the one carried by paint
        ' arguments.
        ToolkitManager.GetInstance().Renderer.GroupBoxStateChanged(oChange, Me)
    End Sub

    Protected Overrides Sub OnStateChangedInternal(ByVal oNewState As WidgetState)
        ' The old state picks the event: Normal from Hot gives FromHot, any entry to Pressed gives
        ' ToPressed, Hot from Normal gives ToHot and Hot from Pressed gives FromPressed. Other
        ' transitions, such as Pressed to Normal, fire no animation.
        Dim oOldState As WidgetState = oState
        oState = oNewState
        ' In the designer the state still updates and StateChanged is still raised; only the
        ' animation events are suppressed.
        If Not Me.DesignMode Then
            Select Case oNewState
                Case WidgetState.Normal
                    If oOldState = WidgetState.Hot Then
                        OnStateChanged(AnimationEvent.FromHot)
                    End If
                    Exit Select
                Case WidgetState.Pressed
                    OnStateChanged(AnimationEvent.ToPressed)
                    Exit Select
                Case WidgetState.Hot
                    If oOldState = WidgetState.Normal Then
                        OnStateChanged(AnimationEvent.ToHot)
                    Else
                        If oOldState = WidgetState.Pressed Then
                            OnStateChanged(AnimationEvent.FromPressed)
                        End If
                    End If
                    Exit Select
                Case Else
                    Exit Select
            End Select
        End If
        RaiseStateChanged()
    End Sub
End Class
End Namespace
