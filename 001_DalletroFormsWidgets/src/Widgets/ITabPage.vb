Namespace Widgets
    ''' <summary>
    ''' Defines behaviors for tabpage implementation in a tabbar.
    ''' </summary>
    Public Interface ITabPage
        ''' <summary>
        ''' IsActive is read-only, so a page can be activated only by calling Activate.
        ''' </summary>
        ReadOnly Property IsActive() As Boolean
        ''' <summary>
        ''' Activates current tabpage.
        ''' </summary>
        Sub Activate()
        ''' <summary>
        ''' Gets or sets the associated tabbutton.
        ''' </summary>
        Property RelatedTabButton() As TabButton
    End Interface
End Namespace
