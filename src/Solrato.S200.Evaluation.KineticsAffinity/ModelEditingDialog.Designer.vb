#Region "Using directives"

Imports Solrato.Windows.Forms

#End Region

Partial Friend Class ModelEditingDialog
    Inherits CloseableBaseForm

    Friend WithEvents _ligandLabel As System.Windows.Forms.Label
    Friend WithEvents _ligandCategoryLabel As System.Windows.Forms.Label
    Friend WithEvents _complexPanel As System.Windows.Forms.Panel
    Friend WithEvents _analyteMolecularWeightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _analyteMolecularWeightCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _ligandMolecularWeightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _ligandMolecularWeightCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _complexMolecularWeightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _complexMolecularWeightCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _complexLabel As System.Windows.Forms.Label
    Friend WithEvents _complexCategoryLabel As System.Windows.Forms.Label
    Friend WithEvents _generatesResponseCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _kBackwardLabel As System.Windows.Forms.Label
    Friend WithEvents _kForwardLabel As System.Windows.Forms.Label
    Friend WithEvents _react3Label As System.Windows.Forms.Label
    Friend WithEvents _react2Label As System.Windows.Forms.Label
    Friend WithEvents _react1Label As System.Windows.Forms.Label
    Friend WithEvents _reactantsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _fromLabel As System.Windows.Forms.Label
    Friend WithEvents _driftTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _response2TextBox As System.Windows.Forms.TextBox
    Friend WithEvents _response1TextBox As System.Windows.Forms.TextBox
    Friend WithEvents _driftCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _refractiveIndex2CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _refractiveIndex1CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _bindingCapacityTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _bindingCapacityLabel As System.Windows.Forms.Label
    Friend WithEvents _parametersAndReportPanel As System.Windows.Forms.Panel
    Friend WithEvents _reportGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _reportGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _parametersGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _parameterGrid As Syncfusion.Windows.Forms.Grid.GridControl
    Friend WithEvents _parameterButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _deleteParameterButton As System.Windows.Forms.Button
    Friend WithEvents _editParameterButton As System.Windows.Forms.Button
    Friend WithEvents _addParameterButton As System.Windows.Forms.Button
    Friend WithEvents _interactionControl0 As InteractionControl
    Friend WithEvents _interactionControl1 As InteractionControl
    Friend WithEvents _interactionControl2 As InteractionControl
    Friend WithEvents _interactionControl3 As InteractionControl
    Friend WithEvents _interactionControl4 As InteractionControl
    Friend WithEvents _reactantsPanel As System.Windows.Forms.Panel
    Friend WithEvents _deleteReactantButton As System.Windows.Forms.Button
    Friend WithEvents _newReactantButton As System.Windows.Forms.Button
    Friend WithEvents _reactantsListBox As System.Windows.Forms.ListBox
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _rateEqsButton As System.Windows.Forms.Button
    Friend WithEvents _associationLabel As System.Windows.Forms.Label
    Friend WithEvents _dissociationLabel As System.Windows.Forms.Label
    Friend WithEvents _injectionEndTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _injectionStartTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _injectionToLabel As System.Windows.Forms.Label
    Friend WithEvents _injectionLabel As System.Windows.Forms.Label
    Friend WithEvents _toLabel As System.Windows.Forms.Label
    Friend WithEvents _associationToTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _dissociationToTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _dissociationFromTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _dissociationToLabel As System.Windows.Forms.Label
    Friend WithEvents _associationToLabel As System.Windows.Forms.Label
    Friend WithEvents _associationFromTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _responseLabel As System.Windows.Forms.Label

End Class
