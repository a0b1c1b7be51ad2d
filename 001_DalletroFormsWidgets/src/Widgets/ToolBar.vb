' A toolbar container that lays its children out in one left-to-right row and draws a one-pixel
' border on the side away from its docking edge. GetPreferedSize adds up child widths and takes
' the tallest child's height. InternalLayout places the children with the same width rule, so the
' two must stay in step. Only HorizontalLtoR is handled: for any other layout type no child is
' placed, and the preferred size is padding plus margin alone.
Imports System.ComponentModel
Imports System.Drawing
Imports Dalletro.Forms.Widgets.Layout
Imports Dalletro.Forms.Common

Namespace Widgets
    <Designer(GetType(MovableToolBarDesigner))> _
    <ToolboxBitmap(GetType(ToolboxImages), "ToolBar-icon.png"), Widget(True)> _
    Public Class ToolBar
        Inherits StackLayoutContainer
        ''' <summary>
        ''' iButtonHeight, the tallest child's preferred height, alone sets the preferred height. A
        ''' positive iImposedWidth gives every child that width instead of its preferred width.
        ''' </summary>
        Protected iButtonHeight As Integer
        Protected iImposedWidth As Integer

        Public Overrides ReadOnly Property DefaultSize() As System.Drawing.Size
            Get
                Return New Size(150, 23)
            End Get
        End Property

        ''' <summary>
        ''' CalculateBounds runs first so that oBoundsWithoutPadding is current before positions are
        ''' read from it.
        ''' </summary>
        Protected Overrides Sub InternalLayout(ByVal g As System.Drawing.Graphics)
            '
            ' Layouting code
            '
            CalculateBounds()
            Dim iPosX As Integer = oBoundsWithoutPadding.Left
            Dim iPosY As Integer = oBoundsWithoutPadding.Top
            Dim oItemSize As Size = New Size(0, 0)

            Select Case oLayoutType
                Case StackLayoutType.HorizontalLtoR
                    ' The row starts inside the margin and padding, shifted left by iXOffset and
                    ' moved by iStartOffset.
                    iPosX = oMargin.Left + oPadding.Left - iXOffset + iStartOffset
                    ' Obtain widths
                    For Each oWidget As WidgetBase In oChildren
                        ' Widgets for which IsFixedWidget is true are neither placed nor counted.
                        If Not IsFixedWidget(oWidget) Then
                            If iImposedWidth > 0 Then
                                ' Use fixed width
                                oItemSize = New Size(iImposedWidth, 10)
                            Else
                                oItemSize = oWidget.GetPreferedSize(g)
                            End If
                            ' Set bounds
                            oWidget.SetBoundsCore(iPosX, oMargin.Top + oPadding.Top, oItemSize.Width, oBoundsWithoutPadding.Height, BoundsSpecified.All)
                            iPosX += (oItemSize.Width + iItemSpacing)
                        End If
                    Next
            End Select
        End Sub

        ''' <summary>
        ''' Spacing is also added after the last child. Example: children 40x22 and 60x20, spacing
        ''' 2, padding 1 all round and no margin give a width of 40+2+60+2+2 = 106 and a height of
        ''' 22+2 = 24.
        ''' </summary>
        Public Overrides Function GetPreferedSize(ByVal g As System.Drawing.Graphics) As System.Drawing.Size
            Dim oResult As Size = New Size(0, 0)
            Dim oItemSize As Size
            If oChildren.Count = 0 Then
                ' An empty toolbar reports 20x20.
                Return New Size(20, 20)
            End If

            iButtonHeight = 0
            Select Case oLayoutType
                Case StackLayoutType.HorizontalLtoR
                    For Each oWidget As WidgetBase In oChildren
                        If Not IsFixedWidget(oWidget) Then
                            If iImposedWidth > 0 Then
                                ' Use fixed width
                                oItemSize = New Size(iImposedWidth, 10)
                            Else
                                oItemSize = oWidget.GetPreferedSize(g)
                            End If
                            iButtonHeight = Math.Max(iButtonHeight, oItemSize.Height)
                            oResult.Width += oItemSize.Width + iItemSpacing
                        End If
                    Next

            End Select
            oResult.Width += oPadding.Horizontal + oMargin.Horizontal
            oResult.Height = iButtonHeight + oPadding.Vertical + oMargin.Vertical
            Return oResult
        End Function

        <DefaultValue(GetType(DockStyle), "Top"), Category("Layout")> _
        Public Overrides Property Dock() As System.Windows.Forms.DockStyle
            Get
                Return oDock
            End Get
            Set(ByVal Value As System.Windows.Forms.DockStyle)
                ' Only a real change triggers a relayout of the parent container.
                If Not oDock = Value Then
                    oDock = Value
                    If oContainer IsNot Nothing Then
                        oContainer.Layout()
                    End If
                End If
            End Set
        End Property

        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            e.Renderer.DrawToolBarBackground(e.Graphics, Me)
        End Sub

        ''' <summary>
        ''' The border goes on the inner side of the dock: a Top dock draws along the bottom, a Left
        ''' dock along the right, and so on. An undocked toolbar gets a rounded outline.
        ''' </summary>
        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            If bShowBorder Then
                Select Case Me.oDock
                    Case DockStyle.Top
                        e.Graphics.DrawLine(e.Renderer.GetBorderPen, oBounds.Left, Me.oBounds.Bottom - 1, Me.oBounds.Right - 1, Me.oBounds.Bottom - 1)
                    Case DockStyle.Bottom
                        e.Graphics.DrawLine(e.Renderer.GetBorderPen, oBounds.Left, Me.oBounds.Top, Me.oBounds.Right - 1, Me.oBounds.Top)
                    Case DockStyle.Right
                        e.Graphics.DrawLine(e.Renderer.GetBorderPen, oBounds.Left, Me.oBounds.Top, Me.oBounds.Left, Me.oBounds.Bottom - 1)
                    Case DockStyle.Left
                        e.Graphics.DrawLine(e.Renderer.GetBorderPen, Me.oBounds.Right - 1, Me.oBounds.Top, Me.oBounds.Right - 1, Me.oBounds.Bottom - 1)
                    Case DockStyle.None
                        e.Graphics.DrawPolygon(e.Renderer.GetBorderPen, DrawingHelpers.GetOnePixRoundedPolygon(Me.oBounds))
                End Select
            End If

        End Sub

        Public Overrides ReadOnly Property DefaultPadding() As System.Windows.Forms.Padding
            Get
                Return New Padding(1)
            End Get
        End Property

    End Class


End Namespace
