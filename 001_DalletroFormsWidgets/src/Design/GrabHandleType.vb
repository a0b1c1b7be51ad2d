' Names eight grab handles: four corners and four edge midpoints.
Namespace Design
    Public Enum GrabHandleType
        UpperLeft
        MiddleTop
        UpperRight
        MiddleRight
        LowerRight
        MiddleBottom
        LowerLeft
        MiddleLeft
    End Enum
End Namespace
