#Region "Project management enumerations"

''' <summary>
''' Enum for select data columns in ProjectManagementView
''' </summary>
Public Enum DataColumns
    Name
    CreatedDate
    ModifiedDate
    CreatedBy
    Type
    FolderName
    AssayWorkflowName
    ProjectItemData
End Enum

''' <summary>
''' Enum for filters
''' </summary>
Public Enum FilterSelection
    CurrentUser
    SavedSelection
    KeepSelection
End Enum

''' <summary>
''' Enum keys in filter dictionary
''' </summary>
Public Enum FilterKeys
    Analyte
    Capture
    Ligand
    InstrumentId
    ChipName
    ChipLotNumber
    ChipType
    Wizard
    WizardName
End Enum

''' <summary>
''' Enum indication if a project item shall be opend with the control or the evaluation software.
''' </summary>
Public Enum OpenProjectItemWith
    ControlSoftware
    EvaluationSoftware
End Enum

''' <summary>
''' Messages shown by project management.
''' </summary>
Public Enum ProjectManagementMessages
    DeleteProjectItem
    DeleteAssayWorkflow
    ProjectItemIsEmpty
    WorkflowEditNotPossible
    NotEnoughPriviligiesToDelete
    MissingLigandName
    LigandNameTooLong
    AChipMustBeSelected
    MissingCaptureName
    CaptureNameTooLong
    AFolderMustBeSelected
    MissingFileName
    FileNameToLong
    DeleteFolderAndItsContent
    UnknownFileTypeOnImport
End Enum

''' <summary>
''' Enumeration of exception types in ProjectManagementException
''' </summary>
Public Enum ProjectManagementExceptionType
    DataBlobNotInitialized
    CaptureIsNotAvailable
End Enum

''' <summary>
''' Enumeration defining the different origin of parameters filled in ProjectItemViews
''' </summary>
Public Enum ParameterOrigin
    None
    Kit
    Chip
    Manual
    Results
End Enum

''' <summary>
''' Enumeration defining the different result types in setup questions answers.
''' </summary>
''' <remarks>Supported values are those supported by databind.</remarks>
<CLSCompliant(True)> _
Public Enum ResultType
    BooleanResult
    IntegerResult
    DoubleResult
    StringResult
End Enum

''' <summary>
''' Enumeration of exception types for setup questions.
''' </summary>
Public Enum SetupQuestionsExceptionType
    AnswerExpected
    QuestionOrRecommendationExpected
    NextQuestionNotDefined
    RecommendationNotDefined
End Enum

''' <summary>
''' Enumaration of different answer actions; recommendations and new questions
''' </summary>
Public Enum AnswerActions
    NewQuestion
    Recommendation
End Enum

''' <summary>
''' Enumaration of different types of SetupQuestions
''' </summary>
Friend Enum SetupQuestionType
    ComboBox
End Enum

''' <summary>
''' Enumaration of different types of Guided Assays
''' </summary>
Public Enum WorkflowPurpose
    Kinetics
    BindingAnalysis
    KineticsAffinity = Kinetics
    TCRpMHC = 2
End Enum

Public Enum AssayType
    Direct
    Capture
End Enum

Public Enum UpdateType
    Create
    Delete
    Modify
End Enum

<Flags()> _
Public Enum ViewDataTypes
    ''' <summary>
    ''' Flag values: Results = 1, EvaluationResults = 2, Workflows = 4, Templates = 8, so
    ''' Results Or Workflows = 5. All is 0, so (value And All) is always 0 and HasFlag(All) is
    ''' always True.
    ''' </summary>
    All = 0
    Results = 1
    EvaluationResults = Results << 1
    Workflows = Results << 2
    Templates = Results << 3
    ''' <summary>
    ''' The names X100 Evaluation uses: runs only (Append Run) and evaluations (Save As).
    ''' </summary>
    RunsOnly = Results
    Evaluations = EvaluationResults
End Enum

''' <summary>
''' A list of keywords in the XML-Collection of kits.
''' </summary>
Public Enum KitKeywords
    GSTInjection
    ImmobilizationPhKnown
    RegenerationKnown
End Enum

''' <summary>
''' Defines if a workflow action is run by a tool or a wizard.
''' </summary>
Public Enum WorkflowActionRunType
    ''' <summary>
    ''' WorkflowAction reads this name back from the "runtype" node ignoring case, so renaming a
    ''' member breaks loading of stored workflows.
    ''' </summary>
    Tool
    Wizard
End Enum

''' <summary>
''' The status of a workflow action.
''' </summary>
Public Enum WorkflowActionStatus
    ''' <summary>
    ''' WorkflowAction writes these names with ToString and parses them back case-sensitively,
    ''' so renaming or re-casing a member makes saved workflows fail to load.
    ''' </summary>
    Empty
    Runned
    LinkedToFile
    EnteredManually
    Skipped
    ''' <summary>
    ''' An action not yet run (the status a new action starts with).
    ''' </summary>
    ReadyToStart = Empty
End Enum
#End Region
