' A Windows service that backs files up to an FTP server on an hourly timer. Each tick rereads the
' FTP settings and compares the current time with a stored next-upload time in NextUpload.xml.
' Once that time has passed, getfiles zips the chosen local files into TempFolder and uploads
' everything found there. It then records each file in updatelog.xml as Uploaded or Retry, removes
' expired files from the server and mails a summary. Between scheduled runs, each tick retries the
' zips marked Retry. The log tables, the mail table and TempFolder are shared state across these
' steps, and the timer is switched off while a run works.
Imports System.IO
Imports System.Xml
Imports AutoBackupService.Utilities.FTP
Imports System.Timers
Imports System.Net.Mail
Imports System.Collections.Generic
Imports KellermanSoftware.SharpZipWrapper
Imports AutoBackupService.Module1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class Service1
    Inherits System.ServiceProcess.ServiceBase

#Region " Component Designer generated code "

    ''' <summary>
    ''' InitializeComponent creates Timer1 already enabled with an interval of 3600000 ms, which is
    ''' one hour, so ticks are counted from construction and not from OnStart.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'UserService overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The base class is disposed in Finally, so it still runs when disposing the component
        ' container throws.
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
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' More than one NT Service may run within the same process. To add
        ' another service to this process, change the following line to
        ' create a second service object. For example,
        '
        '   ServicesToRun = New System.ServiceProcess.ServiceBase () {New Service1, New MySecondUserService}
        '
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New Service1}

        ' Run hands the listed services to the service control manager and returns only when they
        ' have stopped.
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Timer1 = New System.Timers.Timer
        CType(Me.Timer1, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 3600000
        '
        'Service1
        '
        Me.ServiceName = "Service1"
        CType(Me.Timer1, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
    ''' <summary>
    ''' Declared WithEvents so that the Handles clause on Timer1_Elapsed receives its ticks;
    ''' System.Timers.Timer raises Elapsed on a pool thread, which is why long runs switch Enabled
    ''' off until they finish.
    ''' </summary>
    Friend WithEvents Timer1 As System.Timers.Timer

#End Region
    Dim dt As New DataTable
    Dim dt1 As New DataTable
    Dim ds As New DataSet
    Dim dr As DataRow
    ''' <summary>
    ''' In-memory copy of updatelog.xml: one table "File" in a DataSet "Files" with six string
    ''' columns, where Status takes Uploaded, Retry or Deleted. delete_uploaded_file and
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
    Dim _Strcreated As String
    Dim _TempFolder As String
    ''' <summary>
    ''' Key/Value rows read from FTPSettings.xml; it is cleared before every read.
    ''' </summary>
    Dim _dsXMLFTP As New DataSet
    ''' <summary>
    ''' emaillog holds emaillodtable, which has the log's columns and collects the rows of one
    ''' getfiles run (uploads and FTP deletions) for the mail; it is emptied in getfiles' Finally.
    ''' </summary>
    Dim emaillog As DataSet
    Dim emaillodtable As DataTable
    Dim dremail As DataRow
    Dim ff As clsFTP
    Dim fclient As FTPclient
    ''' <summary>
    ''' Either "Forever" or a number of days. getfiles uses it to pick local files and
    ''' delete_uploaded_file uses it to pick remote files; any other text makes CInt throw inside
    ''' those methods.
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
    ''' This and the next four properties are declared without As, so they are Object-typed, but
    ''' their setters store into String fields, which turns every value into a string.
    ''' </summary>
    Public Property StrRemoteHost()
        Get
            Return _StrRemoteHost
        End Get
        Set(ByVal value)
            _StrRemoteHost = value
        End Set
    End Property

    Public Property StrRemoteUser()
        Get
            Return _StrRemoteUser
        End Get
        Set(ByVal value)
            _StrRemoteUser = value
        End Set
    End Property

    Public Property StrRemotePassword()
        Get
            Return _StrRemotePassword
        End Get
        Set(ByVal value)
            _StrRemotePassword = value
        End Set
    End Property

    Public Property StrRemotePath()
        Get
            Return _StrRemotePath
        End Get
        Set(ByVal value)
            _StrRemotePath = value
        End Set
    End Property

    Public Property StrLocalPath()
        Get
            Return _StrLocalPath
        End Get
        Set(ByVal value)
            _StrLocalPath = value
        End Set
    End Property

    ''' <summary>
    ''' After GetFTPData or makezipfile it always ends in, or contains, \TempZip.
    ''' </summary>
    Public Property TempFolder() As String
        Get
            Return _TempFolder
        End Get
        Set(ByVal value As String)
            _TempFolder = value
        End Set
    End Property


    ''' <summary>
    ''' GetFTPData runs first so the settings and TempFolder are in place before the first tick. If
    ''' there is no log, both tables are built from scratch; otherwise the log is read back and the
    ''' mail table is cloned from it.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        ApplicationFlow("ServiceStarted")
        GetFTPData()
        If Not File.Exists(lstSettingFiles & "\updatelog.xml") Then
            ApplicationFlow("CreateUpdateLog")
            CreateUpdateLog()
            CreateemailLog()
        Else
            ApplicationFlow("Else emaillodtable.clone")
            updateLogDS = New DataSet("Files")
            updateLogTable = New DataTable("File")
            emaillog = New DataSet
            emaillodtable = New DataTable
            ' A log written with no rows holds only its empty root element, and reading that back
            ' yields no tables, so the schema must be rebuilt below.
            updateLogDS.ReadXml(lstSettingFiles & "\updatelog.xml")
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
            ' Clone copies the columns but not the rows, so the mail table starts empty with the
            ' log's layout.
            emaillodtable = updateLogTable.Clone()
            emaillog.Tables.Add(emaillodtable)

        End If


    End Sub

    Protected Overrides Sub OnStop()

    End Sub

    ''' <summary>
    ''' Each setting is looked up by filtering the default view on Key and taking the first match.
    ''' If a key is missing, dv(0) throws, the Catch logs it, and every setting after that key keeps
    ''' the value from the previous read. For example, a missing Created_Within leaves TempFolder
    ''' unrefreshed on that tick.
    ''' </summary>
    Public Sub GetFTPData()

        Dim dv As DataView
        Try
            ' Emptied first: ReadXml adds the file's rows after those of the last read, and the
            ' lookups below take the first match, so a reread would keep the old values.
            _dsXMLFTP.Clear()
            _dsXMLFTP.ReadXml(lstSettingFiles & "\FTPSettings.xml")
            If Not _dsXMLFTP Is Nothing Then
                If Not _dsXMLFTP.Tables Is Nothing Then
                    ' If the file holds no table at all, Tables(0) throws and the Catch handles it
                    ' like a missing key.
                    dv = _dsXMLFTP.Tables(0).DefaultView
                    If _dsXMLFTP.Tables(0).Rows.Count > 0 Then
                        dv.RowFilter = ("Key='Host'")
                        StrRemoteHost = dv(0).Item("Value").ToString
                        dv.RowFilter = ("Key='UserName'")
                        StrRemoteUser = dv(0).Item("Value").ToString
                        dv.RowFilter = ("Key='Password'")
                        StrRemotePassword = dv(0).Item("Value").ToString
                        dv.RowFilter = ("Key='RemotePath'")
                        StrRemotePath = dv(0).Item("Value").ToString
                        dv.RowFilter = ("Key='LocalPath'")
                        StrLocalPath = dv(0).Item("Value").ToString
                        dv.RowFilter = ("Key='Created_Within'")
                        created_within = dv(0).Item("Value").ToString
                        dv.RowFilter = ("Key='TempPath'")
                        TempFolder = dv(0).Item("Value").ToString
                        ' The zips lie in the TempZip subfolder, as makezipfile makes it, so the
                        ' upload, the cleanup and the retry of every tick look there.
                        If TempFolder = String.Empty Then
                            TempFolder = My.Application.Info.DirectoryPath() & "\TempZip"
                        ElseIf Not TempFolder.Contains("\TempZip") Then
                            ' For example D:\Backup becomes D:\Backup\TempZip, while a value that
                            ' already holds \TempZip anywhere, such as D:\TempZip\Old, is left as
                            ' it is.
                            TempFolder = TempFolder & "\TempZip"
                        End If
                    End If
                End If
            End If
            ApplicationFlow("GetFtpdata :  FTPSettings.xml")
        Catch ex As Exception
            ApplicationFlow("GetFtpdata :Failed")
            Error_Handler_File("GetFtpdata", ex.StackTrace, ex.Message, Err.Number.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' The scheduled run has three phases in this order: zip the chosen local files into
    ''' TempFolder, upload every file in TempFolder and log it, then delete expired remote files and
    ''' mail the collected rows. Finally clears the mail rows and re-enables the timer, so each mail
    ''' covers one run only and ticks resume even after an exception.
    ''' </summary>
    Public Function getfiles()
        Dim anyZipFound As Boolean = False
        Dim objEMAIL As New SendEMail
        Dim Fileuploaded As Boolean = False
        Try
            ' This stops further Elapsed events from starting a second run on another thread while
            ' this one is still working.
            Timer1.Enabled = False
            ApplicationFlow("Timer Enabled:False")

            ApplicationFlow("deletelocal_zip Completed")


            ApplicationFlow("Getting list of files")
            If Directory.Exists(StrLocalPath) Then
                Dim dinfo As DirectoryInfo = New DirectoryInfo(StrLocalPath)
                For Each f In dinfo.GetFiles
                    ' "Forever" takes every file. Otherwise the cutoff is today minus N days on
                    ' LastWriteTime: with N = 7, a file last written exactly 7 days ago passes the
                    ' >= test and one written 8 days ago does not.
                    If created_within = "Forever" Then
                        If Not f.Name.ToString = String.Empty Then
                            ' The returned flag is not checked; a file whose zip fails simply has
                            ' nothing in TempFolder to upload.
                            makezipfile(f.Name, f.FullName, f.CreationTime.ToShortDateString)
                        End If
                    Else
                        If f.LastWriteTime.Date >= Today.Date.AddDays(-(CInt(created_within))) Then
                            If Not f.Name.ToString = String.Empty Then
                                makezipfile(f.Name, f.FullName, f.CreationTime.ToShortDateString)
                            End If
                        End If
                    End If

                Next
                ApplicationFlow("Zipped Files are made in temp Folder")
            Else
                ApplicationFlow("Local Folder path is invalid")
            End If

            ' Every file in TempFolder is uploaded, including zips left there by earlier failed
            ' uploads, not only those just made.
            If Directory.Exists(TempFolder) Then
                Dim finfo As DirectoryInfo = New DirectoryInfo(TempFolder)
                Dim drs As DataRow()
                For Each f In finfo.GetFiles
                    anyZipFound = True
                    Fileuploaded = False
                    ' On success the local zip is removed; on failure it stays in TempFolder with
                    ' status Retry, where SendFilesFromRetryFolder looks for it.
                    Fileuploaded = upload_zipped_files(f.FullName, f.Name)
                    If Fileuploaded Then
                        deletelocal_zip(f.Name)
                        ApplicationFlow(f.Name.ToString & "Deleted")
                        ApplicationFlow(f.Name.ToString & " : Uploaded Successfully")
                    Else
                        ApplicationFlow(f.Name & " : Upload Failed")
                    End If
                    ' Single quotes are doubled for the Select filter syntax, so a'b.zip becomes
                    ' FileName='a''b.zip'.
                    Dim expr As String = "FileName='" + f.Name.ToString.Replace("'", "''") + "'"
                    drs = updateLogTable.Select(expr)
                    ' For a file already in the log, the first matching row gets today's dates.
                    ' Resetting Created_Date restarts the age that delete_uploaded_file measures.
                    ' Each matching row gets the status and one mail row.
                    If drs.Length > 0 Then
                        drs(0)("Created_Date") = Now.ToShortDateString
                        drs(0)("Uploaded_Date") = Now.ToShortDateString
                        drs(0)("Deleted_Date") = String.Empty
                        If (Fileuploaded) Then
                            drs(0)("Status") = "Uploaded"
                        Else
                            drs(0)("Status") = "Retry"
                        End If
                        ApplicationFlow("Updating Record in Updatelog.xml")
                        For Each dr As DataRow In drs
                            Dim newDR As DataRow = emaillodtable.NewRow
                            ' The id is the row count before the add, so a table holding 3 rows
                            ' gives the new row "3".
                            newDR("file_id") = emaillodtable.Rows.Count.ToString
                            newDR("FileName") = dr("FileName")
                            newDR("Created_Date") = dr("Created_Date")
                            newDR("Uploaded_Date") = dr("Uploaded_Date")
                            newDR("Deleted_Date") = String.Empty
                            If (Fileuploaded) Then
                                dr("Status") = "Uploaded"
                                newDR("Status") = "Uploaded"
                            Else
                                dr("Status") = "Retry"
                                newDR("Status") = "Retry"
                            End If
                            emaillodtable.Rows.Add(newDR)
                        Next
                    Else

                        ApplicationFlow("Inserting New Record in Updatelog.xml")
                        Dim newDR As DataRow = updateLogTable.NewRow
                        newDR("file_id") = updateLogTable.Rows.Count.ToString
                        newDR("FileName") = f.Name
                        newDR("Created_Date") = Now.ToShortDateString
                        newDR("Uploaded_Date") = Now.ToShortDateString
                        newDR("Deleted_Date") = String.Empty
                        If (Fileuploaded) Then
                            newDR("Status") = "Uploaded"
                        Else
                            newDR("Status") = "Retry"
                        End If
                        updateLogTable.Rows.Add(newDR)


                        Dim newemailDR As DataRow = emaillodtable.NewRow
                        newemailDR("file_id") = emaillodtable.Rows.Count.ToString
                        newemailDR("FileName") = f.Name
                        newemailDR("Created_Date") = Now.ToShortDateString
                        newemailDR("Uploaded_Date") = Now.ToShortDateString
                        newemailDR("Deleted_Date") = String.Empty
                        If (Fileuploaded) Then

                            newemailDR("Status") = "Uploaded"
                        Else

                            newemailDR("Status") = "Retry"
                        End If
                        emaillodtable.Rows.Add(newemailDR)

                    End If
                    ' The log is saved after each file, so uploads already recorded survive an
                    ' exception on a later file. WriteXml(String) writes no schema, so the file
                    ' holds only data.
                    updateLogDS.AcceptChanges()
                    emaillog.AcceptChanges()
                    updateLogDS.WriteXml(lstSettingFiles & "\updatelog.xml")
                Next
                ApplicationFlow("Deleting older uploaded files from FTP")
                ' delete_uploaded_file reloads updateLogDS and updateLogTable from updatelog.xml.
                delete_uploaded_file()
                ' Mail goes out only if TempFolder held at least one file; remote deletions alone
                ' do not trigger it, though their rows ride along when a mail is sent.
                If anyZipFound Then
                    ApplicationFlow("Sending mail")
                    objEMAIL.sendMail(emaillog.Tables(0))
                    ApplicationFlow("Mail Sent")
                End If


            End If

        Catch ex As Exception
            ' An exception in any phase ends the run here, skipping the later phases.
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        Finally
            emaillodtable.Rows.Clear()
            anyZipFound = False
            Timer1.Enabled = True
            ApplicationFlow("Timer Enabled")
        End Try
    End Function
    ''' <summary>
    ''' Removes every file in TempFolder, unlike the overload below, which removes one named file.
    ''' </summary>
    Public Sub deletelocal_zip()
        Try


            If Directory.Exists(TempFolder) Then
                Dim finfo As DirectoryInfo = New DirectoryInfo(TempFolder)
                For Each f In finfo.GetFiles

                    f.Delete()
                Next

            End If

        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' The log is read fresh from disk, and only the part of each name before the first dot is
    ''' compared, so "report.txt" matches a row for "report.zip". The first matching row decides:
    ''' Uploaded gives True and Retry gives False at once. With no match the result is False, as it
    ''' is when reading fails.
    ''' </summary>
    Public Function check_file_exits(filename As String) As Boolean
        Dim fileExists As Boolean = False
        Dim dsLog As New DataSet
        Dim dtLog As New DataTable
        Try
            dsLog.ReadXml(lstSettingFiles & "\updatelog.xml")
            If dsLog.Tables.Count > 0 Then
                dtLog = dsLog.Tables(0)

                For Each dr As DataRow In dtLog.Rows
                    If filename.Split(".")(0) = dr("FileName").ToString.Split(".")(0) Then
                        If dr("Status") = "Uploaded" Then
                            fileExists = True
                            Exit For

                        ElseIf dr("Status") = "Retry" Then
                            Return False
                        End If

                    Else
                        fileExists = False
                    End If
                Next
            End If
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        Finally
            dt.Dispose()
            ds.Dispose()
        End Try
        Return fileExists
    End Function
    ''' <summary>
    ''' A name whose second dot-separated part is exactly "zip" is copied as is. Any other file is
    ''' zipped into TempFolder\&lt;part before first dot&gt;.zip. So a.b.txt becomes a.zip,
    ''' report.ZIP is zipped into report.zip because the test is case-sensitive, and a.txt and a.csv
    ''' both target a.zip.
    ''' </summary>
    Public Function makezipfile(filename As String, filepath As String, Optional createdday As String = "") As Boolean
        Dim strmakezip As String = ""
        ApplicationFlow(TempFolder.ToString() & " " & filename)
        ' This rewrites the TempFolder property itself, so the upload and cleanup steps that
        ' follow in this pass scan the TempZip subfolder. GetFTPData sets it the same way on
        ' every tick.
        If TempFolder = String.Empty Then
            TempFolder = My.Application.Info.DirectoryPath() & "\TempZip"

        ElseIf Not TempFolder.Contains("\TempZip") Then
            TempFolder = TempFolder & "\TempZip"
        End If
        If Not Directory.Exists(TempFolder) Then
            Directory.CreateDirectory(TempFolder)
        End If

        ' The length test keeps a name without a dot from indexing past the split result.
        If filename.Split(".").Length > 1 AndAlso filename.Split(".")(1) = "zip" Then
            ' A copy left in the temp folder by a failed upload is overwritten.
            File.Copy(filepath, TempFolder & "\" & filename, True)
            Return True

        Else
            Try

                Dim nameParts As String() = filename.Split(".")
                strmakezip = nameParts(0)
                Dim zipObj As New ZipHelper
                If zipObj.AddFilesToZip(TempFolder & "\" & strmakezip & ".zip", IO.Path.GetDirectoryName(filepath), filename, False, "") Then
                    ApplicationFlow(strmakezip & ".zip Created in Temp")
                    Return True
                Else
                    ApplicationFlow(strmakezip & ".zip Creation Failed")
                    Return False
                End If
            Catch ex As Exception
                Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
                Return False
            End Try
        End If
    End Function
    ''' <summary>
    ''' Backslashes in the remote path become slashes, so backup\daily uploads to
    ''' backup/daily/&lt;name&gt;. This also rewrites StrRemotePath itself until GetFTPData reads it
    ''' again. A new FTPclient is made per call, and any exception gives False.
    ''' </summary>
    Public Function upload_zipped_files(fullnamewithpath As String, filename As String) As Boolean
        Dim uploaded As Boolean = False
        Try
            StrRemotePath = StrRemotePath.ToString.Replace("\", "/")
            fclient = New FTPclient(StrRemoteHost, StrRemoteUser, StrRemotePassword)
            StrRemotePath = StrRemotePath.ToString.Replace("\", "/")
            If fclient.Upload(fullnamewithpath, StrRemotePath & "/" & filename) Then
                uploaded = True
            Else
                uploaded = False
            End If
            Return uploaded
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The name must match exactly; the = comparison here is case-sensitive.
    ''' </summary>
    Public Sub deletelocal_zip(filename As String)
        Try

            If Directory.Exists(TempFolder) Then
                Dim finfo As DirectoryInfo = New DirectoryInfo(TempFolder)
                For Each f In finfo.GetFiles

                    If f.Name = filename Then
                        f.Delete()
                    End If
                Next

            End If

        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' Only rows not yet Deleted are considered, and with "Forever" nothing is removed from the
    ''' server. Otherwise a row whose Created_Date is N or more days old (&lt;=) is deleted remotely
    ''' if it still exists there, marked Deleted and added to the mail table. CDate parses the text
    ''' written by ToShortDateString, so both depend on the current culture's short date format.
    ''' </summary>
    Public Function delete_uploaded_file() As Boolean
        Dim logRead As Boolean = False
        Try
            If File.Exists(lstSettingFiles & "\updatelog.xml") Then
                ' Read back into the log's own table, so a file that holds no rows leaves its
                ' columns for the next run.
                updateLogDS.Clear()
                updateLogDS.ReadXml(lstSettingFiles & "\updatelog.xml")
                If updateLogDS.Tables.Count > 0 Then
                    updateLogTable = updateLogDS.Tables(0)
                    Dim drs As DataRow() = updateLogTable.Select("Status<>'Deleted'")
                    If drs.Length > 0 Then

                        For Each dr As DataRow In drs
                            If created_within = "Forever" Then

                            Else
                                If CDate(dr("Created_Date")) <= Today.Date.AddDays(-(CInt(created_within))) Then
                                    ' A failure for one file is logged and the loop moves on.
                                    ' CDate above lies outside this Try, so an unreadable date
                                    ' ends the whole loop through the outer Catch.
                                    Try
                                        fclient = New FTPclient(StrRemoteHost, StrRemoteUser, StrRemotePassword)
                                        StrRemotePath = StrRemotePath.ToString.Replace("\", "/")
                                        If fclient.FtpFileExists(StrRemotePath.ToString.Trim & "/" & dr("FileName").ToString.Trim) Then
                                            If fclient.FtpDelete(StrRemotePath.ToString.Trim & "/" & dr("FileName").ToString.Trim) Then
                                                ApplicationFlow(dr("FileName").ToString & " Deleted Successfully from Ftpserver")
                                                dr("Deleted_Date") = Now.ToShortDateString
                                                dr("Status") = "Deleted"

                                                Dim newemailDR As DataRow = emaillodtable.NewRow
                                                newemailDR("file_id") = emaillodtable.Rows.Count.ToString
                                                newemailDR("FileName") = dr("FileName")
                                                newemailDR("Created_Date") = dr("Created_Date")
                                                newemailDR("Uploaded_Date") = dr("Uploaded_Date")
                                                newemailDR("Deleted_Date") = Now.ToShortDateString
                                                newemailDR("Status") = "Deleted"
                                                emaillodtable.Rows.Add(newemailDR)


                                            End If
                                        End If
                                        ' The log is saved after each expired row, so deletions
                                        ' done before a later failure are kept on disk.
                                        updateLogTable.AcceptChanges()
                                        updateLogDS.AcceptChanges()
                                        emaillog.AcceptChanges()
                                        updateLogDS.WriteXml(lstSettingFiles & "\updatelog.xml")

                                    Catch ex As Exception
                                        ApplicationFlow("delete_uploaded_file failed")
                                        Error_Handler_File("Inner Loop of delete_uploaded_file", ex.StackTrace, ex.Message, Err.Number.ToString)
                                    End Try

                                End If
                            End If
                        Next
                    End If
                    ' True whenever the log held a table, whether or not anything was deleted; a
                    ' missing log or one with no tables falls through to False.
                    logRead = True
                    Return logRead
                End If

            End If
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
            Return logRead
        End Try
    End Function
    ''' <summary>
    ''' The table is created with no rows, so the file written holds only the root element. That is
    ''' why OnStart must rebuild the schema when it reads the file back on a later start.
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

            updateLogDS.WriteXml(lstSettingFiles & "\updatelog.xml")
            ApplicationFlow("updatelog.xml created")
        Catch ex As Exception
            ApplicationFlow("updatelog.xml Creation Failed")
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Each tick rereads the settings and the first row of NextUpload.xml. When the stored
    ''' UploadTime has passed, getfiles runs and the stored time moves on exactly one day from
    ''' itself, not from now. After three days of downtime the time lags three days, so the upload
    ''' repeats on the next ticks until the stored time is ahead of now.
    ''' </summary>
    Private Sub Timer1_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles Timer1.Elapsed

        Try
            ApplicationFlow("Entered Timer1_Elapsed")

            'GettingNextUploadTime
            Dim ds As New DataSet
            Dim nextuploaddate As String
            GetFTPData()
            ds.ReadXml(lstSettingFiles & "\NextUpload.xml")
            ' A NextUpload.xml with no table makes Tables(0) throw, and the Catch below handles
            ' it.
            If ds.Tables(0).Rows.Count > 0 Then
                nextuploaddate = ds.Tables(0).Rows(0)("UploadTime").ToString
                If Date.Now > CDate(nextuploaddate) Then
                    ApplicationFlow("Gettting Files")
                    getfiles()
                    nextuploaddate = CDate(nextuploaddate).AddDays(1)
                    ds.Tables(0).Rows(0)("UploadTime") = nextuploaddate
                    ds.WriteXml(lstSettingFiles & "\NextUpload.xml", XmlWriteMode.IgnoreSchema)
                Else
                    ' SendFilesFromRetryFolder switches the timer off when TempFolder has files
                    ' and never turns it back on, so it is re-enabled here, even after an
                    ' exception that method caught itself.
                    SendFilesFromRetryFolder()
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
    ''' The log is read from disk, and each Retry row whose zip still exists in TempFolder is
    ''' uploaded again. On success the row becomes Uploaded, the zip is deleted and a copy of the
    ''' row goes into the mail. Rows that fail again stay Retry and are left out of the mail.
    ''' </summary>
    Private Sub SendFilesFromRetryFolder()
        Try

        Dim ds As DataSet, dsupdate As New DataSet
        Dim filepath As String

        Dim success As Boolean = False
        Dim folderPath As String = TempFolder
        If Directory.Exists(folderPath) Then
                dsupdate.ReadXml(lstSettingFiles & "\updatelog.xml")
                Dim filelist() As String = Directory.GetFiles(folderPath)
                If filelist.Length > 0 Then
                    Timer1.Enabled = False
                    ' Clone copies only the schema, so ds collects just the rows uploaded by this
                    ' retry.
                    ds = dsupdate.Clone
                    ' If the log file holds no table, Tables(0) throws and the Catch below ends
                    ' the retry.
                    Dim drs As DataRow() = dsupdate.Tables(0).Select("Status='Retry'")
                    For i As Integer = 0 To drs.Length - 1
                        filepath = folderPath & "\" & drs(i)("FileName")
                        If File.Exists(filepath) Then
                            success = upload_zipped_files(filepath, drs(i)("FileName"))
                            If success Then
                                Dim newDR As DataRow = ds.Tables(0).NewRow
                                newDR("file_id") = drs(i)("file_id")
                                newDR("FileName") = drs(i)("FileName")
                                newDR("Created_Date") = drs(i)("Created_Date")
                                newDR("Uploaded_Date") = drs(i)("Uploaded_Date")


                                If (success) Then
                                    drs(i)("Status") = "Uploaded"
                                    newDR("Status") = "Uploaded"
                                    deletelocal_zip(drs(i)("FileName"))

                                Else
                                    newDR("Status") = "Retry"

                                End If


                                ds.Tables(0).Rows.Add(newDR)

                            End If
                        End If

                    Next
                    ' The status changes live in dsupdate's rows, so writing it saves them to
                    ' disk.
                    dsupdate.WriteXml((lstSettingFiles & "\updatelog.xml"), XmlWriteMode.IgnoreSchema)
                    ' The run's copy of the log takes these statuses, so the next run does not write
                    ' the old ones back.
                    updateLogDS.Clear()
                    updateLogDS.ReadXml(lstSettingFiles & "\updatelog.xml")
                    Dim email As New SendEMail
                    If ds.Tables(0).Rows.Count > 0 Then
                        email.sendMail(ds.Tables(0))
                    End If
                End If


            End If
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Built only on the very first start, with the same six columns as the log; on later starts
    ''' OnStart clones the mail table from the log instead.
    ''' </summary>
    Private Sub CreateemailLog()
        Try

            emaillog = New DataSet
            emaillodtable = New DataTable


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

            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Compares the local size of the file in TempFolder with the remote size. Equal sizes give
    ''' True, and a larger or smaller local size gives False. A missing local file leaves its size
    ''' at 0, which equals only an empty remote file. GetFiles treats filename as a search pattern,
    ''' so with wildcards the last match's size is used.
    ''' </summary>
    Private Function checkuploadedfilesize(remotefile As String, filename As String) As Boolean
        Dim isUploaded As Boolean = False
        Dim localfilesize As Long
        Dim remotefilesize As Long
        Try
            If Directory.Exists(TempFolder) Then
                Dim dinfo As DirectoryInfo = New DirectoryInfo(TempFolder)
                For Each f In dinfo.GetFiles(filename)
                    localfilesize = f.Length
                Next
            End If
            fclient = New FTPclient(StrRemoteHost, StrRemoteUser, StrRemotePassword)
            remotefilesize = fclient.GetFileSize(remotefile)
            If localfilesize > remotefilesize Then
                isUploaded = False
            ElseIf localfilesize = remotefilesize Then
                isUploaded = True
            End If
            Return isUploaded
        Catch ex As Exception
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
            Return False
        End Try

    End Function
End Class
