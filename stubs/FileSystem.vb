' Stand-in for My.Computer.FileSystem, compiled into VP2SQL: Mono's DeleteFile with dialogs and
' the Recycle Bin throws DirectoryNotFoundException for a file that exists. This one asks to
' confirm, as the real one does, then deletes the file; a missing file throws
' FileNotFoundException and cancelling throws OperationCanceledException. The other members hand on to Microsoft.VisualBasic.FileIO.
Namespace My
    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property FileSystem As FileSystemStandIn
            Get
                Return New FileSystemStandIn
            End Get
        End Property
    End Class

    Friend Class FileSystemStandIn
        Public Function FileExists(file As String) As Boolean
            Return FileIO.FileSystem.FileExists(file)
        End Function

        Public Sub CopyFile(sourceFileName As String, destinationFileName As String, overwrite As Boolean)
            FileIO.FileSystem.CopyFile(sourceFileName, destinationFileName, overwrite)
        End Sub

        Public Sub DeleteFile(file As String)
            FileIO.FileSystem.DeleteFile(file)
        End Sub

        Public Sub DeleteFile(file As String, showUI As FileIO.UIOption, recycle As FileIO.RecycleOption)
            If Not IO.File.Exists(file) Then Throw New IO.FileNotFoundException(file)
            If MsgBox(file, MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "Supprimer le fichier") <> MsgBoxResult.Ok Then
                Throw New OperationCanceledException()
            End If
            IO.File.Delete(file)
        End Sub
    End Class
End Namespace
