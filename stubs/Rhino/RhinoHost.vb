' A stand-in for Rhino: loads a plug-in assembly, lists it, registers its commands and runs the
' command names typed on standard input, one a line.
Namespace RMA.Rhino

  Public Module RhinoHost

    Private Class CommandContext
      Implements IRhinoCommandContext
    End Class

    Public Function Main(ByVal args As String()) As Integer
      If args.Length <> 1 Then
        Console.Error.WriteLine("Usage: Rhino.exe <plug-in assembly>")
        Return 2
      End If
      Dim types As Type() = Assembly.LoadFrom(args(0)).GetTypes()
      For Each plugIn In Instances(Of MRhinoUtilityPlugIn)(types)
        ' Any value other than 1 makes this stub print an error and exit with code 1, whereas
        ' Rhino itself keeps running when a plug-in fails to load.
        If plugIn.OnLoadPlugIn() <> 1 Then
          Console.Error.WriteLine("Plug-in failed to load: " & plugIn.PlugInName())
          Return 1
        End If
        Console.WriteLine("Plug-in: " & plugIn.PlugInName() & " " & plugIn.PlugInVersion() & " " & plugIn.PlugInID().ToString("B"))
      Next
      For Each a In Instances(Of MRhinoPlugInAttributes)(types)
        Console.WriteLine("Organization: " & a.Organization())
        Console.WriteLine("Address: " & a.Address())
        Console.WriteLine("Country: " & a.Country())
        Console.WriteLine("Phone: " & a.Phone())
        Console.WriteLine("Fax: " & a.Fax())
        Console.WriteLine("Email: " & a.Email())
        Console.WriteLine("Website: " & a.Website())
        Console.WriteLine("UpdateURL: " & a.UpdateURL())
      Next
      Dim commands As New Dictionary(Of String, MRhinoScriptCommand)(StringComparer.OrdinalIgnoreCase)
      For Each rhinoCommand In Instances(Of MRhinoScriptCommand)(types)
        commands(rhinoCommand.EnglishCommandName()) = rhinoCommand
      Next
      Dim name As String = Console.ReadLine()
      While name IsNot Nothing
        Dim rhinoCommand As MRhinoScriptCommand = Nothing
        If commands.TryGetValue(name.Trim(), rhinoCommand) Then
          Console.WriteLine(rhinoCommand.RunCommand(New CommandContext()).ToString())
        Else
          Console.WriteLine("Unknown command: " & name)
        End If
        name = Console.ReadLine()
      End While
      Return 0
    End Function

    ' One instance of each class in the plug-in that Rhino would create as a T.
    Private Function Instances(Of T)(ByVal types As Type()) As List(Of T)
      Return types.Where(Function(x) Not x.IsAbstract AndAlso GetType(T).IsAssignableFrom(x)) _
                  .Select(Function(x) CType(Activator.CreateInstance(x), T)).ToList()
    End Function

  End Module

End Namespace
