Public Module EnumsAndHelp
    Friend Enum WizardGridMode
        SelectCurves
        ExpandedCurves
        ConcentrationResult
        ' The grid's name for the select-curves step (include/exclude menu, preliminary rates).
        BaselineDrift = SelectCurves
    End Enum

    Friend Enum CutSelectionType
        ''' <summary>
        ''' With NotSet at -1, AllSamples is 0, so an unassigned field reads as AllSamples, not
        ''' NotSet.
        ''' </summary>
        NotSet = -1
        AllSamples
        IndividualSamples
    End Enum

    'Concentration settings dialog. Sets max / min values
    Friend Enum RelativeToInjection
        AfterInjectionStart
        BeforeInjectionStop
        AfterInjectionStop
    End Enum

    'Status information for sample information, shown in flatfiles and in error messages
    Friend Enum SampleInformationStatus As Integer
        ''' <summary>
        ''' Members count up from Ok = 0; inserting one renumbers all that follow.
        ''' </summary>
        Ok = 0
        [MissingDiffusionConst]
        [MissingMW]
        [MissingSampleKeyword]
        [MissingLigandKeyword]
        [MissingFlowCellInfo]
        [DiffusionConstCalculationError]
        [MissingDilutionKeyword]
        [FlowCellError]
        [IncompleteSampleInjection]
    End Enum

    'Status information from curve calculations
    Friend Enum CurveStatus As Integer
        Ok
        ''' <summary>
        ''' This member is 1 here but 9 in SampleInformationStatus; convert between the two by
        ''' name, not by casting.
        ''' </summary>
        [IncompleteSampleInjection]
    End Enum

    'Display styles (on screen and in reports) for the curves
    Friend Enum CurveDisplayStyle As Integer
        SOLID
        DASHED
        WASHED_OUT
    End Enum

    Friend Enum HelpTopic
        SelectCurves
        Fit
        IncludedBlanks
        Results
        Advanced
        Parameters
    End Enum

    ''' <summary>
    ''' Nada is 0, the value of an unassigned field.
    ''' </summary>
    Public Enum PrmMapTo : Nada : InjectionStartTime : InjectionStopTime : MolarConcentration : MW : Flow : MW2 : Keyword : Calculate : End Enum


    ''' format that can be selected for parameters
    Public Enum PrmFormat : Unknown : Fitted : Time : Response : User : StdErr : End Enum

    ''' Parameter injection type specifies whether the parameter represents the 
    ''' association and dissociation phase together (Always), 
    ''' only association phase (OnlyAss) or  
    ''' dissociation phase (OnlyDiss)
    Public Enum PrmInjection
        Always      'present in injection and dissociation phase
        OnlyAss     'present only during injection
        OnlyDiss    'present out injection
        Never       'cartridge parameters (KS, MOLWT, ...) read without an Injection value
    End Enum

    ''' Fit result status.
    Public Enum FitResultStatus : Completed : Accepted : Aborted : Failed : End Enum

End Module
