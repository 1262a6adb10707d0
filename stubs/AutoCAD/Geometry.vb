' A stand-in for AutoCAD: the part of Autodesk.AutoCAD.Geometry that the plug-in calls.
Namespace Autodesk.AutoCAD.Geometry

    Public Structure Point3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public Function DistanceTo(other As Point3d) As Double
            Return Math.Sqrt((other.X - X) ^ 2 + (other.Y - Y) ^ 2 + (other.Z - Z) ^ 2)
        End Function

        Public Overrides Function ToString() As String
            Return FormattableString.Invariant($"({X},{Y},{Z})")
        End Function
    End Structure

End Namespace
