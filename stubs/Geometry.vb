' A stand-in for the CAD's API: points of the drawing's plane.

Namespace Geometry

    Public Structure Point2d
        Public Sub New(ByVal x As Double, ByVal y As Double)
            Me.X = x
            Me.Y = y
        End Sub

        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
    End Structure

    Public Class GeometryFactory
        Public Function CreatePoint(ByVal x As Double, ByVal y As Double) As Point2d
            Return New Point2d(x, y)
        End Function
    End Class

End Namespace
