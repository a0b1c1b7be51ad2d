Imports Dalletro.Forms.Common
Imports System.Drawing.Drawing2D
Imports Dalletro.Forms.Widgets.Widgets
Imports System.ComponentModel

Namespace Widgets.Ribbon
    ''' <summary>
    ''' Represents a recent document displayed in <see cref="ApplicationMenu">ApplicationMenu</see>
    ''' </summary>
    ''' <remarks></remarks>
    Public Class RecentDocItem
        Inherits MenuItem

        ''' <summary>
        ''' The <see cref="RecentDocument">RecentDocument</see> container 
        ''' </summary>
        ''' <remarks></remarks>
        Dim oDoc As RecentDocument

        ''' <summary>
        ''' Creates a new instance of the <see cref="RecentDocItem">RecentDocItem</see> widget
        ''' </summary>
        ''' <param name="_Doc">The <see cref="RecentDocument">RecentDocument</see></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal _Doc As RecentDocument)
            MyBase.New()
            ' Text reads the document's FileName, so a document must be set before the item is
            ' drawn.
            Me.oDoc = _Doc
        End Sub

        ''' <see cref="Widget.GetPreferedSize">GetPreferedSize</see>
        ''' <remarks></remarks>
        Public Overrides Function GetPreferedSize(ByVal g As System.Drawing.Graphics) As System.Drawing.Size
            ' The item reports a fixed 18x18 size whatever the length of its text.
            Return New Size(18, 18)
        End Function

        ''' <summary>
        ''' Gets or sets the <see cref="RecentDocument">RecentDocument</see> this item is repesenting
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Document() As RecentDocument
            Get
                Return Me.oDoc
            End Get
            Set(ByVal value As RecentDocument)
                Me.oDoc = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the text to be drawn for this RecentDocItem
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Property Text() As String

            Get
                ' The displayed text is always the document's full file name, and assignments to
                ' Text are ignored.
                Return Me.oDoc.FileName
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        ''' <see cref="Widget.OnDrawForeground">OnDrawForeground</see>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawForeground(ByVal e As PaintWidgetArgs)
            ' The text is drawn 3 px from oBounds.Left.
            TextRenderer.DrawText(e.Graphics, Me.Text, Me.Font, New Point(oBounds.Left + 3, oBounds.Top + 2), e.Renderer.DarkForeColor, TextFormatFlags.PreserveGraphicsClipping Or TextFormatFlags.PreserveGraphicsTranslateTransform)
        End Sub
    End Class
End Namespace
