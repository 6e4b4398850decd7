' Stand-in for one member of Visual Basic's run-time library that a job needs and that fails under Mono:
' My.Computer.FileSystem.DeleteFile(file, showUI, recycle), which Mono's FileSystemProxy hands to
' DeleteDirectory, so it throws "Could not find directory" and the file stays. My.Computer.FileSystem is
' this class: DeleteFile goes to FileIO.FileSystem.DeleteFile, which works here; each other member the
' program calls goes unchanged to the run-time's own FileSystemProxy.
Namespace My

    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property FileSystem As FileSystemStandIn
            Get
                Return New FileSystemStandIn(MyBase.FileSystem)
            End Get
        End Property
    End Class

    Friend Class FileSystemStandIn
        Private ReadOnly proxy As Microsoft.VisualBasic.MyServices.FileSystemProxy

        Public Sub New(proxy As Microsoft.VisualBasic.MyServices.FileSystemProxy)
            Me.proxy = proxy
        End Sub

        Public Sub DeleteFile(file As String, showUI As FileIO.UIOption, recycle As FileIO.RecycleOption)
            FileIO.FileSystem.DeleteFile(file, showUI, recycle)
        End Sub

        Public ReadOnly Property SpecialDirectories As Microsoft.VisualBasic.MyServices.SpecialDirectoriesProxy
            Get
                Return proxy.SpecialDirectories
            End Get
        End Property

        Public Sub CopyDirectory(sourceDirectoryName As String, destinationDirectoryName As String)
            proxy.CopyDirectory(sourceDirectoryName, destinationDirectoryName)
        End Sub

        Public Sub CreateDirectory(directory As String)
            proxy.CreateDirectory(directory)
        End Sub

        Public Sub DeleteDirectory(directory As String, showUI As FileIO.UIOption, recycle As FileIO.RecycleOption, onUserCancel As FileIO.UICancelOption)
            proxy.DeleteDirectory(directory, showUI, recycle, onUserCancel)
        End Sub

        Public Function DirectoryExists(directory As String) As Boolean
            Return proxy.DirectoryExists(directory)
        End Function

        Public Function FileExists(file As String) As Boolean
            Return proxy.FileExists(file)
        End Function

        Public Function GetName(path As String) As String
            Return proxy.GetName(path)
        End Function

        Public Function ReadAllText(file As String, encoding As System.Text.Encoding) As String
            Return proxy.ReadAllText(file, encoding)
        End Function

        Public Sub WriteAllText(file As String, text As String, append As Boolean)
            proxy.WriteAllText(file, text, append)
        End Sub

        Public Sub WriteAllText(file As String, text As String, append As Boolean, encoding As System.Text.Encoding)
            proxy.WriteAllText(file, text, append, encoding)
        End Sub
    End Class
End Namespace
