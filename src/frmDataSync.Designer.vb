<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataSync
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
        Me.components = New System.ComponentModel.Container
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnSync = New System.Windows.Forms.Button
        Me.lblStatus = New System.Windows.Forms.Label
        Me.tmrSync = New System.Windows.Forms.Timer(Me.components)
        Me.objProgressBar = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.bgWorker = New System.ComponentModel.BackgroundWorker
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(468, 68)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(85, 35)
        Me.btnExit.TabIndex = 6
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnSync
        '
        Me.btnSync.Enabled = False
        Me.btnSync.Location = New System.Drawing.Point(327, 68)
        Me.btnSync.Name = "btnSync"
        Me.btnSync.Size = New System.Drawing.Size(135, 35)
        Me.btnSync.TabIndex = 71
        Me.btnSync.Text = "Sync"
        Me.btnSync.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Black
        Me.lblStatus.Location = New System.Drawing.Point(13, 9)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(346, 16)
        Me.lblStatus.TabIndex = 72
        Me.lblStatus.Text = "Waiting for device... Try to re-plug in the device..."
        '
        'tmrSync
        '
        Me.tmrSync.Interval = 1000
        '
        'objProgressBar
        '
        Me.objProgressBar.Location = New System.Drawing.Point(16, 32)
        Me.objProgressBar.Name = "objProgressBar"
        Me.objProgressBar.Size = New System.Drawing.Size(537, 30)
        Me.objProgressBar.TabIndex = 73
        Me.objProgressBar.Text = "[Formatted]"
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(16, 110)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(537, 111)
        Me.RichTextBox1.TabIndex = 74
        Me.RichTextBox1.Text = ""
        '
        'bgWorker
        '
        Me.bgWorker.WorkerReportsProgress = True
        '
        'frmDataSync
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(565, 233)
        Me.ControlBox = False
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.objProgressBar)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnSync)
        Me.Controls.Add(Me.btnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmDataSync"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Syncing data between PC and Mobile Device"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnSync As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents tmrSync As System.Windows.Forms.Timer
    Friend WithEvents objProgressBar As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents bgWorker As System.ComponentModel.BackgroundWorker
End Class
