' Runs as a service that backs up small files from a local folder to an FTP server as zip
' archives, keeps each archive's status in updatelog.xml, and mails a summary. Every tick of a
' ten-minute timer reads NextUpload.xml. Once the stored time has passed, getfiles runs in this
' order: zip into Temp, upload, verify the size, record the status, delete expired remote files,
' then mail. Between those runs the tick re-uploads Temp archives marked "Retry". FTP settings are
' read once at start into properties that every FTP call shares, and the timer is switched off
' while a run works.
Imports System.Threading.Timer
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class Service1

    Inherits System.ServiceProcess.ServiceBase


#Region " Class Level Declarations "
    ''' <summary>
    ''' All work starts from Timer1_Elapsed. A System.Timers.Timer raises Elapsed on a pool thread,
    ''' so getfiles and SendFilesFromRetryFolder switch it off while they run to keep ticks from
    ''' overlapping.
    ''' </summary>
    Friend WithEvents Timer1 As System.Timers.Timer
    ''' <summary>
    ''' dt and ds take part only in the Dispose calls in check_file_exits's Finally.
    ''' </summary>
    Dim dt As New DataTable
    Dim dt1 As New DataTable
    Dim ds As New DataSet
    Dim dr As DataRow
    ''' <summary>
    ''' Holds the in-memory copy of updatelog.xml: one row per archive, with string columns File_id,
    ''' FileName, Created_Date, Uploaded_Date, Deleted_Date and Status ("Uploaded", "Retry" or
    ''' "Deleted"). getfiles writes it back after each archive, and delete_uploaded_file and
    ''' SendFilesFromRetryFolder reload it from disk.
    ''' </summary>
    Dim updateLogDS As DataSet
    Dim updateLogTable As DataTable
    Dim _StrFilePath As String
    Dim _StrRemoteHost As String
    Dim _StrRemoteUser As String
    Dim _StrRemotePassword As String
    Dim _StrRemotePath As String
    Dim _StrLocalPath As String
    ''' <summary>
    ''' Holds "Forever" or a day count as text. It decides both which local files are zipped and
    ''' which remote files are deleted.
    ''' </summary>
    Dim _Strcreated As String
    ''' <summary>
    ''' Holds the Key/Value rows that GetFTPData reads from FTPSettings.xml.
    ''' </summary>
    Dim _dsXMLFTP As New DataSet
    ''' <summary>
    ''' All of the service's XML files and its Temp folder sit beside the executable.
    ''' </summary>
    Dim _XMLFTPPath As String = My.Application.Info.DirectoryPath + "\FTPSettings.xml"
    Dim _XMLLOGPath As String = My.Application.Info.DirectoryPath + "\log.xml"
    ''' <summary>
    ''' Holds one row with an UploadTime column, which Timer1_Elapsed reads and advances.
    ''' </summary>
    Dim lsNextUploadPath As String = My.Application.Info.DirectoryPath + "\NextUpload.xml"
    ''' <summary>
    ''' emaillog and emaillodtable hold the rows mailed at the end of getfiles, using the log's six
    ''' columns. getfiles and delete_uploaded_file add rows to them, and getfiles' Finally clears
    ''' them.
    ''' </summary>
    Dim emaillog As DataSet
    Dim emaillodtable As DataTable
    Dim dremail As DataRow
    Dim ff As clsFTP
    ''' <summary>
    ''' A new client is built before each FTP operation from the current host, user and password.
    ''' </summary>
    Dim fclient As Utilities.FTP.FTPclient
#End Region 'Class Level Declarations

#Region " Component Designer generated code "
    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' InitializeComponent creates Timer1 already enabled with a 600000 ms (ten-minute) interval,
    ''' so the interval starts counting at construction rather than at OnStart.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'UserService overrides Dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base Dispose runs even if disposing the components throws.
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ' The main entry point for the process
    <MTAThread()> _
    <System.Diagnostics.DebuggerNonUserCode()> _
    Shared Sub Main()
        ' Hosts a single Service1 in this process. ServiceBase.Run blocks until the service stops.
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' The ServicesToRun() array allows you to specify the modules your service
        ' contains. This array enables multiple services to run in the same process.
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New Service1}

        ' The following statement starts the services running in a process.
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)

    End Sub

    ' Required by the Component Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Timer1 = New System.Timers.Timer
        CType(Me.Timer1, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 600000
        '
        'Service1
        '
        Me.ServiceName = "Service1"
        CType(Me.Timer1, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
#End Region 'Component Designer generated code

#Region " Properties "


    ''' <summary>
    ''' Accepts "Forever" or a whole number of days as text. Any other value makes CInt throw in
    ''' getfiles and delete_uploaded_file.
    ''' </summary>
    Public Property created_within() As String
        Get
            Return _Strcreated
        End Get
        Set(ByVal value As String)
            _Strcreated = value
        End Set
    End Property

    ''' <summary>
    ''' StrRemoteHost through StrLocalPath have no As clause, so they are Object. The code calls
    ''' .ToString on StrRemotePath before doing string work on it.
    ''' </summary>
    Public Property StrRemoteHost()
        Get
            Return _StrRemoteHost
        End Get
        Set(ByVal Value)
            _StrRemoteHost = Value
        End Set
    End Property

    Public Property StrRemoteUser()
        Get
            Return _StrRemoteUser
        End Get
        Set(ByVal Value)
            _StrRemoteUser = Value
        End Set
    End Property

    Public Property StrRemotePassword()
        Get
            Return _StrRemotePassword
        End Get
        Set(ByVal Value)
            _StrRemotePassword = Value
        End Set
    End Property

    ''' <summary>
    ''' Upload, delete and size calls append "/" and a file name to this path. Backslashes are
    ''' replaced first, so "backup\daily" becomes "backup/daily".
    ''' </summary>
    Public Property StrRemotePath()
        Get
            Return _StrRemotePath
        End Get
        Set(ByVal Value)
            _StrRemotePath = Value
        End Set
    End Property

    ''' <summary>
    ''' Names the folder whose files getfiles considers for backup.
    ''' </summary>
    Public Property StrLocalPath()
        Get
            Return _StrLocalPath
        End Get
        Set(ByVal Value)
            _StrLocalPath = Value
        End Set
    End Property


#End Region 'Properties

#Region " Methods "
    ''' <summary>
    ''' Loads the settings first, then makes sure updateLogDS, updateLogTable, emaillog and
    ''' emaillodtable all exist, because getfiles and delete_uploaded_file use them directly.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)

        Call GetFTPData()

        ' With no log yet, an empty one is written and the mail table is built from scratch.
        If Not File.Exists(My.Application.Info.DirectoryPath + "\updatelog.xml") Then
            ApplicationFlow("CreateUpdateLog")
            CreateUpdateLog()
            CreateemailLog()
        Else
            ApplicationFlow("Else emaillodtable.clone")
            updateLogDS = New DataSet("Files")
            updateLogTable = New DataTable("File")
            emaillog = New DataSet()
            emaillodtable = New DataTable()

            updateLogDS.ReadXml(My.Application.Info.DirectoryPath + "\updatelog.xml")

            ' A log written while it held no rows, as CreateUpdateLog writes it, reads back with
            ' no table, so the six columns are rebuilt here.
            If updateLogDS.Tables.Count = 0 Then
                updateLogTable.Columns.Add("File_id", Type.GetType("System.String"))
                updateLogTable.Columns.Add("FileName", Type.GetType("System.String"))
                updateLogTable.Columns.Add("Created_Date", Type.GetType("System.String"))
                updateLogTable.Columns.Add("Uploaded_Date", Type.GetType("System.String"))
                updateLogTable.Columns.Add("Deleted_Date", Type.GetType("System.String"))
                updateLogTable.Columns.Add("Status", Type.GetType("System.String"))
                updateLogDS.Tables.Add(updateLogTable)
            Else
                updateLogTable = updateLogDS.Tables(0)
            End If
            ' Clone copies only the columns, so the mail table starts empty with the log's schema.
            emaillodtable = updateLogTable.Clone
            emaillog.Tables.Add(emaillodtable)
        End If

    End Sub

    ''' <summary>
    ''' No cleanup is done here, and Timer1 is not stopped.
    ''' </summary>
    Protected Overrides Sub OnStop()

    End Sub

    ''' <summary>
    ''' Reads FTPSettings.xml, whose first table holds Key/Value rows. Each of six keys is copied
    ''' into its property by filtering the view on that key and taking the Value of the first match.
    ''' A file with no table makes Tables(0) throw into the Catch, and every property then stays
    ''' Nothing.
    ''' </summary>
    Sub GetFTPData()
        Try
            Dim dv As DataView
            _dsXMLFTP.ReadXml(_XMLFTPPath)
            If _dsXMLFTP IsNot Nothing Then
                If Not _dsXMLFTP.Tables Is Nothing Then
                    dv = _dsXMLFTP.Tables(0).DefaultView
                    ' An empty table skips every key without raising an error.
                    If _dsXMLFTP.Tables(0).Rows.Count > 0 Then

                        ' dv(0) throws when a key is absent, and the Catch then skips every key
                        ' read after it, in this order.
                        dv.RowFilter = "Key='Host'"
                        StrRemoteHost = dv(0)("Value").ToString
                        dv.RowFilter = "Key='UserName'"
                        StrRemoteUser = dv(0)("Value").ToString
                        dv.RowFilter = "Key='Password'"
                        StrRemotePassword = dv(0)("Value").ToString
                        dv.RowFilter = "Key='RemotePath'"
                        StrRemotePath = dv(0)("Value").ToString
                        dv.RowFilter = "Key='LocalPath'"
                        StrLocalPath = dv(0)("Value").ToString
                        dv.RowFilter = "Key='Created_Within'"
                        created_within = dv(0)("Value").ToString
                    End If
                End If
            End If
            ' This is logged on success and also when the table had no rows.
            ApplicationFlow("GetFtpdata :  FTPSettings.xml")
        Catch ex As Exception
            ApplicationFlow("GetFtpdata :Failed")
            Error_Handler_File("GetFtpdata", ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try

    End Sub

#End Region 'Methods

#Region " GetFiles "

    'TO GET THE FILES
    Function getfiles()

        ' Runs one full backup pass. It empties Temp, zips each qualifying local file into Temp,
        ' uploads every archive there, and records "Uploaded" or "Retry" in the log and the mail
        ' table. It then removes expired remote files and mails the collected rows. Any exception
        ' ends the pass in the Catch, and the Finally always re-enables the timer.
        Dim upload_zip As Boolean = False
        Dim sMailObj As New SendEMail
        Dim isanyfileuploaded As Boolean = False
        Try
            ' The timer stays off for the whole run, and the Finally turns it back on even after
            ' an exception.
            Timer1.Enabled = False
            ApplicationFlow("Timer Enabled:False")
            'To Make Temp folder Empty
            deletelocal_zip()

            ApplicationFlow("deletelocal_zip Completed")

            ApplicationFlow("Getting list of files")

            'To Zip the files
            If (Directory.Exists(StrLocalPath)) Then

                Dim dirInfo As New DirectoryInfo(StrLocalPath)
                Dim fi As FileInfo
                For Each fi In dirInfo.GetFiles()
                    ' Only files smaller than 52400 bytes are considered. Larger ones are skipped
                    ' and get no log entry.
                    If fi.Length < 52400 Then
                        ' "Forever" takes every file. Otherwise the creation date must fall within
                        ' the last N days.
                        If created_within = "Forever" Then
                            If fi.Name.ToString <> String.Empty Then
                                ' check_file_exits compares the base name with the log. "Uploaded"
                                ' skips the file, while "Retry" first removes the remote copy so
                                ' the file is uploaded again.
                                If Not check_file_exits(fi.Name) Then
                                    Call makezipfile(fi.Name, fi.FullName, fi.CreationTime.ToShortDateString)
                                Else
                                    Continue For
                                End If
                            End If
                        Else
                            ' With created_within "7", a file created seven days ago passes
                            ' because its date equals Today minus 7, and one created eight days
                            ' ago does not. A non-numeric value throws here, and the Catch ends
                            ' the run.
                            If fi.CreationTime.Date >= Today.Date.AddDays(-CInt(created_within)) Then
                                If fi.Name.ToString <> String.Empty Then
                                    If Not check_file_exits(fi.Name) Then
                                        Call makezipfile(fi.Name, fi.FullName, fi.CreationTime.ToShortDateString)
                                    Else
                                        Continue For
                                    End If
                                End If
                            End If


                        End If
                    End If
                Next fi

                ApplicationFlow("Zipped Files are made in temp Folder")

            Else

                ApplicationFlow("Local Folder path is invalid")
            End If

            ' Temp was emptied at the start, so this loop sees only the archives and copies made
            ' in this run.
            If (Directory.Exists(My.Application.Info.DirectoryPath + "\Temp")) Then

                Dim dirInfo As New DirectoryInfo(My.Application.Info.DirectoryPath + "\Temp")
                Dim fi As FileInfo
                For Each fi In dirInfo.GetFiles()
                    ' Any archive in Temp, uploaded or not, makes the run send mail.
                    isanyfileuploaded = True
                    upload_zip = upload_zipped_files(fi.FullName, fi.Name)
                    If upload_zip Then
                        StrRemotePath = StrRemotePath.ToString.Replace("\", "/")

                        ' An upload counts only when the remote size equals the local size, and
                        ' only then is the archive deleted locally. A failed archive stays in Temp
                        ' for SendFilesFromRetryFolder.
                        If checkuploadedfilesize(StrRemotePath & "/" & fi.Name, fi.Name) Then
                            deletelocal_zip(fi.Name)
                            ApplicationFlow(fi.Name.ToString + "Deleted")
                            ApplicationFlow(fi.Name.ToString + " : Uploaded Successfully")
                        Else
                            ApplicationFlow(fi.Name + " : Upload Failed")
                            upload_zip = False
                        End If
                    Else
                        ApplicationFlow(fi.Name + " : Upload Failed")
                    End If

                    Dim filter As String
                    ' Doubling single quotes keeps the Select expression valid: "O'Neil.zip"
                    ' becomes FileName='O''Neil.zip'.
                    filter = "FileName='" & fi.Name.ToString.Replace("'", "''") & "'"
                    Dim DR_OLD() As DataRow = updateLogTable.Select(filter)
                    ' A name already in the log gets a new Status on its existing rows, whose
                    ' dates stay unchanged, and each row is copied into the mail table. An unknown
                    ' name gets a new log row dated now.
                    If DR_OLD.Length > 0 Then
                        ApplicationFlow("Updating Record in Updatelog.xml")
                        For Each dr As DataRow In DR_OLD
                            Dim dremail As DataRow = emaillodtable.NewRow
                            ' "file_id" finds the "File_id" column because DataTable column lookup
                            ' falls back to a case-insensitive match. The id is the row count
                            ' before the add, so mail ids run 0, 1, 2 within each run.
                            dremail("file_id") = emaillodtable.Rows.Count.ToString
                            dremail("FileName") = dr("FileName")
                            dremail("Created_Date") = dr("Created_Date")
                            dremail("Uploaded_Date") = dr("Uploaded_Date")
                            dremail("Deleted_Date") = String.Empty

                            If upload_zip Then
                                dr("Status") = "Uploaded"
                                dremail("Status") = "Uploaded"
                            Else
                                dr("Status") = "Retry"
                                dremail("Status") = "Retry"
                            End If
                            emaillodtable.Rows.Add(dremail)
                        Next
                    Else
                        ApplicationFlow("Inserting New Record in Updatelog.xml")
                        Dim dr As DataRow = updateLogTable.NewRow
                        ' A new row's id equals the number of rows already in the log.
                        dr("file_id") = updateLogTable.Rows.Count.ToString
                        dr("FileName") = fi.Name
                        dr("Created_Date") = Now.ToShortDateString
                        dr("Uploaded_Date") = Now.ToShortDateString
                        dr("Deleted_Date") = String.Empty
                        If upload_zip Then
                            dr("Status") = "Uploaded"
                        Else
                            dr("Status") = "Retry"
                        End If
                        updateLogTable.Rows.Add(dr)

                        Dim dremail As DataRow = emaillodtable.NewRow
                        dremail("file_id") = emaillodtable.Rows.Count.ToString
                        dremail("FileName") = fi.Name
                        dremail("Created_Date") = Now.ToShortDateString
                        dremail("Uploaded_Date") = Now.ToShortDateString
                        dremail("Deleted_Date") = String.Empty
                        If upload_zip Then
                            dremail("Status") = "Uploaded"
                        Else
                            dremail("Status") = "Retry"
                        End If
                        emaillodtable.Rows.Add(dremail)
                    End If
                    ' Saving after every archive keeps the file on disk current if a later archive
                    ' throws.
                    updateLogDS.AcceptChanges()
                    emaillog.AcceptChanges()
                    updateLogDS.WriteXml(My.Application.Info.DirectoryPath + "\updatelog.xml")

                Next fi
                ApplicationFlow("Deleting older uploaded files from FTP")
                ' This call reloads updateLogDS and updateLogTable from updatelog.xml. It also adds
                ' deletion rows to the same mail table before the mail is sent.
                Call delete_uploaded_file()
                ' Deletion rows alone do not trigger mail. When Temp held no files, they are
                ' cleared unsent in the Finally.
                If isanyfileuploaded Then
                    ApplicationFlow("Sending mail")
                    sMailObj.sendMail(emaillog.Tables(0))
                    ApplicationFlow("Mail Sent")
                End If
            End If
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString())
        Finally
            ' Clearing here makes each mail cover a single run.
            emaillodtable.Rows.Clear()
            isanyfileuploaded = False
            Timer1.Enabled = True
            ApplicationFlow("Timer Enabled")
        End Try

    End Function

    ' TO Delete The files in Templocation

    Sub deletelocal_zip()
        ' Removes every file in Temp but keeps the folder. Errors are logged, and the caller
        ' carries on.
        Try
            If Directory.Exists(My.Application.Info.DirectoryPath + "\Temp") Then
                Dim dirInfo As New DirectoryInfo(My.Application.Info.DirectoryPath + "\Temp")
                Dim fi As FileInfo

                For Each fi In dirInfo.GetFiles()
                    fi.Delete()
                Next fi
            End If
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try

    End Sub


#End Region 'GetFiles

#Region " MakeZipFile "

    'checks for the existing file
    Function check_file_exits(ByVal filename As String) As Boolean
        ' Reads updatelog.xml from disk rather than updateLogTable, and compares names by the text
        ' before the first dot, so "report.txt" matches a logged "report.zip". The first matching
        ' row decides: "Uploaded" returns True, "Retry" deletes the remote file if present and
        ' returns False, and any other status returns False. No match, no table, or an error also
        ' gives False, so the file gets zipped.
        Dim file_exists As Boolean = False
        Dim dr As DataRow
        Dim logDS As New DataSet
        Dim logTable As New DataTable
        Try
            logDS.ReadXml(My.Application.Info.DirectoryPath + "\updatelog.xml")
            If logDS.Tables.Count > 0 Then
                logTable = logDS.Tables(0)

                For Each dr In logTable.Rows

                    If filename.Split(".")(0) = dr("FileName").ToString.Split(".")(0) Then
                        If dr("Status") = "Uploaded" Then
                            file_exists = True
                            Exit For
                        ElseIf dr("Status") = "Retry" Then
                            Try
                                fclient = New Utilities.FTP.FTPclient(StrRemoteHost, StrRemoteUser, StrRemotePassword)

                                ' A failed remote delete is only logged, and the file is still
                                ' zipped again.
                                If fclient.FtpFileExists(StrRemotePath.ToString.Trim() + "/" + dr("FileName").ToString.Trim()) Then
                                    fclient.FtpDelete(StrRemotePath.ToString.Trim() + "/" + dr("FileName").ToString.Trim())
                                End If
                            Catch ex As Exception
                                Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
                            End Try
                        End If
                        file_exists = False
                        Exit For
                    End If
                    file_exists = False
                Next dr
            End If
            check_file_exits = file_exists
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        Finally

            dt.Dispose()
            ds.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Places one archive per source file in Temp, named by the text before the first dot, so
    ''' "data.csv" becomes Temp\data.zip and "data.txt" would target that same name. A name whose
    ''' part after the first dot is exactly "zip" is copied unchanged. It returns False when the zip
    ''' helper reports failure or throws, and getfiles does not check the result.
    ''' </summary>
    Function makezipfile(ByVal filename As String, ByVal filepath As String, Optional ByVal createdday As String = "") As Boolean
        Dim filenamesplit() As String
        Dim shortenedname As String = ""
        Dim ZipHelper As KellermanSoftware.SharpZipWrapper.ZipHelper
        If Not Directory.Exists(My.Application.Info.DirectoryPath + "\Temp") Then
            Directory.CreateDirectory(My.Application.Info.DirectoryPath + "\Temp")
        End If

        ' A name without a dot is zipped. The "zip" test is case-sensitive, so ".ZIP" files are
        ' zipped again.
        If filename.Split(".").Length > 1 AndAlso filename.Split(".")(1) = "zip" Then
            ' File.Copy sits outside the Try and does not overwrite, so an existing Temp file with
            ' that name throws into getfiles' Catch.
            File.Copy(filepath, My.Application.Info.DirectoryPath + "\Temp\" + filename)
            Return True
        End If
        Try
            filenamesplit = filename.Split(".")
            ' Only the text before the first dot is kept: "a.b.txt" gives "a".
            shortenedname = filenamesplit(0)
            ZipHelper = New KellermanSoftware.SharpZipWrapper.ZipHelper
            If ZipHelper.AddFilesToZip(My.Application.Info.DirectoryPath + "\Temp" + "\" & shortenedname & ".zip", System.IO.Path.GetDirectoryName(filepath), filename, False, "") Then
                ApplicationFlow(shortenedname & ".zip" + " Created in Temp")

                Return True
            Else

                ApplicationFlow(shortenedname & ".zip" + " Creation Failed")

                Return False
            End If

        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
            Return False
        End Try
    End Function

#End Region 'MakeZipFile

#Region " Upload Zipped File "

    ''' <summary>
    ''' Uploads to StrRemotePath + "/" + filename with a client built from the current settings, and
    ''' returns the client's Upload result. Any exception is logged and gives False.
    ''' </summary>
    Public Function upload_zipped_files(ByVal fullnamewithpath As String, ByVal filename As String) As Boolean
        Dim upload As Boolean = False
        Try
            ' Rewriting the shared property means later callers also see "/" separators.
            StrRemotePath = StrRemotePath.ToString.Replace("\", "/")
            fclient = New Utilities.FTP.FTPclient(StrRemoteHost, StrRemoteUser, StrRemotePassword)
            StrRemotePath = StrRemotePath.ToString.Replace("\", "/")
            If fclient.Upload(fullnamewithpath, StrRemotePath & "/" & filename) Then
                upload = True
            Else
                upload = False
            End If
            Return upload
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Deletes only the Temp file whose name equals filename.
    ''' </summary>
    Sub deletelocal_zip(ByVal filename As String)
        Try
            If Directory.Exists(My.Application.Info.DirectoryPath + "\Temp") Then
                Dim dirInfo As New DirectoryInfo(My.Application.Info.DirectoryPath + "\Temp")
                Dim fi As FileInfo

                For Each fi In dirInfo.GetFiles()
                    If fi.Name = filename Then
                        fi.Delete()
                    End If
                Next fi
            End If
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub

#Region "Delete Uploaded Files"
    ''' <summary>
    ''' Reloads the log from disk. For each row not yet "Deleted" whose Created_Date is at least
    ''' created_within days old, it deletes the remote file, marks the row "Deleted" with today's
    ''' date and adds a copy to the mail table. With "Forever", no remote file is removed. It
    ''' returns True when the log had a table, and False otherwise or on error.
    ''' </summary>
    Function delete_uploaded_file() As Boolean
        Dim rowDeleted As Boolean = False
        Dim DR_OLD() As DataRow
        Dim dr As DataRow
        Dim dremail As DataRow
        Try
            If File.Exists(My.Application.Info.DirectoryPath + "\updatelog.xml") Then
                ' Read back into the log's own table, so a file that holds no rows leaves its
                ' columns for the next run.
                updateLogDS.Clear()
                updateLogDS.ReadXml(My.Application.Info.DirectoryPath + "\updatelog.xml")
                If updateLogDS.Tables.Count > 0 Then
                    updateLogTable = updateLogDS.Tables(0)

                    DR_OLD = updateLogTable.Select("Status<>'Deleted'")
                    If DR_OLD.Length > 0 Then
                        For Each dr In DR_OLD
                            If created_within = "Forever" Then
                            ElseIf CDate(dr("Created_Date")) <= Today.Date.AddDays(-CInt(created_within)) Then
                                Try
                                    fclient = New Utilities.FTP.FTPclient(StrRemoteHost, StrRemoteUser, StrRemotePassword)

                                    StrRemotePath = StrRemotePath.ToString.Replace("\", "/")
                                    ' A row whose remote file is missing keeps its status and is
                                    ' checked again on the next run.
                                    If fclient.FtpFileExists(StrRemotePath.ToString.Trim() + "/" + dr("FileName").ToString.Trim()) Then
                                        If fclient.FtpDelete(StrRemotePath.ToString.Trim() + "/" + dr("FileName").ToString.Trim()) Then

                                            ApplicationFlow(dr("FileName").ToString + " Deleted Successfully from Ftpserver")
                                            dr("Deleted_Date") = Now.ToShortDateString
                                            dr("Status") = "Deleted"
                                            dremail = emaillodtable.NewRow
                                            dremail("file_id") = emaillodtable.Rows.Count.ToString
                                            dremail("FileName") = dr("FileName")
                                            dremail("Created_Date") = dr("Created_Date")
                                            dremail("Uploaded_Date") = dr("Uploaded_Date")
                                            dremail("Deleted_Date") = Now.ToShortDateString
                                            dremail("Status") = "Deleted"
                                            emaillodtable.Rows.Add(dremail)
                                        End If
                                    End If
                                    ' Saving after each eligible row keeps earlier deletions
                                    ' recorded if a later row fails.
                                    updateLogTable.AcceptChanges()
                                    updateLogDS.AcceptChanges()
                                    emaillog.AcceptChanges()
                                    updateLogDS.WriteXml(My.Application.Info.DirectoryPath + "\updatelog.xml")
                                Catch ex As Exception
                                    ApplicationFlow("delete_uploaded_file failed")
                                    Error_Handler_File("Inner Loop of delete_uploaded_file", ex.StackTrace, ex.Message, Err.Number.ToString)
                                End Try

                            End If
                        Next
                    End If

                    rowDeleted = True
                    Return rowDeleted
                End If
            End If

        Catch ex As Exception
            Return rowDeleted
        End Try
    End Function

    ''' <summary>
    ''' Builds the empty log: dataset "Files", table "File" and six string columns, so dates are
    ''' stored as text. It writes the log without a schema, and OnStart's other branch handles
    ''' reading that file back.
    ''' </summary>
    Private Sub CreateUpdateLog()
        Try
            updateLogDS = New DataSet("Files")
            updateLogTable = New DataTable("File")
            updateLogTable.Columns.Add("File_id", Type.GetType("System.String"))
            updateLogTable.Columns.Add("FileName", Type.GetType("System.String"))
            updateLogTable.Columns.Add("Created_Date", Type.GetType("System.String"))
            updateLogTable.Columns.Add("Uploaded_Date", Type.GetType("System.String"))
            updateLogTable.Columns.Add("Deleted_Date", Type.GetType("System.String"))
            updateLogTable.Columns.Add("Status", Type.GetType("System.String"))
            updateLogDS.Tables.Add(updateLogTable)

            updateLogDS.WriteXml(My.Application.Info.DirectoryPath + "\updatelog.xml")
            ApplicationFlow("updatelog.xml created")


        Catch ex As Exception
            ApplicationFlow("updatelog.xml Creation Failed")
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString())


        End Try
    End Sub

    ''' <summary>
    ''' Every tick reads the scheduled time from NextUpload.xml. Once Now has passed it, a full run
    ''' happens and the time moves forward one day from the stored value, not from now: a stored
    ''' 02:00 ticked at 02:07 becomes 02:00 the next day. After several days stopped, the stored
    ''' time is still in the past, so each tick runs again and adds one day until the time is ahead.
    ''' Ticks before the scheduled time retry Temp archives instead.
    ''' </summary>
    Private Sub Timer1_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Timer1.Elapsed
        Try

            Dim ds As New DataSet
            Dim sTime As String
            ds.ReadXml(lsNextUploadPath)
            ' A missing file or table throws into the Catch, and the tick does nothing.
            If ds.Tables(0).Rows.Count > 0 Then
                sTime = ds.Tables(0).Rows(0).Item("UploadTime").ToString
                If Now > CDate(sTime) Then
                    getfiles()

                    ' The Date is turned back into text in the current culture, and CDate reads it
                    ' again on the next tick.
                    sTime = CDate(sTime).AddDays(1)
                    ds.Tables(0).Rows(0).Item("UploadTime") = sTime
                    ds.WriteXml(lsNextUploadPath, XmlWriteMode.IgnoreSchema)
                Else
                    SendFilesFromRetryFolder()
                    ' SendFilesFromRetryFolder turns Timer1 off when Temp has files and leaves it
                    ' off, so it is turned on again here.
                    If Not Timer1.Enabled Then
                        Timer1.Enabled = True

                    End If
                End If
            End If

        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Re-uploads the archive of each log row with Status "Retry" that is still in Temp. On success
    ''' it marks the row "Uploaded", deletes the archive and adds the row to a mail table cloned
    ''' from the log. No size comparison is made, and failed retries stay "Retry" and are not
    ''' mailed. A Temp file with no Retry row is left alone until getfiles empties Temp.
    ''' </summary>
    Private Sub SendFilesFromRetryFolder()
        Try
            Dim ds As New DataSet
            Dim files() As String
            Dim strSourceFilePath As String
            Dim directoryTemp As String = My.Application.Info.DirectoryPath + "\Temp"
            Dim bUploadSuccess As Boolean
            Dim objUploadedLog As DataSet
            Dim drNew As DataRow
            Dim sMail As SendEMail
            If Directory.Exists(directoryTemp) Then
                ' ds.Tables(0) throws if the log has no table, which ends the call in the Catch.
                ds.ReadXml(My.Application.Info.DirectoryPath + "\updatelog.xml")
                files = Directory.GetFiles(directoryTemp)
                If files.Length > 0 Then
                    Timer1.Enabled = False
                    objUploadedLog = ds.Clone
                    Dim drRetry() As DataRow
                    drRetry = ds.Tables(0).Select("Status='Retry'")


                    For index As Integer = 0 To drRetry.Length - 1
                        strSourceFilePath = directoryTemp & "\" & drRetry(index).Item("FileName")
                        If File.Exists(strSourceFilePath) Then
                            bUploadSuccess = upload_zipped_files(strSourceFilePath, drRetry(index).Item("FileName"))
                            If bUploadSuccess Then
                                drNew = objUploadedLog.Tables(0).NewRow()
                                drNew("file_id") = drRetry(index).Item("file_id")
                                drNew("FileName") = drRetry(index).Item("FileName")
                                drNew("Created_Date") = drRetry(index).Item("Created_Date")
                                drNew("Uploaded_Date") = drRetry(index).Item("Uploaded_Date")

                                If bUploadSuccess Then
                                    drRetry(index).Item("Status") = "Uploaded"
                                    drNew("Status") = "Uploaded"
                                    deletelocal_zip(drRetry(index).Item("FileName"))
                                Else
                                    drNew("Status") = "Retry"
                                End If
                                objUploadedLog.Tables(0).Rows.Add(drNew)
                            End If

                        End If
                    Next
                    ' IgnoreSchema writes only the data, as the log's other writes do.
                    ds.WriteXml(My.Application.Info.DirectoryPath + "\updatelog.xml", XmlWriteMode.IgnoreSchema)
                    ' The run's copy of the log takes these statuses, so the next run does not write
                    ' the old ones back.
                    updateLogDS.Clear()
                    updateLogDS.ReadXml(My.Application.Info.DirectoryPath + "\updatelog.xml")
                    sMail = New SendEMail
                    ' Mail goes out only when at least one retry succeeded.
                    If objUploadedLog.Tables(0).Rows.Count > 0 Then
                        sMail.sendMail(objUploadedLog.Tables(0))
                    End If

                End If
            End If

        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Builds the mail table with the log's six string columns. The dataset and table here are
    ''' unnamed.
    ''' </summary>
    Private Sub CreateemailLog()
        Try
            emaillog = New DataSet()
            emaillodtable = New DataTable()
            emaillodtable.Columns.Add("File_id", Type.GetType("System.String"))
            emaillodtable.Columns.Add("FileName", Type.GetType("System.String"))
            emaillodtable.Columns.Add("Created_Date", Type.GetType("System.String"))
            emaillodtable.Columns.Add("Uploaded_Date", Type.GetType("System.String"))
            emaillodtable.Columns.Add("Deleted_Date", Type.GetType("System.String"))
            emaillodtable.Columns.Add("Status", Type.GetType("System.String"))
            emaillog.Tables.Add(emaillodtable)


            ApplicationFlow("CreateemailLog created")
        Catch ex As Exception
            ApplicationFlow("CreateemailLog Creation Failed")
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString())


        End Try
    End Sub

    ''' <summary>
    ''' Compares the size of the Temp file named filename with the remote size from GetFileSize.
    ''' Equal sizes, such as 2048 local and 2048 remote, return True. A smaller remote copy returns
    ''' False, and so does a larger one, because isUploaded keeps its starting False. A missing
    ''' local file leaves its size at 0, so only a remote size of 0 passes. Any exception returns
    ''' False without logging.
    ''' </summary>
    Private Function checkuploadedfilesize(ByVal remotefile As String, ByVal filename As String) As Boolean
        Dim isUploaded As Boolean = False
        Dim localFilesize, remotefilesize As Long
        Try
            If Directory.Exists(My.Application.Info.DirectoryPath + "\Temp") Then
                Dim dirInfo As New DirectoryInfo(My.Application.Info.DirectoryPath + "\Temp")
                Dim fi As FileInfo
                ' GetFiles treats filename as a search pattern, so it matches just that one name
                ' unless the name holds wildcards.
                For Each fi In dirInfo.GetFiles(filename)
                    localFilesize = fi.Length
                Next fi
            End If
            fclient = New Utilities.FTP.FTPclient(StrRemoteHost, StrRemoteUser, StrRemotePassword)
            remotefilesize = fclient.GetFileSize(remotefile)
            If localFilesize > remotefilesize Then
                isUploaded = False
            ElseIf localFilesize = remotefilesize Then
                isUploaded = True
            End If
            Return isUploaded
        Catch ex As Exception
            Return False
        End Try

    End Function
End Class
