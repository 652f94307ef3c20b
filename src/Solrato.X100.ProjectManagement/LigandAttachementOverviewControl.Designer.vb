<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class LigandAttachementOverviewControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LigandAttachementOverviewControl))
        Me._assayPictureBox = New System.Windows.Forms.PictureBox
        Me._headerLabel = New System.Windows.Forms.Label
        Me._assayTypeHeaderLabel = New System.Windows.Forms.Label
        Me._assayTypeLabel = New System.Windows.Forms.Label
        Me._chipLabel = New System.Windows.Forms.Label
        Me._chipHeaderLabel = New System.Windows.Forms.Label
        Me._ligandLabel = New System.Windows.Forms.Label
        Me._ligandHeaderLabel = New System.Windows.Forms.Label
        Me._captureLabel = New System.Windows.Forms.Label
        Me._captureHeaderLabel = New System.Windows.Forms.Label
        Me._debugInfoToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._editButton = New System.Windows.Forms.Button
        CType(Me._assayPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_assayPictureBox
        '
        Me._assayPictureBox.Image = CType(resources.GetObject("_assayPictureBox.Image"), System.Drawing.Image)
        Me._assayPictureBox.Location = New System.Drawing.Point(0, 11)
        Me._assayPictureBox.Name = "_assayPictureBox"
        Me._assayPictureBox.Size = New System.Drawing.Size(154, 137)
        Me._assayPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me._assayPictureBox.TabIndex = 0
        Me._assayPictureBox.TabStop = False
        '
        '_headerLabel
        '
        Me._headerLabel.AutoSize = True
        Me._headerLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._headerLabel.Location = New System.Drawing.Point(3, 0)
        Me._headerLabel.Name = "_headerLabel"
        Me._headerLabel.Size = New System.Drawing.Size(133, 20)
        Me._headerLabel.TabIndex = 1
        Me._headerLabel.Text = "Assay Overview"
        Me._headerLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_assayTypeHeaderLabel
        '
        Me._assayTypeHeaderLabel.AutoSize = True
        Me._assayTypeHeaderLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._assayTypeHeaderLabel.Location = New System.Drawing.Point(160, 29)
        Me._assayTypeHeaderLabel.Name = "_assayTypeHeaderLabel"
        Me._assayTypeHeaderLabel.Size = New System.Drawing.Size(76, 13)
        Me._assayTypeHeaderLabel.TabIndex = 2
        Me._assayTypeHeaderLabel.Text = "Type of assay:"
        '
        '_assayTypeLabel
        '
        Me._assayTypeLabel.AutoSize = True
        Me._assayTypeLabel.Location = New System.Drawing.Point(276, 29)
        Me._assayTypeLabel.Name = "_assayTypeLabel"
        Me._assayTypeLabel.Size = New System.Drawing.Size(69, 13)
        Me._assayTypeLabel.TabIndex = 3
        Me._assayTypeLabel.Text = "<assay type>"
        '
        '_chipLabel
        '
        Me._chipLabel.AutoSize = True
        Me._chipLabel.Location = New System.Drawing.Point(275, 107)
        Me._chipLabel.Name = "_chipLabel"
        Me._chipLabel.Size = New System.Drawing.Size(39, 13)
        Me._chipLabel.TabIndex = 5
        Me._chipLabel.Text = "<chip>"
        '
        '_chipHeaderLabel
        '
        Me._chipHeaderLabel.AutoSize = True
        Me._chipHeaderLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chipHeaderLabel.Location = New System.Drawing.Point(160, 107)
        Me._chipHeaderLabel.Name = "_chipHeaderLabel"
        Me._chipHeaderLabel.Size = New System.Drawing.Size(75, 13)
        Me._chipHeaderLabel.TabIndex = 4
        Me._chipHeaderLabel.Text = "Selected chip:"
        '
        '_ligandLabel
        '
        Me._ligandLabel.AutoSize = True
        Me._ligandLabel.Location = New System.Drawing.Point(275, 55)
        Me._ligandLabel.Name = "_ligandLabel"
        Me._ligandLabel.Size = New System.Drawing.Size(47, 13)
        Me._ligandLabel.TabIndex = 9
        Me._ligandLabel.Text = "<ligand>"
        '
        '_ligandHeaderLabel
        '
        Me._ligandHeaderLabel.AutoSize = True
        Me._ligandHeaderLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ligandHeaderLabel.Location = New System.Drawing.Point(160, 55)
        Me._ligandHeaderLabel.Name = "_ligandHeaderLabel"
        Me._ligandHeaderLabel.Size = New System.Drawing.Size(71, 13)
        Me._ligandHeaderLabel.TabIndex = 8
        Me._ligandHeaderLabel.Text = "Ligand name:"
        '
        '_captureLabel
        '
        Me._captureLabel.AutoSize = True
        Me._captureLabel.Location = New System.Drawing.Point(275, 81)
        Me._captureLabel.Name = "_captureLabel"
        Me._captureLabel.Size = New System.Drawing.Size(94, 13)
        Me._captureLabel.TabIndex = 11
        Me._captureLabel.Text = "<capture solution>"
        '
        '_captureHeaderLabel
        '
        Me._captureHeaderLabel.AutoSize = True
        Me._captureHeaderLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._captureHeaderLabel.Location = New System.Drawing.Point(160, 81)
        Me._captureHeaderLabel.Name = "_captureHeaderLabel"
        Me._captureHeaderLabel.Size = New System.Drawing.Size(100, 13)
        Me._captureHeaderLabel.TabIndex = 10
        Me._captureHeaderLabel.Text = "Capturing molecule:"
        '
        '_debugInfoToolTip
        '
        Me._debugInfoToolTip.AutoPopDelay = 20000
        Me._debugInfoToolTip.InitialDelay = 500
        Me._debugInfoToolTip.ReshowDelay = 100
        Me._debugInfoToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me._debugInfoToolTip.ToolTipTitle = "Results comming from kit and chip"
        '
        '_editButton
        '
        Me._editButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._editButton.Location = New System.Drawing.Point(630, 122)
        Me._editButton.Name = "_editButton"
        Me._editButton.Size = New System.Drawing.Size(134, 23)
        Me._editButton.TabIndex = 12
        Me._editButton.Text = "&Edit Assay Workflow..."
        Me._editButton.UseVisualStyleBackColor = True
        '
        'LigandAttachementOverviewControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._editButton)
        Me.Controls.Add(Me._captureLabel)
        Me.Controls.Add(Me._captureHeaderLabel)
        Me.Controls.Add(Me._ligandLabel)
        Me.Controls.Add(Me._ligandHeaderLabel)
        Me.Controls.Add(Me._chipLabel)
        Me.Controls.Add(Me._chipHeaderLabel)
        Me.Controls.Add(Me._assayTypeLabel)
        Me.Controls.Add(Me._assayTypeHeaderLabel)
        Me.Controls.Add(Me._headerLabel)
        Me.Controls.Add(Me._assayPictureBox)
        Me.Name = "LigandAttachementOverviewControl"
        Me.Size = New System.Drawing.Size(767, 148)
        CType(Me._assayPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _assayPictureBox As System.Windows.Forms.PictureBox
    Private WithEvents _headerLabel As System.Windows.Forms.Label
    Private WithEvents _assayTypeHeaderLabel As System.Windows.Forms.Label
    Private WithEvents _assayTypeLabel As System.Windows.Forms.Label
    Private WithEvents _chipLabel As System.Windows.Forms.Label
    Private WithEvents _chipHeaderLabel As System.Windows.Forms.Label
    Private WithEvents _ligandLabel As System.Windows.Forms.Label
    Private WithEvents _ligandHeaderLabel As System.Windows.Forms.Label
    Private WithEvents _captureLabel As System.Windows.Forms.Label
    Private WithEvents _captureHeaderLabel As System.Windows.Forms.Label
    Private WithEvents _debugInfoToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents _editButton As System.Windows.Forms.Button
End Class
