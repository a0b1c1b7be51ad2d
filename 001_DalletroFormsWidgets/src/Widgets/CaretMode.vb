Namespace Widgets
    ''' <summary>
    ''' Specifies an edit mode for a text Widget.
    ''' </summary>
    Public Enum CaretMode
        ''' <summary>
        ''' Unknown is the last member, so an unset mode is Insert.
        ''' </summary>
        Insert
        Overwrite
        Unknown
    End Enum
End Namespace
