''' <summary>
''' Runs the load step at most once per process, using a module-level flag that LoadLibraries checks
''' and then sets.
''' </summary>
Public Module LibraryLoader_498171c5_b8eb_4b39_605d_219e33e20dec

    Private m_Loaded As Boolean = False

    Public Sub LoadLibraries()

        If m_Loaded Then
            Exit Sub
        End If

        m_Loaded = True
    End Sub

End Module
