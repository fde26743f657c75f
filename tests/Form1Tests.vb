Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Rhino
Imports Rhino.Commands
Imports Rhino.DocObjects
Imports Rhino.Geometry
Imports test_yy
Imports test_yy.test_yy
Imports Xunit

Public Class Form1Tests
  Private ReadOnly doc As RhinoDoc = RhinoDoc.ActiveDoc
  ''' <summary>
  ''' Counts each form other than Form1 that the timer found open and closed while Test ran.
  ''' </summary>
  Private messageBoxes As Integer

  Public Sub New()
    doc.Objects.Clear()
    ' A triangle on the plane z = y, then a line and an arc below it.
    Add(New Mesh, 0, 0, 0, 10, 0, 0, 0, 10, 10)
    Add(New LineCurve, 1, 1, -3, 5, 2, -3)
    Add(New ArcCurve, 1, 1, 0, 2, 3, 0, 3, 1, 0)
  End Sub

  Private Sub Add(geometry As GeometryBase, ParamArray coordinates As Double())
    For i = 0 To coordinates.Length - 1 Step 3
      geometry.Points.Add(New Point3d(coordinates(i), coordinates(i + 1), coordinates(i + 2)))
    Next
    doc.Objects.Add(New RhinoObject With {.Geometry = geometry})
  End Sub

  ' Runs testyyCommand as the host does and clicks Test on its form, with the picks typed as input.
  Private Sub ClickTest(input As String)
    ' GetMultiple reads one console line per prompt: first the mesh line, then the curve line.
    Console.SetIn(New StringReader(input))
    ' RunCommand is Protected Friend, so reflection with NonPublic is needed.
    Dim run = GetType(Command).GetMethod("RunCommand", BindingFlags.Instance Or BindingFlags.NonPublic)
    Assert.Equal(Result.Success, run.Invoke(New testyyCommand, {doc, RunMode.Interactive}))
    Dim form = Application.OpenForms.OfType(Of Form1)().Single()
    ' PerformClick runs synchronously, so this timer can tick only while the click handler pumps
    ' messages, as a modal window does.
    Dim closer As New Timer With {.Interval = 100, .Enabled = True}
    AddHandler closer.Tick, Sub()
      For Each shown In Application.OpenForms.OfType(Of Form)().Where(Function(f) TypeOf f IsNot Form1).ToList()
        messageBoxes += 1
        shown.Close()
      Next
    End Sub
    CType(form.Controls("Button3"), Button).PerformClick()
    closer.Dispose()
    form.Close()
  End Sub

  <Fact>
  Public Sub TestButtonProjectsPickedCurvesOntoPickedMesh()
    ClickTest("0" & vbLf & "1 2" & vbLf)
    Assert.Equal(5, doc.Objects.Count)
    ' Each end keeps x and y and gets z = y of the mesh plane, so (1,1,-3) becomes (1,1,1) and
    ' (5,2,-3) becomes (5,2,2).
    Assert.Equal("(1,1,1) (5,2,2)", String.Join(" ", doc.Objects(3).Geometry.Points))
    Assert.Equal("(1,1,1) (2,3,3) (3,1,1)", String.Join(" ", doc.Objects(4).Geometry.Points))
    Assert.Equal(1, messageBoxes)
  End Sub

  <Theory>
  <InlineData(vbLf & "1" & vbLf)>
  <InlineData("1" & vbLf & "1" & vbLf)>
  <InlineData("0" & vbLf & "0" & vbLf)>
  Public Sub NoMeshOrNoCurvePickedAddsNothingButStillAsksForCurves(input As String)
    ClickTest(input)
    Assert.Equal(3, doc.Objects.Count)
    ' Null means both lines were consumed, so the curve prompt was read even after an empty mesh
    ' pick.
    Assert.Null(Console.In.ReadLine())
    Assert.Equal(0, messageBoxes)
  End Sub

  <Fact>
  Public Sub CurveKindsBecomeNurbsCurvesAndOthersAreDuplicated()
    For Each curve As Curve In {New PolylineCurve, New PolyCurve, New LineCurve, New ArcCurve, New NurbsCurve}
      curve.Points.AddRange({New Point3d(1, 2, 3), New Point3d(4, 5, 6)})
      Dim result As NurbsCurve = Nothing
      Call New Form1().obj_to_nurbs_curve(New RhinoObject With {.Geometry = curve}, result)
      Assert.IsType(Of NurbsCurve)(result)
      ' For every curve kind, the result must be a new NurbsCurve with equal points, not the
      ' input.
      Assert.NotSame(curve, result)
      Assert.Equal(curve.Points, result.Points)
    Next
  End Sub
End Class
