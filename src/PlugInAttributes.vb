''' <summary>
''' Supplies the vendor contact details Rhino reports for the plug-in. Each detail comes from an
''' override of the plug-in attributes base class.
''' </summary>
Public Class PlugInAttributes
    Inherits RMA.Rhino.MRhinoPlugInAttributes

    ''' <summary>
    ''' Every override here takes no input and returns the same constant on every call.
    ''' </summary>
    Public Overrides Function Address() As String
        Return "100 Example Street, Suite 1, Sampletown"
    End Function

    Public Overrides Function Country() As String
        Return "United States"
    End Function

    Public Overrides Function Email() As String
        Return "support@vendor.example"
    End Function

    Public Overrides Function Fax() As String
        Return ""
    End Function

    Public Overrides Function Organization() As String
        Return "Example Marine Software"
    End Function

    Public Overrides Function Phone() As String
        Return ""
    End Function

    Public Overrides Function UpdateURL() As String
        Return ""
    End Function

    Public Overrides Function Website() As String
        ' Given as a bare host with no scheme prefix.
        Return "www.vendor.example"
    End Function

End Class
