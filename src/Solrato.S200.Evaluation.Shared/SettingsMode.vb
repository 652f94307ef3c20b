''' <summary>
''' Whether a settings view shows all settings or a reduced set.
''' </summary>
Public Enum SettingsMode
    AllSettings
    ReducedSettings
End Enum
