''' <summary>
''' Folders the VB test projects use: the repository's top folder, and removing the fresh folders a test made.
''' Shared by the VB test projects (linked into them).
''' </summary>
Public Module TestFolders

    ''' <summary>The first folder above the test's binaries that holds stubs/SymerenBackend.</summary>
    Public Function RepoRoot() As String
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until dir Is Nothing OrElse Directory.Exists(Path.Combine(dir.FullName, "stubs", "SymerenBackend"))
            dir = dir.Parent
        Loop
        If dir Is Nothing Then Throw New DirectoryNotFoundException("stubs/SymerenBackend not found above " & AppDomain.CurrentDomain.BaseDirectory)
        Return dir.FullName
    End Function

    ''' <summary>Deletes each folder with its contents; one that cannot be deleted is left.</summary>
    Public Sub DeleteFolders(ParamArray folders As String())
        For Each d In folders
            Try
                Directory.Delete(d, True)
            Catch
            End Try
        Next
    End Sub
End Module
