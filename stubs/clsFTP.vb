' Stand-in for the outside clsFTP class that no registry serves: only the members the window calls,
' handing the work on to the FluentFTP package. Remote paths such as \\backup\daily become the
' server's /backup/daily.
Imports System.Text.RegularExpressions
Imports FluentFTP

Public Class clsFTP
    Private _client As FtpClient

    Public Property RemoteHost As String
    Public Property RemoteUser As String
    Public Property RemotePassword As String
    Public Property RemotePath As String

    ''' <summary>
    ''' Logs in with RemoteHost, RemoteUser and RemotePassword; a refusal throws with the server's
    ''' reply.
    ''' </summary>
    Public Function Login() As Boolean
        If _client Is Nothing OrElse Not _client.IsConnected Then
            _client = New FtpClient(RemoteHost, RemoteUser, RemotePassword)
            _client.Connect()
        End If
        Return _client.IsConnected
    End Function

    Private Function ServerPath(ByVal path As String) As String
        Login()
        Return Regex.Replace(path.Replace("\", "/"), "/{2,}", "/")
    End Function

    Public Function ChangeDirectory(ByVal path As String) As Boolean
        Dim target As String = ServerPath(path)
        If Not _client.DirectoryExists(target) Then Return False
        _client.SetWorkingDirectory(target)
        Return True
    End Function

    Public Function CreateDirectory(ByVal path As String) As Boolean
        Dim target As String = ServerPath(path)
        Return _client.CreateDirectory(target, False)
    End Function

    Public Sub CloseConnection()
        If _client IsNot Nothing Then _client.Dispose()
        _client = Nothing
    End Sub
End Class
