' Builds and sends an HTML email that reports backup status. sendMail first calls View, which
' loads the recipient and SMTP settings from the first row of EmailSetting.xml, found in the
' folder held by lstSettingFiles, into the properties. If View fails, no mail is built and
' sendMail returns False. Otherwise each row of the passed table becomes a numbered HTML table
' row, the mail goes to and from the alert address, and SmtpClient sends it. Exceptions are logged
' through Error_Handler_File and returned as False rather than thrown.
Imports System.Net.Mail
Imports System.IO
Imports System.Xml
Public Class SendEMail

    ''' <summary>
    ''' Field initializers run when the object is constructed, so this path and the XML path below
    ''' use the value lstSettingFiles holds at that moment, not any later one.
    ''' </summary>
    Private lsSettingPath As String = lstSettingFiles
    Private _XMLPath As String = lstSettingFiles & "\EmailSetting.xml"
    ''' <summary>
    ''' The DNS lookup runs in the constructor. If it fails, the exception escapes New, outside the
    ''' Try blocks of the methods.
    ''' </summary>
    Private ipaddr As String = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName).AddressList(0).ToString
    Private Xs As New XmlWriterSettings
    Private Xw As XmlWriter
    Private _alerttoemail As String
    Private _cc As String
    Private _bcc As String
    Private _smtpserver As String
    Private _smtpusername As String
    Private _smtppassword As String
    Private _servername As String
    Private _Port As Integer
    ''' <summary>
    ''' The parameter of sendMail is also named dt and shadows this field inside that method.
    ''' </summary>
    Public dt As New DataTable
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
    Public Property Port() As Integer
        Get
            Return _Port
        End Get
        Set(ByVal value As Integer)
            _Port = value
        End Set
    End Property

    ''' <summary>
    ''' View reads only the first row of the first table. A missing column, a missing table, or a
    ''' DBNull that cannot convert to String throws, and the Catch turns that into False.
    ''' </summary>
    Public Function View() As Boolean
        Dim ds As New DataSet
        Try

            If File.Exists(_XMLPath) Then
                ds.ReadXml(_XMLPath)
                If Not ds Is Nothing Then
                    If Not ds.Tables Is Nothing Then
                        If ds.Tables(0).Rows.Count > 0 Then
                            Alerttoemail = ds.Tables(0).Rows(0)("alertemail")
                            CC = ds.Tables(0).Rows(0)("cc")
                            BCC = ds.Tables(0).Rows(0)("bcc")
                            Smtpserver = ds.Tables(0).Rows(0)("smtpserver")
                            Smtpusername = ds.Tables(0).Rows(0)("smtpusername")
                            Smtppassword = ds.Tables(0).Rows(0)("smtpuserpassword")
                            ' Port is overwritten only when the value is non-empty. An empty port
                            ' keeps the earlier value, which is 0 on a new instance.
                            If Not String.IsNullOrEmpty(ds.Tables(0).Rows(0)("port")) Then
                                ' Convert.ToInt16 only accepts values up to 32767. A value such as
                                ' 40000 overflows, the Catch returns False, and sendMail sends
                                ' nothing.
                                Port = Convert.ToInt16(ds.Tables(0).Rows(0)("port"))
                            End If
                        End If
                    End If
                End If
                ' View returns True whenever the file parses, even with zero rows. The properties
                ' then keep their previous values, possibly empty.
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Error_Handler_File("View settings", ex.StackTrace, ex.Message, Err.Number.ToString)
            Return False
        Finally
            ds = Nothing
        End Try
    End Function

    Public Function sendMail(ByVal dt As DataTable) As Boolean
        Dim objNewMail As New MailMessage
        Dim lsEmailString As String
        Dim lsHTMLString As String
        ' i numbers the rows from 1 in the "Sr No" column.
        Dim i As Integer = 1
        Try
            If View() Then
                lsEmailString = String.Empty
                lsEmailString = lsEmailString & "<html><head>"
                lsEmailString = lsEmailString & "<title></title>"
                lsEmailString = lsEmailString & "</head>"
                lsEmailString = lsEmailString & "<body><Font face=""tahoma"" size=""2"">"
                lsEmailString = lsEmailString & "<br>"
                lsEmailString = lsEmailString & "Server:" & My.Computer.Name
                lsEmailString = lsEmailString & "<br><br>"
                lsEmailString = lsEmailString & "Online Backup Status:"
                lsEmailString = lsEmailString & "<br /><br />"
                lsEmailString = lsEmailString & "<Table Border=1 cellspacing=0>"
                lsEmailString = lsEmailString & "<tr>"
                lsEmailString = lsEmailString & "<td><Font face=""tahoma"" size=""1.5"">" & "Sr No" & "</font></td>"
                lsEmailString = lsEmailString & "<td><Font face=""tahoma"" size=""1.5"">" & "File Name" & "</font></td>"
                lsEmailString = lsEmailString & "<td><Font face=""tahoma"" size=""1.5"">" & "Created Date" & "</font></td>"
                lsEmailString = lsEmailString & "<td><Font face=""tahoma"" size=""1.5"">" & "Uploaded Date" & "</font></td>"
                lsEmailString = lsEmailString & "<td><Font face=""tahoma"" size=""1.5"">" & "Deleted Date" & "</font></td>"
                lsEmailString = lsEmailString & "<td><Font face=""tahoma"" size=""1.5"">" & "Status" & "</font></td>"
                lsEmailString = lsEmailString & "</tr>"
                ipaddr = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName).AddressList(0).ToString
                ' An empty table still produces a mail that contains only the header row.
                If dt.Rows.Count > 0 Then
                    For Each dr As DataRow In dt.Rows
                        lsEmailString = lsEmailString & "<tr>"
                        ' Empty upload or delete dates are replaced with &nbsp; so the cell is not
                        ' left empty. Field values are inserted into the HTML as they are.
                        lsHTMLString = "<td><Font face=""tahoma"" size=""1.5"">" & i.ToString() & "</Font></td>" + _
                                       "<td><Font face=""tahoma"" size=""1.5"">" & dr("FileName").ToString & "</Font></td>" + _
                                       "<td><Font face=""tahoma"" size=""1.5"">" & dr("Created_Date").ToString & "</Font></td>" + _
                                       "<td><Font face=""tahoma"" size=""1.5"">" & IIf(String.IsNullOrEmpty(dr("Uploaded_Date").ToString), "&nbsp;", dr("Uploaded_Date").ToString) & "</Font></td>" + _
                                       "<td><Font face=""tahoma"" size=""1.5"">" & IIf(String.IsNullOrEmpty(dr("Deleted_Date").ToString), "&nbsp;", dr("Deleted_Date").ToString) & "</font></td>" + _
                                       "<td><Font face=""tahoma"" size=""1.5"">" & dr("Status").ToString & "</font></td>"
                        lsEmailString = lsEmailString & lsHTMLString & "</tr>"
                        i = i + 1
                    Next
                End If
                lsEmailString = lsEmailString & "</Table>"
                lsEmailString = lsEmailString & "<br><br><br><br>This alert has been generated by Automated schedule FTP from Example Software. For more information please visit <a href=""http://www.examplesoftware.example"">www.examplesoftware.example</a>"
                lsEmailString = lsEmailString & "</font></body>"
                lsEmailString = lsEmailString & "</html>"
                ' Mail is sent only when an alert address is set. When it is not, the method still
                ' returns True. The same address serves as both sender and recipient.
                If Len(Alerttoemail) > 0 Then
                    objNewMail.From = New MailAddress(Alerttoemail)
                    objNewMail.To.Add(Alerttoemail)
                    ' MailAddressCollection.Add accepts a comma-separated list, so CC and BCC may
                    ' each name several addresses.
                    If CC <> "" Then
                        objNewMail.CC.Add(CC)
                    End If
                    If BCC <> "" Then
                        objNewMail.Bcc.Add(BCC)
                    End If
                    objNewMail.Subject = My.Computer.Name & " Backup Status at " & DateTime.Now.ToString
                    objNewMail.Body = lsEmailString
                    objNewMail.IsBodyHtml = True
                    Using objSMTP As New SmtpClient(Smtpserver)
                        ' SmtpClient rejects a port of zero or less. A Port left at 0 by an empty
                        ' setting therefore throws here, and the Catch below returns False.
                        objSMTP.Port = Port
                        objSMTP.Credentials = New System.Net.NetworkCredential(Smtpusername, Smtppassword)
                        ' SSL is switched on only for port 587. With any other port, including
                        ' 465, the client sends without SSL.
                        If Port = 587 Then
                            objSMTP.EnableSsl = True
                        End If
                        objSMTP.Send(objNewMail)
                    End Using
                End If
                ' The address is cleared after each run. The next call still works because View
                ' reloads it from the file.
                Alerttoemail = String.Empty
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Error_Handler_File("email Class", ex.StackTrace, ex.Message, Err.Number.ToString)
            Return False
        Finally
            ' The Finally block disposes the message on every path, including when View fails and
            ' nothing was sent.
            objNewMail.Dispose()
            objNewMail = Nothing
        End Try
    End Function
End Class
