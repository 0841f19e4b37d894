' Builds a settings folder path under the machine-wide application data folder and appends
' diagnostic text files there. Error_Handler_File appends a framed error record to Errors.txt, and
' ApplicationFlow appends timestamped lines to a monthly log, passing its own failures to
' Error_Handler_File. Neither creates the folder, so nothing is written until it exists.
Imports System.IO
Imports System.Data.OleDb
Module Module1
    Public lstDirectoryName As String = "AutomatedFTP"

    Private lstProgramData As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
    ''' <summary>
    ''' Shared base path for both log files.
    ''' </summary>
    Public lstSettingFiles As String = lstProgramData + "\" + lstDirectoryName
    Sub Error_Handler_File(ByVal Form_Name As String, ByVal Error_Information As String, ByVal Error_Message As String, ByVal Error_Number As String)
        ' Any failure while logging is swallowed, so error reporting never throws back to its
        ' caller.
        Try
            If Directory.Exists(lstSettingFiles) Then
                Dim File_Path As String = String.Empty
                File_Path = lstSettingFiles + "\Errors.txt"
                If (Not File.Exists(File_Path)) Then
                    ' Close releases the handle returned by File.Create so the StreamWriter below
                    ' can open the same file.
                    File.Create(File_Path).Close()
                End If

                Dim srWrite As New System.IO.StreamWriter(lstSettingFiles + "\Errors.txt", True)
                srWrite.WriteLine("Exception List For Online Backup")
                srWrite.WriteLine("")
                srWrite.WriteLine("----------------------------------")
                srWrite.WriteLine(Date.Now())
                srWrite.WriteLine("Form Name : " & Form_Name)
                srWrite.WriteLine("Error Information : " & Error_Information)
                srWrite.WriteLine("Error Number : " & Error_Number)
                srWrite.WriteLine("Error Message : " & Error_Message)
                srWrite.WriteLine("----------------------------------")
                srWrite.WriteLine("")
                srWrite.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub ApplicationFlow(ByVal sMsg As String)
        Try
            If Directory.Exists(lstSettingFiles) Then
                Dim srWrite As StreamWriter
                ' Month and year are joined unpadded, giving one append-only file per calendar
                ' month.
                srWrite = New System.IO.StreamWriter(lstSettingFiles + "\AppFlow_" + Now.Month.ToString + Now.Year.ToString + ".txt", True)

                srWrite.WriteLine(Now.ToString + " : " + sMsg)
                srWrite.Close()
            End If
        Catch ex As Exception
            ' The exception source stands in for the form name in the error record.
            Error_Handler_File(ex.Source, ex.StackTrace, ex.Message, Err.Number.ToString)
        End Try
    End Sub
End Module
