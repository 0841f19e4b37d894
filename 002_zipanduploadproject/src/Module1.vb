' Shared helpers for the application. Three of them append entries to their own text log in the
' application folder, and two hand links to the shell. Each log call opens, writes and closes its
' own StreamWriter, so no file handle stays open between calls and every entry is on disk once the
' call returns.
Imports System.IO


Module Module1

    Public sAppName As String = "Fabrikam Automated schedule FTP"

    ''' <summary>
    ''' Each call appends one block to Errors.txt in the application folder. Error_Information is
    ''' free text, such as a stack trace.
    ''' </summary>
    Public Sub Error_Handler_File(ByVal Form_Name As String, ByVal Error_Information As String, ByVal Error_Message As String, ByVal Error_Number As String)

        ' The True argument opens the file in append mode and creates Errors.txt when it does not
        ' exist yet.
        Dim sw As New StreamWriter(My.Application.Info.DirectoryPath & "\Errors.txt", True)
        sw.WriteLine("Exception List For Online Backup")
        sw.WriteLine("")
        sw.WriteLine("----------------------------------")
        sw.WriteLine(DateTime.Now)
        sw.WriteLine("Form Name : " & Form_Name)
        sw.WriteLine("Error Information : " & Error_Information)
        ' The number is written before the message, although the parameters take the message
        ' first.
        sw.WriteLine("Error Number : " & Error_Number)
        sw.WriteLine("Error Message : " & Error_Message)
        sw.WriteLine("----------------------------------")
        sw.WriteLine("")
        sw.Close()
    End Sub

    ''' <summary>
    ''' Writes the same block layout as Error_Handler_File, but to flow.txt, recording a caller, a
    ''' callee, a return value and notes.
    ''' </summary>
    Public Sub Flow_track(ByVal Parent_Function As String, ByVal Child_Function As String, ByVal Returns As String, ByVal Comments As String)
        Dim sw As New StreamWriter(My.Application.Info.DirectoryPath & "\flow.txt", True)
        sw.WriteLine("Online BackUp Flow")
        sw.WriteLine("")
        sw.WriteLine("----------------------------------")
        sw.WriteLine(DateTime.Now)
        sw.WriteLine("Parent Function : " & Parent_Function)
        sw.WriteLine("Child function: " & Child_Function)
        sw.WriteLine("Returns : " & Returns)
        sw.WriteLine("comments : " & Comments)
        sw.WriteLine("----------------------------------")
        sw.WriteLine("")
        sw.Close()
    End Sub

    ''' <summary>
    ''' Adds one line per call: the current time in the default format, " : ", then the message.
    ''' </summary>
    Public Sub ApplicationFlow(ByVal sMsg As String)
        Dim sw As New StreamWriter(My.Application.Info.DirectoryPath & "\AppFlow.txt", True)
        sw.WriteLine(Now.ToString & " : " & sMsg)
        sw.Close()
    End Sub

    Public Sub ActivateSupportEmail(ByVal LnkLabel As LinkLabel)
        LnkLabel.LinkVisited = True
        ' Process.Start with a mailto URI lets the shell open the default mail client.
        System.Diagnostics.Process.Start("mailto:support@fabrikam.example")
    End Sub

    Public Sub ActivatePulseSite()
        ' A bare host name with no scheme is left to the shell to resolve as a web address.
        System.Diagnostics.Process.Start("www.fabrikam.example")
    End Sub
End Module
