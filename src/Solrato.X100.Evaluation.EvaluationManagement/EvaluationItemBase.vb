Imports System.Drawing
Imports System.Windows.Forms
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.ExceptionManagement
Imports Solrato.X100.Evaluation.Shared
Imports Solrato.Windows.Forms.ReportControl
Imports Solrato.XmlManagement

''' <summary>
''' Abstract base for analysis items. The manager gets an instance from EvaluationItemCreator
''' and calls Initialize(itemCreator), which copies the creator's settings and then calls the
''' derived Initialize.
''' </summary>
Public MustInherit Class EvaluationItemBase

#Region "Protected/private/propected internal members"

    Protected _name As String
    Protected _description As String
    Protected _icon As Icon
    Protected _className As String
    Protected _classDisplayName As String
    Protected _updateOrder As Int32
    ''' <summary>
    ''' Shared by every item. SetEvaluationManager must run before Initialize, Icon,
    ''' OpenFromMethod, VerifyEvaluationItemName or ShowHelpNavigator is used.
    ''' </summary>
    Protected Shared _evaluationManager As EvaluationManager
    Protected _dataReader As DataReader
    Protected _dataModifier As DataModifier

#End Region 'protected/private member variables            

#Region "protected MustInherit/MustOverride members"


    ''' <summary>
    ''' Called when item is initially created
    ''' </summary>
    Protected Friend MustOverride Sub Initialize()

    ''' <summary>
    ''' Called just after <see cref="Initialize"/> when item created either by user during normal Evaluation
    ''' or when imported from published method
    ''' </summary>
    ''' <param name="parent">The main form so that dialogs can be modal</param>
    ''' <param name="cancel"></param>
    Protected Friend MustOverride Sub OnCreate(ByVal parent As Form, ByRef cancel As Boolean)

    ''' <summary>
    ''' User invoked edit item from Evaluation item menu
    ''' </summary>
    ''' <param name="parent">The main form so that dialogs can be modal</param>
    ''' <returns>Whether the user made any changes to the evaluation item</returns>
    Protected Friend MustOverride Function OnEdit(ByVal parent As Form) As Boolean

    ''' <summary>
    ''' Called just prior to when the eval item adds it's results to the current result window
    ''' (Chart, report, etc)
    ''' </summary>
    ''' <param name="MDIParent">The form on which to display the results</param>
    Protected Friend MustOverride Sub OnShowResults(ByVal MDIParent As Form)

    ''' <summary>
    ''' Called when item is removed from file or when file is closed
    ''' </summary>
    ''' <remarks></remarks>
    Protected MustOverride Sub OnClose()

    ''' <summary>
    ''' Derived classes need to know whether to save as published item or not
    ''' </summary>
    ''' <param name="section"></param>
    ''' <remarks></remarks>
    Protected MustOverride Sub SaveItemSpecific(ByRef section As XmlSection)

    ''' <summary>
    ''' Derived classes need to know whether to open as published item or not
    ''' </summary>
    ''' <param name="section"></param>
    Protected MustOverride Sub OpenItemSpecific(ByVal section As XmlSection)

    ''' <summary>
    ''' Notifies the EvaluationItem to print itself
    ''' </summary>
    ''' <param name="e">Contains the ReportSection handed over to the Print method</param>
    Protected Friend MustOverride Sub Print(ByVal e As PrepareReportSectionEventArgs)

    Protected Friend MustOverride Sub updateName()

#End Region 'protected MustInherit/MustOverride members


#Region "protected Partialable/overridable members"

    ''' <summary>
    ''' The default cancels, so an item that does not override this is never restored from a
    ''' method. OpenFromMethod sets the creation flags before calling it.
    ''' </summary>
    Protected Overridable Sub OpenFromMethodItemSpecific(ByRef section As XmlSection, ByRef cancel As Boolean, ByRef message As String)
        cancel = True
    End Sub

    Protected Friend Overridable Sub ShareData(ByVal itemData As EvaluationItemData)
    End Sub

    ''' <summary>
    ''' Called when user tries to delete an evaluation item from Evaluation tree
    ''' </summary>
    ''' <returns>Whether delete should go ahead or not</returns>
    Protected Friend Overridable Function OnRemove(ByVal silent As Boolean) As Boolean
        ' A silent remove skips the confirmation and always goes ahead.
        If silent Then Return True

        Dim result As DialogResult = Util.EvalMessageBox("Are you sure you want to delete the evaluation item """ & _name & """?", _
            MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        ' Only an explicit No blocks the removal; any other dialog result returns True.
        If result = DialogResult.No Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Each export hook defaults to False or an empty body. An item is left out of that export
    ''' unless it overrides the hook.
    ''' </summary>
    Protected Friend Overridable Function IncludeInExportToXML() As Boolean
        Return False
    End Function

    Protected Friend Overridable Sub ExportToXMLItem(ByRef section As XmlSection)
    End Sub

    Protected Friend Overridable Function IncludeInExportRptTable() As Boolean
        Return False
    End Function

    Protected Friend Overridable Sub ExportRptTable(ByRef rptTable As String)
    End Sub

    Protected Friend Overridable Function IncludeInExportToExcel() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Enables an eval item to create Excel charts for the evaluation results
    ''' </summary>
    ''' <param name="workSheet">The number of the current worksheet</param>
    Protected Friend Overridable Sub ExportToExcelItem(ByVal workSheet As Solrato.X100.SharedModules.ExportToExcel.ExcelWorkSheet)
    End Sub

#End Region 'protected partialable/overridable members

#Region "public properties"

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal theName As String)
            _name = theName
        End Set
    End Property

    Public ReadOnly Property ClassName() As String
        Get
            Return _className
        End Get
    End Property

    Public ReadOnly Property ClassDisplayName() As String
        Get
            Return _classDisplayName
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return _description
        End Get
    End Property

    ''' <summary>
    ''' Returns the icon, with the lock over it if item is published and locked
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property Icon() As Icon
        Get
            ' The lock overlay needs both flags. _lockedFromDefaultMethod comes from the
            ' creator for every instance, but only OpenFromMethod or Open sets
            ' _createdByDefaultMethod.
            If _createdByDefaultMethod And _lockedFromDefaultMethod Then
                Return Util.CreateOverlayIcon(_icon, _evaluationManager.PadLockIcon)
            Else
                'Returning a clone for some reason fixes the DPI scaling problem
                Return CType(_icon.Clone, Icon)
            End If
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

    Public ReadOnly Property UpdateOrder() As Int32
        Get
            Return _updateOrder
        End Get
    End Property

    ''' <summary>
    ''' Used to determine if the eval file is considered as "changed", even
    ''' though the evaluation item thinks it's saved 
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property MakesFileDirty() As Boolean
        Get
            Return _makesFileDirty
        End Get
    End Property

    Public ReadOnly Property IsEditable() As Boolean
        Get
            Return _isEditable
        End Get
    End Property

    Public ReadOnly Property IsRenameAble() As Boolean
        Get
            Return _isRenameAble
        End Get
    End Property

    Public ReadOnly Property AllowMultipleInstances() As Boolean
        Get
            Return _allowMultipleInstances
        End Get
    End Property

    ''' <summary>
    ''' Stored only to calculate the name, it is saved only
    ''' if this is true, and the cycle is different from the previous cycle saved
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property CreatedByPublishedMethod() As Boolean
        Get
            Return _createdByPublishedMethod
        End Get
    End Property

    Public ReadOnly Property CreatedByDefaultMethod() As Boolean
        Get
            Return _createdByDefaultMethod
        End Get
    End Property

    Public ReadOnly Property LockedFromDefaultMethod() As Boolean
        Get
            Return _lockedFromDefaultMethod
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, so changes made by a caller change this item's print sections.
    ''' </summary>
    Public ReadOnly Property PrintSections() As ArrayList
        Get
            Return _printSections
        End Get
    End Property

    Private _displayGroupIndex As Int32
    Private _displayIndex As Int32

    ''' <summary>
    ''' Never reassigned, so MakesFileDirty always returns True.
    ''' </summary>
    Private _makesFileDirty As Boolean = True

    Private _isEditable As Boolean
    Private _isRenameAble As Boolean
    Private _allowMultipleInstances As Boolean
    Private _createdByPublishedMethod As Boolean
    Private _createdByDefaultMethod As Boolean
    Private _lockedFromDefaultMethod As Boolean
    Private _printSections As New ArrayList    

#End Region 'public properites

#Region "Public methods"

    Public MustOverride Sub UpdatePrintSections()

    ''' <summary>
    ''' Sections are appended in call order and names are not checked. Call
    ''' ClearAllPrintSections before rebuilding, or the same section appears twice.
    ''' </summary>
    Public Sub AddPrintSection(ByVal sectionName As String, _
                               ByVal sectionDisplayName As String, _
                               ByVal inclusion As PrintInclusionStatus)
        Dim section As New PrintSection
        section.SectionName = sectionName
        section.SectionDisplayName = sectionDisplayName
        section.Inclusion = inclusion

        _printSections.Add(section)
    End Sub

    Public Sub ClearAllPrintSections()
        _printSections.Clear()
    End Sub

    Public Shared ReadOnly Property FitStatistics() As FitStatistics
        Get
            Return EvaluationManager.FitStatistics
        End Get
    End Property

    ''' <summary>
    ''' Shared, so it works without an item but needs the manager to be set.
    ''' </summary>
    Public Shared Sub ShowHelpNavigator(ByVal owner As Form, _
                                    ByVal contentPage As String, _
                                    ByVal tutorialPage As String, _
                                    Optional ByVal openIfClosed As Boolean = False)
        _evaluationManager.ShowHelpNavigator(owner, contentPage, tutorialPage, openIfClosed)
    End Sub

#End Region 'public methods

#Region "Constructors"

    ''' <summary>
    ''' Create an EvaluationItemBase object
    ''' </summary>
    Protected Sub New()

    End Sub

    ''' <summary>
    ''' This is to be called by <see cref="EvaluationManager.NewEvaluationItem"/> to
    ''' set the defaults for the EvaluationItem</summary>
    Friend Sub Initialize(ByVal itemCreator As EvaluationItemCreator)
        ' The name starts empty. The derived Initialize runs last, so the creator settings and
        ' the data reader and modifier are already set when it runs.
        _name = ""

        _className = itemCreator.className
        _classDisplayName = itemCreator.DisplayName
        _description = itemCreator.Description

        _icon = itemCreator.Icon

        _displayGroupIndex = itemCreator.DisplayGroupIndex
        _displayIndex = itemCreator.DisplayIndex

        _isEditable = itemCreator.IsEditable
        _isRenameAble = itemCreator.IsRenameAble
        _allowMultipleInstances = itemCreator.AllowMultipleInstances

        _updateOrder = itemCreator.UpdateOrder

        _lockedFromDefaultMethod = itemCreator.LockedFromDefaultMethod

        ' Creation flags always start False here. OpenFromMethod or Open sets them afterwards.
        _createdByPublishedMethod = False
        _createdByDefaultMethod = False

        ' Each item gets its own reader and modifier. Close clears both, so an item cannot use
        ' them after Close.
        _dataReader = _evaluationManager.GetDataReader
        _dataModifier = _evaluationManager.GetDataModifier

        Initialize()
    End Sub

#End Region 'Constructors

#Region "Friend methods for Evaluation Manager"

    ''' <summary>
    ''' The flags are set before the item-specific load so that an override can read
    ''' CreatedByPublishedMethod and CreatedByDefaultMethod.
    ''' </summary>
    Friend Sub OpenFromMethod(ByRef section As XmlSection, ByVal defaultMethod As Boolean, _
                              ByRef cancel As Boolean, ByRef message As String)
        _createdByPublishedMethod = _evaluationManager.PublishedMode
        _createdByDefaultMethod = defaultMethod
        OpenFromMethodItemSpecific(section, cancel, message)
    End Sub

    ''' <summary>
    ''' Verifies a name before recalculation. 
    ''' If the name is not valid it is automatically changed to a valid one 
    ''' </summary>
    ''' <returns>True if name is changed to a valid name</returns>
    ''' <remarks>The method shows an error message if the name is invalid</remarks>
    Public Function VerifyEvaluationItemName(ByVal name As String, Optional ByVal silent As Boolean = False) As Boolean
        Return _evaluationManager.VerifyEvaluationItemName(Me, name, silent)
    End Function

    ''' <summary>
    ''' The base nodes go into the same section as the derived data, before SaveItemSpecific.
    ''' Open reads them back by the same names, so a derived item must not write nodes with
    ''' these names.
    ''' </summary>
    Friend Sub Save(ByRef section As XmlSection)
        section.AddChildNode(_NODE_NAME, _name, XmlSectionValueNodeType.NodeString)

        section.AddChildNode(_NODE_CREATED_BY_PUBLISHED_METHOD, _createdByPublishedMethod)
        section.AddChildNode(_NODE_CREATED_BY_DEFAULT_METHOD, _createdByDefaultMethod)

        SaveItemSpecific(section)
    End Sub

    ''' <summary>
    ''' Mirrors Save: the base fields are restored before OpenItemSpecific runs, so the derived
    ''' code can already use Name and the creation flags.
    ''' </summary>
    Friend Sub Open(ByVal section As XmlSection)
        _name = section.GetString(_NODE_NAME)

        _createdByPublishedMethod = section.GetBoolean(_NODE_CREATED_BY_PUBLISHED_METHOD)
        _createdByDefaultMethod = section.GetBoolean(_NODE_CREATED_BY_DEFAULT_METHOD)

        OpenItemSpecific(section)
    End Sub

    ''' <summary>
    ''' Builds a new Evaluation element holding Type (the class display name) and Name, then
    ''' lets the item append its own nodes.
    ''' </summary>
    Friend Function ExportToXML() As XmlSection

        ExportToXML = New XmlSection("<Evaluation></Evaluation>")

        ExportToXML.AddChildNode("Type", _classDisplayName, XmlSectionValueNodeType.NodeString)

        ExportToXML.AddChildNode(_NODE_NAME, _name, XmlSectionValueNodeType.NodeString)

        ExportToXMLItem(ExportToXML)

    End Function

    ''' <summary>
    ''' Two header rows and a blank row come before the item's own rows.
    ''' </summary>
    Friend Sub ExportToExcel(ByVal workSheet As Solrato.X100.SharedModules.ExportToExcel.ExcelWorkSheet)

        workSheet.InsertTextRow("Evaluation:", _classDisplayName)
        workSheet.InsertTextRow("Name:", _name)
        workSheet.GotoNextRow()

        ExportToExcelItem(workSheet)

    End Sub

    ''' <summary>
    ''' OnClose runs first, while the reader and modifier are still available to the item.
    ''' </summary>
    Friend Sub Close()
        OnClose()
        _dataReader = Nothing
        _dataModifier = Nothing
    End Sub

    Friend Shared Sub SetEvaluationManager(ByVal evaluationManager As EvaluationManager)
        _evaluationManager = evaluationManager
    End Sub

#End Region 'Friend methods for Evaluation Manager

#Region "Private const"

    ''' <summary>
    ''' These values are element names in saved files, so changing them stops existing files
    ''' from loading their names.
    ''' </summary>
    Private Const _NODE_NAME As String = "Name"

#End Region ' private const

#Region "protected Partialable/overridable members"

    Protected Friend Overridable Sub OnUpdate(ByVal type As UpdateType)

    End Sub

    ''' <summary>
    ''' The default cancels, so only items that override this are written into a method.
    ''' </summary>
    Protected Friend Overridable Sub SaveToMethod(ByRef section As XmlSection, ByRef cancel As Boolean)
        cancel = True
    End Sub

    ''' <summary>
    ''' Set the private arguement "evalItemPreview" to an evaluation item stream. If the evaluation can be previewed, the return value should be set to true. Otherwise, the return value should be set to false.
    ''' </summary>
    ''' <param name="evalItemPreview"></param>
    ''' <returns>Boolean</returns>
    Protected Friend Overridable Function SaveToMethodPreview(ByRef evalItemPreview As String) As Boolean
        Return False
    End Function

#End Region 'protected partialable/overridable members

#Region "Private const"

    ''' <summary>
    ''' Element names in saved files; Open reads them back by these names.
    ''' </summary>
    Private Const _NODE_CREATED_BY_PUBLISHED_METHOD As String = "CreatedByPublishedMethod"

    Private Const _NODE_CREATED_BY_DEFAULT_METHOD As String = "CreatedByDefaultMethod"

#End Region ' private const

End Class
