' Key tip positions, including DependingOfTheTop, AllreadyInPlace and None.
Namespace Widgets
    Public Enum KeyTipPosition
        A
        B
        C
        D
        DependingOfTheTop
        AllreadyInPlace
        None
    End Enum
End Namespace
