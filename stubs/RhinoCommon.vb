' Stand-in for RhinoCommon, the API of the CAD program that hosts the plug-in: only what src/ calls.
' A curve is held as its polyline's points, a mesh as its triangles' corners, three by three.
Imports Rhino.DocObjects
Imports Rhino.Geometry

Namespace Rhino.Commands
Public Enum Result
  Success
End Enum

Public Enum RunMode
  Interactive
End Enum

Public MustInherit Class Command
  Public MustOverride ReadOnly Property EnglishName As String
  Protected Friend MustOverride Function RunCommand(doc As RhinoDoc, mode As RunMode) As Result
End Class
End Namespace

Namespace Rhino.PlugIns
Public Class PlugIn
End Class
End Namespace

Namespace Rhino
Public Class RhinoDoc
  Public Shared ReadOnly Property ActiveDoc As New RhinoDoc
  ' The document's objects, numbered from 0 in the order added.
  Public ReadOnly Property Objects As New ObjectTable
  Public ReadOnly Property Views As New ViewTable
End Class

Public Class ObjectTable
  Inherits List(Of RhinoObject)

  ''' <summary>
  ''' Returns nothing, unlike RhinoCommon's AddCurve, which returns the Guid of the object it added.
  ''' </summary>
  Public Sub AddCurve(polyline As Polyline)
    Add(New RhinoObject With {.Geometry = New PolylineCurve With {.Points = New List(Of Point3d)(polyline)}})
  End Sub
End Class

' The viewport: prints one line per object.
Public Class ViewTable
  Public Sub Redraw()
    Dim objects = RhinoDoc.ActiveDoc.Objects
    For i = 0 To objects.Count - 1
      Dim geometry = objects(i).Geometry
      Console.WriteLine(i & " " & geometry.GetType().Name & " " & String.Join(" ", geometry.Points))
    Next
  End Sub
End Class
End Namespace

Namespace Rhino.DocObjects
Public Enum ObjectType
  None
  Curve
  Mesh
End Enum

Public Class RhinoObject
  Public Property Geometry As GeometryBase
End Class

Public Class ObjRef
  Public Property [Object] As RhinoObject
  Public ReadOnly Property Geometry As GeometryBase
    Get
      Return [Object].Geometry
    End Get
  End Property
End Class
End Namespace

Namespace Rhino.Input.Custom
Public Class GetObject
  Private prompt As String
  Private ReadOnly picked As New List(Of ObjRef)
  Public Property GroupSelect As Boolean
  Public Property GeometryFilter As ObjectType

  Public Sub SetCommandPrompt(prompt As String)
    Me.prompt = prompt
  End Sub

  ' Reads one console line of object numbers, leaving out the kind that GeometryFilter excludes.
  Public Sub GetMultiple(minimumNumber As Integer, maximumNumber As Integer)
    ' The minimum and maximum counts are ignored and no result is returned, unlike RhinoCommon,
    ' where GetMultiple enforces the counts and returns a GetResult; GroupSelect is never read
    ' here.
    Console.Write(prompt & ": ")
    For Each number In If(Console.ReadLine(), "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
      Dim pick = RhinoDoc.ActiveDoc.Objects(CInt(number))
      If GeometryFilter <> If(TypeOf pick.Geometry Is Mesh, ObjectType.Curve, ObjectType.Mesh) Then picked.Add(New ObjRef With {.Object = pick})
    Next
  End Sub

  Public ReadOnly Property ObjectCount As Integer
    Get
      Return picked.Count
    End Get
  End Property

  Public Function [Object](index As Integer) As ObjRef
    Return picked(index)
  End Function
End Class
End Namespace

Namespace Rhino.Geometry
Public Structure Point3d
  Public X, Y, Z As Double

  Public Sub New(x As Double, y As Double, z As Double)
    Me.X = x
    Me.Y = y
    Me.Z = z
  End Sub

  Public Overrides Function ToString() As String
    ' Wraps the coordinates in parentheses, unlike RhinoCommon's Point3d, whose text is only
    ' x,y,z; the tests compare against this form.
    Return "(" & X & "," & Y & "," & Z & ")"
  End Function
End Structure

Public Structure Vector3d
  Public X, Y, Z As Double
End Structure

Public Class Polyline
  Inherits List(Of Point3d)
End Class

Public Class GeometryBase
  Public Property Points As New List(Of Point3d)

  Public Function Duplicate() As GeometryBase
    Dim copy = CType(MemberwiseClone(), GeometryBase)
    copy.Points = New List(Of Point3d)(Points)
    Return copy
  End Function
End Class

Public Class Mesh
  Inherits GeometryBase
End Class

Public Class Curve
  Inherits GeometryBase

  Public Function ToNurbsCurve() As NurbsCurve
    Return New NurbsCurve With {.Points = New List(Of Point3d)(Points)}
  End Function

  ' Lands each vertex, and each crossing of a mesh edge seen along direction, on a triangle along direction.
  Public Shared Function ProjectToMesh(curve As Curve, mesh As Mesh, direction As Vector3d, tolerance As Double) As Polyline()
    ' Returns polylines, where RhinoCommon's Curve.ProjectToMesh returns an array of Curve.
    Dim length = Math.Sqrt(direction.X ^ 2 + direction.Y ^ 2 + direction.Z ^ 2)
    Dim n As New Point3d(direction.X / length, direction.Y / length, direction.Z / length)
    Dim corners = mesh.Points, points = curve.Points
    Dim result As New List(Of Polyline), current As New Polyline
    For i = 0 To points.Count - 2
      Dim segment = Diff(points(i + 1), points(i))
      Dim crossings As New List(Of Double) From {0, 1}
      For j = 0 To corners.Count - 1
        Dim edge = Diff(corners(j - j Mod 3 + (j + 1) Mod 3), corners(j)), start = Diff(corners(j), points(i))
        Dim denominator = Cross(segment, edge, n)
        If Math.Abs(denominator) < 0.000000000001 Then Continue For
        Dim t = Cross(start, edge, n) / denominator, u = Cross(start, segment, n) / denominator
        If t >= 0 AndAlso t <= 1 AndAlso u >= 0 AndAlso u <= 1 Then crossings.Add(t)
      Next
      crossings.Sort()
      For Each t In crossings
        Dim landed = Land(Along(points(i), segment, t), corners, n, tolerance)
        If landed Is Nothing Then
          result.Add(current)
          current = New Polyline
        ElseIf current.Count = 0 OrElse Dot(Diff(current.Last(), landed.Value), Diff(current.Last(), landed.Value)) > tolerance ^ 2 Then
          current.Add(landed.Value)
        End If
      Next
    Next
    result.Add(current)
    Return result.Where(Function(polyline) polyline.Count >= 2).ToArray()
  End Function

  ' Where the line through p along n meets the first triangle, within tolerance of its edges.
  Private Shared Function Land(p As Point3d, corners As List(Of Point3d), n As Point3d, tolerance As Double) As Point3d?
    For i = 0 To corners.Count - 3 Step 3
      Dim c = corners.GetRange(i, 3), weights(2) As Double, inside = True
      Dim area = Cross(Diff(c(1), c(0)), Diff(c(2), c(0)), n)
      If Math.Abs(area) < 0.000000000001 Then Continue For
      For k = 0 To 2
        Dim a = c((k + 1) Mod 3), edge = Diff(c((k + 2) Mod 3), a)
        weights(k) = Cross(edge, Diff(p, a), n) / area
        inside = inside AndAlso weights(k) * Math.Abs(area) / Math.Sqrt(Dot(edge, edge) - Dot(edge, n) ^ 2) >= -tolerance
      Next
      If inside Then Return Along(Along(c(0), Diff(c(1), c(0)), weights(1)), Diff(c(2), c(0)), weights(2))
    Next
    Return Nothing
  End Function

  Private Shared Function Diff(a As Point3d, b As Point3d) As Point3d
    Return New Point3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
  End Function

  Private Shared Function Along(a As Point3d, v As Point3d, t As Double) As Point3d
    Return New Point3d(a.X + t * v.X, a.Y + t * v.Y, a.Z + t * v.Z)
  End Function

  Private Shared Function Dot(a As Point3d, b As Point3d) As Double
    Return a.X * b.X + a.Y * b.Y + a.Z * b.Z
  End Function

  ' (a x b) . n: the cross product of a and b as seen along n.
  Private Shared Function Cross(a As Point3d, b As Point3d, n As Point3d) As Double
    Return (a.Y * b.Z - a.Z * b.Y) * n.X + (a.Z * b.X - a.X * b.Z) * n.Y + (a.X * b.Y - a.Y * b.X) * n.Z
  End Function
End Class

Public Class NurbsCurve
  Inherits Curve
End Class

Public Class PolylineCurve
  Inherits Curve
End Class

Public Class PolyCurve
  Inherits Curve
End Class

Public Class LineCurve
  Inherits Curve
End Class

Public Class ArcCurve
  Inherits Curve
End Class
End Namespace
