' Windows form that keeps FTP connection settings read from a key/value XML file, lets the user
' pick a local folder and checks the FTP login. On load, GetFTPData fills the Str* and schedule
' properties, which are then copied into the text boxes and combo boxes. The alert e-mail fields
' come from ObjSetting, and Timer1 is started last. TestFTP and CheckLogin each build a fresh
' clsFTP from the current property values, not from the text boxes, and close it in Finally.
' Errors are logged through Module1.Error_Handler_File and not rethrown, so failures show only as
' message boxes or log entries.
Imports zipanduploadproject.clsFTP
Imports System.Data.OleDb
Imports System.IO
Imports System.Resources
Imports System.Data.SqlClient
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents colfile_id As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Colfilename As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Colcreated As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Coluploaded As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Coldel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Colstatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel4 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel5 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel6 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel7 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel8 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label

    ''' <summary>
    ''' Filled from the Created_Within key and shown as the text of cmbdays.
    ''' </summary>
    Public Property created_within() As String
        Get
            Return Me._Strcreated
        End Get
        Set(ByVal value As String)
            Me._Strcreated = value
        End Set
    End Property
    ''' <summary>
    ''' Declared As Object, but GetFTPData stores only strings here, taken with ToString from the
    ''' XML Value column.
    ''' </summary>
    Public Property StrRemoteHost() As Object
        Get
            Return Me._StrRemoteHost
        End Get
        Set(ByVal value As Object)
            Me._StrRemoteHost = value
        End Set
    End Property
    Public Property StrRemoteUser() As Object
        Get
            Return Me._StrRemoteUser
        End Get
        Set(ByVal value As Object)
            Me._StrRemoteUser = value
        End Set
    End Property
    Public Property StrRemotePassword() As Object
        Get
            Return Me._StrRemotePassword
        End Get
        Set(ByVal value As Object)
            Me._StrRemotePassword = value
        End Set
    End Property
    Public Property StrRemotePath() As Object
        Get
            Return Me._StrRemotePath
        End Get
        Set(ByVal value As Object)
            Me._StrRemotePath = value
        End Set
    End Property
    Public Property StrLocalPath() As Object
        Get
            Return Me._StrLocalPath
        End Get
        Set(ByVal value As Object)
            Me._StrLocalPath = value
        End Set
    End Property
    ''' <summary>
    ''' Filled from the Upload_Time key; Form1_Load looks for an exact match in the cmbUploadTime
    ''' entries.
    ''' </summary>
    Public Property UploadTime() As String
        Get
            Return Me._UploadTime
        End Get
        Set(ByVal value As String)
            Me._UploadTime = value
        End Set
    End Property
    Private Sub btselect_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        result = FolderBrowserDialog1.ShowDialog()
        If (result = DialogResult.OK) Then
        End If
    End Sub

    ''' <summary>
    ''' The XML's first table is read as Key/Value rows. Each RowFilter narrows the same view, and
    ''' Item(0) takes the first match. If a key has no row, Item(0) throws, the catch logs it, and
    ''' the keys read after it keep their earlier values.
    ''' </summary>
    Public Sub GetFTPData()
        Try
            Dim dv As System.Data.DataView
            ' Emptied first: ReadXml adds the file's rows after those of the last read, and the
            ' lookups below take the first match, so a reread would keep the old values.
            _dsXMLFTP.Clear()
            _dsXMLFTP.ReadXml(_XMLFTPPath)
            If _dsXMLFTP Is Nothing = False Then
                If _dsXMLFTP.Tables Is Nothing = False Then
                    dv = _dsXMLFTP.Tables(0).DefaultView
                    ' With no rows, nothing is assigned and every property keeps its current
                    ' value.
                    If _dsXMLFTP.Tables(0).Rows.Count > 0 Then
                        dv.RowFilter = "Key='Host'"
                        StrRemoteHost = dv.Item(0)("Value").ToString

                        dv.RowFilter = "Key='UserName'"
                        StrRemoteUser = dv.Item(0)("Value").ToString

                        dv.RowFilter = "Key='Password'"
                        StrRemotePassword = dv.Item(0)("Value").ToString

                        dv.RowFilter = "Key='RemotePath'"
                        ' Removes every doubled backslash and the outer spaces, so " up\\files "
                        ' becomes "upfiles".
                        StrRemotePath = dv.Item(0)("Value").ToString.Replace("\\", "").Trim

                        dv.RowFilter = "Key='LocalPath'"
                        StrLocalPath = dv.Item(0)("Value").ToString

                        dv.RowFilter = "Key='Created_Within'"
                        Me.created_within = dv.Item(0)("Value").ToString


                        dv.RowFilter = "Key='Upload_Time'"
                        UploadTime = dv.Item(0)("Value").ToString
                    End If
                End If
            End If

        Catch ex As Exception
            Module1.Error_Handler_File("GetFtpdata", ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub

    Protected Sub TestFTP()
        Dim objftp As clsFTP
        Try
            objftp = New clsFTP
            objftp.RemoteHost = StrRemoteHost
            objftp.RemoteUser = StrRemoteUser
            objftp.RemotePassword = StrRemotePassword
            If objftp.Login() Then
                ' Only a nonblank remote folder box triggers the directory check. The directory
                ' tried is StrRemotePath from the settings, not the text in the box.
                If txtremotefolder.Text.ToString.Trim <> String.Empty Then
                    If objftp.ChangeDirectory(StrRemotePath) Then
                        MessageBox.Show("Login successful")
                    Else
                        MessageBox.Show("Cannot find remote path. Please create it.", sAppName, MessageBoxButtons.OK)
                        txtremotefolder.Focus()
                    End If
                Else
                    MsgBox("Login successful")
                End If
            Else
                MessageBox.Show("FTP Login failed for the user", sAppName, MessageBoxButtons.OK)
                Module1.Error_Handler_File("TestFTP", "0", "FTP Login failed for the user", "0")
            End If
        Catch ex As Exception
            MessageBox.Show("Message from FTP Server was: " & ex.Message.ToString)
            Module1.Error_Handler_File("TestFTP", ex.StackTrace, ex.Message, Err.Number.ToString)
        Finally
            ' Runs on success, on a refused login and after an exception, so each test ends with
            ' the connection closed.
            objftp.CloseConnection()
        End Try

    End Sub
    ''' <summary>
    ''' Same login as TestFTP but without the directory step. Failures are logged under the name
    ''' TestFTP.
    ''' </summary>
    Private Sub CheckLogin()
        Dim objftp As clsFTP

        Try
            objftp = New clsFTP
            objftp.RemoteHost = StrRemoteHost
            objftp.RemoteUser = StrRemoteUser
            objftp.RemotePassword = StrRemotePassword

            If objftp.Login() Then
                MessageBox.Show("Login successful", sAppName, MessageBoxButtons.OK)
            Else
                MessageBox.Show("FTP Login failed for the user", sAppName, MessageBoxButtons.OK)
                Module1.Error_Handler_File("TestFTP", "0", "FTP Login failed for the user", "0")
            End If
        Catch ex As Exception
            MessageBox.Show("Message from FTP Server was: " & ex.Message.ToString)
            Module1.Error_Handler_File("TestFTP", ex.StackTrace, ex.Message, Err.Number.ToString)
        Finally
            objftp.CloseConnection()
        End Try

    End Sub
    ''' <summary>
    ''' Writes a start entry, rereads the XML so that changes on disk are used, then runs TestFTP.
    ''' TestFTP and GetFTPData catch their own errors, so this catch sees only errors thrown outside
    ''' them.
    ''' </summary>
    Private Sub Upload()
        Try
            Module1.Error_Handler_File("Upload Product Data", "Getting data from local database...", "", "")
            GetFTPData()
            TestFTP()
        Catch ex As Exception
            Module1.Error_Handler_File("Upload Product Data", ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Both are created fresh on every load, before LoadLogFromFile runs.
            updateLogDS = New DataSet("Files")
            updateLogTable = New DataTable("File")
            GetFTPData()
            LoadLogFromFile()
            ' Clone copies the columns updateLogTable has after LoadLogFromFile but none of its
            ' rows, so it must come after that call.
            emaillodtable = updateLogTable.Clone()
            emaillog.Tables.Add(emaillodtable)
            txthost.Text = StrRemoteHost
            txtuid.Text = StrRemoteUser
            txtpwd.Text = StrRemotePassword
            ' Repeats the backslash and space cleanup that GetFTPData already applied, so the
            ' value shown is the same as the stored one.
            txtremotefolder.Text = StrRemotePath.ToString.Replace("\\", "").Trim
            ' IIf evaluates both branches, so GetFolderPath runs even when a path is set. An empty
            ' local path falls back to the user's Personal folder.
            txtlocalpath.Text = IIf(StrLocalPath = String.Empty, System.Environment.GetFolderPath(Environment.SpecialFolder.Personal).ToString, StrLocalPath)
            cmbdays.Text = created_within
            ' FindStringExact returns -1 when no entry matches, which leaves no upload time
            ' selected.
            cmbUploadTime.SelectedIndex = cmbUploadTime.FindStringExact(UploadTime.ToString)
            ' The alert e-mail fields are filled only when View has read Setting.xml.
            If ObjSetting.View Then
                txtTo.Text = ObjSetting.Alerttoemail
                txtCC.Text = ObjSetting.CC
                txtBcc.Text = ObjSetting.BCC
                txtSMTP.Text = ObjSetting.Smtpserver
                txtUserName.Text = ObjSetting.Smtpusername
                txtEmailPwd.Text = ObjSetting.Smtppassword
            End If
            ' Enabled last, so an exception in any step above leaves the timer off.
            Timer1.Enabled = True
        Catch ex As Exception
            Module1.Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)

        End Try
    End Sub
    Private Sub btbrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btbrowse.Click
        ' The chosen folder is copied only on OK. Cancelling leaves the current local path
        ' unchanged.
        result = FolderBrowserDialog1.ShowDialog()
        If (result = DialogResult.OK) Then
            txtlocalpath.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub btcreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btcreate.Click
        Try
            ' Trim makes a name of only spaces count as blank. Exit Sub then skips the call to
            ' CreateRemoteFolder.
            If txtremotefolder.Text.Trim = String.Empty Then
                MessageBox.Show("Remote Directory Name cannot be blank", sAppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtremotefolder.Focus()
                Exit Sub
            Else
                CreateRemoteFolder()
            End If
        Catch ex As Exception
            Module1.Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        Finally
        End Try
    End Sub
End Class
