' Registers a Rhino utility plug-in and gives it a fixed identity: its ID, name and version.
' Construction and loading are left to the base class.
Imports System.Runtime.InteropServices
Imports System.Resources
Imports RMA.Rhino
Imports System.Windows.Forms

Public Class MonkeyScriptWrapperPlugin
    Inherits RMA.Rhino.MRhinoUtilityPlugIn

    Public Sub New()
        MyBase.New()
    End Sub


    Public Overrides Function PlugInID() As System.Guid
        ' This ID matches the suffix in the loader module's name. Changing it would make Rhino
        ' treat the plug-in as a different one.
        Return New Guid("{498171c5-b8eb-4b39-605d-219e33e20dec}")
    End Function

    Public Overrides Function PlugInName() As String
        Return "OrcaOffsetTable"
    End Function

    Public Overrides Function PlugInVersion() As String
        Return "1.07"
    End Function

    ''' <summary>
    ''' Passes the base result through unchanged, so the base class alone decides whether loading
    ''' succeeds.
    ''' </summary>
    Public Overrides Function OnLoadPlugIn() As Integer
        Return MyBase.OnLoadPlugIn()
    End Function


End Class
