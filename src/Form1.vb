' Lets the user pick one mesh and one or more curves in Rhino, projects each curve along world +Z
' onto a copy of the mesh, and adds the resulting polylines to the active document.
' Select_Entity_and_Give_Group_Name stores each pick in the shared fields msh11, curve11 and
' cur_num, so it must run before Button3_Click reads them. Each curve is first turned into a NURBS
' copy by obj_to_nurbs_curve. Elapsed seconds are then shown.
Imports Rhino
Imports Rhino.Commands
Imports Rhino.DocObjects
Imports Rhino.Geometry
Imports Rhino.Input
Imports Rhino.Input.Custom

Public Class Form1
    Public Shared msh11 As ObjRef
    Public Shared cur_num As Integer

    Public Shared curve11(1) As ObjRef

    ''' <summary>
    ''' Kind 1 filters for meshes and any other value for curves; GetMultiple(1, 0) asks for at
    ''' least one object with no upper limit, and t_flag reports whether anything was picked.
    ''' </summary>
    Public Function Select_Entity_and_Give_Group_Name(ByVal kind As Integer, ByVal prompt As String, ByRef t_flag As Boolean)
        Dim ent As New Rhino.Input.Custom.GetObject()
        ent.SetCommandPrompt("Select objects to group-" + prompt)
        ent.GeometryFilter = If(kind = 1, ObjectType.Mesh, ObjectType.Curve)
        ent.GetMultiple(1, 0)
        If ent.ObjectCount = 0 Then
            ' GroupSelect is reused here to record whether the pick succeeded, and the kind checks
            ' below read it back.
            ent.GroupSelect = False
            t_flag = False
        Else
            ent.GroupSelect = True
            t_flag = True
        End If
        '-----------------------------------------------------------------------------
        If kind = 1 And ent.GroupSelect = True Then
            ' Only the first picked mesh is kept.
            msh11 = ent.[Object](0)
        End If
        If kind = 2 And ent.GroupSelect = True Then
            cur_num = ent.ObjectCount
            ' The array gets ObjectCount + 1 slots, for example indices 0 to 3 for three curves,
            ' and only indices 0 to cur_num - 1 are filled.
            ReDim curve11(ent.ObjectCount)
            For Nc = 0 To ent.ObjectCount - 1
                curve11(Nc) = ent.[Object](Nc)
            Next
        End If
    End Function

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Matches the geometry's runtime type name, duplicates it and converts the four listed curve
    ''' types with ToNurbsCurve; any other geometry is duplicated and assigned as is, and the result
    ''' comes back through the ByRef cur.
    ''' </summary>
    Public Function obj_to_nurbs_curve(ByVal obj As RhinoObject, ByRef cur As NurbsCurve)
        Dim ty As Type

        ty = obj.Geometry.GetType

        If ty.FullName = "Rhino.Geometry.PolylineCurve" Then
            Dim polyline As PolylineCurve = obj.Geometry.Duplicate
            cur = polyline.ToNurbsCurve
        ElseIf ty.FullName = "Rhino.Geometry.PolyCurve" Then
            Dim polycurve As PolyCurve = obj.Geometry.Duplicate
            cur = polycurve.ToNurbsCurve
        ElseIf ty.FullName = "Rhino.Geometry.LineCurve" Then
            Dim line As LineCurve = obj.Geometry.Duplicate
            cur = line.ToNurbsCurve
        ElseIf ty.FullName = "Rhino.Geometry.ArcCurve" Then
            Dim arc As ArcCurve = obj.Geometry.Duplicate
            cur = arc.ToNurbsCurve
        Else
            cur = obj.Geometry.Duplicate
        End If
    End Function

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim t_flag As Boolean
        Dim t_flag2 As Boolean
        ' Both prompts always run, even when the mesh pick is empty, and the flags are checked
        ' only afterwards.
        Call Select_Entity_and_Give_Group_Name(1, "Select a Mesh", t_flag)
        Call Select_Entity_and_Give_Group_Name(2, "Select some Curve", t_flag2)

        If t_flag = False Then
            Exit Sub
        End If
        If t_flag2 = False Then
            Exit Sub
        End If

        Dim mesh1 As Mesh
        Dim curves(cur_num) As Rhino.Geometry.Curve
        ' The mesh is duplicated so that the document's own mesh is not touched.
        mesh1 = msh11.Geometry.Duplicate
        For no As Integer = 0 To cur_num - 1
            Dim rhino_obj As Rhino.DocObjects.RhinoObject
            Dim cur1 As Rhino.Geometry.Curve
            rhino_obj = curve11(no).Object
            Call obj_to_nurbs_curve(rhino_obj, cur1)

            curves(no) = cur1.Duplicate()
        Next
        Dim start1 As Date = Now

        Dim ray_line1 As Rhino.Geometry.Vector3d
        ray_line1.X = 0
        ray_line1.Y = 0
        ray_line1.Z = 1
        For i As Integer = 0 To cur_num - 1

            ' One curve may give several polylines or none; 0.001 is the projection tolerance.
            Dim polylines As Rhino.Geometry.Polyline() = Rhino.Geometry.Curve.ProjectToMesh(curves(i), mesh1, ray_line1, 0.001)
            For j As Integer = 0 To polylines.Length - 1
                Rhino.RhinoDoc.ActiveDoc.Objects.AddCurve(polylines(j))
            Next

        Next
        Rhino.RhinoDoc.ActiveDoc.Views.Redraw()

        ' Shows whole seconds covering only the projection and adding steps, not selection or
        ' conversion.
        MsgBox(DateDiff("s", start1, Now))
    End Sub
End Class
