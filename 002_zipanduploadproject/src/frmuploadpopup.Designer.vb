<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmuploadpopup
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.dgf = New System.Windows.Forms.DataGridView
        Me.Colfname = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Coldate = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Colsize = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Colupddate = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Coldel = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Colstatus = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.lblmsg = New System.Windows.Forms.Label
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.dgf, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(651, 498)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'dgf
        '
        Me.dgf.AllowDrop = True
        Me.dgf.AllowUserToAddRows = False
        Me.dgf.AllowUserToDeleteRows = False
        Me.dgf.AllowUserToOrderColumns = True
        Me.dgf.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgf.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Colfname, Me.Coldate, Me.Colsize, Me.Colupddate, Me.Coldel, Me.Colstatus})
        Me.dgf.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgf.DefaultCellStyle = DataGridViewCellStyle4
        Me.dgf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgf.Location = New System.Drawing.Point(3, 3)
        Me.dgf.Name = "dgf"
        Me.dgf.Size = New System.Drawing.Size(645, 465)
        Me.dgf.TabIndex = 1
        '
        'Colfname
        '
        Me.Colfname.DataPropertyName = "Colfname"
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Colfname.DefaultCellStyle = DataGridViewCellStyle1
        Me.Colfname.HeaderText = "File Name"
        Me.Colfname.Name = "Colfname"
        Me.Colfname.Width = 180
        '
        'Coldate
        '
        Me.Coldate.DataPropertyName = "Coldate"
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Coldate.DefaultCellStyle = DataGridViewCellStyle2
        Me.Coldate.HeaderText = "Created Date"
        Me.Coldate.Name = "Coldate"
        '
        'Colsize
        '
        Me.Colsize.DataPropertyName = "Colsize"
        Me.Colsize.HeaderText = "Size"
        Me.Colsize.Name = "Colsize"
        '
        'Colupddate
        '
        Me.Colupddate.DataPropertyName = "Colupddate"
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Colupddate.DefaultCellStyle = DataGridViewCellStyle3
        Me.Colupddate.HeaderText = "Uploaded"
        Me.Colupddate.Name = "Colupddate"
        Me.Colupddate.Width = 110
        '
        'Coldel
        '
        Me.Coldel.DataPropertyName = "Coldel"
        Me.Coldel.HeaderText = "Deleted"
        Me.Coldel.Name = "Coldel"
        '
        'Colstatus
        '
        Me.Colstatus.DataPropertyName = "Colstatus"
        Me.Colstatus.HeaderText = "Status"
        Me.Colstatus.Name = "Colstatus"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(462, 3)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(180, 14)
        Me.ProgressBar1.TabIndex = 2
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 70.54263!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 29.45737!))
        Me.TableLayoutPanel2.Controls.Add(Me.ProgressBar1, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lblmsg, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 474)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(645, 21)
        Me.TableLayoutPanel2.TabIndex = 3
        '
        'lblmsg
        '
        Me.lblmsg.Location = New System.Drawing.Point(3, 0)
        Me.lblmsg.Name = "lblmsg"
        Me.lblmsg.Size = New System.Drawing.Size(448, 21)
        Me.lblmsg.TabIndex = 3
        '
        'frmuploadpopup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(651, 498)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.MaximizeBox = False
        Me.Name = "frmuploadpopup"
        Me.Text = "frmuploadpopup"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.dgf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents dgf As System.Windows.Forms.DataGridView
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Colfname As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Coldate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Colsize As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Colupddate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Coldel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Colstatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblmsg As System.Windows.Forms.Label
End Class
