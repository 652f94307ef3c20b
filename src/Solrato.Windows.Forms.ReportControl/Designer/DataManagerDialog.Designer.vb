Namespace Designer

Partial Class DataManagerDialog
    Inherits CloseableBaseForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private WithEvents _definitionsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _layoutsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _layoutsTreeView As System.Windows.Forms.TreeView
    Private WithEvents _closeButton As System.Windows.Forms.Button
    Private WithEvents _designLayoutButton As System.Windows.Forms.Button
    Private WithEvents _deleteLayoutButton As System.Windows.Forms.Button
    Private WithEvents _newLayoutButton As System.Windows.Forms.Button
    Private WithEvents _deleteReportSectionButton As System.Windows.Forms.Button
    Private WithEvents _editReportSectionButton As System.Windows.Forms.Button
    Private WithEvents _addReportSectionButton As System.Windows.Forms.Button
    Private WithEvents _reportSectionsTreeView As System.Windows.Forms.TreeView

#Region " Windows Form Designer generated code "
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private WithEvents _generateCodeButton As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._definitionsGroupBox = New System.Windows.Forms.GroupBox
        Me._generateCodeButton = New System.Windows.Forms.Button
        Me._reportSectionsTreeView = New System.Windows.Forms.TreeView
        Me._deleteReportSectionButton = New System.Windows.Forms.Button
        Me._editReportSectionButton = New System.Windows.Forms.Button
        Me._addReportSectionButton = New System.Windows.Forms.Button
        Me._layoutsGroupBox = New System.Windows.Forms.GroupBox
        Me._designLayoutButton = New System.Windows.Forms.Button
        Me._deleteLayoutButton = New System.Windows.Forms.Button
        Me._newLayoutButton = New System.Windows.Forms.Button
        Me._layoutsTreeView = New System.Windows.Forms.TreeView
        Me._closeButton = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel2 = New System.Windows.Forms.Panel
        Me._definitionsGroupBox.SuspendLayout()
        Me._layoutsGroupBox.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        '_definitionsGroupBox
        '
        Me._definitionsGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me._definitionsGroupBox.Controls.Add(Me._generateCodeButton)
        Me._definitionsGroupBox.Controls.Add(Me._reportSectionsTreeView)
        Me._definitionsGroupBox.Controls.Add(Me._deleteReportSectionButton)
        Me._definitionsGroupBox.Controls.Add(Me._editReportSectionButton)
        Me._definitionsGroupBox.Controls.Add(Me._addReportSectionButton)
        Me._definitionsGroupBox.Location = New System.Drawing.Point(8, 8)
        Me._definitionsGroupBox.Name = "_definitionsGroupBox"
        Me._definitionsGroupBox.Size = New System.Drawing.Size(368, 368)
        Me._definitionsGroupBox.TabIndex = 0
        Me._definitionsGroupBox.TabStop = False
        Me._definitionsGroupBox.Text = "Report Section Definitions"
        '
        '_generateCodeButton
        '
        Me._generateCodeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._generateCodeButton.Location = New System.Drawing.Point(8, 336)
        Me._generateCodeButton.Name = "_generateCodeButton"
        Me._generateCodeButton.Size = New System.Drawing.Size(112, 23)
        Me._generateCodeButton.TabIndex = 4
        Me._generateCodeButton.Text = "&Generate Code"
        '
        '_reportSectionsTreeView
        '
        Me._reportSectionsTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._reportSectionsTreeView.HideSelection = False
        Me._reportSectionsTreeView.ImageIndex = -1
        Me._reportSectionsTreeView.Location = New System.Drawing.Point(8, 24)
        Me._reportSectionsTreeView.Name = "_reportSectionsTreeView"
        Me._reportSectionsTreeView.SelectedImageIndex = -1
        Me._reportSectionsTreeView.Size = New System.Drawing.Size(352, 272)
        Me._reportSectionsTreeView.Sorted = True
        Me._reportSectionsTreeView.TabIndex = 0
        '
        '_deleteReportSectionButton
        '
        Me._deleteReportSectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._deleteReportSectionButton.Location = New System.Drawing.Point(168, 304)
        Me._deleteReportSectionButton.Name = "_deleteReportSectionButton"
        Me._deleteReportSectionButton.TabIndex = 3
        Me._deleteReportSectionButton.Text = "&Remove..."
        '
        '_editReportSectionButton
        '
        Me._editReportSectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._editReportSectionButton.Location = New System.Drawing.Point(88, 304)
        Me._editReportSectionButton.Name = "_editReportSectionButton"
        Me._editReportSectionButton.TabIndex = 2
        Me._editReportSectionButton.Text = "&Edit..."
        '
        '_addReportSectionButton
        '
        Me._addReportSectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._addReportSectionButton.Location = New System.Drawing.Point(8, 304)
        Me._addReportSectionButton.Name = "_addReportSectionButton"
        Me._addReportSectionButton.TabIndex = 1
        Me._addReportSectionButton.Text = "&Add..."
        '
        '_layoutsGroupBox
        '
        Me._layoutsGroupBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._layoutsGroupBox.Controls.Add(Me._designLayoutButton)
        Me._layoutsGroupBox.Controls.Add(Me._deleteLayoutButton)
        Me._layoutsGroupBox.Controls.Add(Me._newLayoutButton)
        Me._layoutsGroupBox.Controls.Add(Me._layoutsTreeView)
        Me._layoutsGroupBox.Location = New System.Drawing.Point(8, 8)
        Me._layoutsGroupBox.Name = "_layoutsGroupBox"
        Me._layoutsGroupBox.Size = New System.Drawing.Size(302, 368)
        Me._layoutsGroupBox.TabIndex = 0
        Me._layoutsGroupBox.TabStop = False
        Me._layoutsGroupBox.Text = "Layouts"
        '
        '_designLayoutButton
        '
        Me._designLayoutButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._designLayoutButton.Location = New System.Drawing.Point(216, 336)
        Me._designLayoutButton.Name = "_designLayoutButton"
        Me._designLayoutButton.TabIndex = 3
        Me._designLayoutButton.Text = "De&sign"
        '
        '_deleteLayoutButton
        '
        Me._deleteLayoutButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._deleteLayoutButton.Location = New System.Drawing.Point(88, 336)
        Me._deleteLayoutButton.Name = "_deleteLayoutButton"
        Me._deleteLayoutButton.TabIndex = 2
        Me._deleteLayoutButton.Text = "&Delete..."
        '
        '_newLayoutButton
        '
        Me._newLayoutButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._newLayoutButton.Location = New System.Drawing.Point(8, 336)
        Me._newLayoutButton.Name = "_newLayoutButton"
        Me._newLayoutButton.TabIndex = 1
        Me._newLayoutButton.Text = "&New..."
        '
        '_layoutsTreeView
        '
        Me._layoutsTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._layoutsTreeView.HideSelection = False
        Me._layoutsTreeView.ImageIndex = -1
        Me._layoutsTreeView.Location = New System.Drawing.Point(8, 24)
        Me._layoutsTreeView.Name = "_layoutsTreeView"
        Me._layoutsTreeView.SelectedImageIndex = -1
        Me._layoutsTreeView.Size = New System.Drawing.Size(286, 304)
        Me._layoutsTreeView.Sorted = True
        Me._layoutsTreeView.TabIndex = 0
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.Location = New System.Drawing.Point(238, 384)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.TabIndex = 1
        Me._closeButton.Text = "&Close"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me._definitionsGroupBox)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(384, 414)
        Me.Panel1.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Location = New System.Drawing.Point(384, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 414)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me._layoutsGroupBox)
        Me.Panel2.Controls.Add(Me._closeButton)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(387, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(317, 414)
        Me.Panel2.TabIndex = 2
        '
        'DataManagerDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(704, 414)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DataManagerDialog"
        Me.ShowInTaskbar = False
        Me.Text = "Report Definitions"
        Me._definitionsGroupBox.ResumeLayout(False)
        Me._layoutsGroupBox.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class

End Namespace
