' Defines a Rhino command that opens a new, non-modal Form1 each time it runs and returns success.
' The constructor stores the latest instance in a shared field that Instance exposes.
Namespace test_yy
<System.Runtime.InteropServices.Guid("336e3eb5-53fc-4599-af92-8ceea25e2550")> _
Public Class testyyCommand
  Inherits Rhino.Commands.Command

  Private Shared _instance As testyyCommand

  Public Sub New()
    _instance = Me
  End Sub

  Public Shared ReadOnly Property Instance As testyyCommand
    Get
      Return _instance
    End Get
  End Property

  Public Overrides ReadOnly Property EnglishName As String
    Get
      Return "testyyCommand"
    End Get
  End Property

  ''' <summary>
  ''' Show returns at once, so the command ends while the form stays open.
  ''' </summary>
  Protected Overrides Function RunCommand(ByVal doc As Rhino.RhinoDoc, ByVal mode As Rhino.Commands.RunMode) As Rhino.Commands.Result
        Dim form1 As New Form1
        form1.Show()
        doc.Views.Redraw()
        Return Rhino.Commands.Result.Success
  End Function
End Class
End Namespace
