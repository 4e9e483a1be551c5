' Stand-in for the CAD host's API (Autodesk.AutoCAD.GraphicsInterface): transient drawing. What a jig or a
' point monitor draws is recorded, so the host can show it as text.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.GraphicsInterface
    Public MustInherit Class Drawable
    End Class

    Public Enum ArcType
        ArcSimple = 0
        ArcSector = 1
        ArcChord = 2
    End Enum

    Public Class Geometry
        ''' <summary>Descriptions of what was drawn since the last frame.</summary>
        Public ReadOnly Drawn As New List(Of String)
        Public Function WorldLine(a As Point3d, b As Point3d) As Boolean
            Drawn.Add("line " & a.ToString() & " " & b.ToString()) : Return True
        End Function
        Public Function Circle(center As Point3d, radius As Double, normal As Vector3d) As Boolean
            Drawn.Add("circle " & center.ToString() & " r=" & radius) : Return True
        End Function
        Public Function CircularArc(start As Point3d, point As Point3d, [end] As Point3d, type As ArcType) As Boolean
            Drawn.Add("arc " & start.ToString() & " " & point.ToString() & " " & [end].ToString()) : Return True
        End Function
        Public Function Draw(value As Drawable) As Boolean
            Drawn.Add("draw " & value.GetType().Name) : Return True
        End Function
    End Class
    Public Class WorldGeometry
        Inherits Geometry
    End Class
    Public Class ViewportGeometry
        Inherits Geometry
    End Class

    Public Class WorldDraw
        Public ReadOnly Property Geometry As New WorldGeometry
    End Class
    Public Class ViewportDraw
        Public ReadOnly Property Geometry As New ViewportGeometry
    End Class
End Namespace
