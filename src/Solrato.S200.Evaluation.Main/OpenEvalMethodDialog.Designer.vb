Partial Class OpenEvalMethodDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents _ctrlEditEvaluationMethod As System.Windows.Forms.TextBox
    Friend WithEvents _ctrlBtnBrowse As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents _buttonsPanel As System.Windows.Forms.Panel
    Friend WithEvents _ctrlBtnHelp As System.Windows.Forms.Button
    Friend WithEvents _ctrlBtnPrint As System.Windows.Forms.Button
    Friend WithEvents _ctrlBtnApply As System.Windows.Forms.Button
    Friend WithEvents _ctrlBtnCancel As System.Windows.Forms.Button
    Private WithEvents _previewTextBox As System.Windows.Forms.RichTextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._ctrlEditEvaluationMethod = New System.Windows.Forms.TextBox
        Me._ctrlBtnBrowse = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me._previewTextBox = New System.Windows.Forms.RichTextBox
        Me._buttonsPanel = New System.Windows.Forms.Panel
        Me._ctrlBtnCancel = New System.Windows.Forms.Button
        Me._ctrlBtnApply = New System.Windows.Forms.Button
        Me._ctrlBtnPrint = New System.Windows.Forms.Button
        Me._ctrlBtnHelp = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me._buttonsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_ctrlEditEvaluationMethod
        '
        Me._ctrlEditEvaluationMethod.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._ctrlEditEvaluationMethod.Location = New System.Drawing.Point(8, 24)
        Me._ctrlEditEvaluationMethod.Name = "_ctrlEditEvaluationMethod"
        Me._ctrlEditEvaluationMethod.ReadOnly = True
        Me._ctrlEditEvaluationMethod.Size = New System.Drawing.Size(578, 20)
        Me._ctrlEditEvaluationMethod.TabIndex = 0
        '
        '_ctrlBtnBrowse
        '
        Me._ctrlBtnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._ctrlBtnBrowse.Location = New System.Drawing.Point(594, 24)
        Me._ctrlBtnBrowse.Name = "_ctrlBtnBrowse"
        Me._ctrlBtnBrowse.Size = New System.Drawing.Size(75, 23)
        Me._ctrlBtnBrowse.TabIndex = 1
        Me._ctrlBtnBrowse.Text = "Browse..."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me._ctrlEditEvaluationMethod)
        Me.GroupBox1.Controls.Add(Me._ctrlBtnBrowse)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(682, 64)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Evaluation method"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me._previewTextBox)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(5, 69)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(682, 563)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Preview"
        '
        '_previewTextBox
        '
        Me._previewTextBox.BackColor = System.Drawing.SystemColors.Window
        Me._previewTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._previewTextBox.DetectUrls = False
        Me._previewTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._previewTextBox.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._previewTextBox.Location = New System.Drawing.Point(3, 16)
        Me._previewTextBox.Name = "_previewTextBox"
        Me._previewTextBox.ReadOnly = True
        Me._previewTextBox.Size = New System.Drawing.Size(676, 544)
        Me._previewTextBox.TabIndex = 0
        Me._previewTextBox.Text = "_previewTextBox"
        Me._previewTextBox.WordWrap = False
        '
        '_buttonsPanel
        '
        Me._buttonsPanel.Controls.Add(Me._ctrlBtnCancel)
        Me._buttonsPanel.Controls.Add(Me._ctrlBtnApply)
        Me._buttonsPanel.Controls.Add(Me._ctrlBtnPrint)
        Me._buttonsPanel.Controls.Add(Me._ctrlBtnHelp)
        Me._buttonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonsPanel.Location = New System.Drawing.Point(5, 632)
        Me._buttonsPanel.Name = "_buttonsPanel"
        Me._buttonsPanel.Size = New System.Drawing.Size(682, 29)
        Me._buttonsPanel.TabIndex = 5
        '
        '_ctrlBtnCancel
        '
        Me._ctrlBtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._ctrlBtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._ctrlBtnCancel.Location = New System.Drawing.Point(602, 5)
        Me._ctrlBtnCancel.Name = "_ctrlBtnCancel"
        Me._ctrlBtnCancel.Size = New System.Drawing.Size(80, 24)
        Me._ctrlBtnCancel.TabIndex = 5
        Me._ctrlBtnCancel.Text = "Cancel"
        '
        '_ctrlBtnApply
        '
        Me._ctrlBtnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._ctrlBtnApply.Location = New System.Drawing.Point(522, 5)
        Me._ctrlBtnApply.Name = "_ctrlBtnApply"
        Me._ctrlBtnApply.Size = New System.Drawing.Size(80, 24)
        Me._ctrlBtnApply.TabIndex = 4
        Me._ctrlBtnApply.Text = "Apply"
        '
        '_ctrlBtnPrint
        '
        Me._ctrlBtnPrint.Location = New System.Drawing.Point(90, 5)
        Me._ctrlBtnPrint.Name = "_ctrlBtnPrint"
        Me._ctrlBtnPrint.Size = New System.Drawing.Size(80, 24)
        Me._ctrlBtnPrint.TabIndex = 3
        Me._ctrlBtnPrint.Text = "Print"
        '
        '_ctrlBtnHelp
        '
        Me._ctrlBtnHelp.Location = New System.Drawing.Point(0, 5)
        Me._ctrlBtnHelp.Name = "_ctrlBtnHelp"
        Me._ctrlBtnHelp.Size = New System.Drawing.Size(80, 24)
        Me._ctrlBtnHelp.TabIndex = 2
        Me._ctrlBtnHelp.Text = "Help"
        '
        'OpenEvalMethodDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(692, 666)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me._buttonsPanel)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(350, 250)
        Me.Name = "OpenEvalMethodDialog"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Apply Evaluation Method"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me._buttonsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
