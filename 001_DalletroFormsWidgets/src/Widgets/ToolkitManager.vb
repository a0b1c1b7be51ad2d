Imports Dalletro.Forms.Widgets.Rendering

Namespace Widgets
    ''' <summary>
    ''' Process-wide holder of the renderer, popup manager and language. The private constructor
    ''' leaves GetInstance as the only way to get one.
    ''' </summary>
    Public Class ToolkitManager

        Private Shared oToolkitManager As ToolkitManager

        Private oRenderer As IToolkitRenderer = New Trendy
        Private oPopupManager As New PopupManager
        Private oLanguage As New ToolkitLanguage

        ''' <summary>
        ''' Request a redraw when the renderer changed
        ''' </summary>
        ''' <remarks></remarks>
        Public Event RedrawNeeded()

        ''' <summary>
        ''' Contextual help is requested for this tooltip
        ''' </summary>
        ''' <param name="oTip">CUrrent contextual tip</param>
        ''' <remarks></remarks>
        Public Event ContextualHelpRequested(ByVal oTip As SuperToolTipItem)

        ''' <summary>
        ''' Lazy creation: the first call builds the Trendy renderer, the popup manager and the
        ''' language object. Later calls return that same instance.
        ''' </summary>
        Public Shared Function GetInstance() As ToolkitManager
            If ToolkitManager.oToolkitManager Is Nothing Then
                ToolkitManager.oToolkitManager = New ToolkitManager
            End If
            Return ToolkitManager.oToolkitManager
        End Function

        Private Sub New()
            ' The renderer's RedrawNeeded is relayed as this manager's event. Widgets then
            ' subscribe to the manager rather than to a renderer.
            AddHandler Me.oRenderer.RedrawNeeded, AddressOf FireRedrawNeeded
            ' The popup manager's F1 request is relayed the same way.
            AddHandler Me.oPopupManager.ContextualHelpRequested, Sub(oTip) RaiseEvent ContextualHelpRequested(oTip)
        End Sub

        Private Sub FireRedrawNeeded()
            RaiseEvent RedrawNeeded()
        End Sub

        ''' <summary>
        ''' Gets or sets the current general renderer. 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>Only widget media should use the renderer.</remarks>
        Public Property Renderer() As IToolkitRenderer
            Get
                Return oRenderer
            End Get
            Set(ByVal value As IToolkitRenderer)
                ' Assigning a renderer here raises no RedrawNeeded.
                If oRenderer IsNot Nothing Then RemoveHandler oRenderer.RedrawNeeded, AddressOf FireRedrawNeeded
                oRenderer = value
                If oRenderer IsNot Nothing Then AddHandler oRenderer.RedrawNeeded, AddressOf FireRedrawNeeded
            End Set
        End Property

        ''' <summary>
        ''' Current language
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public ReadOnly Property Language() As ToolkitLanguage
            Get
                ' ToolkitLanguage members are Shared, so this object only exposes the same
                ' process-wide captions.
                Return oLanguage
            End Get
        End Property

        ''' <summary>
        ''' Popup manager
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public ReadOnly Property PopupManager() As PopupManager
            Get
                Return oPopupManager
            End Get
        End Property

    End Class
End Namespace
