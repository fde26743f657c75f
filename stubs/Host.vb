' Stand-in for the CAD program's start: reads a model, loads the plug-in, runs the typed command.
Imports System.Reflection
Imports System.Windows.Forms
Imports Rhino
Imports Rhino.Commands
Imports Rhino.DocObjects
Imports Rhino.Geometry

''' <summary>
''' Geometry comes from args(1), a type name plus coordinate triples per line; commands come from
''' assembly args(0), matched by EnglishName.
''' </summary>
Module Host
  Sub Main(args As String())
    Dim doc = RhinoDoc.ActiveDoc
    For Each line In IO.File.ReadAllLines(args(1))
      Dim words = line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
      Dim geometry As GeometryBase = Activator.CreateInstance(Type.GetType("Rhino.Geometry." & words(0)))
      For i = 1 To words.Length - 3 Step 3
        geometry.Points.Add(New Point3d(Val(words(i)), Val(words(i + 1)), Val(words(i + 2))))
      Next
      doc.Objects.Add(New RhinoObject With {.Geometry = geometry})
    Next
    Dim commands As New List(Of Command)
    For Each type In Assembly.LoadFrom(args(0)).GetTypes()
      If type.IsSubclassOf(GetType(Rhino.PlugIns.PlugIn)) Then Activator.CreateInstance(type)
      If type.IsSubclassOf(GetType(Command)) Then commands.Add(Activator.CreateInstance(type))
    Next
    doc.Views.Redraw()
    Console.Write("Command: ")
    Dim name = Console.ReadLine()
    Dim command = commands.Find(Function(c) c.EnglishName = name)
    If command Is Nothing Then Console.WriteLine("Unknown command: " & name) : Return
    command.RunCommand(doc, RunMode.Interactive)
    Application.Run(Application.OpenForms(0))
  End Sub
End Module
