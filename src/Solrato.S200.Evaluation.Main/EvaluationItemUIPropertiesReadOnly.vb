''' <summary>
''' Holds the display names and permission flags for one evaluation item or item class. The main
''' form attaches instances to menu entries, toolbar buttons and explorer entries. The constructor
''' copies all eight arguments into fields, and each read-only property returns one of them
''' unchanged, so an instance cannot change after it is built. IsExecutable returns the last
''' constructor argument. The main form passes False for submenu header entries so that its click
''' handlers ignore them, and passes True for every entry that creates an item directly.
''' </summary>
Friend Class EvaluationItemUIProperties

    Private _displayName As String
    Private _className As String
    Private _displayClassName As String
    Private _editItem As Boolean
    Private _renameItem As Boolean
    Private _removeItem As Boolean
    Private _allowMultipleInstances As Boolean
    Private _allowRootItemSelection As Boolean

    Public Sub New(displayName As String, className As String, displayClassName As String, editItem As Boolean, renameItem As Boolean, removeItem As Boolean, allowMultipleInstances As Boolean, _
    allowRootItemSelection As Boolean)
        _displayName = displayName
        _className = className
        _displayClassName = displayClassName
        _editItem = editItem
        _renameItem = renameItem
        _removeItem = removeItem
        _allowMultipleInstances = allowMultipleInstances
        _allowRootItemSelection = allowRootItemSelection

    End Sub

    Public ReadOnly Property ClassName() As String
        Get
            Return _className
        End Get
    End Property

    Public ReadOnly Property DisplayClassName() As String
        Get
            Return _displayClassName
        End Get
    End Property

    Public ReadOnly Property EditItem() As Boolean
        Get
            Return _editItem
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            Return _displayName
        End Get
    End Property

    Public ReadOnly Property IsExecutable() As Boolean
        Get
            Return _allowRootItemSelection
        End Get
    End Property

    Public ReadOnly Property RenameItem() As Boolean
        Get
            Return _renameItem
        End Get
    End Property

    Public ReadOnly Property RemoveItem() As Boolean
        Get
            Return _removeItem
        End Get
    End Property

    Public ReadOnly Property AllowMultipleInstances() As Boolean
        Get
            Return _allowMultipleInstances
        End Get
    End Property
End Class
