' Stand-in for the outside Utilities.FTP.FTPclient class that no registry serves: only the members
' the services call, handing the work on to the FluentFTP package. Remote paths come as the window
' stores them (\\backup\daily); the Windows servers they were written for take backslashes, so
' they are turned into the server's / paths here.
Imports System.Text.RegularExpressions
Imports FluentFTP

Namespace Utilities.FTP
    Public Class FTPclient
        Private ReadOnly _host, _user, _password As String

        Public Sub New(ByVal host As String, ByVal user As String, ByVal password As String)
            _host = host
            _user = user
            _password = password
        End Sub

        Private Shared Function ServerPath(ByVal remotePath As String) As String
            Return Regex.Replace(remotePath.Replace("\", "/"), "/{2,}", "/")
        End Function

        Private Function Connect() As FluentFTP.FtpClient
            Dim client As New FluentFTP.FtpClient(_host, _user, _password)
            client.Connect()
            Return client
        End Function

        Public Function Upload(ByVal localFile As String, ByVal remotePath As String) As Boolean
            Using client As FluentFTP.FtpClient = Connect()
                Return client.UploadFile(localFile, ServerPath(remotePath)) = FtpStatus.Success
            End Using
        End Function

        Public Function FtpFileExists(ByVal remotePath As String) As Boolean
            Using client As FluentFTP.FtpClient = Connect()
                Return client.FileExists(ServerPath(remotePath))
            End Using
        End Function

        Public Function FtpDelete(ByVal remotePath As String) As Boolean
            Using client As FluentFTP.FtpClient = Connect()
                client.DeleteFile(ServerPath(remotePath))
                Return True
            End Using
        End Function

        Public Function GetFileSize(ByVal remotePath As String) As Long
            Using client As FluentFTP.FtpClient = Connect()
                Return client.GetFileSize(ServerPath(remotePath))
            End Using
        End Function
    End Class
End Namespace
