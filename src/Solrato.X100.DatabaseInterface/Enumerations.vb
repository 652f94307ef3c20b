''' <summary>
''' Shared enumerations for project item types, group types, system event kinds and states, and sort
''' orders. Several ProjectItemType names are aliases carrying another member's value.
''' </summary>
Public Module Enumerations

    Public Enum ProjectItemType As Long
        ControlRunData = 1
        EvalData = 2
        ControlTemplate = 3
        EvalTemplate = 4
        ToolDriver = 5
        SearchDefault = 99
        ' An evaluation saved into a project (X100 Evaluation, 010 FileItem)
        ItemGroup = EvalData
        ' The names project management (013) uses for these types
        Result = ControlRunData
        ''' <summary>
        ''' An alias equals the member it names, so comparisons match. ToString on such a value may
        ''' return any one of its names, so don't rely on it as a key.
        ''' </summary>
        Results = ControlRunData
        Template = ControlTemplate
        EvaluationResult = EvalData
        EvaluationResults = EvalData
        EvaluationTemplate = EvalTemplate
        WorkflowLibrary = ToolDriver
        AssayWorkflow = ToolDriver
        All = SearchDefault
    End Enum

    Public Enum GroupType As Long
        SecurityType = 1
        MemberType = 2
    End Enum

    Public Enum SystemEventStatus
        NA = 0
        Started = 1
        Completed = 2
        Aborted = 3
        Failed = 4
    End Enum

    Public Enum SystemEvents
        RunStart = 0
        RunReady = 1
        ExitService = 2
        Service1 = 3
        Service2 = 4
        Service3 = 5
        Service4 = 6
        Service = 7
        SoftwareUpdate = 8
        HardwareUpdate = 9
        Administration = 10
        Maintenance = 11
        ReminderReset = 12
        InstrumentException = 13
        Temperature = 14
        DockChip = 15
    End Enum

    ''' <summary>
    ''' Starts at 1, so zero, the default of an unset variable, is no named order.
    ''' </summary>
    Public Enum SortOrder

        NameAsc = 1
        NameDesc = 2
        CreatedDateAsc = 3
        CreatedDateDesc = 4
        ModifiedDateAsc = 5
        ModifiedDateDesc = 6
    End Enum

End Module
