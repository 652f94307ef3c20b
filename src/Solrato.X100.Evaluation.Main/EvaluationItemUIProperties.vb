''' <summary>
''' Holds the display and behaviour settings of one evaluation item: its name, class name and group
''' name, plus four flags for editing, renaming, allowing multiple instances and execution. The full
''' constructor sets all seven fields at once. After that, only the item name can change, through
''' its settable property. The other values stay read-only.
''' </summary>
Friend Class EvaluationItemUIProperties

#Region "Members"
    Private _evaluationItemName As String
    Private _className As String
    Private _isEditable As Boolean
    Private _isRenameable As Boolean
    Private _allowMultipleInstances As Boolean
    Private _isExecutable As Boolean
    Private _groupName As String
#End Region

#Region "Properties"
    Friend Property EvaluationItemName() As String
        Get
            Return _evaluationItemName
        End Get
        Set(ByVal value As String)
            _evaluationItemName = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the class name
    ''' </summary>
    Public ReadOnly Property ClassName() As String
        Get
            Return _className
        End Get
    End Property

    Public ReadOnly Property IsEditable() As Boolean
        Get
            Return _isEditable
        End Get
    End Property

    Public ReadOnly Property IsExecutable() As Boolean
        Get
            Return _isExecutable
        End Get
    End Property

    Public ReadOnly Property IsRenameAble() As Boolean
        Get
            Return _isRenameable
        End Get
    End Property

    Public ReadOnly Property AllowMultipleInstances() As Boolean
        Get
            Return _allowMultipleInstances
        End Get
    End Property

    Public ReadOnly Property GroupName() As String
        Get
            Return _groupName
        End Get
    End Property

#End Region

#Region "Constructor"
    ''' <summary>
    ''' The parameter order differs from the field order: the group name comes third here, before
    ''' the four flags, so callers must pass it in that position.
    ''' </summary>
    Public Sub New(ByVal theEvaluationItemName As String, ByVal theClassName As String, ByVal theGroupName As String, ByVal anIsEditable As Boolean, ByVal anIsRenameAble As Boolean, ByVal anAllowMultipleInstances As Boolean, ByVal anIsExecutable As Boolean)
        _evaluationItemName = theEvaluationItemName
        _className = theClassName
        _isEditable = anIsEditable
        _isRenameable = anIsRenameAble
        _allowMultipleInstances = anAllowMultipleInstances
        _isExecutable = anIsExecutable
        _groupName = theGroupName
    End Sub

    ''' <summary>
    ''' This constructor leaves every string field as Nothing and every flag False. Since only
    ''' EvaluationItemName has a setter, the other values cannot be filled in later.
    ''' </summary>
    Public Sub New()

    End Sub
#End Region

End Class
