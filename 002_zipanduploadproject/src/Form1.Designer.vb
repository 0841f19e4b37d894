<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.txthost = New System.Windows.Forms.TextBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.txtuid = New System.Windows.Forms.TextBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.txtpwd = New System.Windows.Forms.TextBox
        Me.Label35 = New System.Windows.Forms.Label
        Me.txtremotefolder = New System.Windows.Forms.TextBox
        Me.Label45 = New System.Windows.Forms.Label
        Me.bttest = New System.Windows.Forms.Button
        Me.btupd = New System.Windows.Forms.Button
        Me.btcreate = New System.Windows.Forms.Button
        Me.btretest = New System.Windows.Forms.Button
        Me.Label50 = New System.Windows.Forms.Label
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Label51 = New System.Windows.Forms.Label
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.txtlocalpath = New System.Windows.Forms.TextBox
        Me.btbrowse = New System.Windows.Forms.Button
        Me.Label37 = New System.Windows.Forms.Label
        Me.cmbdays = New System.Windows.Forms.ComboBox
        Me.Label38 = New System.Windows.Forms.Label
        Me.cmbUploadTime = New System.Windows.Forms.ComboBox
        Me.Label46 = New System.Windows.Forms.Label
        Me.btreupdate = New System.Windows.Forms.Button
        Me.btclear = New System.Windows.Forms.Button
        Me.Label52 = New System.Windows.Forms.Label
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel
        Me.Label53 = New System.Windows.Forms.Label
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.txtTo = New System.Windows.Forms.TextBox
        Me.Label40 = New System.Windows.Forms.Label
        Me.txtCC = New System.Windows.Forms.TextBox
        Me.Label41 = New System.Windows.Forms.Label
        Me.txtBcc = New System.Windows.Forms.TextBox
        Me.Label42 = New System.Windows.Forms.Label
        Me.txtSMTP = New System.Windows.Forms.TextBox
        Me.Label43 = New System.Windows.Forms.Label
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.Label44 = New System.Windows.Forms.Label
        Me.txtEmailPwd = New System.Windows.Forms.TextBox
        Me.Label47 = New System.Windows.Forms.Label
        Me.btnTestEmail = New System.Windows.Forms.Button
        Me.btnEmailUpdate = New System.Windows.Forms.Button
        Me.Label54 = New System.Windows.Forms.Label
        Me.LinkLabel5 = New System.Windows.Forms.LinkLabel
        Me.Label55 = New System.Windows.Forms.Label
        Me.LinkLabel6 = New System.Windows.Forms.LinkLabel
        Me.Label30 = New System.Windows.Forms.Label
        Me.dglog = New System.Windows.Forms.DataGridView
        Me.colfile_id = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Colfilename = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Colcreated = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Coluploaded = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Coldel = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Colstatus = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Label48 = New System.Windows.Forms.Label
        Me.btnClearLog = New System.Windows.Forms.Button
        Me.Label56 = New System.Windows.Forms.Label
        Me.LinkLabel7 = New System.Windows.Forms.LinkLabel
        Me.Label57 = New System.Windows.Forms.Label
        Me.LinkLabel8 = New System.Windows.Forms.LinkLabel
        Me.btclose = New System.Windows.Forms.Button
        Me.Timer1 = New System.Timers.Timer
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.dglog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Timer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(600, 380)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.Label32)
        Me.TabPage1.Controls.Add(Me.txthost)
        Me.TabPage1.Controls.Add(Me.Label33)
        Me.TabPage1.Controls.Add(Me.txtuid)
        Me.TabPage1.Controls.Add(Me.Label34)
        Me.TabPage1.Controls.Add(Me.txtpwd)
        Me.TabPage1.Controls.Add(Me.Label35)
        Me.TabPage1.Controls.Add(Me.txtremotefolder)
        Me.TabPage1.Controls.Add(Me.Label45)
        Me.TabPage1.Controls.Add(Me.bttest)
        Me.TabPage1.Controls.Add(Me.btupd)
        Me.TabPage1.Controls.Add(Me.btcreate)
        Me.TabPage1.Controls.Add(Me.btretest)
        Me.TabPage1.Controls.Add(Me.Label50)
        Me.TabPage1.Controls.Add(Me.LinkLabel1)
        Me.TabPage1.Controls.Add(Me.Label51)
        Me.TabPage1.Controls.Add(Me.LinkLabel2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Text = "FTP Settings"
        Me.TabPage1.UseVisualStyleBackColor = True
        Me.TabPage1.Size = New System.Drawing.Size(592, 354)
        Me.TabPage1.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.Label36)
        Me.TabPage2.Controls.Add(Me.txtlocalpath)
        Me.TabPage2.Controls.Add(Me.btbrowse)
        Me.TabPage2.Controls.Add(Me.Label37)
        Me.TabPage2.Controls.Add(Me.cmbdays)
        Me.TabPage2.Controls.Add(Me.Label38)
        Me.TabPage2.Controls.Add(Me.cmbUploadTime)
        Me.TabPage2.Controls.Add(Me.Label46)
        Me.TabPage2.Controls.Add(Me.btreupdate)
        Me.TabPage2.Controls.Add(Me.btclear)
        Me.TabPage2.Controls.Add(Me.Label52)
        Me.TabPage2.Controls.Add(Me.LinkLabel3)
        Me.TabPage2.Controls.Add(Me.Label53)
        Me.TabPage2.Controls.Add(Me.LinkLabel4)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Text = "Backup Settings"
        Me.TabPage2.UseVisualStyleBackColor = True
        Me.TabPage2.Size = New System.Drawing.Size(592, 354)
        Me.TabPage2.TabIndex = 1
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label26)
        Me.TabPage3.Controls.Add(Me.Label39)
        Me.TabPage3.Controls.Add(Me.txtTo)
        Me.TabPage3.Controls.Add(Me.Label40)
        Me.TabPage3.Controls.Add(Me.txtCC)
        Me.TabPage3.Controls.Add(Me.Label41)
        Me.TabPage3.Controls.Add(Me.txtBcc)
        Me.TabPage3.Controls.Add(Me.Label42)
        Me.TabPage3.Controls.Add(Me.txtSMTP)
        Me.TabPage3.Controls.Add(Me.Label43)
        Me.TabPage3.Controls.Add(Me.txtUserName)
        Me.TabPage3.Controls.Add(Me.Label44)
        Me.TabPage3.Controls.Add(Me.txtEmailPwd)
        Me.TabPage3.Controls.Add(Me.Label47)
        Me.TabPage3.Controls.Add(Me.btnTestEmail)
        Me.TabPage3.Controls.Add(Me.btnEmailUpdate)
        Me.TabPage3.Controls.Add(Me.Label54)
        Me.TabPage3.Controls.Add(Me.LinkLabel5)
        Me.TabPage3.Controls.Add(Me.Label55)
        Me.TabPage3.Controls.Add(Me.LinkLabel6)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Text = "E-mail Settings"
        Me.TabPage3.UseVisualStyleBackColor = True
        Me.TabPage3.Size = New System.Drawing.Size(592, 354)
        Me.TabPage3.TabIndex = 2
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label30)
        Me.TabPage4.Controls.Add(Me.dglog)
        Me.TabPage4.Controls.Add(Me.Label48)
        Me.TabPage4.Controls.Add(Me.btnClearLog)
        Me.TabPage4.Controls.Add(Me.Label56)
        Me.TabPage4.Controls.Add(Me.LinkLabel7)
        Me.TabPage4.Controls.Add(Me.Label57)
        Me.TabPage4.Controls.Add(Me.LinkLabel8)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Text = "Upload Log"
        Me.TabPage4.UseVisualStyleBackColor = True
        Me.TabPage4.Size = New System.Drawing.Size(592, 354)
        Me.TabPage4.TabIndex = 3
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(20, 15)
        Me.Label12.Name = "Label12"
        Me.Label12.Text = "FTP server"
        Me.Label12.Size = New System.Drawing.Size(80, 13)
        Me.Label12.TabIndex = 0
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(20, 48)
        Me.Label32.Name = "Label32"
        Me.Label32.Text = "Host Address"
        Me.Label32.Size = New System.Drawing.Size(110, 13)
        Me.Label32.TabIndex = 1
        '
        'txthost
        '
        Me.txthost.Location = New System.Drawing.Point(150, 45)
        Me.txthost.Name = "txthost"
        Me.txthost.Size = New System.Drawing.Size(300, 20)
        Me.txthost.TabIndex = 2
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(20, 78)
        Me.Label33.Name = "Label33"
        Me.Label33.Text = "User id"
        Me.Label33.Size = New System.Drawing.Size(110, 13)
        Me.Label33.TabIndex = 3
        '
        'txtuid
        '
        Me.txtuid.Location = New System.Drawing.Point(150, 75)
        Me.txtuid.Name = "txtuid"
        Me.txtuid.Size = New System.Drawing.Size(300, 20)
        Me.txtuid.TabIndex = 4
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(20, 108)
        Me.Label34.Name = "Label34"
        Me.Label34.Text = "Password"
        Me.Label34.Size = New System.Drawing.Size(110, 13)
        Me.Label34.TabIndex = 5
        '
        'txtpwd
        '
        Me.txtpwd.Location = New System.Drawing.Point(150, 105)
        Me.txtpwd.Name = "txtpwd"
        Me.txtpwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtpwd.Size = New System.Drawing.Size(300, 20)
        Me.txtpwd.TabIndex = 6
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(20, 138)
        Me.Label35.Name = "Label35"
        Me.Label35.Text = "Remote Folder"
        Me.Label35.Size = New System.Drawing.Size(110, 13)
        Me.Label35.TabIndex = 7
        '
        'txtremotefolder
        '
        Me.txtremotefolder.Location = New System.Drawing.Point(150, 135)
        Me.txtremotefolder.Name = "txtremotefolder"
        Me.txtremotefolder.Size = New System.Drawing.Size(300, 20)
        Me.txtremotefolder.TabIndex = 8
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(150, 168)
        Me.Label45.Name = "Label45"
        Me.Label45.Text = "For example backup\daily"
        Me.Label45.Size = New System.Drawing.Size(200, 13)
        Me.Label45.TabIndex = 9
        '
        'bttest
        '
        Me.bttest.Location = New System.Drawing.Point(20, 200)
        Me.bttest.Name = "bttest"
        Me.bttest.Text = "Test Connection"
        Me.bttest.UseVisualStyleBackColor = True
        Me.bttest.Size = New System.Drawing.Size(110, 23)
        Me.bttest.TabIndex = 10
        '
        'btupd
        '
        Me.btupd.Location = New System.Drawing.Point(145, 200)
        Me.btupd.Name = "btupd"
        Me.btupd.Text = "Update"
        Me.btupd.UseVisualStyleBackColor = True
        Me.btupd.Size = New System.Drawing.Size(110, 23)
        Me.btupd.TabIndex = 11
        '
        'btcreate
        '
        Me.btcreate.Location = New System.Drawing.Point(270, 200)
        Me.btcreate.Name = "btcreate"
        Me.btcreate.Text = "Create Folder"
        Me.btcreate.UseVisualStyleBackColor = True
        Me.btcreate.Size = New System.Drawing.Size(110, 23)
        Me.btcreate.TabIndex = 12
        '
        'btretest
        '
        Me.btretest.Location = New System.Drawing.Point(395, 200)
        Me.btretest.Name = "btretest"
        Me.btretest.Text = "Retest"
        Me.btretest.UseVisualStyleBackColor = True
        Me.btretest.Size = New System.Drawing.Size(110, 23)
        Me.btretest.TabIndex = 13
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(20, 300)
        Me.Label50.Name = "Label50"
        Me.Label50.Text = "For more information, visit"
        Me.Label50.Size = New System.Drawing.Size(140, 13)
        Me.Label50.TabIndex = 14
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(170, 300)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "www.fabrikam.example"
        Me.LinkLabel1.Size = New System.Drawing.Size(150, 13)
        Me.LinkLabel1.TabIndex = 15
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(20, 320)
        Me.Label51.Name = "Label51"
        Me.Label51.Text = "For support, e-mail"
        Me.Label51.Size = New System.Drawing.Size(140, 13)
        Me.Label51.TabIndex = 16
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Location = New System.Drawing.Point(170, 320)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "support@fabrikam.example"
        Me.LinkLabel2.Size = New System.Drawing.Size(150, 13)
        Me.LinkLabel2.TabIndex = 17
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(20, 15)
        Me.Label14.Name = "Label14"
        Me.Label14.Text = "Backup"
        Me.Label14.Size = New System.Drawing.Size(60, 13)
        Me.Label14.TabIndex = 0
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(20, 48)
        Me.Label36.Name = "Label36"
        Me.Label36.Text = "Local Folder"
        Me.Label36.Size = New System.Drawing.Size(110, 13)
        Me.Label36.TabIndex = 1
        '
        'txtlocalpath
        '
        Me.txtlocalpath.Location = New System.Drawing.Point(150, 45)
        Me.txtlocalpath.Name = "txtlocalpath"
        Me.txtlocalpath.Size = New System.Drawing.Size(300, 20)
        Me.txtlocalpath.TabIndex = 2
        '
        'btbrowse
        '
        Me.btbrowse.Location = New System.Drawing.Point(460, 43)
        Me.btbrowse.Name = "btbrowse"
        Me.btbrowse.Text = "Browse"
        Me.btbrowse.UseVisualStyleBackColor = True
        Me.btbrowse.Size = New System.Drawing.Size(80, 23)
        Me.btbrowse.TabIndex = 3
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(20, 78)
        Me.Label37.Name = "Label37"
        Me.Label37.Text = "Created Within (days)"
        Me.Label37.Size = New System.Drawing.Size(120, 13)
        Me.Label37.TabIndex = 4
        '
        'cmbdays
        '
        Me.cmbdays.Items.AddRange(New Object() {"Forever", "1", "2", "3", "4", "5", "6", "7", "15", "30"})
        Me.cmbdays.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbdays.FormattingEnabled = True
        Me.cmbdays.Location = New System.Drawing.Point(150, 75)
        Me.cmbdays.Name = "cmbdays"
        Me.cmbdays.Size = New System.Drawing.Size(120, 21)
        Me.cmbdays.TabIndex = 5
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(20, 108)
        Me.Label38.Name = "Label38"
        Me.Label38.Text = "Upload Time (hour)"
        Me.Label38.Size = New System.Drawing.Size(120, 13)
        Me.Label38.TabIndex = 6
        '
        'cmbUploadTime
        '
        Me.cmbUploadTime.Items.AddRange(New Object() {"00", "01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23"})
        Me.cmbUploadTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUploadTime.FormattingEnabled = True
        Me.cmbUploadTime.Location = New System.Drawing.Point(150, 105)
        Me.cmbUploadTime.Name = "cmbUploadTime"
        Me.cmbUploadTime.Size = New System.Drawing.Size(120, 21)
        Me.cmbUploadTime.TabIndex = 7
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(150, 135)
        Me.Label46.Name = "Label46"
        Me.Label46.Text = "Files created within these days are zipped and uploaded once a day"
        Me.Label46.Size = New System.Drawing.Size(330, 13)
        Me.Label46.TabIndex = 8
        '
        'btreupdate
        '
        Me.btreupdate.Location = New System.Drawing.Point(20, 200)
        Me.btreupdate.Name = "btreupdate"
        Me.btreupdate.Text = "Update"
        Me.btreupdate.UseVisualStyleBackColor = True
        Me.btreupdate.Size = New System.Drawing.Size(110, 23)
        Me.btreupdate.TabIndex = 9
        '
        'btclear
        '
        Me.btclear.Location = New System.Drawing.Point(145, 200)
        Me.btclear.Name = "btclear"
        Me.btclear.Text = "Clear"
        Me.btclear.UseVisualStyleBackColor = True
        Me.btclear.Size = New System.Drawing.Size(110, 23)
        Me.btclear.TabIndex = 10
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(20, 300)
        Me.Label52.Name = "Label52"
        Me.Label52.Text = "For support, e-mail"
        Me.Label52.Size = New System.Drawing.Size(140, 13)
        Me.Label52.TabIndex = 11
        '
        'LinkLabel3
        '
        Me.LinkLabel3.AutoSize = True
        Me.LinkLabel3.Location = New System.Drawing.Point(170, 300)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "support@fabrikam.example"
        Me.LinkLabel3.Size = New System.Drawing.Size(150, 13)
        Me.LinkLabel3.TabIndex = 12
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(20, 320)
        Me.Label53.Name = "Label53"
        Me.Label53.Text = "For more information, visit"
        Me.Label53.Size = New System.Drawing.Size(140, 13)
        Me.Label53.TabIndex = 13
        '
        'LinkLabel4
        '
        Me.LinkLabel4.AutoSize = True
        Me.LinkLabel4.Location = New System.Drawing.Point(170, 320)
        Me.LinkLabel4.Name = "LinkLabel4"
        Me.LinkLabel4.TabStop = True
        Me.LinkLabel4.Text = "www.fabrikam.example"
        Me.LinkLabel4.Size = New System.Drawing.Size(150, 13)
        Me.LinkLabel4.TabIndex = 14
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(20, 15)
        Me.Label26.Name = "Label26"
        Me.Label26.Text = "E-mail alerts"
        Me.Label26.Size = New System.Drawing.Size(90, 13)
        Me.Label26.TabIndex = 0
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(20, 48)
        Me.Label39.Name = "Label39"
        Me.Label39.Text = "Alert to e-mail"
        Me.Label39.Size = New System.Drawing.Size(110, 13)
        Me.Label39.TabIndex = 1
        '
        'txtTo
        '
        Me.txtTo.Location = New System.Drawing.Point(150, 45)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(300, 20)
        Me.txtTo.TabIndex = 2
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(20, 76)
        Me.Label40.Name = "Label40"
        Me.Label40.Text = "CC"
        Me.Label40.Size = New System.Drawing.Size(110, 13)
        Me.Label40.TabIndex = 3
        '
        'txtCC
        '
        Me.txtCC.Location = New System.Drawing.Point(150, 73)
        Me.txtCC.Name = "txtCC"
        Me.txtCC.Size = New System.Drawing.Size(300, 20)
        Me.txtCC.TabIndex = 4
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(20, 104)
        Me.Label41.Name = "Label41"
        Me.Label41.Text = "BCC"
        Me.Label41.Size = New System.Drawing.Size(110, 13)
        Me.Label41.TabIndex = 5
        '
        'txtBcc
        '
        Me.txtBcc.Location = New System.Drawing.Point(150, 101)
        Me.txtBcc.Name = "txtBcc"
        Me.txtBcc.Size = New System.Drawing.Size(300, 20)
        Me.txtBcc.TabIndex = 6
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(20, 132)
        Me.Label42.Name = "Label42"
        Me.Label42.Text = "SMTP Server"
        Me.Label42.Size = New System.Drawing.Size(110, 13)
        Me.Label42.TabIndex = 7
        '
        'txtSMTP
        '
        Me.txtSMTP.Location = New System.Drawing.Point(150, 129)
        Me.txtSMTP.Name = "txtSMTP"
        Me.txtSMTP.Size = New System.Drawing.Size(300, 20)
        Me.txtSMTP.TabIndex = 8
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(20, 160)
        Me.Label43.Name = "Label43"
        Me.Label43.Text = "User Name"
        Me.Label43.Size = New System.Drawing.Size(110, 13)
        Me.Label43.TabIndex = 9
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(150, 157)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(300, 20)
        Me.txtUserName.TabIndex = 10
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(20, 188)
        Me.Label44.Name = "Label44"
        Me.Label44.Text = "Password"
        Me.Label44.Size = New System.Drawing.Size(110, 13)
        Me.Label44.TabIndex = 11
        '
        'txtEmailPwd
        '
        Me.txtEmailPwd.Location = New System.Drawing.Point(150, 185)
        Me.txtEmailPwd.Name = "txtEmailPwd"
        Me.txtEmailPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtEmailPwd.Size = New System.Drawing.Size(300, 20)
        Me.txtEmailPwd.TabIndex = 12
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(150, 216)
        Me.Label47.Name = "Label47"
        Me.Label47.Text = "CC and BCC are optional"
        Me.Label47.Size = New System.Drawing.Size(130, 13)
        Me.Label47.TabIndex = 13
        '
        'btnTestEmail
        '
        Me.btnTestEmail.Location = New System.Drawing.Point(20, 240)
        Me.btnTestEmail.Name = "btnTestEmail"
        Me.btnTestEmail.Text = "Test E-mail"
        Me.btnTestEmail.UseVisualStyleBackColor = True
        Me.btnTestEmail.Size = New System.Drawing.Size(110, 23)
        Me.btnTestEmail.TabIndex = 14
        '
        'btnEmailUpdate
        '
        Me.btnEmailUpdate.Location = New System.Drawing.Point(145, 240)
        Me.btnEmailUpdate.Name = "btnEmailUpdate"
        Me.btnEmailUpdate.Text = "Update"
        Me.btnEmailUpdate.UseVisualStyleBackColor = True
        Me.btnEmailUpdate.Size = New System.Drawing.Size(110, 23)
        Me.btnEmailUpdate.TabIndex = 15
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(20, 300)
        Me.Label54.Name = "Label54"
        Me.Label54.Text = "For support, e-mail"
        Me.Label54.Size = New System.Drawing.Size(140, 13)
        Me.Label54.TabIndex = 16
        '
        'LinkLabel5
        '
        Me.LinkLabel5.AutoSize = True
        Me.LinkLabel5.Location = New System.Drawing.Point(170, 300)
        Me.LinkLabel5.Name = "LinkLabel5"
        Me.LinkLabel5.TabStop = True
        Me.LinkLabel5.Text = "support@fabrikam.example"
        Me.LinkLabel5.Size = New System.Drawing.Size(150, 13)
        Me.LinkLabel5.TabIndex = 17
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(20, 320)
        Me.Label55.Name = "Label55"
        Me.Label55.Text = "For more information, visit"
        Me.Label55.Size = New System.Drawing.Size(140, 13)
        Me.Label55.TabIndex = 18
        '
        'LinkLabel6
        '
        Me.LinkLabel6.AutoSize = True
        Me.LinkLabel6.Location = New System.Drawing.Point(170, 320)
        Me.LinkLabel6.Name = "LinkLabel6"
        Me.LinkLabel6.TabStop = True
        Me.LinkLabel6.Text = "www.fabrikam.example"
        Me.LinkLabel6.Size = New System.Drawing.Size(150, 13)
        Me.LinkLabel6.TabIndex = 19
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(20, 15)
        Me.Label30.Name = "Label30"
        Me.Label30.Text = "Upload log"
        Me.Label30.Size = New System.Drawing.Size(70, 13)
        Me.Label30.TabIndex = 0
        '
        'dglog
        '
        Me.dglog.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colfile_id, Me.Colfilename, Me.Colcreated, Me.Coluploaded, Me.Coldel, Me.Colstatus})
        Me.dglog.AllowUserToAddRows = False
        Me.dglog.AllowUserToDeleteRows = False
        Me.dglog.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dglog.Location = New System.Drawing.Point(20, 35)
        Me.dglog.Name = "dglog"
        Me.dglog.ReadOnly = True
        Me.dglog.Size = New System.Drawing.Size(550, 200)
        Me.dglog.TabIndex = 1
        '
        'colfile_id
        '
        Me.colfile_id.DataPropertyName = "file_id"
        Me.colfile_id.HeaderText = "File Id"
        Me.colfile_id.ReadOnly = True
        Me.colfile_id.Name = "colfile_id"
        '
        'Colfilename
        '
        Me.Colfilename.DataPropertyName = "FileName"
        Me.Colfilename.HeaderText = "File Name"
        Me.Colfilename.ReadOnly = True
        Me.Colfilename.Width = 180
        Me.Colfilename.Name = "Colfilename"
        '
        'Colcreated
        '
        Me.Colcreated.DataPropertyName = "Created_Date"
        Me.Colcreated.HeaderText = "Created Date"
        Me.Colcreated.ReadOnly = True
        Me.Colcreated.Name = "Colcreated"
        '
        'Coluploaded
        '
        Me.Coluploaded.DataPropertyName = "Uploaded_Date"
        Me.Coluploaded.HeaderText = "Uploaded Date"
        Me.Coluploaded.ReadOnly = True
        Me.Coluploaded.Name = "Coluploaded"
        '
        'Coldel
        '
        Me.Coldel.DataPropertyName = "Deleted_Date"
        Me.Coldel.HeaderText = "Deleted Date"
        Me.Coldel.ReadOnly = True
        Me.Coldel.Name = "Coldel"
        '
        'Colstatus
        '
        Me.Colstatus.DataPropertyName = "Status"
        Me.Colstatus.HeaderText = "Status"
        Me.Colstatus.ReadOnly = True
        Me.Colstatus.Name = "Colstatus"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(150, 246)
        Me.Label48.Name = "Label48"
        Me.Label48.Text = "Rows marked Deleted are removed by Clear Log"
        Me.Label48.Size = New System.Drawing.Size(250, 13)
        Me.Label48.TabIndex = 2
        '
        'btnClearLog
        '
        Me.btnClearLog.Location = New System.Drawing.Point(20, 241)
        Me.btnClearLog.Name = "btnClearLog"
        Me.btnClearLog.Text = "Clear Log"
        Me.btnClearLog.UseVisualStyleBackColor = True
        Me.btnClearLog.Size = New System.Drawing.Size(110, 23)
        Me.btnClearLog.TabIndex = 3
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(20, 300)
        Me.Label56.Name = "Label56"
        Me.Label56.Text = "For support, e-mail"
        Me.Label56.Size = New System.Drawing.Size(140, 13)
        Me.Label56.TabIndex = 4
        '
        'LinkLabel7
        '
        Me.LinkLabel7.AutoSize = True
        Me.LinkLabel7.Location = New System.Drawing.Point(170, 300)
        Me.LinkLabel7.Name = "LinkLabel7"
        Me.LinkLabel7.TabStop = True
        Me.LinkLabel7.Text = "support@fabrikam.example"
        Me.LinkLabel7.Size = New System.Drawing.Size(150, 13)
        Me.LinkLabel7.TabIndex = 5
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(20, 320)
        Me.Label57.Name = "Label57"
        Me.Label57.Text = "For more information, visit"
        Me.Label57.Size = New System.Drawing.Size(140, 13)
        Me.Label57.TabIndex = 6
        '
        'LinkLabel8
        '
        Me.LinkLabel8.AutoSize = True
        Me.LinkLabel8.Location = New System.Drawing.Point(170, 320)
        Me.LinkLabel8.Name = "LinkLabel8"
        Me.LinkLabel8.TabStop = True
        Me.LinkLabel8.Text = "www.fabrikam.example"
        Me.LinkLabel8.Size = New System.Drawing.Size(150, 13)
        Me.LinkLabel8.TabIndex = 7
        '
        'btclose
        '
        Me.btclose.Location = New System.Drawing.Point(502, 400)
        Me.btclose.Name = "btclose"
        Me.btclose.Text = "Close"
        Me.btclose.UseVisualStyleBackColor = True
        Me.btclose.Size = New System.Drawing.Size(110, 23)
        Me.btclose.TabIndex = 0
        '
        'Timer1
        '
        Me.Timer1.Interval = 60000
        Me.Timer1.SynchronizingObject = Me
        '
        'FolderBrowserDialog1
        '
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 436)
        Me.Controls.Add(Me.btclose)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Fabrikam Automated schedule FTP"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        CType(Me.dglog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Timer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txthost As System.Windows.Forms.TextBox
    Friend WithEvents txtuid As System.Windows.Forms.TextBox
    Friend WithEvents txtpwd As System.Windows.Forms.TextBox
    Friend WithEvents txtremotefolder As System.Windows.Forms.TextBox
    Friend WithEvents bttest As System.Windows.Forms.Button
    Friend WithEvents btupd As System.Windows.Forms.Button
    Friend WithEvents btcreate As System.Windows.Forms.Button
    Friend WithEvents btretest As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtlocalpath As System.Windows.Forms.TextBox
    Friend WithEvents btbrowse As System.Windows.Forms.Button
    Friend WithEvents cmbdays As System.Windows.Forms.ComboBox
    Friend WithEvents cmbUploadTime As System.Windows.Forms.ComboBox
    Friend WithEvents btreupdate As System.Windows.Forms.Button
    Friend WithEvents btclear As System.Windows.Forms.Button
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txtTo As System.Windows.Forms.TextBox
    Friend WithEvents txtCC As System.Windows.Forms.TextBox
    Friend WithEvents txtBcc As System.Windows.Forms.TextBox
    Friend WithEvents txtSMTP As System.Windows.Forms.TextBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtEmailPwd As System.Windows.Forms.TextBox
    Friend WithEvents btnTestEmail As System.Windows.Forms.Button
    Friend WithEvents btnEmailUpdate As System.Windows.Forms.Button
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents dglog As System.Windows.Forms.DataGridView
    Friend WithEvents btnClearLog As System.Windows.Forms.Button
    Friend WithEvents btclose As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Timers.Timer
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
End Class
