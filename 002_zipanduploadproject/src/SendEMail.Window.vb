Imports System.Net
Imports System.Net.Mail

''' <summary>
''' The window's members of SendEMail, whose settings part is 001's SendEMail.vb: a test mail, and
''' saving the e-mail settings into Setting.xml, the file that View and the service read.
''' </summary>
Partial Public Class SendEMail
    Public dtTable As DataTable

    ''' <summary>
    ''' Writes dtTable, the settings row, to Setting.xml. Returns "" when saved, else the error text.
    ''' </summary>
    Public Function Update() As String
        Try
            Dim dsSettings As New DataSet("Settings")
            dtTable.TableName = "Setting"
            dsSettings.Tables.Add(dtTable)
            dsSettings.WriteXml(_XMLPath)
            Return ""
        Catch ex As Exception
            Error_Handler_File("Update settings", ex.StackTrace, ex.Message, Err.Number.ToString())
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Sends one plain mail through smtpServer. Returns "" when it went out, else the error text.
    ''' </summary>
    Public Function SendTestMail(ByVal fromAddress As String, ByVal subject As String, ByVal body As String, ByVal toAddress As String, ByVal ccAddress As String, ByVal bccAddress As String, ByVal smtpServer As String, ByVal smtpUser As String, ByVal smtpPassword As String) As String
        Try
            Using objMM As New MailMessage(fromAddress, toAddress, subject, body)
                If ccAddress <> "" Then objMM.CC.Add(ccAddress)
                If bccAddress <> "" Then objMM.Bcc.Add(bccAddress)
                Using newClient As New SmtpClient(smtpServer)
                    newClient.Credentials = New NetworkCredential(smtpUser, smtpPassword)
                    newClient.Send(objMM)
                End Using
            End Using
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
End Class
