' Declares one enumeration naming each kind of configuration failure as a single value.
Namespace ConfigurationManagement

#Region " Enums "

 
    ''' <summary>
    ''' Extend this enum with all need exception message types.
    ''' </summary>
    Public Enum ConfigurationExceptionType
        ''' <summary>
        ''' Members take implicit values counting up from zero, so ConfigurationNotFound is 0 and
        ''' SettingAlreadyExists is 23; inserting a member shifts every value after it.
        ''' </summary>
        ConfigurationNotFound
        ConfigurationCouldNotBeSaved
        InvalidConfiguration
        MultipleConfigSections
        InvalidSettingFormat
        InvalidSectionFormat
        SectionNotFound
        SectionAlreadyExist
        SettingNotFoundInSection
        SettingAlreadyExistInSection
        IsReadOnly
        NoFilePath
        InvalidSectionHandlerDefinition
        SectionDoesNotImplementIXmlSerializable
        CannotReadFile
        CouldNotAddSection
        CouldNotUpdateSetting
        InvalidXmlContent
        ItemNotSerializable
        KeyDoesNotExist
        SectionAlreadyContainsKey
        SectionAlreadyExists
        SectionDoesNotExist
        SettingAlreadyExists
    End Enum


#End Region

End Namespace
