' Split button style values: None, Integral or Independant.
Namespace Widgets
    Public Enum SplitButtonStyle
        None
        Integral
        Independant
    End Enum
End Namespace
