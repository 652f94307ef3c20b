<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KineticsDataReadDialog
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
        Me._panel1 = New System.Windows.Forms.TableLayoutPanel
        Me._cancelButton = New System.Windows.Forms.Button
        Me._readFileLabel = New System.Windows.Forms.Label
        Me._creatingGraphLabel = New System.Windows.Forms.Label
        Me._progressBar = New System.Windows.Forms.ProgressBar
        Me._backgroundWorker = New System.ComponentModel.BackgroundWorker
        Me._readFilesCheckPicture = New System.Windows.Forms.PictureBox
        Me._createGraphsCheckPicture = New System.Windows.Forms.PictureBox
        Me._panel1.SuspendLayout()
        CType(Me._readFilesCheckPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._createGraphsCheckPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_panel1
        '
        Me._panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._panel1.ColumnCount = 2
        Me._panel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me._panel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me._panel1.Controls.Add(Me._cancelButton, 1, 0)
        Me._panel1.Location = New System.Drawing.Point(281, 154)
        Me._panel1.Name = "_panel1"
        Me._panel1.RowCount = 1
        Me._panel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me._panel1.Size = New System.Drawing.Size(146, 29)
        Me._panel1.TabIndex = 0
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(76, 3)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(67, 23)
        Me._cancelButton.TabIndex = 0
        Me._cancelButton.Text = "Cancel"
        '
        '_readFileLabel
        '
        Me._readFileLabel.AutoSize = True
        Me._readFileLabel.Location = New System.Drawing.Point(50, 19)
        Me._readFileLabel.Name = "_readFileLabel"
        Me._readFileLabel.Size = New System.Drawing.Size(54, 13)
        Me._readFileLabel.TabIndex = 1
        Me._readFileLabel.Text = "Read files"
        '
        '_creatingGraphLabel
        '
        Me._creatingGraphLabel.AutoSize = True
        Me._creatingGraphLabel.Location = New System.Drawing.Point(50, 57)
        Me._creatingGraphLabel.Name = "_creatingGraphLabel"
        Me._creatingGraphLabel.Size = New System.Drawing.Size(73, 13)
        Me._creatingGraphLabel.TabIndex = 3
        Me._creatingGraphLabel.Text = "Create graphs"
        '
        '_progressBar
        '
        Me._progressBar.Location = New System.Drawing.Point(12, 106)
        Me._progressBar.Name = "_progressBar"
        Me._progressBar.Size = New System.Drawing.Size(411, 23)
        Me._progressBar.TabIndex = 4
        '
        '_backgroundWorker
        '
        Me._backgroundWorker.WorkerReportsProgress = True
        Me._backgroundWorker.WorkerSupportsCancellation = True
        '
        '_readFilesCheckPicture
        '
        Me._readFilesCheckPicture.Location = New System.Drawing.Point(12, 13)
        Me._readFilesCheckPicture.Name = "_readFilesCheckPicture"
        Me._readFilesCheckPicture.Size = New System.Drawing.Size(24, 24)
        Me._readFilesCheckPicture.TabIndex = 7
        Me._readFilesCheckPicture.TabStop = False
        '
        '_createGraphsCheckPicture
        '
        Me._createGraphsCheckPicture.Location = New System.Drawing.Point(13, 51)
        Me._createGraphsCheckPicture.Name = "_createGraphsCheckPicture"
        Me._createGraphsCheckPicture.Size = New System.Drawing.Size(24, 24)
        Me._createGraphsCheckPicture.TabIndex = 9
        Me._createGraphsCheckPicture.TabStop = False
        '
        'KineticsDataReadDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(439, 195)
        Me.Controls.Add(Me._createGraphsCheckPicture)
        Me.Controls.Add(Me._readFilesCheckPicture)
        Me.Controls.Add(Me._progressBar)
        Me.Controls.Add(Me._creatingGraphLabel)
        Me.Controls.Add(Me._readFileLabel)
        Me.Controls.Add(Me._panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "KineticsDataReadDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Loading Kinetics Data"
        Me._panel1.ResumeLayout(False)
        CType(Me._readFilesCheckPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._createGraphsCheckPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents _progressBar As System.Windows.Forms.ProgressBar
    Protected WithEvents _creatingGraphLabel As System.Windows.Forms.Label
    Protected WithEvents _readFileLabel As System.Windows.Forms.Label
    Protected WithEvents _readFilesCheckPicture As System.Windows.Forms.PictureBox
    Protected WithEvents _createGraphsCheckPicture As System.Windows.Forms.PictureBox
    Private WithEvents _backgroundWorker As System.ComponentModel.BackgroundWorker
    Protected WithEvents _cancelButton As System.Windows.Forms.Button
    Protected WithEvents _panel1 As System.Windows.Forms.TableLayoutPanel
End Class
