' A ribbon group displays either Large or Collapsed.
Namespace Widgets.Ribbon
    Public Enum RibbonGroupDisplayMode
        Large
        Collapsed
    End Enum
End Namespace
