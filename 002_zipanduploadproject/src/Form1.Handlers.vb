' Event handlers and helpers for a settings form that configures a scheduled FTP upload: the
' remote host and credentials, the local folder, the age filter in days, the daily upload hour and
' the e-mail alert settings. The form-level fields StrRemoteHost, StrRemoteUser, StrRemotePassword
' and StrRemotePath carry values between the handlers and clsFTP. Key/value settings live in the
' _dsXMLFTP table and are saved to _XMLFTPPath. The update log is kept in updatelog.xml in the
' startup folder. Each "update" button saves its settings first and then calls Startservice, which
' restarts or starts a Windows service through batch files.
Imports System.IO
Imports System.Threading
Imports System.Security.Principal
Imports System.configuration
Imports System.Data.SqlClient
Imports System.ServiceProcess
Imports System.Drawing.Bitmap
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Walks the backslash-separated path in txtremotefolder one segment at a time. It creates each
    ''' level that ChangeDirectory cannot enter. On the final segment it stores the path in
    ''' StrRemotePath and in the RemotePath setting. Returns False only when a CreateDirectory call
    ''' fails or an exception is thrown.
    ''' </summary>
    Private Function CreateRemoteFolder() As Boolean
        Dim ftp As New clsFTP
        Try
            ' For "out\daily" the segments are "out" and "daily". The loop then tries "\\out" and
            ' after that "\\out\daily", so parent folders exist before their children are created.
            Dim Folderpath As String() = txtremotefolder.Text.ToString().Split("\")
            Dim createpath As String = ""
            ftp.RemoteHost = StrRemoteHost
            ftp.RemoteUser = StrRemoteUser
            ftp.RemotePassword = StrRemotePassword
            If Folderpath.Length > 0 Then
                For j As Integer = 0 To Folderpath.Length - 1
                    If createpath <> String.Empty Then
                        createpath = createpath & "\"
                    End If
                    createpath = createpath & Folderpath(j).ToString()
                    ' Each cumulative path gets a leading double backslash, the same prefix that
                    ' is stored in the RemotePath setting.
                    If Not ftp.ChangeDirectory("\\" & createpath) Then
                        If ftp.CreateDirectory("\\" & createpath.Trim) Then
                            ' Only creating the last segment saves the path and shows the success
                            ' message. Intermediate segments that are created just let the loop
                            ' continue.
                            If (j = (Folderpath.Length - 1)) Then
                                StrRemotePath = txtremotefolder.Text.Trim
                                ftp.RemotePath = "\\" & StrRemotePath
                                Update_ftpsettings("RemotePath", "\\" & StrRemotePath)

                                MessageBox.Show("Directory created Successfully", sAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Return True
                            End If
                        Else
                            MessageBox.Show("Cannot create directory", sAppName, MessageBoxButtons.OK)
                            Return False
                        End If
                    End If
                Next
            Else
                If ftp.CreateDirectory("\\" & txtremotefolder.Text.Trim) Then
                    StrRemotePath = txtremotefolder.Text.Trim
                    ftp.RemotePath = "\\" & StrRemotePath
                    Update_ftpsettings("RemotePath", "\\" & StrRemotePath)
                    txtremotefolder.Text = StrRemotePath.ToString.Replace("\\", "").ToString.Trim
                    MessageBox.Show("Directory created Successfully", sAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return True
                End If
            End If
            ' Reached when the final segment already existed. The method then returns True without
            ' changing StrRemotePath, the RemotePath setting or the message box.
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
            Return False
        Finally
            ' Runs on every exit path, including the early Returns and the Catch, so the FTP
            ' connection is closed whatever the outcome.
            ftp.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Adds six string columns to the shared table dt. A second call would try to add duplicate
    ''' column names, and that exception is logged instead of raised.
    ''' </summary>
    Sub createdatatable()
        Try
            dt.Columns.Add(New DataColumn("Colfname", Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("Coldate", Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("Colsize", Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("Colupddate", Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("Coldel", Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("Colstatus", Type.GetType("System.String")))
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub

    Private Sub btclear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btclear.Click
        Try
            txtlocalpath.Clear()
            txtremotefolder.Clear()
            cmbdays.SelectedIndex = -1
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a dataset "Files" with one table "File" whose columns match the fields
    ''' LoadLogFromFile binds to the grid. The first column is file_id.
    ''' </summary>
    Private Sub CreateUpdateLog()
        Try
            updateLogDS = New DataSet("Files")
            updateLogTable = New DataTable("File")
            updateLogTable.Columns.Add("file_id", Type.GetType("System.String"))
            updateLogTable.Columns.Add("FileName", Type.GetType("System.String"))
            updateLogTable.Columns.Add("Created_Date", Type.GetType("System.String"))
            updateLogTable.Columns.Add("Uploaded_Date", Type.GetType("System.String"))
            updateLogTable.Columns.Add("Deleted_Date", Type.GetType("System.String"))
            updateLogTable.Columns.Add("Status", Type.GetType("System.String"))
            updateLogDS.Tables.Add(updateLogTable)
            ' Writes to the same startup-folder path that LoadLogFromFile and btnClearLog_Click
            ' read, and replaces any existing file.
            updateLogDS.WriteXml(Application.StartupPath & "\updatelog.xml")
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Reloads updatelog.xml into updateLogDS and updateLogTable and binds the first table to
    ''' dglog. It does nothing when the file is missing or holds no tables.
    ''' </summary>
    Private Sub LoadLogFromFile()
        If File.Exists(Application.StartupPath & "\updatelog.xml") Then
            updateLogDS = New DataSet("Files")
            updateLogDS.ReadXml(Application.StartupPath & "\updatelog.xml")
            If updateLogDS.Tables.Count > 0 Then
                updateLogTable = updateLogDS.Tables(0)
                ' Clearing DataSource before assigning the new table forces the grid to rebind,
                ' even though the table object was just replaced.
                dglog.DataSource = Nothing
                dglog.DataSource = updateLogTable
                With dglog
                    ' Hides the first column, which holds file_id when the file was written by
                    ' CreateUpdateLog.
                    .Columns(0).Visible = False
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the Value of the row whose Key equals key1 and saves the whole settings dataset with
    ''' its schema. If no row has that key, Item(0) throws, the error is logged and nothing is
    ''' written.
    ''' </summary>
    Public Sub update_ftpsettings(ByVal key1 As String, ByVal val1 As String)
        Try
            Dim dvFTP As DataView
            If Not _dsXMLFTP Is Nothing Then
                If Not _dsXMLFTP.Tables Is Nothing Then
                    dvFTP = _dsXMLFTP.Tables(0).DefaultView
                    If _dsXMLFTP.Tables(0).Rows.Count > 0 Then
                        ' The filter stays on the shared DefaultView after this call.
                        ' btupd_Click_1 sets its own filter on the same view before each lookup.
                        dvFTP.RowFilter = "Key= '" & key1 & "'"
                        dvFTP.Item(0).Item("Value") = val1
                        _dsXMLFTP.WriteXml(_XMLFTPPath, XmlWriteMode.WriteSchema)
                    End If
                End If
            End If
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the log grid on every timer tick, so rows that change in updatelog.xml show up
    ''' without user action. btnClearLog_Click disables this timer while it rewrites the file.
    ''' </summary>
    Private Sub Timer1_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Timer1.Elapsed
        Try
            LoadLogFromFile()
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub

    Private Sub btretest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btretest.Click
        Try
            TestFTP()
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Requires a local path and a day count. It creates the remote folder when one is typed, then
    ''' saves LocalPath, Created_Within and Upload_Time. After that it recomputes the next upload
    ''' time and restarts the service.
    ''' </summary>
    Private Sub btreupdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btreupdate.Click
        Try
            If txtlocalpath.Text.Trim = String.Empty Then
                MessageBox.Show("Local Folder Path cannot be blank", sAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtlocalpath.Focus()
                Exit Sub
            End If
            If cmbdays.Text.Trim = String.Empty Then
                MessageBox.Show("Please Select Valid Days", sAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' An empty remote folder box leaves the stored RemotePath unchanged. A failed creation
            ' also skips saving it, but the remaining settings are still saved.
            If txtremotefolder.Text <> String.Empty Then
                If CreateRemoteFolder() Then
                    StrRemotePath = "\\" & txtremotefolder.Text.Trim
                    Update_ftpsettings("RemotePath", StrRemotePath)
                End If
            End If
            StrLocalPath = txtlocalpath.Text.Trim
            Update_ftpsettings("LocalPath", StrLocalPath)
            created_within = cmbdays.Text.Trim
            Update_ftpsettings("Created_Within", created_within)
            ' UploadTime must be assigned before UpdNextUpload runs, because that method reads the
            ' field to build the time.
            UploadTime = cmbUploadTime.Text
            Update_ftpsettings("Upload_Time", UploadTime)
            UpdNextUpload()
            Startservice()
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Computes the next occurrence of the hour in UploadTime and writes it into the UploadTime
    ''' column of the first row of the XML at lsNextUploadPath. The file must already hold a table
    ''' with at least one row; otherwise the error is logged.
    ''' </summary>
    Private Sub UpdNextUpload()
        Try
            Dim uploadTimeToday As String
            uploadTimeToday = CType(Now.Date, String)

            Dim ds As DataSet
            ds = New DataSet
            ' Converting Now.Date to a string gives today's date without a time part, because the
            ' time is midnight. Appending " 14:00:00" for an UploadTime of "14" gives today at
            ' 14:00.
            uploadTimeToday = uploadTimeToday + " " + UploadTime + ":00:00"
            Dim nextupload As DateTime
            ' At 09:00, an hour of 14 gives today at 14:00. At 15:30 the time has passed, so
            ' AddDays(1) gives tomorrow at 14:00. An exact match with Now also moves to tomorrow.
            If CType(uploadTimeToday, DateTime) > Now Then
                nextupload = CType(uploadTimeToday, DateTime)
            Else
                nextupload = CType(uploadTimeToday, DateTime).AddDays(1)
            End If
            ds.ReadXml(lsNextUploadPath)
            ' Only the first row is updated, and the file is rewritten without a schema.
            ds.Tables(0).Rows(0).Item("UploadTime") = nextupload
            ds.WriteXml(lsNextUploadPath, System.Data.XmlWriteMode.IgnoreSchema)
            ds = Nothing
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Starts or restarts the service only when the current user is in the Administrators role. A
    ''' running service is restarted after a Yes confirmation. A stopped service is started straight
    ''' away, and any other status leaves the service alone.
    ''' </summary>
    Private Sub Startservice()
        Try
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Dim principal As WindowsPrincipal
            ' If the thread principal is not a WindowsPrincipal, this cast throws and the outer
            ' Catch logs the error.
            principal = CType(Thread.CurrentPrincipal, WindowsPrincipal)
            If principal.IsInRole(WindowsBuiltInRole.Administrator) Then
                Try
                    Dim oServicesController As New ServiceController("Pulse Automated schedule FTP")
                    If oServicesController.Status = ServiceControllerStatus.Running Then
                        If MessageBox.Show("Settings Updated.Click Yes to Restart Service", sAppName, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                            ' Shell is called with Wait set to False, so the batch file runs in
                            ' the background. The fixed five-second sleep is the only gap between
                            ' the stop script and the start script.
                            Shell(My.Application.Info.DirectoryPath & "\" & "Stop Service.bat", AppWinStyle.Hide, False)
                            Thread.Sleep(5000)
                            Shell(My.Application.Info.DirectoryPath & "\" & "Start Service.bat", AppWinStyle.Hide, False)
                        Else
                            Exit Sub
                        End If
                    ElseIf oServicesController.Status = ServiceControllerStatus.Stopped Then
                        ' The stopped case shows its message before launching the start script,
                        ' and it asks no question.
                        MessageBox.Show("Setting updated", sAppName)
                        Shell(My.Application.Info.DirectoryPath & "\" & "Start Service.bat", AppWinStyle.Hide, False)
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message, sAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            Else
                MessageBox.Show("You should have Administrator rights to run this service", sAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Cursor.Current = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the alert fields and sends a test message with the typed settings. SendTestMail
    ''' returns an empty string on success and error text otherwise. Only after a successful send
    ''' does the user get the option to save.
    ''' </summary>
    Private Sub btnTestEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestEmail.Click
        Try
            If DataValid() Then
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                Dim objSendMail As New SendEMail()
                ' txtTo.Text is passed twice, once as the first argument and once after the
                ' message body.
                Dim strMessage As String = objSendMail.SendTestMail(txtTo.Text, "Test Mail", "Please don't reply this is a test e-mail", txtTo.Text, txtCC.Text, txtBcc.Text, txtSMTP.Text, txtUserName.Text, txtEmailPwd.Text)
                If strMessage = "" Then
                    MessageBox.Show("Email has been sent successfully", sAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(strMessage, sAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txtTo.Focus()
                    Exit Sub
                End If


                Cursor.Current = System.Windows.Forms.Cursors.Default

                If MessageBox.Show("Do you want to save these settings? ", sAppName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' Calls the update handler directly with Nothing for sender and e. The handler
                    ' ignores both, so this runs the same save-and-restart path as clicking the
                    ' button.
                    btnEmailUpdate_Click(Nothing, Nothing)
                End If
            End If
        Catch ex As Exception
            Cursor.Current = System.Windows.Forms.Cursors.Default
            MessageBox.Show(ex.Message.ToString)
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub

    Private Sub btnEmailUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEmailUpdate.Click
        Try

            ' A fresh table on every save means addcolumn never meets existing columns and the
            ' table holds exactly one row.
            dtEmail = New DataTable

            addcolumn()
            assignvalues()

            ' The service is restarted only when Update returns an empty string. Any other text is
            ' the error to show.
            Dim strMessage As String = ObjSetting.Update()
            If strMessage = "" Then
                Startservice()
            Else
                MessageBox.Show(strMessage, sAppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Defines seven columns by name only, which leaves them with the default String data type. The
    ''' names must match the keys assignvalues writes.
    ''' </summary>
    Private Sub addcolumn()

        dtEmail.Columns.Add("servername")
        dtEmail.Columns.Add("alertemail")
        dtEmail.Columns.Add("CC")
        dtEmail.Columns.Add("BCC")
        dtEmail.Columns.Add("smtpserver")
        dtEmail.Columns.Add("smtpusername")
        dtEmail.Columns.Add("smtpuserpassword")

    End Sub

    ''' <summary>
    ''' Fills a single row from the e-mail text boxes and hands the table to ObjSetting, whose
    ''' Update call in btnEmailUpdate_Click persists it. The servername column always gets the
    ''' literal "ServerName".
    ''' </summary>
    Private Sub assignvalues()
        Dim dr As DataRow
        dr = dtEmail.NewRow()

        dr("servername") = "ServerName"
        dr("alertemail") = txtTo.Text
        dr("CC") = txtCC.Text
        dr("BCC") = txtBcc.Text
        dr("smtpserver") = txtSMTP.Text
        dr("smtpusername") = txtUserName.Text
        dr("smtpuserpassword") = txtEmailPwd.Text

        dtEmail.Rows.Add(dr)

        ' ObjSetting keeps a reference to this table. Its Update call has to run after this
        ' assignment.
        ObjSetting.dtTable = dtEmail

    End Sub

    ''' <summary>
    ''' Checks the fields in screen order and stops at the first problem, focusing that box. If an
    ''' exception is thrown, the empty Catch lets the function end with the Boolean default of
    ''' False.
    ''' </summary>
    Private Function DataValid() As Boolean
        Dim objRegex As Regex
        Try
            objRegex = New Regex("\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*")
            If txtTo.Text = String.Empty Then
                MessageBox.Show("Alert to email cannot be blank", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtTo.Focus()
                Return False
            ElseIf Not objRegex.IsMatch(txtTo.Text) Then
                MessageBox.Show("Please enter valid Email id", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtTo.Focus()
                Return False
            End If
            ' CC and BCC are optional. They are checked against the same pattern only when not
            ' empty.
            If txtCC.Text <> String.Empty Then
                If Not objRegex.IsMatch(txtCC.Text) Then
                    MessageBox.Show("Please enter valid Email id", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtCC.Focus()
                    Return False
                End If
            End If
            If txtBcc.Text <> String.Empty Then
                If Not objRegex.IsMatch(txtBcc.Text) Then
                    MessageBox.Show("Please enter valid Email id", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtBcc.Focus()
                    Return False
                End If
            End If

            If txtSMTP.Text = String.Empty Then
                MessageBox.Show("SMTP server cannot be blank", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtSMTP.Focus()
                Return False
            End If
            If txtUserName.Text = String.Empty Then
                MessageBox.Show("User Name cannot be blank", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtUserName.Focus()
                Return False
            End If
            If txtEmailPwd.Text = String.Empty Then
                MessageBox.Show("Password cannot be blank", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtEmailPwd.Focus()
                Return False
            End If
            Return True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Removes every row whose Status is "Deleted" from updatelog.xml, saves the file and refreshes
    ''' the grid. The timer is off during the rewrite so a tick cannot reload the file halfway
    ''' through.
    ''' </summary>
    Private Sub btnClearLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearLog.Click
        Try
            Dim file_path As String = Application.StartupPath & "\updatelog.xml"
            Dim rowIndex As Integer
            Dim updds As DataSet
            Dim done As Boolean
            If File.Exists(file_path) Then
                Timer1.Enabled = False
                rowIndex = 0
                updds = New DataSet
                updds.ReadXml(file_path)
                ' The index only advances when a row is kept. For statuses Deleted, Uploaded,
                ' Deleted: row 0 is removed, Uploaded moves to index 1, and the last row is
                ' removed when the index equals the count of 1. An empty table makes Rows(0)
                ' throw, which the Catch handles.
                While Not done
                    If updds.Tables(0).Rows(rowIndex)("Status") = "Deleted" Then
                        updds.Tables(0).Rows.RemoveAt(rowIndex)
                    Else
                        rowIndex = rowIndex + 1
                    End If
                    If rowIndex = updds.Tables(0).Rows.Count Then
                        done = True
                    End If
                End While
                ' Writes without a schema, the same way UpdNextUpload saves its file.
                updds.WriteXml(file_path, XmlWriteMode.IgnoreSchema)
                updds.Dispose()
                LoadLogFromFile()
                Timer1.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString)
            ' Turns the timer back on after a failure, so the periodic grid refresh resumes even
            ' if the cleanup stopped partway.
            Timer1.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Requires host, user id and password, judged after trimming. It copies them and the remote
    ''' folder into the shared fields that CheckLogin reads.
    ''' </summary>
    Private Sub bttest_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttest.Click
        If txthost.Text.Trim = String.Empty Then
            MessageBox.Show("Host Address cannot be blank", sAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            txthost.Focus()
            Exit Sub
        End If
        If txtuid.Text.Trim = String.Empty Then
            MessageBox.Show("User id cannot be blank", sAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtuid.Focus()
            Exit Sub
        End If
        If txtpwd.Text.Trim = String.Empty Then
            MessageBox.Show("Password cannot be blank", sAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtpwd.Focus()
            Exit Sub
        End If
        Try
            StrRemoteHost = txthost.Text
            StrRemoteUser = txtuid.Text
            StrRemotePassword = txtpwd.Text
            StrRemotePath = txtremotefolder.Text
            CheckLogin()
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the host, user name, password and remote path into the settings table with a single
    ''' write, then restarts the service.
    ''' </summary>
    Private Sub btupd_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btupd.Click
        ' These checks compare the text without trimming, unlike bttest_Click_1.
        If txthost.Text = String.Empty Then
            MessageBox.Show("Please Provide Host Address", sAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If txtuid.Text = String.Empty Then
            MessageBox.Show("Please Provide Valid User id", sAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If txtpwd.Text = String.Empty Then
            MessageBox.Show("Please Provide Valid Password", sAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            StrRemoteHost = txthost.Text
            StrRemoteUser = txtuid.Text
            StrRemotePassword = txtpwd.Text

            StrRemotePath = txtremotefolder.Text
            Dim dvXML As DataView
            If Not _dsXMLFTP Is Nothing Then
                If Not _dsXMLFTP.Tables Is Nothing Then
                    dvXML = _dsXMLFTP.Tables(0).DefaultView
                    If _dsXMLFTP.Tables(0).Rows.Count > 0 Then
                        ' Each filter must match a row, or Item(0) throws. Any values already
                        ' changed stay in memory only, because WriteXml is never reached.
                        dvXML.RowFilter = "Key='Host'"
                        dvXML.Item(0).Item("Value") = StrRemoteHost
                        dvXML.RowFilter = "Key='UserName'"
                        dvXML.Item(0).Item("Value") = StrRemoteUser
                        dvXML.RowFilter = "Key='Password'"
                        dvXML.Item(0).Item("Value") = StrRemotePassword
                        dvXML.RowFilter = "Key='RemotePath'"
                        dvXML.Item(0).Item("Value") = StrRemotePath
                        ' All four edits are saved together here, with the schema, to the same
                        ' file that update_ftpsettings writes.
                        _dsXMLFTP.WriteXml(_XMLFTPPath, XmlWriteMode.WriteSchema)
                    End If
                End If
            End If
            ' The service is restarted so it picks up the saved connection settings.
            Startservice()
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub

    Private Sub btclose_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btclose.Click
        ' Closes the whole application rather than only this form.
        Application.Exit()
    End Sub

    Private Sub Label26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label26.Click

    End Sub

    Private Sub Label14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label14.Click

    End Sub

    Private Sub Label12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label12.Click

    End Sub

    ''' <summary>
    ''' The link handlers share two helpers.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ActivatePulseSite()
    End Sub

    Private Sub Label44_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label44.Click

    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        ' The label that was clicked is passed to the helper.
        ActivateSupportEmail(LinkLabel2)
    End Sub

    Private Sub Label30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label30.Click

    End Sub

    Private Sub LinkLabel3_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        ActivateSupportEmail(LinkLabel3)
    End Sub

    Private Sub LinkLabel4_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked
        ActivatePulseSite()
    End Sub

    Private Sub LinkLabel5_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel5.LinkClicked
        ActivateSupportEmail(LinkLabel5)
    End Sub

    Private Sub LinkLabel6_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel6.LinkClicked
        ActivatePulseSite()
    End Sub

End Class
