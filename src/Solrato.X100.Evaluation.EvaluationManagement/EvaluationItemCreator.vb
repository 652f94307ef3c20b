' Describes one evaluation item class found in a plugin assembly and creates instances of it. The
' constructor reads the class's settings from an XML resource embedded beside the class and copies
' each setting into a field. It then loads the normal and disabled icons from resources in the
' same namespace. The item base's Initialize later reads these values to seed each new item, and
' CreateInstance builds the item by name through reflection.
Imports System.Xml
Imports Solrato.ExceptionManagement
Imports System.Drawing

Public Class EvaluationItemCreator

#Region "Structures"

    ''' <summary>
    ''' The member names also serve as the Key texts looked up in the settings dictionary, and they
    ''' are matched without regard to case.
    ''' </summary>
    Private Enum SettingsType
        DisplayName
        DisplayChildName
        Description
        Icon
        IconDisabled
        DisplayGroupIndex
        DisplayIndex
        DisplayChildIndex
        AllowMultipleInstances
        IsEditable
        IsRenameable
        CanBeUserCreatedInPublishedMode
        UpdateOrder
        ShowInToolbar
        LockedFromDefaultMethod
        OnlyInPlusPackage
    End Enum

#End Region 'Structures

#Region "private members"

    Private _dll As Reflection.Assembly
    Private _className As String
    Private _fullClassName As String
    Private _displayName As String
    Private _displayChildName As String
    Private _description As String
    Private _icon As Icon
    Private _disabledIcon As Icon
    Private _displayGroupIndex As Int32
    Private _displayIndex As Int32
    Private _displayChildIndex As Int32
    Private _allowMultiInstance As Boolean
    Private _isEditable As Boolean
    Private _isRenameable As Boolean
    Private _canBeUserCreatedInPublishedMode As Boolean
    Private _updateOrder As Int32
    Private _showInToolbar As Boolean
    Private _lockedFromDefaultMethod As Boolean
    Private _onlyInPlusPackage As Boolean

#End Region 'private members

#Region "Constructor"

    Friend Sub New(ByVal classObject As Type)

        _dll = classObject.Assembly
        _className = classObject.Name
        _fullClassName = classObject.FullName

        ' Every setting in this enum must be in the resource with the right Type. A missing key
        ' throws KeyNotFoundException, and a value of the wrong kind makes DirectCast throw
        ' InvalidCastException, so one bad entry makes this constructor fail.
        Dim settingsHash As Dictionary(Of String, Object) = GetSettings()
        _displayName = DirectCast(settingsHash(SettingsType.DisplayName.ToString), String)
        _displayChildName = DirectCast(settingsHash(SettingsType.DisplayChildName.ToString), String)
        _description = DirectCast(settingsHash(SettingsType.Description.ToString), String)

        _displayGroupIndex = DirectCast(settingsHash(SettingsType.DisplayGroupIndex.ToString), Int32)
        _displayIndex = DirectCast(settingsHash(SettingsType.DisplayIndex.ToString), Int32)
        _displayChildIndex = DirectCast(settingsHash(SettingsType.DisplayChildIndex.ToString), Int32)


        _allowMultiInstance = DirectCast(settingsHash(SettingsType.AllowMultipleInstances.ToString), Boolean)
        _isEditable = DirectCast(settingsHash(SettingsType.IsEditable.ToString), Boolean)
        _isRenameable = DirectCast(settingsHash(SettingsType.IsRenameable.ToString), Boolean)
        _canBeUserCreatedInPublishedMode = DirectCast(settingsHash(SettingsType.CanBeUserCreatedInPublishedMode.ToString), Boolean)
        _updateOrder = DirectCast(settingsHash(SettingsType.UpdateOrder.ToString), Int32)
        _showInToolbar = DirectCast(settingsHash(SettingsType.ShowInToolbar.ToString), Boolean)
        _lockedFromDefaultMethod = DirectCast(settingsHash(SettingsType.LockedFromDefaultMethod.ToString), Boolean)
        _onlyInPlusPackage = DirectCast(settingsHash(SettingsType.OnlyInPlusPackage.ToString), Boolean)

        ' Strips the class name off the full name to get the namespace with its trailing dot. For
        ' example, the full name Ns.Sub.ItemClass gives "Ns.Sub.", so an icon named item.ico is
        ' read from the resource Ns.Sub.item.ico.
        Dim iconPath As String = _fullClassName.Substring(0, _fullClassName.LastIndexOf(_className))
        Dim iconName As String = DirectCast(settingsHash(SettingsType.Icon.ToString), String)
        ' The Using block disposes the resource stream once the Icon is built; the disabled icon
        ' is loaded the same way from its own setting.
        Using stream As System.IO.Stream = _dll.GetManifestResourceStream(iconPath & iconName)
            _icon = New Icon(stream)
        End Using
        iconName = DirectCast(settingsHash(SettingsType.IconDisabled.ToString), String)
        Using stream As System.IO.Stream = _dll.GetManifestResourceStream(iconPath & iconName)
            _disabledIcon = New Icon(stream)
        End Using
    End Sub

#End Region 'Constructor

#Region "private methods"

    ''' <summary>
    ''' Reads the embedded resource named after the full class name plus .xml, where each child of
    ''' the root needs Key, Value and Type children. String values are kept as text, and Integer
    ''' values go through Integer.Parse, which throws on a malformed number. Boolean values are
    ''' accepted only as the exact texts True or False. Any other Boolean text, or any unknown Type,
    ''' adds nothing, which later shows up as a missing key in the constructor. A key that repeats,
    ''' compared without case, makes Dictionary.Add throw.
    ''' </summary>
    Private Function GetSettings() As Dictionary(Of String, Object)
        Dim settings As New Dictionary(Of String, Object)(StringComparer.InvariantCultureIgnoreCase)

        Dim settingsStream As System.IO.Stream = _dll.GetManifestResourceStream(_fullClassName & ".xml")
        Dim doc As New XmlDocument()
        ' With no resolver set, external references in the XML are not fetched during loading.
        doc.XmlResolver = Nothing
        doc.Load(settingsStream)

        For Each settingNode As XmlNode In doc.DocumentElement.ChildNodes
            Dim key As String = settingNode("Key").InnerText
            Dim value As String = settingNode("Value").InnerText
            Dim tpy As String = settingNode("Type").InnerText
            Select Case tpy
                Case "String" : settings.Add(key, value)
                Case "Integer" : settings.Add(key, Integer.Parse(value))
                Case "Boolean"
                    Select Case value
                        Case "True" : settings.Add(key, True)
                        Case "False" : settings.Add(key, False)
                    End Select
            End Select
        Next

        Return settings
    End Function

#End Region ' private methods

#Region "internal methods"

    ''' <summary>
    ''' Assembly.CreateInstance finds the type by its full name, ignoring case, and runs its public
    ''' parameterless constructor. Any exception along the way is replaced by an
    ''' EvaluationManagementException of type FailedToCreateEvaluationItem.
    ''' </summary>
    Friend Function CreateInstance() As EvaluationItemBase
        Try
            Return CType(_dll.CreateInstance(_fullClassName, True), EvaluationItemBase)
        Catch ex As System.Exception
            Throw New EvaluationManagementException(EvaluationManagementExceptionType.FailedToCreateEvaluationItem)
        End Try
    End Function

#End Region 'internal methods

#Region "public properties"

    Public ReadOnly Property className() As String
        Get
            Return _className
        End Get
    End Property

    Public ReadOnly Property DLLName() As String
        Get
            ' This is the file path the assembly was loaded from during the plugin folder scan.
            Return _dll.Location
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            Return _displayName
        End Get
    End Property

    Public ReadOnly Property DisplayChildName() As String
        Get
            Return _displayChildName
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return _description
        End Get
    End Property

    ''' <summary>
    ''' Each call returns a new clone, so every caller gets its own Icon object.
    ''' </summary>
    Public ReadOnly Property Icon() As Icon
        Get
            'Returning a clone for some reason fixes the DPI scaling problem
            Return CType(_icon.Clone, Icon)
        End Get
    End Property

    Public ReadOnly Property DisabledIcon() As Icon
        Get
            'Returning a clone for some reason fixes the DPI scaling problem                
            Return CType(_disabledIcon.Clone, Icon)
        End Get
    End Property

    Public ReadOnly Property DisplayGroupIndex() As Int32
        Get
            Return _displayGroupIndex
        End Get
    End Property

    Public ReadOnly Property DisplayIndex() As Int32
        Get
            Return _displayIndex
        End Get
    End Property

    Public ReadOnly Property DisplayChildIndex() As Int32
        Get
            Return _displayChildIndex
        End Get
    End Property
    Public ReadOnly Property AllowMultipleInstances() As Boolean
        Get
            Return _allowMultiInstance
        End Get
    End Property

    Friend ReadOnly Property UpdateOrder() As Int32
        Get
            Return _updateOrder
        End Get
    End Property

    Public ReadOnly Property IsEditable() As Boolean
        Get
            Return _isEditable
        End Get
    End Property

    Public ReadOnly Property IsRenameAble() As Boolean
        Get
            Return _isRenameable
        End Get
    End Property

    Public ReadOnly Property CanBeUserCreatedInPublishedMode() As Boolean
        Get
            Return _canBeUserCreatedInPublishedMode
        End Get
    End Property

    Public ReadOnly Property ShowInToolbar() As Boolean
        Get
            Return _showInToolbar
        End Get
    End Property

    Public ReadOnly Property LockedFromDefaultMethod() As Boolean
        Get
            Return _lockedFromDefaultMethod
        End Get
    End Property

    Public ReadOnly Property OnlyInPlusPackage() As Boolean
        Get
            Return _onlyInPlusPackage
        End Get
    End Property
#End Region 'public properties

End Class
