' Stand-in for the outside SharpZipWrapper DLL that no registry serves: only the member the
' services call, handing the work on to the SharpZipLib package.
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip

Namespace KellermanSoftware.SharpZipWrapper
    Public Class ZipHelper
        ''' <summary>
        ''' Zips the file fileName of folder into zipFileName, under its own name, encrypted when a
        ''' password is given. A single file has no subfolders, so recurse changes nothing.
        ''' </summary>
        Public Function AddFilesToZip(ByVal zipFileName As String, ByVal folder As String, ByVal fileName As String, ByVal recurse As Boolean, ByVal password As String) As Boolean
            Using zip As ZipFile = ZipFile.Create(zipFileName)
                If password <> "" Then zip.Password = password
                zip.BeginUpdate()
                zip.Add(Path.Combine(folder, fileName), fileName)
                zip.CommitUpdate()
            End Using
            Return True
        End Function
    End Class
End Namespace
