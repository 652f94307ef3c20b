Partial Class AboutDialogBox

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region "Windows Form Designer generated code"

    '''<summary>
    '''Required method for Designer support - do not modify 
    '''the contents of this method with the code editor.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me._productPictureBox = New System.Windows.Forms.PictureBox()
        Me.productHeaderLabel = New System.Windows.Forms.Label()
        Me._versionLabel = New System.Windows.Forms.Label()
        Me._closeButton = New System.Windows.Forms.Button()
        Me._splashTimer = New System.Windows.Forms.Timer(Me.components)
        Me._detailsPanel = New System.Windows.Forms.Panel()
        Me.serialNumberLabel = New System.Windows.Forms.Label()
        Me.licenseBorderlabel = New System.Windows.Forms.Label()
        Me._registeredSerialLabel = New System.Windows.Forms.Label()
        Me._registeredOrganizationLabel = New System.Windows.Forms.Label()
        Me._registeredDepartmentLabel = New System.Windows.Forms.Label()
        Me._headerLabel = New System.Windows.Forms.Label()
        Me._updatesPanel = New System.Windows.Forms.Panel()
        Me._updatesListBox = New System.Windows.Forms.ListBox()
        Me.updatesLabel = New System.Windows.Forms.Label()
        Me.updatesBorderLabel = New System.Windows.Forms.Label()
        Me._plusPackageLabel = New System.Windows.Forms.Label()
        Me._acknowledgmentsToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._copyrightPanel = New System.Windows.Forms.Panel()
        Me.copyrightLabel = New System.Windows.Forms.Label()
        Me._copyrightTextLabel = New System.Windows.Forms.Label()
        Me._detailsToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._eulaButton = New System.Windows.Forms.Button()
        CType(Me._productPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._detailsPanel.SuspendLayout()
        Me._updatesPanel.SuspendLayout()
        Me._copyrightPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_productPictureBox
        '
        Me._productPictureBox.Location = New System.Drawing.Point(0, 15)
        Me._productPictureBox.Name = "_productPictureBox"
        Me._productPictureBox.Size = New System.Drawing.Size(195, 228)
        Me._productPictureBox.TabIndex = 0
        Me._productPictureBox.TabStop = False
        '
        'productHeaderLabel
        '
        Me.productHeaderLabel.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.productHeaderLabel.ForeColor = System.Drawing.Color.Black
        Me.productHeaderLabel.Location = New System.Drawing.Point(195, 35)
        Me.productHeaderLabel.Name = "productHeaderLabel"
        Me.productHeaderLabel.Size = New System.Drawing.Size(444, 32)
        Me.productHeaderLabel.TabIndex = 1
        Me.productHeaderLabel.Text = "Solrato™ X100 Evaluation Software"
        '
        '_versionLabel
        '
        Me._versionLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._versionLabel.Location = New System.Drawing.Point(197, 73)
        Me._versionLabel.Name = "_versionLabel"
        Me._versionLabel.Size = New System.Drawing.Size(416, 28)
        Me._versionLabel.TabIndex = 2
        Me._versionLabel.Text = "Version: #"
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.BackColor = System.Drawing.Color.White
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._closeButton.ForeColor = System.Drawing.Color.Black
        Me._closeButton.Location = New System.Drawing.Point(704, 376)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(88, 24)
        Me._closeButton.TabIndex = 4
        Me._closeButton.Text = "&Close"
        Me._closeButton.UseVisualStyleBackColor = False
        '
        '_splashTimer
        '
        Me._splashTimer.Interval = 5000
        '
        '_detailsPanel
        '
        Me._detailsPanel.Controls.Add(Me.serialNumberLabel)
        Me._detailsPanel.Controls.Add(Me.licenseBorderlabel)
        Me._detailsPanel.Controls.Add(Me._registeredSerialLabel)
        Me._detailsPanel.Controls.Add(Me._registeredOrganizationLabel)
        Me._detailsPanel.Controls.Add(Me._registeredDepartmentLabel)
        Me._detailsPanel.Controls.Add(Me._headerLabel)
        Me._detailsPanel.Location = New System.Drawing.Point(201, 188)
        Me._detailsPanel.Name = "_detailsPanel"
        Me._detailsPanel.Size = New System.Drawing.Size(412, 87)
        Me._detailsPanel.TabIndex = 17
        '
        'serialNumberLabel
        '
        Me.serialNumberLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.serialNumberLabel.Location = New System.Drawing.Point(-4, 61)
        Me.serialNumberLabel.Name = "serialNumberLabel"
        Me.serialNumberLabel.Size = New System.Drawing.Size(98, 16)
        Me.serialNumberLabel.TabIndex = 23
        Me.serialNumberLabel.Text = "Serial number:"
        '
        'licenseBorderlabel
        '
        Me.licenseBorderlabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.licenseBorderlabel.Location = New System.Drawing.Point(0, 1)
        Me.licenseBorderlabel.Name = "licenseBorderlabel"
        Me.licenseBorderlabel.Size = New System.Drawing.Size(424, 1)
        Me.licenseBorderlabel.TabIndex = 22
        '
        '_registeredSerialLabel
        '
        Me._registeredSerialLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._registeredSerialLabel.Location = New System.Drawing.Point(104, 61)
        Me._registeredSerialLabel.Name = "_registeredSerialLabel"
        Me._registeredSerialLabel.Size = New System.Drawing.Size(168, 16)
        Me._registeredSerialLabel.TabIndex = 21
        Me._registeredSerialLabel.Text = "BIA-0003"
        '
        '_registeredOrganizationLabel
        '
        Me._registeredOrganizationLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._registeredOrganizationLabel.Location = New System.Drawing.Point(-4, 45)
        Me._registeredOrganizationLabel.Name = "_registeredOrganizationLabel"
        Me._registeredOrganizationLabel.Size = New System.Drawing.Size(256, 16)
        Me._registeredOrganizationLabel.TabIndex = 20
        Me._registeredOrganizationLabel.Text = "Solrato AB"
        '
        '_registeredDepartmentLabel
        '
        Me._registeredDepartmentLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._registeredDepartmentLabel.Location = New System.Drawing.Point(-4, 29)
        Me._registeredDepartmentLabel.Name = "_registeredDepartmentLabel"
        Me._registeredDepartmentLabel.Size = New System.Drawing.Size(256, 16)
        Me._registeredDepartmentLabel.TabIndex = 19
        Me._registeredDepartmentLabel.Text = "Department of Software"
        '
        '_headerLabel
        '
        Me._headerLabel.BackColor = System.Drawing.Color.White
        Me._headerLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._headerLabel.Location = New System.Drawing.Point(-4, 13)
        Me._headerLabel.Name = "_headerLabel"
        Me._headerLabel.Size = New System.Drawing.Size(184, 16)
        Me._headerLabel.TabIndex = 18
        Me._headerLabel.Text = "This software is licensed to:"
        '
        '_updatesPanel
        '
        Me._updatesPanel.Controls.Add(Me._updatesListBox)
        Me._updatesPanel.Controls.Add(Me.updatesLabel)
        Me._updatesPanel.Controls.Add(Me.updatesBorderLabel)
        Me._updatesPanel.Location = New System.Drawing.Point(201, 104)
        Me._updatesPanel.Name = "_updatesPanel"
        Me._updatesPanel.Size = New System.Drawing.Size(412, 78)
        Me._updatesPanel.TabIndex = 19
        '
        '_updatesListBox
        '
        Me._updatesListBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._updatesListBox.ItemHeight = 15
        Me._updatesListBox.Location = New System.Drawing.Point(0, 24)
        Me._updatesListBox.Name = "_updatesListBox"
        Me._updatesListBox.Size = New System.Drawing.Size(412, 49)
        Me._updatesListBox.TabIndex = 25
        '
        'updatesLabel
        '
        Me.updatesLabel.BackColor = System.Drawing.Color.White
        Me.updatesLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.updatesLabel.Location = New System.Drawing.Point(-3, 5)
        Me.updatesLabel.Name = "updatesLabel"
        Me.updatesLabel.Size = New System.Drawing.Size(184, 16)
        Me.updatesLabel.TabIndex = 24
        Me.updatesLabel.Text = "Updates:"
        '
        'updatesBorderLabel
        '
        Me.updatesBorderLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.updatesBorderLabel.Location = New System.Drawing.Point(0, 1)
        Me.updatesBorderLabel.Name = "updatesBorderLabel"
        Me.updatesBorderLabel.Size = New System.Drawing.Size(423, 1)
        Me.updatesBorderLabel.TabIndex = 23
        '
        '_plusPackageLabel
        '
        Me._plusPackageLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._plusPackageLabel.Location = New System.Drawing.Point(360, 74)
        Me._plusPackageLabel.Name = "_plusPackageLabel"
        Me._plusPackageLabel.Size = New System.Drawing.Size(272, 28)
        Me._plusPackageLabel.TabIndex = 20
        Me._plusPackageLabel.Text = "Plus Package"
        '
        '_acknowledgmentsToolTip
        '
        Me._acknowledgmentsToolTip.AutomaticDelay = 0
        '
        '_copyrightPanel
        '
        Me._copyrightPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._copyrightPanel.Controls.Add(Me.copyrightLabel)
        Me._copyrightPanel.Controls.Add(Me._copyrightTextLabel)
        Me._copyrightPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me._copyrightPanel.Location = New System.Drawing.Point(201, 317)
        Me._copyrightPanel.Name = "_copyrightPanel"
        Me._copyrightPanel.Size = New System.Drawing.Size(412, 93)
        Me._copyrightPanel.TabIndex = 23
        '
        'copyrightLabel
        '
        Me.copyrightLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.copyrightLabel.Location = New System.Drawing.Point(3, 35)
        Me.copyrightLabel.Name = "copyrightLabel"
        Me.copyrightLabel.Size = New System.Drawing.Size(422, 1)
        Me.copyrightLabel.TabIndex = 31
        '
        '_copyrightTextLabel
        '
        Me._copyrightTextLabel.BackColor = System.Drawing.Color.White
        Me._copyrightTextLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._copyrightTextLabel.Location = New System.Drawing.Point(-3, 59)
        Me._copyrightTextLabel.Name = "_copyrightTextLabel"
        Me._copyrightTextLabel.Size = New System.Drawing.Size(250, 16)
        Me._copyrightTextLabel.TabIndex = 30
        Me._copyrightTextLabel.Text = "© 2023 Mimera - All rights reserved."
        Me._copyrightTextLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_detailsToolTip
        '
        Me._detailsToolTip.AutomaticDelay = 0
        '
        '_eulaButton
        '
        Me._eulaButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._eulaButton.BackColor = System.Drawing.Color.White
        Me._eulaButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._eulaButton.ForeColor = System.Drawing.Color.Black
        Me._eulaButton.Location = New System.Drawing.Point(638, 78)
        Me._eulaButton.Name = "_eulaButton"
        Me._eulaButton.Size = New System.Drawing.Size(154, 24)
        Me._eulaButton.TabIndex = 25
        Me._eulaButton.Text = "&License Agreement..."
        Me._eulaButton.UseVisualStyleBackColor = False
        '
        'AboutDialogBox
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(804, 412)
        Me.ControlBox = False
        Me.Controls.Add(Me._closeButton)
        Me.Controls.Add(Me._eulaButton)
        Me.Controls.Add(Me._plusPackageLabel)
        Me.Controls.Add(Me._updatesPanel)
        Me.Controls.Add(Me._detailsPanel)
        Me.Controls.Add(Me._versionLabel)
        Me.Controls.Add(Me.productHeaderLabel)
        Me.Controls.Add(Me._productPictureBox)
        Me.Controls.Add(Me._copyrightPanel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutDialogBox"
        Me.ShowInTaskbar = False
        Me.Text = "About"
        CType(Me._productPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me._detailsPanel.ResumeLayout(False)
        Me._updatesPanel.ResumeLayout(False)
        Me._copyrightPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents _copyrightPanel As System.Windows.Forms.Panel
    Friend WithEvents copyrightLabel As System.Windows.Forms.Label
    Friend WithEvents _copyrightTextLabel As System.Windows.Forms.Label
    Friend WithEvents _detailsToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents _eulaButton As System.Windows.Forms.Button
    Friend WithEvents _productPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents productHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _versionLabel As System.Windows.Forms.Label
    Friend WithEvents _splashTimer As System.Windows.Forms.Timer
    Friend WithEvents _registeredSerialLabel As System.Windows.Forms.Label
    Friend WithEvents _registeredOrganizationLabel As System.Windows.Forms.Label
    Friend WithEvents _registeredDepartmentLabel As System.Windows.Forms.Label
    Friend WithEvents _headerLabel As System.Windows.Forms.Label
    Friend WithEvents licenseBorderlabel As System.Windows.Forms.Label
    Friend WithEvents serialNumberLabel As System.Windows.Forms.Label
    Friend WithEvents _detailsPanel As System.Windows.Forms.Panel
    Friend WithEvents _updatesPanel As System.Windows.Forms.Panel
    Friend WithEvents updatesBorderLabel As System.Windows.Forms.Label
    Friend WithEvents updatesLabel As System.Windows.Forms.Label
    Friend WithEvents _updatesListBox As System.Windows.Forms.ListBox
    Friend WithEvents _plusPackageLabel As System.Windows.Forms.Label
    Friend WithEvents _acknowledgmentsToolTip As System.Windows.Forms.ToolTip
End Class
