' Declares Redirect, which takes a point and returns a Boolean result.
Namespace Widgets
    Public Interface INcMessageRedirector
        Function Redirect(ByVal oPt As Point) As Boolean
    End Interface
End Namespace
