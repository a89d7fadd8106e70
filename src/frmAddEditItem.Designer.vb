<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddEditItem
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
        Dim UltraExplorerBarItem1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraExplorerBarItem2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraExplorerBarGroup1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddEditItem))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.btnCamera = New System.Windows.Forms.Button()
        Me.btnViewCert = New System.Windows.Forms.Button()
        Me.txtScannedDate = New System.Windows.Forms.TextBox()
        Me.txtItemNo = New System.Windows.Forms.TextBox()
        Me.cboDescription = New System.Windows.Forms.ComboBox()
        Me.ckbOutOfService = New System.Windows.Forms.CheckBox()
        Me.ckbRepair = New System.Windows.Forms.CheckBox()
        Me.txtInitials = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtSize = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboLastTagged = New System.Windows.Forms.ComboBox()
        Me.cboLocation = New System.Windows.Forms.ComboBox()
        Me.txtWLL = New System.Windows.Forms.TextBox()
        Me.txtLength = New System.Windows.Forms.TextBox()
        Me.txtLegs = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSerialNo = New System.Windows.Forms.TextBox()
        Me.txtCertificateNo = New System.Windows.Forms.TextBox()
        Me.txtBarcode = New System.Windows.Forms.TextBox()
        Me.UltraExplorerBar1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.pQuarter = New System.Windows.Forms.Panel()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.UltraExplorerBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.pQuarter)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnCamera)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnViewCert)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtScannedDate)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtItemNo)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cboDescription)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ckbOutOfService)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ckbRepair)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtInitials)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label15)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label14)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label13)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label12)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label11)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtSize)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label7)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cboLastTagged)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cboLocation)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtWLL)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtLength)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtLegs)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label10)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label9)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label8)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label6)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtSerialNo)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtCertificateNo)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtBarcode)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.UltraExplorerBar1)
        Me.SplitContainer1.Size = New System.Drawing.Size(869, 372)
        Me.SplitContainer1.SplitterDistance = 666
        Me.SplitContainer1.TabIndex = 0
        '
        'btnCamera
        '
        Me.btnCamera.Image = My.Resources.Resources.CertificateAdd24
        Me.btnCamera.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCamera.Location = New System.Drawing.Point(614, 294)
        Me.btnCamera.Name = "btnCamera"
        Me.btnCamera.Size = New System.Drawing.Size(34, 32)
        Me.btnCamera.TabIndex = 71
        Me.btnCamera.UseVisualStyleBackColor = True
        '
        'btnViewCert
        '
        Me.btnViewCert.Location = New System.Drawing.Point(434, 327)
        Me.btnViewCert.Name = "btnViewCert"
        Me.btnViewCert.Size = New System.Drawing.Size(174, 35)
        Me.btnViewCert.TabIndex = 70
        Me.btnViewCert.Text = "View Cert"
        Me.btnViewCert.UseVisualStyleBackColor = True
        '
        'txtScannedDate
        '
        Me.txtScannedDate.Location = New System.Drawing.Point(119, 219)
        Me.txtScannedDate.MaxLength = 20
        Me.txtScannedDate.Name = "txtScannedDate"
        Me.txtScannedDate.Size = New System.Drawing.Size(209, 20)
        Me.txtScannedDate.TabIndex = 69
        '
        'txtItemNo
        '
        Me.txtItemNo.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtItemNo.Location = New System.Drawing.Point(120, 40)
        Me.txtItemNo.MaxLength = 50
        Me.txtItemNo.Name = "txtItemNo"
        Me.txtItemNo.Size = New System.Drawing.Size(157, 20)
        Me.txtItemNo.TabIndex = 68
        Me.txtItemNo.Visible = False
        '
        'cboDescription
        '
        Me.cboDescription.FormattingEnabled = True
        Me.cboDescription.Location = New System.Drawing.Point(120, 143)
        Me.cboDescription.Name = "cboDescription"
        Me.cboDescription.Size = New System.Drawing.Size(208, 21)
        Me.cboDescription.TabIndex = 67
        '
        'ckbOutOfService
        '
        Me.ckbOutOfService.AutoSize = True
        Me.ckbOutOfService.Location = New System.Drawing.Point(154, 304)
        Me.ckbOutOfService.Name = "ckbOutOfService"
        Me.ckbOutOfService.Size = New System.Drawing.Size(15, 14)
        Me.ckbOutOfService.TabIndex = 66
        Me.ckbOutOfService.UseVisualStyleBackColor = True
        '
        'ckbRepair
        '
        Me.ckbRepair.AutoSize = True
        Me.ckbRepair.Location = New System.Drawing.Point(154, 263)
        Me.ckbRepair.Name = "ckbRepair"
        Me.ckbRepair.Size = New System.Drawing.Size(15, 14)
        Me.ckbRepair.TabIndex = 65
        Me.ckbRepair.UseVisualStyleBackColor = True
        '
        'txtInitials
        '
        Me.txtInitials.Location = New System.Drawing.Point(434, 66)
        Me.txtInitials.MaxLength = 50
        Me.txtInitials.Name = "txtInitials"
        Me.txtInitials.Size = New System.Drawing.Size(174, 20)
        Me.txtInitials.TabIndex = 64
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(359, 70)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(36, 13)
        Me.Label15.TabIndex = 63
        Me.Label15.Text = "Initials"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(55, 264)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(50, 13)
        Me.Label14.TabIndex = 62
        Me.Label14.Text = "In Repair"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(55, 305)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(77, 13)
        Me.Label13.TabIndex = 61
        Me.Label13.Text = "Out Of Service"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(55, 222)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(30, 13)
        Me.Label12.TabIndex = 60
        Me.Label12.Text = "Date"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(359, 147)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(27, 13)
        Me.Label11.TabIndex = 59
        Me.Label11.Text = "Size"
        '
        'txtSize
        '
        Me.txtSize.Location = New System.Drawing.Point(434, 143)
        Me.txtSize.MaxLength = 20
        Me.txtSize.Name = "txtSize"
        Me.txtSize.Size = New System.Drawing.Size(174, 20)
        Me.txtSize.TabIndex = 58
        '
        'Label7
        '
        Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(55, 11)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(553, 24)
        Me.Label7.TabIndex = 57
        Me.Label7.Text = "Add / Edit an Item"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboLastTagged
        '
        Me.cboLastTagged.FormattingEnabled = True
        Me.cboLastTagged.Items.AddRange(New Object() {"", "Red", "Green", "Blue", "Yellow"})
        Me.cboLastTagged.Location = New System.Drawing.Point(119, 182)
        Me.cboLastTagged.Name = "cboLastTagged"
        Me.cboLastTagged.Size = New System.Drawing.Size(113, 21)
        Me.cboLastTagged.TabIndex = 56
        '
        'cboLocation
        '
        Me.cboLocation.FormattingEnabled = True
        Me.cboLocation.Location = New System.Drawing.Point(119, 104)
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(208, 21)
        Me.cboLocation.TabIndex = 55
        '
        'txtWLL
        '
        Me.txtWLL.Location = New System.Drawing.Point(434, 104)
        Me.txtWLL.MaxLength = 20
        Me.txtWLL.Name = "txtWLL"
        Me.txtWLL.Size = New System.Drawing.Size(174, 20)
        Me.txtWLL.TabIndex = 54
        '
        'txtLength
        '
        Me.txtLength.Location = New System.Drawing.Point(434, 220)
        Me.txtLength.MaxLength = 20
        Me.txtLength.Name = "txtLength"
        Me.txtLength.Size = New System.Drawing.Size(174, 20)
        Me.txtLength.TabIndex = 53
        '
        'txtLegs
        '
        Me.txtLegs.Location = New System.Drawing.Point(434, 182)
        Me.txtLegs.MaxLength = 20
        Me.txtLegs.Name = "txtLegs"
        Me.txtLegs.Size = New System.Drawing.Size(174, 20)
        Me.txtLegs.TabIndex = 52
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(359, 186)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(30, 13)
        Me.Label10.TabIndex = 51
        Me.Label10.Text = "Legs"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(359, 108)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(30, 13)
        Me.Label9.TabIndex = 50
        Me.Label9.Text = "WLL"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(359, 224)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 13)
        Me.Label8.TabIndex = 49
        Me.Label8.Text = "Length"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(55, 184)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(42, 13)
        Me.Label6.TabIndex = 48
        Me.Label6.Text = "Quarter"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(54, 146)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 47
        Me.Label5.Text = "Description"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(359, 305)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 13)
        Me.Label4.TabIndex = 46
        Me.Label4.Text = "CertificateNo"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(359, 264)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 13)
        Me.Label3.TabIndex = 45
        Me.Label3.Text = "SerialNo"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(54, 108)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 44
        Me.Label2.Text = "Location"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(55, 70)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "Barcode"
        '
        'txtSerialNo
        '
        Me.txtSerialNo.Location = New System.Drawing.Point(434, 260)
        Me.txtSerialNo.MaxLength = 20
        Me.txtSerialNo.Name = "txtSerialNo"
        Me.txtSerialNo.Size = New System.Drawing.Size(174, 20)
        Me.txtSerialNo.TabIndex = 42
        '
        'txtCertificateNo
        '
        Me.txtCertificateNo.Location = New System.Drawing.Point(434, 301)
        Me.txtCertificateNo.MaxLength = 20
        Me.txtCertificateNo.Name = "txtCertificateNo"
        Me.txtCertificateNo.Size = New System.Drawing.Size(174, 20)
        Me.txtCertificateNo.TabIndex = 41
        '
        'txtBarcode
        '
        Me.txtBarcode.Location = New System.Drawing.Point(120, 66)
        Me.txtBarcode.MaxLength = 20
        Me.txtBarcode.Name = "txtBarcode"
        Me.txtBarcode.Size = New System.Drawing.Size(207, 20)
        Me.txtBarcode.TabIndex = 40
        '
        'UltraExplorerBar1
        '
        Me.UltraExplorerBar1.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarItem1.Key = "Save"
        Appearance13.Image = My.Resources.Resources.Save64
        UltraExplorerBarItem1.Settings.AppearancesLarge.Appearance = Appearance13
        UltraExplorerBarItem1.Text = "Save"
        UltraExplorerBarItem2.Key = "Exit"
        Appearance14.Image = My.Resources.Resources.WindowSendToFront64
        UltraExplorerBarItem2.Settings.AppearancesLarge.Appearance = Appearance14
        UltraExplorerBarItem2.Text = "Exit"
        UltraExplorerBarGroup1.Items.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem() {UltraExplorerBarItem1, UltraExplorerBarItem2})
        UltraExplorerBarGroup1.Text = "Items"
        Me.UltraExplorerBar1.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup1})
        Me.UltraExplorerBar1.GroupSettings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ListView
        Me.UltraExplorerBar1.ImageSizeLarge = New System.Drawing.Size(64, 64)
        Me.UltraExplorerBar1.Location = New System.Drawing.Point(0, 0)
        Me.UltraExplorerBar1.Name = "UltraExplorerBar1"
        Me.UltraExplorerBar1.Size = New System.Drawing.Size(195, 368)
        Me.UltraExplorerBar1.Style = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarStyle.ExplorerBar
        Me.UltraExplorerBar1.TabIndex = 1
        Me.UltraExplorerBar1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[True]
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'pQuarter
        '
        Me.pQuarter.Location = New System.Drawing.Point(238, 182)
        Me.pQuarter.Name = "pQuarter"
        Me.pQuarter.Size = New System.Drawing.Size(90, 21)
        Me.pQuarter.TabIndex = 72
        '
        'frmAddEditItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(869, 372)
        Me.ControlBox = False
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAddEditItem"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add/Edit Items"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.UltraExplorerBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents btnViewCert As System.Windows.Forms.Button
    Friend WithEvents txtScannedDate As System.Windows.Forms.TextBox
    Friend WithEvents txtItemNo As System.Windows.Forms.TextBox
    Friend WithEvents cboDescription As System.Windows.Forms.ComboBox
    Friend WithEvents ckbOutOfService As System.Windows.Forms.CheckBox
    Friend WithEvents ckbRepair As System.Windows.Forms.CheckBox
    Friend WithEvents txtInitials As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtSize As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboLastTagged As System.Windows.Forms.ComboBox
    Friend WithEvents cboLocation As System.Windows.Forms.ComboBox
    Friend WithEvents txtWLL As System.Windows.Forms.TextBox
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
    Friend WithEvents txtLegs As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSerialNo As System.Windows.Forms.TextBox
    Friend WithEvents txtCertificateNo As System.Windows.Forms.TextBox
    Friend WithEvents txtBarcode As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents UltraExplorerBar1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents btnCamera As System.Windows.Forms.Button
    Friend WithEvents pQuarter As System.Windows.Forms.Panel
End Class
