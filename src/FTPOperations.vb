Imports Renci.SshNet

Public Class FTPOperations

    ''' <summary>
    ''' Uploads a file by SFTP to gConfig's server, under its own name, into remoteDirectory.
    ''' On failure returns False with the error in message.
    ''' </summary>
    Public Shared Function Upload(fileName As String, remoteDirectory As String, ByRef message As String) As Boolean
        Try
            Using client As New SftpClient(gConfig.FTPServer, gConfig.FTPPort, gConfig.FTPUser, gConfig.FTPPassword)
                client.Connect()
                client.ChangeDirectory(remoteDirectory)
                Using stream = IO.File.OpenRead(fileName)
                    client.UploadFile(stream, IO.Path.GetFileName(fileName))
                End Using
            End Using
            Return True
        Catch ex As Exception
            message = ex.Message
            Return False
        End Try
    End Function

End Class
