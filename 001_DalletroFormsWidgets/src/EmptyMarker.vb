''' <summary>
''' Marker type: ToolboxBitmap attributes and resource lookups name it to reach this assembly.
''' </summary>
Friend NotInheritable Class EmptyMarker
End Class
