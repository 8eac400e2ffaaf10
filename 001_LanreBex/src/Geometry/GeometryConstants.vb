Namespace Geometry

    Public Class GeometryConstants
        Public Enum PointPositionLine As Byte
            LineLeft = 1
            LineRight = 2
            LineOn = 3
        End Enum

        Public Enum PointPositionCircle As Byte
            CircleInside = 1
            CircleOutside = 2
            CircleOn = 3
        End Enum

        ''' <summary>
        ''' The default comparison tolerance of Point2D and Area2D.
        ''' </summary>
        Public Const DEF_TOL As Double = 0.0000001 '1E-07
    End Class

End Namespace
