''' <summary>
''' A wizard step answers Next and Back with a Boolean, and saves and loads its settings through a
''' shared WizardSettingsItem.
''' </summary>
Friend Interface IWizStep

    Function OnNext() As Boolean

    Function OnBack() As Boolean

    Sub SaveWizStepSettings(ByVal wizardSettings As WizardSettingsItem)

    Sub LoadWizStepSettings(ByVal wizardSettings As WizardSettingsItem)

End Interface
