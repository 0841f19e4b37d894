' Builds and sends an HTML backup-status email. View loads the recipient and SMTP settings from
' Setting.xml into the class properties. sendMail calls View before every send, then renders one
' table row for each DataRow of the table it is given and sends the message through SmtpClient.
' sendMail returns False when View fails or any exception is thrown, and errors are passed to
' Error_Handler_File.
Imports System.Security.Permissions
Imports System.Configuration
Imports System.IO
Imports System.Xml
Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Mail
Public Class SendEMail
    ''' <summary>
    ''' Built from the application's directory rather than the working directory, so the settings
    ''' file must sit next to the executable.
    ''' </summary>
    Private _XMLPath As String = My.Application.Info.DirectoryPath & "\Setting.xml"
    ''' <summary>
    ''' Evaluated when the instance is constructed; AddressList(0) is the first address the host
    ''' name resolves to, which may be IPv4 or IPv6.
    ''' </summary>
    Dim ipaddr As String = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName()).AddressList(0).ToString()
    Private Xs As New System.Xml.XmlWriterSettings()
    Private Xw As System.Xml.XmlWriter
    ''' <summary>
    ''' View fills these fields from the first settings row and sendMail reads them; they keep their
    ''' earlier values when the file has no rows.
    ''' </summary>
    Private _alerttoemail As String
    Private _cc As String
    Private _bcc As String
    Private _smtpserver As String
    Private _smtpusername As String
    Private _smtppassword As String

    Private _servername As String


    Public Property Alerttoemail() As String
        Get
            Return _alerttoemail
        End Get
        Set(ByVal value As String)
            _alerttoemail = value
        End Set
    End Property

    Public Property CC() As String
        Get
            Return _cc
        End Get
        Set(ByVal value As String)
            _cc = value
        End Set
    End Property

    Public Property BCC() As String
        Get
            Return _bcc
        End Get
        Set(ByVal value As String)
            _bcc = value
        End Set
    End Property

    Public Property Smtpserver() As String
        Get
            Return _smtpserver
        End Get
        Set(ByVal value As String)
            _smtpserver = value
        End Set
    End Property

    Public Property Smtpusername() As String
        Get
            Return _smtpusername
        End Get
        Set(ByVal value As String)
            _smtpusername = value
        End Set
    End Property

    Public Property Smtppassword() As String
        Get
            Return _smtppassword
        End Get
        Set(ByVal value As String)
            _smtppassword = value
        End Set
    End Property


    Public Property Servername() As String
        Get
            Return _servername
        End Get
        Set(ByVal value As String)
            _servername = value
        End Set
    End Property

    ''' <summary>
    ''' sendMail's parameter is also named dt and shadows this field, so the report is built from
    ''' the argument, not from this table.
    ''' </summary>
    Public dt As New Data.DataTable

    ''' <summary>
    ''' Copies the first row of the first table in the settings file into the properties. Returns
    ''' True whenever the file was read, even if it has no rows. A missing file, no tables, a
    ''' missing column, or a DBNull value that cannot convert to String throws; that error is
    ''' reported and the method returns False.
    ''' </summary>
    Function View() As Boolean
        Dim dssettings As New DataSet
        Try
            dssettings.ReadXml(_XMLPath)
            If (Not dssettings Is Nothing) Then
                If (Not dssettings.Tables Is Nothing) Then
                    If dssettings.Tables(0).Rows.Count > 0 Then

                        Servername = dssettings.Tables(0).Rows(0)("Servername")

                        Alerttoemail = dssettings.Tables(0).Rows(0)("alertemail")
                        CC = dssettings.Tables(0).Rows(0)("cc")
                        BCC = dssettings.Tables(0).Rows(0)("bcc")
                        Smtpserver = dssettings.Tables(0).Rows(0)("smtpserver")

                        Smtpusername = dssettings.Tables(0).Rows(0)("smtpusername")
                        ' The file column is smtpuserpassword, while the property is named
                        ' Smtppassword.
                        Smtppassword = dssettings.Tables(0).Rows(0)("smtpuserpassword")
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            Error_Handler_File("View settings", ex.StackTrace, ex.Message, Err.Number.ToString())
            Return False
        Finally
            dssettings = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Calls View before each send, so edits to Setting.xml take effect without a restart. Returns
    ''' True after a send, and also when no alert address is configured. Returns False when View
    ''' fails or when building or sending the message throws.
    ''' </summary>
    Function sendMail(ByVal dt As DataTable) As Boolean
        Dim objMM As New MailMessage
        Dim srNo As Integer

        ' srNo numbers the rows, so a three-row table shows 1, 2, 3 in the Sr No column.
        srNo = 1


        Try
            If View() Then
                Dim mailBody As String = String.Empty
                mailBody &= "<html><head>"
                mailBody &= "<title></title>"
                mailBody &= "</head>"
                mailBody &= "<body><Font face=""tahoma"" size=""2"">"
                mailBody &= "<br>"
                mailBody &= "Server:" & My.Computer.Name
                mailBody &= "<br><br>"
                mailBody &= "Online Backup Status:"
                mailBody &= "<br /><br />"
                mailBody &= "<Table Border=1 cellspacing=0>"
                mailBody &= "<tr>"
                mailBody &= "<td><Font face=""tahoma"" size=""1.5"">Sr No</font></td>"
                mailBody &= "<td><Font face=""tahoma"" size=""1.5"">File Name</font></td>"

                mailBody &= "<td><Font face=""tahoma"" size=""1.5"">Created Date</font></td>"
                mailBody &= "<td><Font face=""tahoma"" size=""1.5"">Uploaded Date</font></td>"
                mailBody &= "<td><Font face=""tahoma"" size=""1.5"">Deleted Date</font></td>"
                mailBody &= "<td><Font face=""tahoma"" size=""1.5"">Status</font></td>"

                mailBody &= "</tr>"
                ipaddr = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName()).AddressList(0).ToString()
                ' Serial numbers come from srNo and start at 1. An empty table still
                ' sends a header-only report.
                If (dt.Rows.Count > 0) Then

                    For Each dr As DataRow In dt.Rows
                        mailBody &= "<tr>"
                        ' Empty upload or deletion dates become &nbsp; so the cell still renders
                        ' with its border.
                        Dim rowCells As String = "<td><Font face=""tahoma"" size=""1.5"">" & srNo.ToString() & "</Font></td>" & "<td><Font face=""tahoma"" size=""1.5"">" & dr("FileName").ToString() & "</Font></td>" & "<td><Font face=""tahoma"" size=""1.5"">" & dr("Created_Date").ToString() & "</Font></td>" & "<td><Font face=""tahoma"" size=""1.5"">" & IIf(String.IsNullOrEmpty(dr("Uploaded_Date").ToString()), "&nbsp;", dr("Uploaded_Date").ToString()) & "</Font></td>" & "<td><Font face=""tahoma"" size=""1.5"">" & IIf(String.IsNullOrEmpty(dr("Deleted_Date").ToString()), "&nbsp;", dr("Deleted_Date").ToString()) & "</font></td>" & "<td><Font face=""tahoma"" size=""1.5"">" & dr("Status").ToString() & "</font></td>"
                        mailBody = mailBody & rowCells & "</tr>"
                        srNo += 1
                    Next
                End If
                mailBody &= "</Table>"
                mailBody &= "<br><br><br><br>This alert has been generated by Northwind Automated schedule FTP from Northwind Systems. For more information please visit <a href=""http://www.northwind.example"">www.northwind.example</a>"
                mailBody &= "</font></body>"
                mailBody &= "</html>"
                ' An empty alert address skips the send, but the method still returns True.
                If (Len(Alerttoemail) > 0) Then
                    With objMM
                        ' The single alert address serves as both sender and recipient.
                        .From = New MailAddress(Alerttoemail)
                        .To.Add(Alerttoemail)
                        If Not CC = "" Then
                            ' MailAddressCollection.Add accepts a comma-separated list, so cc and
                            ' bcc may each hold several addresses; a malformed one throws and ends
                            ' in the Catch.
                            .CC.Add(CC)
                        End If
                        If Not BCC = "" Then
                            .Bcc.Add(BCC)
                        End If
                        .Subject = My.Computer.Name & " Backup Status at " & System.DateTime.Now.ToString()
                        .Body = mailBody
                        .IsBodyHtml = True

                        ' Using disposes the client after Send. No port is set, so SmtpClient uses
                        ' its default.
                        Using newClient As New SmtpClient(Smtpserver)
                            newClient.Credentials = New System.Net.NetworkCredential(Smtpusername, Smtppassword)
                            newClient.Send(objMM)
                        End Using
                    End With
                End If
                ' Cleared after a successful pass; the next sendMail fills it again through View.
                Alerttoemail = String.Empty
                sendMail = True
                ' Exit Function inside Try still runs Finally, so the message is disposed on this
                ' path as well as on the error path.
                Exit Function

            End If
            ' Reached only when View returned False. Jumping to the end leaves sendMail
            ' unassigned, so it returns the default False.
            GoTo abort
        Catch ex As Exception
            ' Any failure, from building addresses to the SMTP send, lands here and makes the
            ' method return False.
            Error_Handler_File("email Class", ex.StackTrace, ex.Message, Err.Number.ToString())
            sendMail = False
            Exit Function
        Finally
            objMM.Dispose()
            objMM = Nothing

        End Try
abort:
    End Function


End Class
