Namespace Designer
    Partial Friend Class SelectReportSectionDialog
        Inherits CloseableBaseForm

#Region " Windows Form Designer generated code "

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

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
        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        Private WithEvents _reportSectionsGroupBox As System.Windows.Forms.GroupBox
        Private WithEvents _designSectionButton As System.Windows.Forms.Button
        Private WithEvents _reportSectionsListBox As System.Windows.Forms.ListBox
        Private WithEvents _closeButton As System.Windows.Forms.Button
        Private WithEvents _designFromScratchSectionButton As System.Windows.Forms.Button
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me._reportSectionsGroupBox = New System.Windows.Forms.GroupBox
            Me._designFromScratchSectionButton = New System.Windows.Forms.Button
            Me._designSectionButton = New System.Windows.Forms.Button
            Me._reportSectionsListBox = New System.Windows.Forms.ListBox
            Me._closeButton = New System.Windows.Forms.Button
            Me._reportSectionsGroupBox.SuspendLayout()
            Me.SuspendLayout()
            '
            '_reportSectionsGroupBox
            '
            Me._reportSectionsGroupBox.Controls.Add(Me._designFromScratchSectionButton)
            Me._reportSectionsGroupBox.Controls.Add(Me._designSectionButton)
            Me._reportSectionsGroupBox.Controls.Add(Me._reportSectionsListBox)
            Me._reportSectionsGroupBox.Location = New System.Drawing.Point(8, 8)
            Me._reportSectionsGroupBox.Name = "_reportSectionsGroupBox"
            Me._reportSectionsGroupBox.Size = New System.Drawing.Size(400, 304)
            Me._reportSectionsGroupBox.TabIndex = 0
            Me._reportSectionsGroupBox.TabStop = False
            Me._reportSectionsGroupBox.Text = "Report Sections"
            '
            '_designFromScratchSectionButton
            '
            Me._designFromScratchSectionButton.Location = New System.Drawing.Point(8, 272)
            Me._designFromScratchSectionButton.Name = "_designFromScratchSectionButton"
            Me._designFromScratchSectionButton.Size = New System.Drawing.Size(136, 23)
            Me._designFromScratchSectionButton.TabIndex = 1
            Me._designFromScratchSectionButton.Text = "D&esign From Scratch..."
            '
            '_designSectionButton
            '
            Me._designSectionButton.Location = New System.Drawing.Point(320, 272)
            Me._designSectionButton.Name = "_designSectionButton"
            Me._designSectionButton.TabIndex = 2
            Me._designSectionButton.Text = "&Design"
            '
            '_reportSectionsListBox
            '
            Me._reportSectionsListBox.Location = New System.Drawing.Point(8, 24)
            Me._reportSectionsListBox.Name = "_reportSectionsListBox"
            Me._reportSectionsListBox.Size = New System.Drawing.Size(384, 238)
            Me._reportSectionsListBox.Sorted = True
            Me._reportSectionsListBox.TabIndex = 0
            '
            '_closeButton
            '
            Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me._closeButton.Location = New System.Drawing.Point(336, 320)
            Me._closeButton.Name = "_closeButton"
            Me._closeButton.TabIndex = 1
            Me._closeButton.Text = "&Close"
            '
            'SelectReportSectionDialog
            '
            Me.AcceptButton = Me._designSectionButton
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(418, 352)
            Me.Controls.Add(Me._closeButton)
            Me.Controls.Add(Me._reportSectionsGroupBox)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "SelectReportSectionDialog"
            Me.ShowInTaskbar = False
            Me.Text = "Edit Report Section Layout"
            Me._reportSectionsGroupBox.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class
End Namespace
