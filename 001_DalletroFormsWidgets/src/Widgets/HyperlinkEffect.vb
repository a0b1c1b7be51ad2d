' Four hyperlink underline behaviours, including underline or normal when hot.
Namespace Widgets
    Public Enum HyperlinkEffect
        AlwaysUnderline
        NeverUnderline
        UnderlineOnHot
        NormalOnHot
    End Enum
End Namespace
