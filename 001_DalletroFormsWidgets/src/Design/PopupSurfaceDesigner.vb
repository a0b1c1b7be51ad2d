Namespace Design
Public Class PopupSurfaceDesigner
    Inherits HostSurfaceBaseDesigner

    ''' <summary>
    ''' Popup surfaces draw no reversible selection frame.
    ''' </summary>
    Protected Overrides Sub DrawReversibleSelection(ByVal oPt As Point)
        'Do nothing
    End Sub

    '---------------------------------------------------------------------------
    ' Name:      Initialize
    ' Summary:   Indicates that Surface loaders created inside the popupsurface
    '            are loaded with the flag IsPopup = True
    ' In:        None
    ' Out:       None
    ' Note:      None
    '---------------------------------------------------------------------------
    Public Overloads Overrides Sub Initialize(ByVal component As System.ComponentModel.IComponent)
        MyBase.Initialize(component)
        Me.bIsPopup = True
    End Sub

    Public Overrides ReadOnly Property AssociatedComponents() As System.Collections.ICollection
        Get
            ' An empty array means no other component is copied or deleted together with the popup
            ' surface.
            Return New Object() {}
        End Get
    End Property

End Class
End Namespace
