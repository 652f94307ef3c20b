Imports Solrato.S200.Evaluation.Shared

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlotDataSelectionControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me._variableValuesItemPreviousNext = New Solrato.S200.Evaluation.Shared.ItemPreviousNext()
        Me._cycleTypesItemPreviousNext = New Solrato.S200.Evaluation.Shared.ItemPreviousNext()
        Me._curveNamesItemPreviousNext = New Solrato.S200.Evaluation.Shared.ItemPreviousNext()
        Me.SuspendLayout()
        '
        '_variableValuesItemPreviousNext
        '
        Me._variableValuesItemPreviousNext.Location = New System.Drawing.Point(435, 3)
        Me._variableValuesItemPreviousNext.Name = "_variableValuesItemPreviousNext"
        Me._variableValuesItemPreviousNext.Size = New System.Drawing.Size(208, 24)
        Me._variableValuesItemPreviousNext.TabIndex = 18
        '
        '_cycleTypesItemPreviousNext
        '
        Me._cycleTypesItemPreviousNext.Location = New System.Drawing.Point(219, 3)
        Me._cycleTypesItemPreviousNext.Name = "_cycleTypesItemPreviousNext"
        Me._cycleTypesItemPreviousNext.Size = New System.Drawing.Size(216, 24)
        Me._cycleTypesItemPreviousNext.TabIndex = 17
        '
        '_curveNamesItemPreviousNext
        '
        Me._curveNamesItemPreviousNext.Location = New System.Drawing.Point(3, 3)
        Me._curveNamesItemPreviousNext.Name = "_curveNamesItemPreviousNext"
        Me._curveNamesItemPreviousNext.Size = New System.Drawing.Size(216, 24)
        Me._curveNamesItemPreviousNext.TabIndex = 16
        '
        'PlotDataSelectionControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._variableValuesItemPreviousNext)
        Me.Controls.Add(Me._cycleTypesItemPreviousNext)
        Me.Controls.Add(Me._curveNamesItemPreviousNext)
        Me.Name = "PlotDataSelectionControl"
        Me.Size = New System.Drawing.Size(662, 30)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _curveNamesItemPreviousNext As Solrato.S200.Evaluation.Shared.ItemPreviousNext
    Public WithEvents _variableValuesItemPreviousNext As Solrato.S200.Evaluation.Shared.ItemPreviousNext
    Public WithEvents _cycleTypesItemPreviousNext As Solrato.S200.Evaluation.Shared.ItemPreviousNext

End Class
