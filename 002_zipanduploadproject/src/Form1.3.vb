Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Form  Events "


    Private Sub LinkLabel7_LinkClicked(ByVal sender As System.Object, _
                           ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel7.LinkClicked
        ' The helper marks this label visited before opening the mail client.
        ActivateSupportEmail(LinkLabel7)
    End Sub

    Private Sub LinkLabel8_LinkClicked(ByVal sender As System.Object, _
                              ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel8.LinkClicked
        ' This helper takes no label, so the link is not marked visited.
        ActivatePulseSite()
    End Sub

#End Region

#Region " Functions "
    Public Delegate Sub dele_update_popup(ByVal str As String)

#End Region

End Class
