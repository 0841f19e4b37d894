Imports System.IO
Imports System.Reflection

''' <summary>
''' What the tests share: the folders the parts use, the servers .ci/run starts (FTP_ROOT, MAIL_DIR),
''' and the settings files as the parts ship them.
''' </summary>
Friend Module Support
    ''' <summary>The folder beside the executable, as 001 and the window see it here.</summary>
    Public ReadOnly AppDir As String = System.Windows.Forms.Application.StartupPath
    Public ReadOnly Shipped As String = Path.GetDirectoryName(GetType(Support).Assembly.Location)
    Public ReadOnly FtpRoot As String = Environment.GetEnvironmentVariable("FTP_ROOT")
    Public ReadOnly MailDir As String = Environment.GetEnvironmentVariable("MAIL_DIR")

    ''' <summary>Copies the shipped settings into folder and removes what an earlier run left.</summary>
    Public Sub Install(ByVal shippedFolder As String, ByVal folder As String, ByVal ParamArray names() As String)
        Directory.CreateDirectory(folder)
        For Each name As String In names
            File.Copy(Path.Combine(shippedFolder, name), Path.Combine(folder, name), True)
        Next
        For Each name As String In {"updatelog.xml", "Errors.txt", "AppFlow.txt", "Temp", "TempZip"}
            If File.Exists(Path.Combine(folder, name)) Then File.Delete(Path.Combine(folder, name))
            If Directory.Exists(Path.Combine(folder, name)) Then Directory.Delete(Path.Combine(folder, name), True)
        Next
        For Each flow As String In Directory.GetFiles(folder, "AppFlow_*.txt")
            File.Delete(flow)
        Next
        EmptyFolder(Path.Combine(FtpRoot, "backup"))
    End Sub

    Public Function EmptyFolder(ByVal folder As String) As String
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Public Function NewFolder() As String
        Return EmptyFolder(Path.Combine(Path.GetTempPath(), "backend-tests", Guid.NewGuid().ToString("N")))
    End Function

    Public Function WriteFile(ByVal folder As String, ByVal name As String, ByVal size As Integer, Optional ByVal daysOld As Integer = 0) As String
        Dim fullName As String = Path.Combine(folder, name)
        File.WriteAllBytes(fullName, Enumerable.Repeat(CByte(65), size).ToArray())
        File.SetLastWriteTime(fullName, Now.AddDays(-daysOld))
        Return fullName
    End Function

    ''' <summary>Sets the Value of each Key in a key/value settings file (FTPSettings.xml).</summary>
    Public Sub SetKeys(ByVal file As String, ByVal ParamArray pairs() As String)
        Dim ds As New DataSet
        ds.ReadXml(file)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            ds.Tables(0).Select("Key='" & pairs(i) & "'")(0)("Value") = pairs(i + 1)
        Next
        ds.WriteXml(file)
    End Sub

    Public Function KeyValue(ByVal file As String, ByVal key As String) As String
        Dim ds As New DataSet
        ds.ReadXml(file)
        Return ds.Tables(0).Select("Key='" & key & "'")(0)("Value").ToString
    End Function

    ''' <summary>Sets columns of the first row of a one-row file (NextUpload.xml, Setting.xml).</summary>
    Public Sub SetRow(ByVal file As String, ByVal ParamArray pairs() As String)
        Dim ds As New DataSet
        ds.ReadXml(file)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            ds.Tables(0).Rows(0)(pairs(i)) = pairs(i + 1)
        Next
        ds.WriteXml(file)
    End Sub

    Public Function FirstRow(ByVal file As String) As DataRow
        Dim ds As New DataSet
        ds.ReadXml(file)
        Return ds.Tables(0).Rows(0)
    End Function

    Public Function Stamp(ByVal time As Date) As String
        Return time.ToString("yyyy-MM-dd HH:mm:ss")
    End Function

    ''' <summary>Writes an update log with rows of FileName, Created_Date and Status.</summary>
    Public Sub WriteLog(ByVal file As String, ByVal ParamArray rows()() As String)
        Dim table As New DataTable("File")
        For Each column As String In {"file_id", "FileName", "Created_Date", "Uploaded_Date", "Deleted_Date", "Status"}
            table.Columns.Add(column)
        Next
        For Each row As String() In rows
            table.Rows.Add(table.Rows.Count.ToString, row(0), row(1), row(1), "", row(2))
        Next
        Dim ds As New DataSet("Files")
        ds.Tables.Add(table)
        ds.WriteXml(file)
    End Sub

    ''' <summary>Status of each row of an update log, by file name.</summary>
    Public Function LogStatus(ByVal file As String) As Dictionary(Of String, String)
        Dim ds As New DataSet
        ds.ReadXml(file)
        Return ds.Tables(0).Rows.Cast(Of DataRow).ToDictionary(Function(r) r("FileName").ToString, Function(r) r("Status").ToString)
    End Function

    Public Function OnFtp(ByVal remoteName As String) As Boolean
        Return File.Exists(Path.Combine(FtpRoot, "backup", remoteName))
    End Function

    Public Function MailCount() As Integer
        Return If(Directory.Exists(Path.Combine(MailDir, "new")), Directory.GetFiles(Path.Combine(MailDir, "new")).Length, 0)
    End Function

    Public Function LastMail() As String
        Return File.ReadAllText(New DirectoryInfo(Path.Combine(MailDir, "new")).GetFiles().OrderBy(Function(f) f.LastWriteTimeUtc).Last().FullName)
    End Function

    ''' <summary>Starts a service as mono-service does, with its timer stopped so that the tests tick it.</summary>
    Public Function Started(Of TService As {ServiceProcess.ServiceBase, New})() As TService
        Dim service As New TService
        ServiceTimer(service).Stop()
        CallMember(service, "OnStart", New Object() {New String() {}})
        Return service
    End Function

    ''' <summary>Makes the next upload due or not, then runs one Elapsed of the service's timer.</summary>
    Public Sub Tick(ByVal service As ServiceProcess.ServiceBase, ByVal nextUploadFile As String, ByVal due As Boolean)
        SetRow(nextUploadFile, "UploadTime", Stamp(If(due, Now.AddHours(-1), Now.AddHours(1))))
        CallMember(service, "Timer1_Elapsed", Nothing, Nothing)
        ServiceTimer(service).Stop()
    End Sub

    Private Function ServiceTimer(ByVal service As ServiceProcess.ServiceBase) As Timers.Timer
        Return service.GetType().GetProperty("Timer1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(service)
    End Function

    ''' <summary>Calls a member of target whatever its access, as the service host or the timer does.</summary>
    Public Function CallMember(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim method As MethodInfo = target.GetType().GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length)
        Try
            Return method.Invoke(target, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function
End Module
