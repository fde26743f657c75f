' Defines the plug-in class, keeping its latest constructed instance in a shared field that
' Instance exposes.
Namespace test_yy
Public Class testyyPlugIn
  Inherits Rhino.PlugIns.PlugIn

  Private Shared _instance As testyyPlugIn

  Public Sub New()
    _instance = Me
  End Sub

  Public Shared ReadOnly Property Instance As testyyPlugIn
    Get
      Return _instance
    End Get
  End Property
End Class
End Namespace
