' A button that stands in for one tab page: its text, image, tooltip, access key and enabled state
' are all read live from the page, and a left click activates that page. The constructor links the
' page back to the button. The page's Text and Image setters can then poke the button, whose own
' setters ignore the value and only request a new size measurement. Its style, and so its
' preferred size, comes from the parent TabBar, which in turn reads it from its TabControl.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace Widgets
Public Class TabButton
    Inherits Button


    Protected oTabPage As ITabPage

    Public Sub New(ByVal oPage As ITabPage)
        oTabPage = oPage
        ' The back-link lets the page reach this button when its text or image changes.
        If oTabPage IsNot Nothing Then oTabPage.RelatedTabButton = Me
        oRelation = TextImageRelation.ImageBeforeText
        oImageAlign = System.Drawing.ContentAlignment.BottomLeft
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ButtonsStyle() As TabButtonStyle
        Get
            If ParentContainer IsNot Nothing Then
                Dim Container As TabBar = TryCast(ParentContainer, TabBar)
                If Container IsNot Nothing Then
                    Return Container.ButtonsStyle
                End If
            End If
            Return TabButtonStyle.Square
        End Get
    End Property

    <DefaultValue(GetType(String), "")> _
    Public Overrides Property QuickAccessKey() As String
        Get
            ' Reads the page as a WidgetBase. The setter below discards any value, so the access
            ' key is owned by the page.
            Return If(oTabPage IsNot Nothing, CType(oTabPage, WidgetBase).QuickAccessKey, String.Empty)
        End Get
        Set(ByVal value As String)
            'Not used !
        End Set
    End Property
    <DefaultValue(GetType(SuperToolTipItem), Nothing)> _
    Public Overrides Property ToolTip() As SuperToolTipItem
        Get
            Return If(oTabPage IsNot Nothing, CType(oTabPage, WidgetBase).ToolTip, Nothing)
        End Get
        Set(ByVal value As SuperToolTipItem)
            'Not used !
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides ReadOnly Property IsInheritedEnabled
        Get
            ' Whenever a page is set, enablement comes from the page, so disabling the page
            ' disables its button.
            If oTabPage IsNot Nothing Then
                Return CType(oTabPage, WidgetBase).IsInheritedEnabled
            End If
            Return MyBase.IsInheritedEnabled
        End Get
    End Property
    Public Overrides Property Text() As String
        Get
            If oTabPage IsNot Nothing Then
                Return CType(oTabPage, WidgetBase).Text
            End If
            Return String.Empty
        End Get
        Set(ByVal value As String)
            ' The value is ignored because Text is always read from the page; this only signals
            ' that the preferred size must be recomputed. TabPage.Text calls this after its own
            ' text changes.
            PreferedSizeChanging()
        End Set
    End Property

    Public Overrides Property Image() As Bitmap
        Get
            If oTabPage IsNot Nothing Then
                Return CType(oTabPage, WidgetBase).Image
            End If
            Return Nothing
        End Get
        Set(ByVal value As Bitmap)
            PreferedSizeChanging()
        End Set
    End Property


    Protected Overrides Sub OnDrawBackground(ByVal e As PaintWidgetArgs)
        e.Renderer.DrawTabItemBackground(e.Graphics, Me)
    End Sub

    Public Property TabPage() As ITabPage
        Get
            Return oTabPage
        End Get
        Set(ByVal value As ITabPage)
            oTabPage = value
        End Set
    End Property


    ''' <summary>
    ''' Square defers to the base button sizing. The Visual Studio style measures the text, adds the
    ''' image width plus 2 when there is an image, then adds 25 pixels of padding, at a fixed height
    ''' of 24. Text 40 pixels wide with a 16-pixel image gives 83 by 24.
    ''' </summary>
    Public Overrides Function GetPreferedSize(ByVal g As Graphics) As Size
        Select Case ButtonsStyle
            Case TabButtonStyle.Square
                Return MyBase.GetPreferedSize(g)
            Case TabButtonStyle.VisualStudioStyle
                Dim iWidth As Integer
                iWidth = TextRenderer.MeasureText(Text, Font).Width
                If Image IsNot Nothing Then
                    iWidth = iWidth + Image.Width
                    iWidth = iWidth + 2
                End If
                Return New Size(iWidth + 25, 24)
        End Select

    End Function


    Public Overridable ReadOnly Property IsActive() As Boolean
        Get
            ' Without a page the button counts as inactive; otherwise the page decides.
            Return oTabPage IsNot Nothing AndAlso oTabPage.IsActive
        End Get
    End Property

    Protected Overridable Sub ActivatePage(ByVal e As MouseEventArgs)
        ' Only a left button press on an enabled button activates the page; other presses still
        ' get the base handling.
        If e.Button = MouseButtons.Left And IsInheritedEnabled Then
            If oTabPage IsNot Nothing Then oTabPage.Activate()
        End If
    End Sub

    Protected Friend Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Base handling runs first, then activation.
        MyBase.OnMouseDown(e)
        ActivatePage(e)
    End Sub

End Class

End Namespace
