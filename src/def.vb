Public Module def
    Public gConfig As New cConfig
    Public gCxString As String
    Public tempDir As String

    ''' <summary>
    ''' Prepare un répertoire de travail pour l'application
    ''' </summary>
    Public Sub CreateTempDir()
        ' Same folder in the user's temp path on every run. Existing contents are kept.
        tempDir = IO.Path.Combine(IO.Path.GetTempPath(), "Shp1Data")
        If IO.Directory.Exists(tempDir) = False Then
            IO.Directory.CreateDirectory(tempDir)

        End If
    End Sub
End Module
