''' <summary>
''' Holds the display and behaviour settings of one evaluation item: its name, class name and group,
''' and whether it can be edited, renamed, removed, executed or used more than once. The full
''' constructor fixes every flag. Afterwards only the item name and the two icon indices can be
''' changed.
''' </summary>
Friend Class EvaluationItemUIProperties

    Private _evaluationItemName As String
    Private _className As String

    Private _isEditable As Boolean
    Private _isRenameable As Boolean
    Private _allowMultipleInstances As Boolean
    Private _isExecutable As Boolean
    Private _groupName As String
    Private _isRemovable As Boolean

    ''' <summary>
    ''' The group name is the third argument, though its field is declared last; callers must pass
    ''' arguments in this order.
    ''' </summary>
    Sub New(ByVal theEvaluationItemName As String, ByVal theClassName As String, ByVal theGroupName As String, _
    ByVal anIsEditable As Boolean, ByVal anIsRenameAble As Boolean, ByVal anIsRemovable As Boolean, _
    ByVal anAllowMultipleInstances As Boolean, ByVal anIsExecutable As Boolean)

        _evaluationItemName = theEvaluationItemName
        _className = theClassName
        _isEditable = anIsEditable
        _isRenameable = anIsRenameAble
        _isRemovable = anIsRemovable
        _allowMultipleInstances = anAllowMultipleInstances
        _isExecutable = anIsExecutable
        _groupName = theGroupName

    End Sub

    ''' <summary>
    ''' Leaves every string Nothing and every flag False, and since the flag properties have no
    ''' setters, such an instance stays with all flags False.
    ''' </summary>
    Public Sub New()

    End Sub

    Friend Property EvaluationItemName() As String
        Get
            Return _evaluationItemName
        End Get
        Set(ByVal Value As String)
            _evaluationItemName = Value
        End Set
    End Property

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

    Public ReadOnly Property IsRemovable() As Boolean
        Get
            Return _isRemovable
        End Get
    End Property

    ''' <summary>
    ''' Both icon indices start at -1 under either constructor until something assigns them.
    ''' </summary>
    Public Property EnabledIconIndex() As Integer = -1

    Public Property DisabledIconIndex() As Integer = -1

End Class
