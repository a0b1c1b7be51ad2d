Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports Dalletro.Forms.Common
Imports Dalletro.Forms.Widgets.Widgets

Namespace Widgets.Ribbon

    ''' <summary>
    ''' Represent a layout container for buttons that should always be visible (save, open, quick print ...)
    ''' </summary>
    ''' <remarks></remarks>
    <Widget(False)> _
    <Designer(GetType(ToolBarDesigner))> _
    Public Class QAT
        Inherits StackLayoutContainer

        ''' <summary>
        ''' Set the location of the QAT when positioned in the title bar
        ''' </summary>
        ''' <remarks></remarks>
        Dim oPos As QatPosition

        ''' <summary>
        ''' Gets or sets the position of the QAT when positioned in the title bar
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Position() As QatPosition
            Get
                Return Me.oPos
            End Get
            Set(ByVal value As QatPosition)
                ' No layout runs here; the new position takes effect on the next layout and paint.
                Me.oPos = value
            End Set
        End Property

        ''' <see cref="ContainerBase.ChildrenLayoutImposed">ChildrenLayoutImposed</see>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property ChildrenLayoutImposed() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <see cref="ContainerBase.DefaultPadding">DefaultPadding</see>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property DefaultPadding() As System.Windows.Forms.Padding
            Get
                Return New Padding(1)
            End Get
        End Property

        ''' <see cref="WidgetBase.InternalLayout">InternalLayout</see>
        ''' <remarks></remarks>
        Protected Overrides Sub InternalLayout(ByVal g As System.Drawing.Graphics)
            ' Only the width comes from the preferred size; the height stays as assigned by the
            ' container.
            Me.oBounds.Width = Me.GetPreferedSize(g).Width

            If Me.oPos = QatPosition.Below Then
                ' Widgets start 1 px in when the QAT sits below the ribbon, and 14 px in
                ' otherwise.
                Me.iStartOffset = 1
            Else
                Me.iStartOffset = 14
            End If

            MyBase.InternalLayout(g)
        End Sub

        ''' <summary>
        ''' Override <see cref="LayoutContainer.GetPreferedSize">GetPreferedSize</see>
        ''' to add an imaginary extra space after the last widget if the QAT is positioned on the titlebar
        ''' </summary>
        ''' <param name="g"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function GetPreferedSize(ByVal g As System.Drawing.Graphics) As System.Drawing.Size
            Dim oSize As Size = MyBase.GetPreferedSize(g)
            If Me.Position = QatPosition.TitleBar Then
                ' In the title bar an extra square slot of height + 1 px is added after the last
                ' widget; a height of 22 gives 23 px. This depends on the height already set.
                oSize.Width += Me.oBounds.Height + 1
            End If
            Return oSize
        End Function

        ''' <see cref="WidgetBase.OnDrawBackground">OnDrawBackground</see>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            ' A background is drawn only when the QAT sits in the title bar.
            If Me.Position = QatPosition.TitleBar Then
                e.Renderer.DrawQatBackground(e.Graphics, Me)
            End If
        End Sub
    End Class
End Namespace
