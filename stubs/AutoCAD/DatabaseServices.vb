' A stand-in for AutoCAD: the part of Autodesk.AutoCAD.DatabaseServices that the plug-in and the host use.
Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>
    ''' The number that the drawing gives each entity in turn.
    ''' </summary>
    Public Structure ObjectId
        Friend Number As Integer

        Public Overrides Function ToString() As String
            Return "(" & Number & ")"
        End Function
    End Structure

    ''' <summary>
    ''' The arguments of a LISP call, as typed.
    ''' </summary>
    Public Class ResultBuffer
        Public ReadOnly Property Values As Object()

        Public Sub New(ParamArray values As Object())
            Me.Values = values
        End Sub
    End Class

    Public Class Line
        Public Property ObjectId As ObjectId
        Public Property StartPoint As Point3d
        Public Property EndPoint As Point3d

        ' Whether some part of the line lies in the rectangle from corner1 to corner2, in X and Y:
        ' the line is clipped to the rectangle one axis at a time and something must be left.
        Friend Function CrossesWindow(corner1 As Point3d, corner2 As Point3d) As Boolean
            Dim first = 0.0, last = 1.0
            Dim clip = Function(start As Double, direction As Double, edge1 As Double, edge2 As Double)
                           If direction = 0 Then Return Math.Min(edge1, edge2) <= start AndAlso start <= Math.Max(edge1, edge2)
                           Dim at1 = (edge1 - start) / direction, at2 = (edge2 - start) / direction
                           first = Math.Max(first, Math.Min(at1, at2))
                           last = Math.Min(last, Math.Max(at1, at2))
                           Return True
                       End Function
            Return clip(StartPoint.X, EndPoint.X - StartPoint.X, corner1.X, corner2.X) AndAlso
                clip(StartPoint.Y, EndPoint.Y - StartPoint.Y, corner1.Y, corner2.Y) AndAlso first <= last
        End Function
    End Class

End Namespace
