Partial Class ReportPointTableForm

        'Form overrides dispose to clean up the component list.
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

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        Friend WithEvents Panel1 As System.Windows.Forms.Panel
        Friend WithEvents _tableColumnsBtn As System.Windows.Forms.Button
		Friend WithEvents _reportPointGridUserControl As Solrato.S200.Evaluation.ReportPointTable.ReportPointGridUserControl
		<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
			Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportPointTableForm))
			Me.Panel1 = New System.Windows.Forms.Panel
			Me._tableColumnsBtn = New System.Windows.Forms.Button
			Me._reportPointGridUserControl = New Solrato.S200.Evaluation.ReportPointTable.ReportPointGridUserControl
			Me.Panel1.SuspendLayout()
			Me.SuspendLayout()
			'
			'Panel1
			'
			Me.Panel1.Controls.Add(Me._tableColumnsBtn)
			Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
			Me.Panel1.Location = New System.Drawing.Point(0, 0)
			Me.Panel1.Name = "Panel1"
			Me.Panel1.Size = New System.Drawing.Size(794, 23)
			Me.Panel1.TabIndex = 1
			'
			'_tableColumnsBtn
			'
			Me._tableColumnsBtn.Dock = System.Windows.Forms.DockStyle.Right
			Me._tableColumnsBtn.Location = New System.Drawing.Point(699, 0)
			Me._tableColumnsBtn.Name = "_tableColumnsBtn"
			Me._tableColumnsBtn.Size = New System.Drawing.Size(95, 23)
			Me._tableColumnsBtn.TabIndex = 0
			Me._tableColumnsBtn.Text = "Table Columns..."
			Me._tableColumnsBtn.UseVisualStyleBackColor = True
			'
			'_reportPointGridUserControl
			'
			Me._reportPointGridUserControl.AccessibleRole = System.Windows.Forms.AccessibleRole.None
			Me._reportPointGridUserControl.AllowDrop = True
			Me._reportPointGridUserControl.Dock = System.Windows.Forms.DockStyle.Fill
			Me._reportPointGridUserControl.Location = New System.Drawing.Point(0, 23)
			Me._reportPointGridUserControl.Name = "_reportPointGridUserControl"
			Me._reportPointGridUserControl.Size = New System.Drawing.Size(794, 548)
			Me._reportPointGridUserControl.TabIndex = 0
			'
			'ReportPointTableForm
			'
			Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
			Me.ClientSize = New System.Drawing.Size(794, 571)
			Me.Controls.Add(Me._reportPointGridUserControl)
			Me.Controls.Add(Me.Panel1)
			Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
			Me.Name = "ReportPointTableForm"
			Me.ShowInTaskbar = False
			Me.Panel1.ResumeLayout(False)
			Me.ResumeLayout(False)

		End Sub

End Class
