''' <summary>
''' Popup that shows the first table of a DataSet in grid dgf and a text in lblmsg. Callers set
''' message, then call setmessage to show it.
''' </summary>
Public Class frmuploadpopup

    Dim _msg As String
    Property message()


        Get

            Return _msg


        End Get
        Set(ByVal msg)
            _msg = msg
        End Set

    End Property

    Public Sub fillgrid(ByVal ds As DataSet)


        Try
            ' Clearing first drops the old columns. A DataSet with no tables leaves the grid
            ' empty.
            dgf.DataSource = Nothing

            If ds.Tables.Count <> 0 Then
                dgf.DataSource = ds.Tables(0)

            End If


            dgf.Focus()


        Catch ex As Exception

        End Try

    End Sub


    Public Event refresh_grid()

    Public Sub setmessage()
        Try
            ' Blanking and repainting first makes the label visibly change, even when the new text
            ' matches the old.
            lblmsg.Text = ""
            lblmsg.Refresh()
            lblmsg.Text = message
            lblmsg.Refresh()
        Catch ex As Exception

        End Try
    End Sub

End Class
