' Holds the form's shared state: FTP connection settings kept as strings, datasets for the
' settings file and the update and email logs, and a SendEMail instance. Both XML paths are fixed
' at construction from the executable's folder, so settings follow the installed copy. Two link
' labels pass clicks to Module1, which opens the support mail client or the web site through the
' shell.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Class Level Declarations "
    Dim _Strcreated As String
    Dim _StrRemoteHost As String
    Dim _StrRemoteUser As String
    Dim _StrRemotePassword As String
    Dim _StrRemotePath As String
    Dim _StrLocalPath As String
    Dim _UploadTime As String
    Dim result As DialogResult
    Dim _dsXMLFTP As New DataSet
    ''' <summary>
    ''' The service's files, read and written next to the executable that both are installed beside.
    ''' </summary>
    Dim _XMLFTPPath As String = My.Application.Info.DirectoryPath + "\FTPSettings.xml"
    ''' <summary>
    ''' Built like the settings path, so the next-upload file is always read from and written to the
    ''' executable's folder.
    ''' </summary>
    Dim lsNextUploadPath As String = My.Application.Info.DirectoryPath + "\NextUpload.xml"
    Dim updateLogDS As DataSet
    Dim updateLogTable As DataTable
    Dim emaillog As New DataSet
    Dim emaillodtable As DataTable
    Dim dt As New DataTable
    Dim dtEmail As DataTable
    Dim ObjSetting As New SendEMail
#End Region 'Class Level Declarations

#Region " Form  Events "


    Private Sub LinkLabel7_LinkClicked(ByVal sender As System.Object, _
                           ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel7.LinkClicked
        ' The label is passed so Module1 can mark it visited before opening the mail client.
        ActivateSupportEmail(LinkLabel7)
    End Sub

    Private Sub LinkLabel8_LinkClicked(ByVal sender As System.Object, _
                              ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel8.LinkClicked
        ActivatePulseSite()
    End Sub

#End Region

#Region " Functions "
    Public Delegate Sub dele_update_popup(ByVal str As String)

#End Region

End Class
