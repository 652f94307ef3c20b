Imports System.Windows.Forms
Imports Solrato.ExceptionManagement
Imports Solrato.X100.SharedModules
Imports Solrato.X100.DatabaseInterface
Imports Solrato.X100.SecurityManagement
Imports Solrato.X100.HelpNavigator

''' <summary>
''' Provides project management functionality
''' </summary>
Public Class ProjectManager

    '''*****************************************************************************************
    '''  class variables
    ''' 
    '''  Description:
    '''      contains various global variables related to project management (used by all kit types)
    '''
    ''' 
    Private Shared _instance As ProjectManager
    ''' <summary>
    ''' Filled only by Initialize, which adds to this list without clearing it first.
    ''' </summary>
    Private _workFlows As New List(Of Workflow)
    Private _optionsDirectory As String
    ''' <summary>
    ''' Stays Nothing when Initialize gets no options directory.
    ''' </summary>
    Private _kits As KitCollection
    Private _productName As String = ""

    ''' <summary>
    ''' -1 means no last-used project. It is kept when the registry key or value is missing or
    ''' cannot be parsed.
    ''' </summary>
    Private _lastUsedProjectId As Long = -1


    Private _userRegistryKeyName As String

    '*****************************************************************************************
    ' Events
    '*****************************************************************************************
    Public Event ShowHelpTopic As EventHandler(Of HelpNavigatorEventArgs)
    Friend Event FolderUpdated As EventHandler(Of FolderUpdatedEventArgs)
    Friend Event ProjectItemUpdated As EventHandler(Of ProjectItemUpdatedEventArgs)
    Friend Event WorkflowUpdated As EventHandler(Of WorkflowUpdatedEventArgs)
    Friend Event SearchKeyUpdated As EventHandler(Of SearchKeyUpdatedEventArgs)

    '''    Method: ShowHelp()
    '''
    ''' <summary>
    '''    With the new modular level structure, the ProjectManager can not show help on its own.
    '''    Therefore it initiates a ShowHelpTopic event that can be handled by the main form.
    ''' </summary>
    Public Sub ShowHelp(ByVal owner As Form, ByVal helpTopic As String, Optional ByVal openIfClosed As Boolean = False)
        ' The owner form is passed as sender, not this manager. The help topic doubles as the
        ' tutorial topic. Nothing happens if no handler is attached.
        RaiseEvent ShowHelpTopic(owner, New HelpNavigatorEventArgs(helpTopic, helpTopic, openIfClosed))

    End Sub

    ''' <summary>
    ''' Show help and mark the specified userTopic as tutorial. 
    ''' It will be shown at the beginning of the tutorial triggered by the user. 
    ''' </summary>
    Public Sub ShowHelp(ByVal owner As Form, ByVal helpTopic As String, ByVal tutorialTopic As String, Optional ByVal openIfClosed As Boolean = False)
        RaiseEvent ShowHelpTopic(owner, New HelpNavigatorEventArgs(helpTopic, tutorialTopic, openIfClosed))
    End Sub

    '''*****************************************************************************************
    '''  Initialize Project Manager
    '''
    Public Sub Initialize(ByVal productName As String)

        ' An empty directory skips loading workflows and kits.
        Initialize(productName, "")

    End Sub

    '''    Method: Initialize
    ''' <summary>
    ''' This method uses the specified product configuration to initialize the project manager. 
    ''' </summary>
    ''' <param name="optionsDirectory"></param>
    ''' <remarks></remarks>
    Public Sub Initialize(ByVal productName As String, ByVal optionsDirectory As String)

        _optionsDirectory = optionsDirectory
        _productName = productName

        ' Needs SecurityManager to have a current user before this runs, because the user name
        ' is part of the key.
        _userRegistryKeyName = "Software\Solrato\" + productName + "\users\" + SecurityManager.Instance.CurrentUser.Name

        If (Not String.IsNullOrEmpty(Me.OptionsDirectory)) Then
            Dim xmlFile As String
            ' GetWorkFlow returns the first workflow that fits a chip, so if several files fit
            ' one chip, the order of this listing decides which one wins.
            For Each xmlFile In System.IO.Directory.GetFiles(Me.OptionsDirectory, "*.workflow")
                Dim Doc As New Xml.XmlDocument
                ' A file that fails to load throws out of Initialize, and workflows added
                ' before it stay in the list.
                Doc.Load(xmlFile)
                _workFlows.Add(New Workflow(New XmlManagement.XmlSection(Doc.SelectSingleNode("workflow"))))
            Next
            _kits = New KitCollection(optionsDirectory)
        End If

        Dim regKey As Microsoft.Win32.RegistryKey

        ' get latest folder flag
        regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(_userRegistryKeyName + "\LastFolder", False)
        If regKey IsNot Nothing Then
            Try
                ' The value is named by the current connection id, so each connection keeps
                ' its own last project. A missing value gives "", which Long.Parse rejects,
                ' leaving -1.
                _lastUsedProjectId = Long.Parse(regKey.GetValue(SecurityManager.Instance.CurrentConnectionId, "").ToString())
            Catch ex As Exception
                _lastUsedProjectId = -1
            Finally
                regKey.Close()
            End Try
        Else
            _lastUsedProjectId = -1
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when no workflow fits the chip.
    ''' </summary>
    Public Function GetWorkFlow(ByVal chip As String) As Workflow

        For Each w As Workflow In _workFlows
            If w.IsValidForChip(chip) Then Return CType(w.Clone, Workflow)
        Next
        Return Nothing
    End Function

    '''***********************************************************************************************
    '''   Method: RaiseFolderUpdated
    '''
    ''' <summary>
    ''' Throws an event if a folder has been updated
    ''' </summary>
    '''   
    Public Sub RaiseFolderUpdated(ByVal eventArg As FolderUpdatedEventArgs)
        ' A handler's exception is logged rather than passed to the caller. Handlers after the
        ' one that threw are not called.
        Try
            RaiseEvent FolderUpdated(Me, eventArg)
        Catch ex As Exception   '  don't mind if anybody is subscribed
            ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    '''***********************************************************************************************
    '''   Method: RaiseProjectItemUpdated
    '''
    ''' <summary>
    ''' Throws an event if a project item has been updated
    ''' </summary>
    '''   
    Public Sub RaiseProjectItemUpdated(ByVal eventArg As ProjectItemUpdatedEventArgs)
        Try
            RaiseEvent ProjectItemUpdated(Me, eventArg)

        Catch ex As Exception   '  don't mind if anybody is subscribed
            ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    '''***********************************************************************************************
    '''   Method: RaiseWorkflowUpdated
    '''
    ''' <summary>
    ''' Raise Workflow Updated
    ''' </summary>
    '''   
    Public Sub RaiseWorkflowUpdated(ByVal eventArg As WorkflowUpdatedEventArgs)
        Try
            RaiseEvent WorkflowUpdated(Me, eventArg)
        Catch ex As Exception
            ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    '''***********************************************************************************************
    '''   Method: RaiseSearchKeyUpdated
    '''
    ''' <summary>
    ''' Throws an event if a search key has been updated
    ''' </summary>
    '''   
    Public Sub RaiseSearchKeyUpdated(ByVal eventArg As SearchKeyUpdatedEventArgs)
        Try
            RaiseEvent SearchKeyUpdated(Me, eventArg)
        Catch ex As Exception
            ExceptionManager.Instance.LogException(ex)
        End Try
    End Sub

    '''*********************************************************************************
    ''' <summary>
    ''' Singleton constructor:
    ''' Use instance to access the singleton
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Created on first access. Initialize must still be called before WorkFlows, Kits or
    ''' OptionsDirectory hold any data.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As ProjectManager
        Get
            If _instance Is Nothing Then
                _instance = New ProjectManager()
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Workflows available in the project manager directory.
    ''' </summary>
    Public ReadOnly Property WorkFlows() As List(Of Workflow)
        Get
            ' Returns the list itself, so changes made by callers also change what GetWorkFlow
            ' searches.
            Return _workFlows
        End Get
    End Property

    Friend ReadOnly Property ProductName() As String
        Get
            Return _productName
        End Get
    End Property

    ''' <summary>
    ''' Returns the directory containing options definitions
    ''' </summary>
    Public ReadOnly Property OptionsDirectory() As String
        Get
            Return _optionsDirectory
        End Get
    End Property

    Public ReadOnly Property Kits() As KitCollection
        Get
            Return _kits
        End Get
    End Property

    ''' <summary>
    ''' The getter builds a new Project from the stored id on each call and returns Nothing if
    ''' that fails, for example for -1. The setter changes only the in-memory id, and assigning
    ''' Nothing leaves the id unchanged.
    ''' </summary>
    Friend Property LastUsedProject() As Project
        Get
            Try
                Return New Project(_lastUsedProjectId)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get

        Set(ByVal value As Project)

            Try
                _lastUsedProjectId = value.ProjectId
            Catch ex As Exception
            End Try
        End Set
    End Property
End Class
