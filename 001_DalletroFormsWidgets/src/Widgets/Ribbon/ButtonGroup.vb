Imports Dalletro.Forms.Widgets.Widgets.Ribbon
Imports System.ComponentModel
Imports Dalletro.Forms.Common

Namespace Widgets.Ribbon
    ''' <summary>
    ''' Represents a group of related buttons inside a ribbon
    ''' </summary>
    ''' <remarks></remarks>
    <ToolboxBitmap(GetType(StatusBarButtonGroupIconSource), "buttongroup.png")> _
    <Widget(True)> _
    Public Class ButtonGroup
        Inherits ToolBar


        ''' <summary>
        ''' Creates a new instance of this widget
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()

            ' The group starts undocked, matching the DefaultValue of None declared on Dock.
            Me.oDock = DockStyle.None
        End Sub


        ''' <see cref="WidgetBase.InternalLayout">InternalLayout</see>
        Protected Overrides Sub InternalLayout(ByVal g As System.Drawing.Graphics)
            ' Bounds take the preferred size before the base layout runs, so children are arranged
            ' inside the final size.
            Me.oBounds.Size = Me.GetPreferedSize(g)


            MyBase.InternalLayout(g)
        End Sub

        ''' <see cref="WidgetBase.GetPreferedSize">GetPreferedSize</see>
        ''' <remarks></remarks>
        Public Overrides Function GetPreferedSize(ByVal g As System.Drawing.Graphics) As System.Drawing.Size
            'Get group prefered size from base class
            Dim oSize As Size = MyBase.GetPreferedSize(g)

            If Me.DesignMode Then
                ' The extra 10 px apply only in design mode, so the group is wider in the designer
                ' than at run time.
                oSize.Width += 10
            End If

            Return oSize
        End Function

        ''' <see cref="WidgetBase.OnDrawBackground">OnDrawBackground</see>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
            e.Renderer.DrawButtonGroupBackground(e.Graphics, Me)
        End Sub

        ''' <see cref="WidgetBase.OnDrawForeground">OnDrawForeground</see>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            e.Renderer.DrawButtonGroupForeground(e.Graphics, Me)
        End Sub

        ''' <summary>
        ''' Gets or sets the docking behavior of the ButtonGroup widget
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Category("Layout")> _
        <DefaultValue(GetType(DockStyle), "None")> _
        Public Overrides Property Dock() As System.Windows.Forms.DockStyle
            Get
                Return Me.oDock
            End Get
            Set(ByVal value As System.Windows.Forms.DockStyle)
                ' Setting the current value again returns early and skips the container layout.
                If Me.oDock = value Then
                    Return
                End If
                Me.oDock = value
                If Not Me.oContainer Is Nothing Then

                    ' Docking is resolved by the container, so the container lays out again rather
                    ' than this group alone.
                    Me.oContainer.Layout()
                End If

            End Set
        End Property

    End Class
End Namespace
