' A stand-in for Rhino and its .NET SDK: only the members that the plug-in calls. Rhino is a CAD
' host that can't be had here; this stand-in runs no RhinoScript and no Excel.
Namespace RMA.Rhino

  Public MustInherit Class MRhinoUtilityPlugIn
    Public MustOverride Function PlugInID() As System.Guid
    Public MustOverride Function PlugInName() As String
    Public MustOverride Function PlugInVersion() As String

    ' Rhino's "loaded" value.
    Public Overridable Function OnLoadPlugIn() As Integer
      Return 1
    End Function
  End Class

  Public MustInherit Class MRhinoPlugInAttributes
    Public MustOverride Function Address() As String
    Public MustOverride Function Country() As String
    Public MustOverride Function Email() As String
    Public MustOverride Function Fax() As String
    Public MustOverride Function Organization() As String
    Public MustOverride Function Phone() As String
    Public MustOverride Function UpdateURL() As String
    Public MustOverride Function Website() As String
  End Class

  Public Interface IRhinoCommandContext
  End Interface

  Public Interface IRhinoCommand
    Enum result
      success
    End Enum
  End Interface

  Public MustInherit Class MRhinoScriptCommand
    Public MustOverride Function CommandUUID() As System.Guid
    Public MustOverride Function EnglishCommandName() As String
    Public MustOverride Function RunCommand(ByVal context As IRhinoCommandContext) As IRhinoCommand.result
  End Class

  Public Class MRhinoApp
    ' Rhino would run the RhinoScript macro here; the stand-in prints it as it is.
    Public Function RunScript(ByVal script As String, ByVal echo As Integer) As Boolean
      Console.WriteLine(script)
      Return True
    End Function
  End Class

  Public Class RhUtil
    Private Shared ReadOnly m_App As New MRhinoApp()

    Public Shared Function RhinoApp() As MRhinoApp
      Return m_App
    End Function
  End Class

End Namespace
