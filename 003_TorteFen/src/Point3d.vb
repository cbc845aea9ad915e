''' <summary>
''' Point, vector and point-with-tangent types the gear calculation builds its geometry from.
''' </summary>
Class Point3d
    Public x As Double
    Public y As Double
    Public z As Double

    Public Sub New()
    End Sub

    Public Sub New(x As Double, y As Double, z As Double)
        Me.x = x : Me.y = y : Me.z = z
    End Sub

    ''' <summary>Turns the point about the z axis through the origin by angle (radians).</summary>
    Public Function Rotate2D(angle As Double) As Point3d
        Return New Point3d(x * Math.Cos(angle) - y * Math.Sin(angle), x * Math.Sin(angle) + y * Math.Cos(angle), z)
    End Function

    ''' <summary>Mirrors the point on the x axis.</summary>
    Public Function Mirror2D() As Point3d
        Return New Point3d(x, -y, z)
    End Function
End Class

Class Vector3d
    Public x As Double
    Public y As Double
    Public z As Double

    Public Sub New()
    End Sub

    Public Sub New(x As Double, y As Double, z As Double)
        Me.x = x : Me.y = y : Me.z = z
    End Sub

    ''' <summary>The vector from p1 to p2.</summary>
    Public Sub New(p1 As Point3d, p2 As Point3d)
        Me.New(p2.x - p1.x, p2.y - p1.y, p2.z - p1.z)
    End Sub

    Public Function magnitude() As Double
        Return Math.Sqrt(x * x + y * y + z * z)
    End Function

    Public Shared Operator /(v As Vector3d, d As Double) As Vector3d
        Return New Vector3d(v.x / d, v.y / d, v.z / d)
    End Operator

    Public Shared Operator +(a As Vector3d, b As Vector3d) As Vector3d
        Return New Vector3d(a.x + b.x, a.y + b.y, a.z + b.z)
    End Operator

    ''' <summary>The cross product a × b.</summary>
    Public Shared Operator ^(a As Vector3d, b As Vector3d) As Vector3d
        Return New Vector3d(a.y * b.z - a.z * b.y, a.z * b.x - a.x * b.z, a.x * b.y - a.y * b.x)
    End Operator
End Class

''' <summary>A point with its (tangent) vector.</summary>
Class Point3d_Vector3d
    Public P As Point3d
    Public V As Vector3d

    Public Sub New(P As Point3d, V As Vector3d)
        Me.P = P : Me.V = V
    End Sub

    Public Function Rotate2D(angle As Double) As Point3d_Vector3d
        Dim r As Point3d = New Point3d(V.x, V.y, V.z).Rotate2D(angle)
        Return New Point3d_Vector3d(P.Rotate2D(angle), New Vector3d(r.x, r.y, r.z))
    End Function

    Public Function Mirror2D() As Point3d_Vector3d
        Return New Point3d_Vector3d(P.Mirror2D(), New Vector3d(V.x, -V.y, V.z))
    End Function

    ''' <summary>Same point, the vector turned round (for a curve run backwards).</summary>
    Public Function Inversion2D() As Point3d_Vector3d
        Return New Point3d_Vector3d(New Point3d(P.x, P.y, P.z), New Vector3d(-V.x, -V.y, -V.z))
    End Function

    Public Function copy() As Point3d_Vector3d
        Return New Point3d_Vector3d(New Point3d(P.x, P.y, P.z), New Vector3d(V.x, V.y, V.z))
    End Function
End Class
