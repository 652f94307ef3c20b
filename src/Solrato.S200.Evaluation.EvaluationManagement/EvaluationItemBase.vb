Imports System.Collections

Imports Solrato.XmlManagement
Imports Solrato.Data

Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.SharedModules
Imports Solrato.Windows.Forms.ReportControl

Imports System.ComponentModel
Imports System.Xml
Imports System.Windows.Forms
Imports System.Drawing

Imports System.Reflection

Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.SharedModules.ExportToExcel
Imports System.Linq

Public MustInherit Class EvaluationItemBase
    Implements IVerifyItemName, IDisposable

#Region " Member definitions "

    ''' <summary>Name of the evaluation item, e.g. "Reference traces"</summary>
    Protected _name As String
    ''' <summary>Name of the class of the evaluationItem, e.g. "ReferenceTraces"</summary>
    Protected _className As String
    ''' <summary>Name of the class of the evaluationItem to display to the user</summary>
    Protected _classDisplayName As String
    ''' <summary>Name of the class of the evaluationItem to display as the child
    ''' item, to the user.</summary>
    Protected _childDisplayName As String
    ''' <summary>Description of the evaluationItem.</summary>
    Protected _description As String
    ''' <summary>Icon of the evaluationItem</summary>
    Protected _icon As Icon
    ''' <summary>Locked Icon of the evaluationItem</summary>
    Protected _lockedIcon As Icon

    ''' <summary>
    ''' Order of updating the evaluation items.
    ''' Lower values are updated first.
    ''' </summary>
    Protected _updateOrder As Integer

    ''' <summary>The evaluationManager is the controlling class. It connects the dataObject and the Session model.</summary>
    Protected Shared _evaluationManager As EvaluationManager
    Protected _dataReader As Solrato.Data.EvaluationDataManagement.DataReader
    Protected _dataModifier As Solrato.Data.EvaluationDataManagement.DataModifier

    Private _displayGroupIndex As Integer
    Private _displayIndex As Integer
    Private _makesFileDirty As Boolean = True

    ' Evaluation Item Setting
    Private _isEditable As Boolean
    Private _isRenameAble As Boolean
    Private _isRemovable As Boolean
    Private _allowMultipleInstances As Boolean
    Private _createdByPublishedMethod As Boolean
    Private _createdByDefaultMethod As Boolean
    Private _lockedFromDefaultMethod As Boolean
    Private _mergeMethods As Boolean
    Private _sharesData As Boolean
    Private _isKineticSummary As Boolean

    Private _printSections As New ArrayList()

    Private _itemSettings As EvaluationItemSettings

    Private Const _NODE_NAME As String = "Name"
    Private Const _NODE_CREATED_BY_PUBLISHED_METHOD As String = "CreatedByPublishedMethod"
    Private Const _NODE_CREATED_BY_DEFAULT_METHOD As String = "CreatedByDefaultMethod"

#End Region

#Region " New added for performance optimization "

    ''' <summary>
    ''' Because this defaults to True, Open only stores the settings until the view is needed.
    ''' </summary>
    Public Property DeferredViewCreation As Boolean = True
    Public Property IsViewCreated As Boolean
    ''' <summary>
    ''' TriggerOpenItemSpecific clears this flag after loading.
    ''' </summary>
    Public Property HasPendingUpdate As Boolean

#End Region

#Region " Properties "

#Region " Public "

    ''' <summary>Gets or Sets name of the evaluation item, e.g. "Reference traces"</summary>
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' Gets name of the class of the evaluationItem, e.g. "ReferenceTraces"
    ''' </summary>
    Public ReadOnly Property ClassName() As String
        Get
            Return _className
        End Get
    End Property

    ''' <summary>
    ''' Gets name of the class of the evaluationItem to display to the user.
    ''' </summary>
    Public ReadOnly Property ClassDisplayName() As String
        Get
            Return _classDisplayName
        End Get
    End Property

    ''' <summary>
    ''' Gets name of the class of the evaluationItem to display as the child
    ''' item, to the user.
    ''' </summary>
    Public ReadOnly Property ChildDisplayName() As String
        Get
            Return _childDisplayName
        End Get
    End Property

    ''' <summary>Gets the description of the evaluation item.</summary>
    Public ReadOnly Property Description() As String
        Get
            Return _description
        End Get
    End Property


    ''' <summary>Gets the icon of the evaluation item.
    ''' Return null if the icon is the locked icon but it is not defined for the item.
    ''' </summary>
    Public ReadOnly Property Icon() As Icon
        Get
            ' A locked item without a locked icon returns Nothing; it does not fall back to
            ' the normal icon. Each call returns a new clone, which the caller owns and should
            ' dispose.
            If IsLocked Then
                If _lockedIcon IsNot Nothing Then
                    Return CType(_lockedIcon.Clone(), Icon)
                Else
                    Return Nothing
                End If
            Else
                If _icon IsNot Nothing Then
                    Return CType(_icon.Clone(), Icon)
                Else
                    Return Nothing
                End If
            End If
        End Get
    End Property

    ''' <summary>Gets the group index order of the evaluation item in the menu.</summary>
    Public ReadOnly Property DisplayGroupIndex() As Integer
        Get
            Return _displayGroupIndex
        End Get
    End Property

    ''' <summary>Gets the display order of the evaluation item in the menu.</summary>
    Public ReadOnly Property DisplayIndex() As Integer
        Get
            Return _displayIndex
        End Get
    End Property

    ''' <summary>Gets the Update order of the evaluation items.</summary>
    Public ReadOnly Property UpdateOrder() As Integer
        Get
            Return _updateOrder
        End Get
    End Property

    ''' <summary>Gets whether the evaluation item makes the file dirty.</summary>
    Public ReadOnly Property MakesFileDirty() As Boolean
        Get
            Return _makesFileDirty
        End Get
    End Property


    ''' <summary>Gets whether the evaluation item can be edited.</summary>
    Public ReadOnly Property IsEditable() As Boolean
        Get
            Return _isEditable
        End Get
    End Property

    ''' <summary>Gets whether the evaluation item can be renamed.</summary>
    Public ReadOnly Property IsRenameAble() As Boolean
        Get
            Return _isRenameAble
        End Get
    End Property

    ''' <summary>Gets whether the evaluation item can be removed.</summary>
    Public ReadOnly Property IsRemovable() As Boolean
        Get
            Return _isRemovable
        End Get
    End Property

    ''' <summary>Gets whether multiple instances of the item are allowed.</summary>
    Public ReadOnly Property AllowMultipleInstances() As Boolean
        Get
            Return _allowMultipleInstances
        End Get
    End Property

    ''' <summary>Gets whether last data change is owned by published method change</summary>
    Public ReadOnly Property CreatedByPublishedMethod() As Boolean
        Get
            Return _createdByPublishedMethod
        End Get
    End Property

    ''' <summary>Gets whether last data change is owned by default method change</summary>
    Public ReadOnly Property CreatedByDefaultMethod() As Boolean
        Get
            Return _createdByDefaultMethod
        End Get
    End Property

    ''' <summary>Gets whether the item shall be locked after opening the default method.</summary>
    Public ReadOnly Property LockedFromDefaultMethod() As Boolean
        Get
            Return _lockedFromDefaultMethod
        End Get
    End Property


    ''' <summary>Gets whether method merge is allowed</summary>
    Public ReadOnly Property MergeMethods() As Boolean
        Get
            Return _mergeMethods
        End Get
    End Property

    ''' <summary>Gets whether the item shares data with other items</summary>
    ''' <remarks>If true share data shall be overwritten by indivual models with 
    ''' the item specific individual flag set when a method is 
    ''' dragged to the file store</remarks>
    Public ReadOnly Property SharesData() As Boolean
        Get
            Return _sharesData
        End Get
    End Property

    ''' <summary>Gets whether the item belongs to a kinetic summary.</summary>
    Public ReadOnly Property IsKineticSummary() As Boolean
        Get
            Return _isKineticSummary
        End Get
    End Property

    ''' <summary>
    ''' Gets whether this item is always locked because it cannot be removed.
    ''' </summary>
    Public ReadOnly Property IsAlwaysLocked() As Boolean
        Get
            Return Not _isRemovable
        End Get
    End Property


    ''' <summary>
    ''' Gets whether the Items are Locked.
    ''' </summary>
    Public ReadOnly Property IsLocked() As Boolean
        Get
            ' An item is locked when it cannot be removed, when it was created in published
            ' mode, or when it came from the default method and its creator sets
            ' LockedFromDefaultMethod. For example, a removable item created from the default
            ' method with LockedFromDefaultMethod False stays unlocked. Changing any of these
            ' flags also changes which icon Icon returns.
            Return IsAlwaysLocked OrElse _createdByPublishedMethod OrElse _
                   (_createdByDefaultMethod AndAlso _lockedFromDefaultMethod)
        End Get
    End Property

    ''' <summary>
    ''' This returns the live list of PrintSection objects. Callers that change it change this
    ''' item's print sections.
    ''' </summary>
    Public ReadOnly Property PrintSections() As ArrayList
        Get
            Return _printSections
        End Get
    End Property

    Public Overridable ReadOnly Property SubItemNames() As List(Of String)
        Get
            ' By default an item has one sub item named after itself.
            Return New List(Of String)(New String() {_name})
        End Get
    End Property

#End Region

#Region " Internal "

    Friend Property ItemSettings() As EvaluationItemSettings
        Get
            Return _itemSettings
        End Get
        Set(ByVal value As EvaluationItemSettings)
            ' Replacing the settings disposes the previous object. Assigning Nothing disposes
            ' the current one, and assigning the same instance leaves it alone, so the item
            ' must not keep using an object after it has been replaced.
            If value IsNot _itemSettings Then
                If _itemSettings IsNot Nothing Then
                    _itemSettings.Dispose()
                End If
                _itemSettings = value
            End If
        End Set
    End Property

#End Region

#End Region

#Region " Methods "

#Region " Addtions to inherited evaluationItems "

    ''' <summary>
    ''' Sections are appended in call order without any duplicate check.
    ''' </summary>
    Public Sub AddPrintSection(ByVal sectionName As String, ByVal sectionDisplayName As String,
        ByVal inclusion As PrintInclusionStatus)
        Dim printSection As New PrintSection

        printSection.SectionName = sectionName
        printSection.SectionDisplayName = sectionDisplayName
        printSection.Inclusion = inclusion

        _printSections.Add(printSection)
    End Sub

    ''' <summary>
    ''' Clears all print sections.
    ''' </summary>
    Public Sub ClearAllPrintSections()
        _printSections.Clear()
    End Sub


    ''' <summary>
    ''' Gets the statistics for curve fitting.
    ''' </summary>
    Public Shared ReadOnly Property FitStatistics() As FitStatistics
        Get
            Return EvaluationManager.FitStatistics
        End Get
    End Property

#End Region

#End Region

#Region " Protected Functions for Inheritance "

    ''' <summary>
    ''' Initializes the intial class properties, after all
    ''' EvaluationItemCreator members have been set.
    ''' </summary>
    Protected Friend MustOverride Sub Initialize()

    ''' <summary>
    ''' Process request for creation of new EvaluationItem.
    ''' </summary>
    ''' <param name="parent">The window to use as the parent to any created forms.</param>
    ''' <param name="cancel">Set this to True to cancel the creation.</param>
    Protected Friend MustOverride Sub OnCreate( _
        ByVal parent As Form, _
        ByRef cancel As Boolean)

    ''' <summary>
    ''' Process request to edit.
    ''' </summary>
    ''' <param name="parent">The window to use as the parent to any created forms.</param>
    ''' <returns>False if user cancels out before edit </returns>
    Protected Friend MustOverride Function OnEdit(ByVal parent As MdiParentBaseForm) As Boolean

    ''' <summary>
    ''' Process request to show results.
    ''' </summary>
    Protected Friend MustOverride Sub OnShowResults(ByVal MDIParent As MdiParentBaseForm)

    ''' <summary>
    ''' Process request to close view.
    ''' </summary>
    Protected MustOverride Sub OnClose()

    ''' <summary>
    ''' Save EvaluationItem data to XmlSection.
    ''' </summary>
    ''' <param name="section">The XmlSection in which to save the data.</param>
    Protected MustOverride Sub SaveItemSpecific(ByRef section As XmlSection)

    ''' <summary>
    ''' Update the Evaluation Item based on data from XmlSection.
    ''' </summary>
    ''' <param name="section">The XmlSection in which to load the data.</param>
    Protected MustOverride Sub OpenItemSpecific(ByVal section As XmlSection)

    Protected Friend MustOverride Sub Print(ByVal e As PrepareReportSectionEventArgs)

    ''' <summary>
    ''' Updates the name of the EvaluationItem to the current evaluationScheme name.
    ''' </summary>
    Protected Friend MustOverride Sub updateName()

    ''' <summary>
    ''' Update the print sections which may be changed e.g. after method merge and active reports
    ''' Each subclass should override this method to update its print sections according to data in
    ''' data manager if any print section changes.
    ''' </summary>
    Public MustOverride Sub UpdatePrintSections()

#End Region

#Region " Construction "

    Protected Sub New()
    End Sub

    ''' <summary>
    ''' This copies the creator's settings, resets the creation flags and picks up the manager's
    ''' data access before the subclass initializes.
    ''' </summary>
    Friend Sub Initialize(ByVal itemCreator As EvaluationItemCreator)

        ' Creator specific settings
        _name = ""

        _className = itemCreator.className
        _classDisplayName = itemCreator.DisplayItemName
        _childDisplayName = itemCreator.DisplayChildName
        _description = itemCreator.Description
        ' New 16x16 icons are made from the creator's clones, so this item owns them
        ' independently of the creator.
        Using creatorIcon As Icon = itemCreator.Icon
            _icon = New Icon(creatorIcon, 16, 16)
        End Using

        Using creatorLockedIcon As Icon = itemCreator.LockedIcon
            If (creatorLockedIcon IsNot Nothing) Then
                _lockedIcon = New Icon(creatorLockedIcon, 16, 16)
            Else
                _lockedIcon = Nothing
            End If
        End Using

        _displayGroupIndex = itemCreator.DisplayGroupIndex

        _displayIndex = itemCreator.DisplayItemIndex
        _isEditable = itemCreator.IsEditable
        _isRenameAble = itemCreator.IsRenameAble
        _isRemovable = itemCreator.IsRemovable

        _allowMultipleInstances = itemCreator.AllowMultipleInstances
        _updateOrder = itemCreator.UpdateOrder
        _lockedFromDefaultMethod = itemCreator.LockedFromDefaultMethod
        _mergeMethods = itemCreator.MergeMethods
        _sharesData = itemCreator.SharesData

        ' Default Settings
        _createdByPublishedMethod = False
        _createdByDefaultMethod = False

        ' SetEvaluationManager must have been called before any item is initialized, because
        ' the manager field is shared by all items. Reader and modifier are captured once
        ' here, so a later change of manager does not reach them.
        _dataReader = _evaluationManager.GetDataReader()
        _dataModifier = _evaluationManager.GetDataModifier()

        _isKineticSummary = _evaluationManager.IsKineticSummary

        ' The subclass Initialize runs last, so it can rely on every creator setting and on
        ' the data reader and modifier being set.
        Initialize()
    End Sub

    ''' <summary>
    ''' Initialize the evaluationItem
    ''' </summary>
    ''' <param name="section">The method info must be restored from this</param>
    ''' <param name="defaultMethod">True if this is initial setup of a default method, false if not</param>
    Friend Sub OpenFromMethod(ByRef section As XmlSection, _
                              ByVal defaultMethod As Boolean, ByRef cancel As Boolean,
                              ByRef cancelMessage As String, ByRef infoMessage As String)
        ' Any deferred settings are released, and the view counts as created, so a later
        ' TriggerOpenItemSpecific will not overwrite the state loaded from the method.
        Me.ItemSettings = Nothing
        IsViewCreated = True
        ' Flag to indicate the creation mode
        _createdByPublishedMethod = _evaluationManager.PublishedMode
        ' The published flag comes from the manager's mode when the method is opened, not from
        ' the section.
        _createdByDefaultMethod = defaultMethod

        OpenFromMethodItemSpecific(section, cancel, cancelMessage, infoMessage)

    End Sub

    ''' <summary>
    ''' Initialize the evaluationItem
    ''' </summary>
    ''' <param name="section">The method info is restored from this.</param>
    Friend Sub OpenFromPresets(ByVal section As XmlSection, arguments As Object(), ByRef cancel As Boolean, ByRef message As String)
        ' This matches OpenFromMethod: deferred settings are dropped and a later trigger will
        ' not reload them. Presets never mark the item as coming from the default method.
        Me.ItemSettings = Nothing
        IsViewCreated = True
        ' Flag to indicate the creation mode
        _createdByPublishedMethod = _evaluationManager.PublishedMode
        _createdByDefaultMethod = False

        OpenFromPresetsItemSpecific(section, arguments, cancel, message)
    End Sub

    ''' <summary>
    ''' Verifies the given name for this evaluation item.
    ''' </summary>
    Public Function VerifyItemName(ByVal name As String, Optional ByVal silent As Boolean = False) As Boolean Implements IVerifyItemName.VerifyItemName
        Return _evaluationManager.VerifyEvaluationItemName(Me, name, silent)
    End Function

    ''' <summary>
    ''' Saves the EvaluationItem state to XmlSection.
    ''' </summary>
    ''' <param name="settings">The XmlSection in which to save the data.</param>
    Friend Sub Save(ByRef settings As EvaluationItemSettings)

        ' Open reads these nodes back by name, and the Name node is also used by ExportToXML.
        ' Renaming a constant breaks reading of previously saved files.
        settings.Section.AddChildNode(_NODE_NAME, _name, XmlSectionValueNodeType.String)
        settings.Section.AddChildNode(_NODE_CREATED_BY_PUBLISHED_METHOD, _createdByPublishedMethod)
        settings.Section.AddChildNode(_NODE_CREATED_BY_DEFAULT_METHOD, _createdByDefaultMethod)
        ' The binary-writer overload is called, and its base forwards to the section-only
        ' overload. A subclass overrides whichever one it needs.
        SaveItemSpecific(settings.Section, settings.Writer)

    End Sub

    ''' <summary>
    ''' Open the EvaluationItem from XmlSection.
    ''' </summary>
    ''' <param name="settings">The XmlSection in which to load the data.</param>
    Friend Sub Open(ByVal settings As EvaluationItemSettings)

        _name = settings.Section.GetString(_NODE_NAME)

        _createdByPublishedMethod = settings.Section.GetBoolean(_NODE_CREATED_BY_PUBLISHED_METHOD)
        _createdByDefaultMethod = settings.Section.GetBoolean(_NODE_CREATED_BY_DEFAULT_METHOD)

        ' With deferred view creation the settings are kept, and the item-specific load waits
        ' until TriggerOpenItemSpecific runs. ItemSettings then owns the settings object and
        ' disposes it when it is replaced or when the item is disposed. Name and the two
        ' creation flags are read before this point, so they are available even while the view
        ' is deferred.
        If DeferredViewCreation Then
            Me.ItemSettings = settings
            Return
        End If

        TriggerOpenItemSpecific(settings)

    End Sub

    Friend Sub TriggerOpenItemSpecific(settings As EvaluationItemSettings)
        ' Item-specific data is read only while no view exists, and IsViewCreated turns True
        ' after the first read, so repeated triggers do nothing. CloseView resets the flag, so
        ' the next trigger reads from ItemSettings again. ItemSettings must therefore be set
        ' whenever this runs with IsViewCreated False.
        If IsViewCreated = False Then
            OpenItemSpecific(settings.Section, settings.Reader)
            IsViewCreated = True
            HasPendingUpdate = False
        End If
    End Sub

    Public Sub TriggerOpenItemSpecific()
        TriggerOpenItemSpecific(Me.ItemSettings)
    End Sub

    ''' <summary>
    ''' Exports the item data to the given XmlSection
    ''' </summary>
    Friend Function ExportToXML() As XmlSection
        ' The root element is "Evaluation", and Type and Name come before the subclass nodes.
        ' IncludeInExportToXML is not checked here, so callers must check it first.
        Dim section As New XmlSection("<Evaluation></Evaluation>")

        section.AddChildNode("Type", _classDisplayName, XmlSectionValueNodeType.String)
        section.AddChildNode(_NODE_NAME, _name, XmlSectionValueNodeType.String)

        ' Other data may be added here from the subclasses
        ExportToXMLItem(section)

        Return section
    End Function

    ''' <summary>
    ''' Export the item data to the export file.
    ''' </summary>
    Friend Sub ExportToExcel(ByVal workSheet As X100.SharedModules.ExportToExcel.ExcelWorkSheet)
        ' The header rows with type and name always come before the item rows.
        workSheet.InsertTextRow("Evaluation:", _classDisplayName)
        workSheet.InsertTextRow("Name:", _name)
        workSheet.GotoNextRow()
        ExportToExcelItem(workSheet)
    End Sub

    Friend Sub Close()
        OnClose()
    End Sub

    ''' <summary>
    ''' Disable Main GUI (caching...)
    ''' </summary>
    ''' <remarks>
    ''' This function shall only be called from views for evaluationItems.
    ''' </remarks>
    Protected Sub DisableMainGui()
        _evaluationManager.DisableMainUI()
    End Sub

    ''' <summary>
    ''' Enable Main GUI (caching...)
    ''' </summary>
    ''' <remarks>
    ''' This function shall only be called from views for evaluationItems.
    ''' </remarks>
    Protected Sub EnableMainGui()
        _evaluationManager.EnableMainUI()
    End Sub

    ''' <summary>
    ''' Disconnects from the view.
    ''' </summary>
    ''' <remarks>
    ''' Hooks into the change notification system of the underlaying business objects of the view need be
    ''' removed if any. This is performed in overridden method (DisconnectFromView).
    ''' It calls GC.Collect to force the garbage collection pass.
    ''' </remarks>
    Public Sub CloseView()
        ' This runs before DisconnectFromView, so the view is still connected when the manager
        ' is called with this item and its index.
        EvaluationManager.SyncTheSectionPropertyOfTheItemWithTheView( _
            _evaluationManager.GetEvalItemIndex(Me), Me)
        DisconnectFromView()
        IsViewCreated = False
        ' Optimized mode lets the runtime skip the collection if it judges it unproductive.
        GC.Collect(3, GCCollectionMode.Optimized)
    End Sub

    ''' <summary>
    ''' processes a request to call on Update().
    ''' </summary>
    Protected Friend Overridable Sub OnUpdate(ByVal type As UpdateType)
    End Sub

    ''' <summary>
    ''' Call on save to method or save preview of method.
    ''' </summary>
    ''' <remarks>
    ''' For evaluation items that supports merging to method, this method shall be overridden
    ''' in the corresponding subclass. The base implementation cancels.</remarks>
    Protected Friend Overridable Sub SaveToMethod(ByRef section As XmlSection, ByRef cancel As Boolean)
        ' The base refuses, so SaveToMethod cancels for every item that does not override it.
        cancel = True
    End Sub

    ''' <summary>
    ''' Call on save to method or save preview of method for Evaluation item which needs the index of the 
    ''' sub evaluation item e.g. cycle item.
    ''' </summary>
    Protected Friend Overridable Sub SaveToMethod(ByRef section As XmlSection, ByVal subItemIndex As Integer, ByRef cancel As Boolean)
        ' The sub-item index is ignored here. Only subclasses that override this overload make
        ' use of it.
        SaveToMethod(section, cancel)
    End Sub

    Protected Friend Overridable Function SaveToMethodPreview(ByRef evalItemPreview As String) As Boolean
        ' Preview not supported
        Return False
    End Function

    ''' <summary>
    ''' Save preview of method for Evaluation item which needs the index of the 
    ''' sub evaluation item e.g. cycle item.
    ''' </summary>
    Protected Friend Overridable Function SaveToMethodPreview(ByRef evalItemPreview As String, ByVal subItemIndex As Integer) As Boolean
        ' The sub-item index is ignored, and the preview falls back to the index-free
        ' overload, which returns False by default.
        Return SaveToMethodPreview(evalItemPreview)
    End Function

#Region " Open Methods "

    Protected Overridable Sub OpenFromMethodItemSpecific(ByRef section As XmlSection, _
                                                         ByRef cancel As Boolean, ByRef cancelMessage As String, _
                                                         ByRef infoMessage As String)
        ' This forwards to the three-argument overload and always clears infoMessage, so a
        ' subclass that overrides only the three-argument form reports no info message.
        OpenFromMethodItemSpecific(section, cancel, cancelMessage)
        infoMessage = ""
    End Sub

    Protected Overridable Sub OpenFromMethodItemSpecific(ByRef section As XmlSection, _
                                       ByRef cancel As Boolean, ByRef message As String)
        ' The base refuses to open from a method. Items that support it must override one of
        ' the overloads.
        cancel = True
    End Sub

    Protected Overridable Sub OpenFromPresetsItemSpecific(ByVal section As XmlSection, _
                                      arguments As Object(), ByRef cancel As Boolean,
                                      ByRef message As String)
        ' The base refuses to open from presets, so OpenFromPresets cancels for items that do
        ' not override this.
        cancel = True
    End Sub

#End Region
    ''' <summary>
    ''' Moves the itemData internally in the item
    ''' </summary>
    ''' <param name="itemData"></param>
    ''' <remarks>The base class implementation is empty.</remarks>
    Protected Friend Overridable Sub ShareData(ByVal itemData As EvaluationItemData)
    End Sub

    Protected Friend Overridable Function OnRemove(ByVal silent As Boolean) As Boolean
        ' A silent removal skips the confirmation. Otherwise only an explicit No stops the
        ' removal.
        If silent Then
            Return True
        End If

        If Util.EvalMessageBox("Are you sure you want to delete the evaluation item """ & _name & """?", _
            MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then

            Return False
        End If

        Return True
    End Function

#Region " Export methods "

    ''' <summary>
    ''' Determines if this evaluation item should be exported using the "Save Evaluation to XML"
    ''' functionality. The Header details(name, type, etc.) will be exported automatically.
    ''' </summary>
    ''' <returns>True if the item need to be exported</returns>
    Protected Friend Overridable Function IncludeInExportToXML() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Used to export data from the evaluation item. This is used in combination with the 
    ''' IncludeInExportToXML function. When that function returns true (default is false) this 
    ''' function should be implemeted to export the data represented by this class. 
    ''' </summary>
    ''' <remarks>The item specific export data will be added to the Evaluation section created by
    ''' ExportToXml functions</remarks>
    Protected Friend Overridable Sub ExportToXMLItem(ByRef section As XmlSection)
    End Sub


    Protected Friend Overridable Function IncludeInExportToExcel() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Used to export data from the evaluation item. This is used in combination with the 
    ''' IncludeInExportToExcel function. When that function returns true (default is false) this 
    ''' function should be implemeted to export the data represented by this class. 
    ''' </summary>
    Protected Friend Overridable Sub ExportToExcelItem(ByVal workSheet As X100.SharedModules.ExportToExcel.ExcelWorkSheet)
    End Sub

    Protected Friend Overridable Function ValidateExcelExportDataLimit() As ExcelExportValidationResult
        ' By default the export continues and the data counts as small enough for a
        ' spreadsheet.
        Return New ExcelExportValidationResult() With {
            .IsContinueExport = True,
            .IsDataSmallEnoughToExportInExcel = True
        }
    End Function

#End Region

    Public Overridable Sub DisconnectFromView()
    End Sub

    ''' <summary>
    ''' Save the item data to the XMLSection
    ''' </summary>
    Protected Overridable Sub SaveItemSpecific(section As XmlSection, writer As System.IO.BinaryWriter)
        ' Subclasses that write binary data override this overload. Otherwise the writer is
        ' ignored.
        SaveItemSpecific(section)
    End Sub

    ''' <summary>
    ''' Open the item data based on data from the XMLSection
    ''' </summary>
    Protected Overridable Sub OpenItemSpecific(section As XmlSection, reader As System.IO.BinaryReader)
        ' Subclasses that read binary data override this overload. Otherwise the reader is
        ' ignored.
        OpenItemSpecific(section)
    End Sub

    ''' <summary>
    ''' Save the method from merge with each model of each item
    ''' </summary>
    ''' <param name="showDialogDelegate"></param>
    ''' <param name="section">The method info from the inserted method</param>
    ''' <param name="itemList">The list of items that must be part of the merged method.</param>
    ''' <param name="evaluationItem">The evaluationItem which want to merge methods</param>
    ''' <param name="subItemIndex">The subItemIndex for the evaluationItem for example
    ''' the cycleindex if the evaluationItem is an AnalysisItem or StudyItem</param>
    ''' <param name="cancel">True if the user was canceled the operation else false.</param>
    Protected Friend Overridable Sub SaveMergedMethod(showDialogDelegate As Func(Of Form, DialogResult), ByRef section As XmlSection, ByVal itemList As EvaluationItemCollection, _
                                                      ByRef evaluationItem As EvaluationItemBase, ByRef subItemIndex As Integer, ByRef cancel As Boolean)
        _evaluationManager.SaveMergedMethod(showDialogDelegate, section, itemList, evaluationItem, subItemIndex, cancel)
    End Sub

    ''' <summary>
    ''' Check if related business object can be created.
    ''' </summary>
    ''' <remarks>The base implementation always returns true.</remarks>
    Protected Friend Overridable Function CanBeCreated(ByVal dataReader As DataReader) As Boolean
        Return True
    End Function

#End Region

#Region " Properties "

    ''' <summary>
    ''' One manager serves every item. Replacing it affects all items for later calls, but not
    ''' the readers and modifiers already captured.
    ''' </summary>
    Friend Shared Sub SetEvaluationManager(ByVal evaluationManager As EvaluationManager)
        _evaluationManager = evaluationManager
    End Sub

#End Region

#Region "IDisposable Support"
    Private _disposedValue As Boolean

    ''' <summary>
    ''' Settings and icons are disposed only on an explicit Dispose, while references are cleared in both
    ''' cases. _disposedValue makes repeated calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not _disposedValue Then
            If disposing Then
                If _itemSettings IsNot Nothing Then
                    _itemSettings.Dispose()
                End If
                If _icon IsNot Nothing Then
                    _icon.Dispose()
                End If
                If _lockedIcon IsNot Nothing Then
                    _lockedIcon.Dispose()
                End If
            End If

            _itemSettings = Nothing
            _icon = Nothing
            _lockedIcon = Nothing
            _dataReader = Nothing
            _dataModifier = Nothing
        End If

        _disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

#Region " Collection class "

''' <summary>
''' Items keep insertion order until one of the sort methods runs.
''' </summary>
Public Class EvaluationItemCollection
    Implements IEnumerable

#Region " Member definitions "

    Private _evaluationItems As List(Of EvaluationItemBase)

#End Region

#Region " Construction "

    Friend Sub New()
        _evaluationItems = New List(Of EvaluationItemBase)
    End Sub

#End Region

#Region " Methods "

    Friend Overloads Sub Clear()
        _evaluationItems.Clear()
    End Sub

    Friend Overloads Sub Add(ByVal evaluationItem As EvaluationItemBase)
        _evaluationItems.Add(evaluationItem)
    End Sub

#Region "Sort"

    ''' Sort list of evaluationItems according to DisplayOrder
    Friend Sub SortByDisplayOrder()
        _evaluationItems.Sort(New DisplayOrderComparer())
    End Sub

    ''' Sort list of evaluationItems according to UpdateOrder
    Friend Sub SortByUpdateOrder()
        _evaluationItems.Sort(New UpdateOrderComparer())
    End Sub

#End Region

#End Region

#Region " Accessors "

    ''' <summary>Gets the evaluationItem for the given name.</summary>
    Default Public ReadOnly Property Item(ByVal evaluationItemName As String) As EvaluationItemBase
        Get
            For Each evaluationItem As EvaluationItemBase In _evaluationItems
                ' The lookup ignores case and returns the first match, or Nothing when no item
                ' has that name.
                If String.Compare(evaluationItem.Name, evaluationItemName, True) = 0 Then
                    Return evaluationItem
                End If
            Next

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Remove item with name provided
    ''' </summary>
    ''' <param name="key"></param>
    Public Sub Remove(ByVal key As String)
        For Each item As EvaluationItemBase In Me._evaluationItems

            ' Unlike the indexer, Remove compares names case-sensitively and removes only the
            ' first match. Nothing happens when no item matches.
            If item.Name = key Then
                Me._evaluationItems.Remove(item)
                ' The method returns right after removing, so the For Each does not continue
                ' over the changed list.
                Return
            End If
        Next


    End Sub

    ''' <summary>Return the number of evaluationItems in the collection.</summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return _evaluationItems.Count
        End Get
    End Property

    ''' <summary>Return the enumerator for the evaluationItem collection.</summary>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _evaluationItems.GetEnumerator()
    End Function

#End Region

#Region " Friend Functions "

    Friend Function FirstItem() As EvaluationItemBase
        ' This throws ArgumentOutOfRangeException when the collection is empty.
        Return _evaluationItems(0)
    End Function


#End Region

#Region "IComparer<EvaluationItemBase>"
    Private Class DisplayOrderComparer
        Implements IComparer(Of EvaluationItemBase)

        Public Function Compare(ByVal x As EvaluationItemBase, ByVal y As EvaluationItemBase) As Integer _
                                    Implements IComparer(Of EvaluationItemBase).Compare

            ' The order is group index first, then item index, then name. For example, (group
            ' 1, index 2, "B") sorts before (group 1, index 3, "A"). The name comparison is
            ' culture-sensitive and throws if x's name is Nothing.
            If x.DisplayGroupIndex <> y.DisplayGroupIndex Then
                Return x.DisplayGroupIndex.CompareTo(y.DisplayGroupIndex)
            End If

            If x.DisplayIndex <> y.DisplayIndex Then
                Return x.DisplayIndex.CompareTo(y.DisplayIndex)
            End If

            Return x.Name.CompareTo(y.Name)
        End Function

    End Class

    Private Class UpdateOrderComparer
        Implements IComparer(Of EvaluationItemBase)

        Public Function Compare(ByVal x As EvaluationItemBase, ByVal y As EvaluationItemBase) _
                                As Integer Implements IComparer(Of EvaluationItemBase).Compare

            ' List.Sort is not stable, so items with equal UpdateOrder may change their
            ' relative order between sorts.
            Return x.UpdateOrder.CompareTo(y.UpdateOrder)
        End Function

    End Class
#End Region

End Class

#End Region

#Region " Creator class "

''' <summary>
''' Creates evaluation items of one class from the settings embedded with that class.
''' </summary>
Public Class EvaluationItemCreator

#Region " Member definitions "

    ''' <summary>
    ''' The DLL containing this evaluationItemCreator
    ''' </summary>
    Private _dll As Assembly

    ''' <summary>
    ''' The class that will be instanciated to create objects of this type.
    ''' </summary>
    Private _className As String
    Private _fullClassName As String

#Region " Definitions of the settings in the xml reader file "

    ''' <summary>
    ''' Member names are used as the dictionary keys through ToString, so renaming a member
    ''' changes which key is looked up.
    ''' </summary>
    Private Enum SettingsType
        DisplayItemName
        DisplayChildName
        Description
        Icon
        IconDisabled
        IconLocked
        DisplayGroupIndex
        DisplayItemIndex
        DisplayChildIndex
        AllowMultipleInstances
        IsEditable
        IsRenameAble
        CanBeUserCreatedInPublishedMode
        UpdateOrder
        ShowInToolbar
        LockedFromDefaultMethod
        MergeMethods
        DisposeAfterMerge
        SharesData
        IsRemovable
        CanAlwaysBeCreated
    End Enum

#End Region

    Private _displayItemName As String
    Private _displayChildName As String
    Private _description As String
    Private _icon As Icon
    Private _disabledIcon As Icon
    Private _lockedIcon As Icon

    ''' <summary>
    ''' Display order in the menu of most important group.
    ''' </summary>
    Private _displayGroupIndex As Integer

    ''' <summary>
    ''' Display order in the menu of least important group.
    ''' </summary>
    Private _displayItemIndex As Integer

    ''' <summary>
    ''' Display order in the menu for child items of the item.
    ''' </summary>
    Private _displayChildIndex As Integer


    Private _allowMultiInstance As Boolean
    Private _isEditable As Boolean
    Private _isRenameable As Boolean
    Private _canBeUserCreatedInPublishedMode As Boolean

    ''' <summary>
    ''' Order of updating the evaluation items.
    ''' Lower values are updated first
    ''' </summary>
    Private _updateOrder As Integer
    Private _showInToolbar As Boolean
    Private _lockedFromDefaultMethod As Boolean
    Private _mergeMethods As Boolean
    Private _disposeAfterMerge As Boolean
    Private _sharesData As Boolean
    Private _isRemovable As Boolean
    Private _canAlwaysBeCreated As Boolean
#End Region

#Region " Construction "

    ''' <summary>
    ''' Constructor for the evaluationItemCreator class.
    ''' </summary>
    ''' <param name="classObject">The type of the evaluationItem class to be instantiated. </param>
    Friend Sub New(ByVal classObject As Type)
        ' `setting` receives optional values from TryGetValue.
        Dim defaultSettings As Dictionary(Of String, Object), setting As Object = Nothing

        _dll = classObject.Assembly
        _className = classObject.Name
        _fullClassName = classObject.FullName

        defaultSettings = GetSettings()

        ' These keys are required. The dictionary indexer throws KeyNotFoundException if one
        ' is absent, including a Boolean dropped by GetSettings.
        _displayItemName = CType(defaultSettings(SettingsType.DisplayItemName.ToString()), String)
        _displayChildName = CType(defaultSettings(SettingsType.DisplayChildName.ToString), String)
        _description = CType(defaultSettings(SettingsType.Description.ToString), String)
        _displayGroupIndex = CType(defaultSettings(SettingsType.DisplayGroupIndex.ToString), Integer)
        _displayItemIndex = CType(defaultSettings(SettingsType.DisplayItemIndex.ToString), Integer)
        _displayChildIndex = CType(defaultSettings(SettingsType.DisplayChildIndex.ToString), Integer)
        _allowMultiInstance = CType(defaultSettings(SettingsType.AllowMultipleInstances.ToString), Boolean)
        _isEditable = CType(defaultSettings(SettingsType.IsEditable.ToString), Boolean)
        _isRenameable = CType(defaultSettings(SettingsType.IsRenameAble.ToString), Boolean)
        _canBeUserCreatedInPublishedMode = CType(defaultSettings(SettingsType.CanBeUserCreatedInPublishedMode.ToString), Boolean)
        _updateOrder = CType(defaultSettings(SettingsType.UpdateOrder.ToString()), Integer)
        _showInToolbar = CType(defaultSettings(SettingsType.ShowInToolbar.ToString), Boolean)
        _lockedFromDefaultMethod = CType(defaultSettings(SettingsType.LockedFromDefaultMethod.ToString), Boolean)
        ' These keys are optional. When absent, MergeMethods, DisposeAfterMerge and SharesData
        ' default to False, and IsRemovable and CanAlwaysBeCreated default to True.
        If defaultSettings.TryGetValue(SettingsType.MergeMethods.ToString(), setting) Then
            _mergeMethods = CBool(setting)
        Else
            _mergeMethods = False
        End If
        If defaultSettings.TryGetValue(SettingsType.DisposeAfterMerge.ToString(), setting) Then
            _disposeAfterMerge = CBool(setting)
        Else
            _disposeAfterMerge = False
        End If

        If defaultSettings.TryGetValue(SettingsType.SharesData.ToString(), setting) Then
            _sharesData = CBool(setting)
        Else
            _sharesData = False
        End If

        If defaultSettings.TryGetValue(SettingsType.IsRemovable.ToString(), setting) Then
            _isRemovable = CBool(setting)
        Else
            ' A missing IsRemovable key makes the item removable, which means it is not always
            ' locked.
            _isRemovable = True
        End If

        If defaultSettings.TryGetValue(SettingsType.CanAlwaysBeCreated.ToString(), setting) Then
            _canAlwaysBeCreated = CBool(setting)
        Else
            _canAlwaysBeCreated = True
        End If

        ' The namespace prefix is the full class name cut before the last occurrence of the
        ' class name, and it keeps the trailing dot. For example, "A.B.ReferenceTraces" with
        ' class "ReferenceTraces" gives "A.B.", and icon file "Item.ico" is then loaded from
        ' resource "A.B.Item.ico".
        Dim nameSpaceString As String = _fullClassName.Substring(0,
                                                                 _fullClassName.LastIndexOf(_className))
        Dim fileName As String = CType(defaultSettings(SettingsType.Icon.ToString()), String)
        _icon = New Icon(_dll.GetManifestResourceStream(nameSpaceString & fileName))

        fileName = CType(defaultSettings(SettingsType.IconDisabled.ToString), String)
        _disabledIcon = New Icon(_dll.GetManifestResourceStream(nameSpaceString & fileName))

        ' The locked icon is optional. When it is absent, the item's Icon property returns
        ' Nothing while the item is locked.
        If defaultSettings.TryGetValue(SettingsType.IconLocked.ToString(), setting) Then
            fileName = CType(defaultSettings(SettingsType.IconLocked.ToString()), String)
            _lockedIcon = New Icon(_dll.GetManifestResourceStream(nameSpaceString & fileName))
        Else
            _lockedIcon = Nothing
        End If
    End Sub

#Region " Helper functions "

    ''' <summary>
    ''' Settings are read from the embedded resource named after the full class name plus
    ''' ".xml". Every child of the root must have Key, Value and Type elements. Keys are
    ''' case-insensitive, and a repeated key makes Dictionary.Add throw. Unknown types are
    ''' skipped, and a Boolean whose value is not exactly "True" or "False" is dropped, so it
    ''' counts as a missing key.
    ''' </summary>
    Private Function GetSettings() As Dictionary(Of String, Object)
        Dim xmlStream As System.IO.Stream
        Dim returnValue As New Dictionary(Of String, Object)(StringComparer.InvariantCultureIgnoreCase)

        xmlStream = _dll.GetManifestResourceStream(Me._fullClassName & ".xml")

        Dim xmlDocument As New Xml.XmlDocument
        ' Setting XmlResolver to Nothing means no external DTDs or entities are fetched while
        ' the resource is loaded.
        xmlDocument.XmlResolver = Nothing
        xmlDocument.Load(xmlStream)

        For Each node As XmlNode In xmlDocument.DocumentElement.ChildNodes
            Dim key As String
            Dim value As String
            Dim type As String
            key = node("Key").InnerText
            value = node("Value").InnerText
            type = node("Type").InnerText

            Select Case type
                Case "String"
                    returnValue.Add(key, value)
                Case "Integer"
                    ' Integer.Parse throws on a non-numeric value, and that failure stops
                    ' creation of the creator.
                    returnValue.Add(key, Integer.Parse(value))
                Case "Boolean"
                    Select Case value
                        Case "True"
                            returnValue.Add(key, True)
                        Case "False"
                            returnValue.Add(key, False)
                    End Select
            End Select
        Next
        Return returnValue
    End Function

    ''' <summary>Returns a reference to the new instance of the evaluationItem.</summary>
    Friend Function CreateInstance() As EvaluationItemBase
        Try
            ' Assembly.CreateInstance matches the type name ignoring case and uses a public
            ' parameterless constructor. It returns Nothing when the type is not found, so
            ' that case gives Nothing rather than an exception. Any exception is rethrown as
            ' FailedToCreateEvaluationItem.
            Return DirectCast(_dll.CreateInstance(_fullClassName, True), EvaluationItemBase)
        Catch ex As Exception
            Throw New EvaluationManagementException(EvaluationManagementExceptionType.FailedToCreateEvaluationItem)
        End Try
    End Function

    Private Function CheckPermission() As Boolean
        ' Place to be used for permission handling

        Return True
    End Function

#End Region

#End Region

#Region " Properties "

    ''' <summary>Gets the name of the class that will be instaciated for this creator.</summary>
    Public ReadOnly Property className() As String
        Get
            Return _className
        End Get
    End Property

    ''' <summary>Gets the name of the dll containing the class that will be instaciated for this creator.</summary>
    Public ReadOnly Property DLLName() As String
        Get
            Return _dll.Location
        End Get
    End Property

    ''' <summary>Gets the localized string of the displayItemName</summary>
    Public ReadOnly Property DisplayItemName() As String
        Get
            Return _displayItemName
        End Get
    End Property

    ''' <summary>Gets the localized string of the displayChildName</summary>
    Public ReadOnly Property DisplayChildName() As String
        Get
            Return _displayChildName
        End Get
    End Property

    ''' <summary>Gets the localized string of the description.</summary>
    Public ReadOnly Property Description() As String
        Get
            Return _description
        End Get
    End Property

    ''' <summary>Gets the localized icon for the evaluationItem.</summary>
    Public ReadOnly Property Icon() As Icon
        Get
            ' A clone is returned each time, and the caller owns the copy.
            Return CType(_icon.Clone(), Icon)
        End Get
    End Property

    ''' <summary>Gets the disabled icon for the evaluationItem.</summary>
    Public ReadOnly Property DisabledIcon() As Icon
        Get
            Return CType(_disabledIcon.Clone(), Icon)
        End Get
    End Property

    ''' <summary>Gets the locked icon for the evaluationItem. Not defined means null</summary>
    Public ReadOnly Property LockedIcon() As Icon
        Get
            If _lockedIcon IsNot Nothing Then
                Return CType(_lockedIcon.Clone(), Icon)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>Gets the display order in the menu for the group.</summary>
    Public ReadOnly Property DisplayGroupIndex() As Integer
        Get
            Return _displayGroupIndex
        End Get
    End Property

    ''' <summary>Gets the display order in the menu for evaluationItem in group.</summary>
    Public ReadOnly Property DisplayItemIndex() As Integer
        Get
            Return _displayItemIndex
        End Get
    End Property

    ''' <summary>Gets the display order in the menu for subChild in group.</summary>
    Public ReadOnly Property DisplayChildIndex() As Integer
        Get
            Return _displayChildIndex
        End Get

    End Property

    ''' <summary>Gets whether multiple instances of the item are allowed.</summary>
    Public ReadOnly Property AllowMultipleInstances() As Boolean
        Get
            Return _allowMultiInstance
        End Get
    End Property

    ''' <summary>Gets the Update order for the item.</summary>
    Friend ReadOnly Property UpdateOrder() As Integer
        Get
            Return _updateOrder
        End Get
    End Property

    ''' <summary>Gets whether the item is editable.</summary>
    Public ReadOnly Property IsEditable() As Boolean
        Get
            Return _isEditable
        End Get
    End Property

    ''' <summary>Gets whether the item can be renamed.</summary>
    Public ReadOnly Property IsRenameAble() As Boolean
        Get
            Return _isRenameable
        End Get
    End Property

    ''' <summary>Gets whether the item can be created in the Published Mode of the method.</summary>
    Public ReadOnly Property CanBeUserCreatedInPublishedMode() As Boolean
        Get
            Return _canBeUserCreatedInPublishedMode
        End Get
    End Property

    ''' <summary>Gets whether the Item is shown in the toolbar.</summary>
    Public ReadOnly Property ShowInToolbar() As Boolean
        Get
            Return _showInToolbar
        End Get
    End Property

    ''' <summary>Gets whether the Item is locked after opening a the default method.</summary>
    Public ReadOnly Property LockedFromDefaultMethod() As Boolean
        Get
            Return _lockedFromDefaultMethod
        End Get
    End Property

    ''' <summary>Gets whether the Item may merge methods.</summary>
    Public ReadOnly Property MergeMethods() As Boolean
        Get
            Return _mergeMethods
        End Get
    End Property

    ''' <summary>Gets whether the Item may dispose after merge method is done (to release its views).</summary>
    Public ReadOnly Property DisposeAfterMerge() As Boolean
        Get
            Return _disposeAfterMerge
        End Get
    End Property

    ''' <summary>Gets whether the Item shares data with other items.</summary>
    ''' <remarks>If true share data shall be overwritten by indivual models with 
    ''' the item specific individual flag set when a method is 
    ''' dragged to the file store</remarks>
    Public ReadOnly Property SharesData() As Boolean
        Get
            Return _sharesData
        End Get
    End Property

    ''' <summary>Gets whether the Item is removable from the workbook</summary>
    Public ReadOnly Property IsRemovable() As Boolean
        Get
            Return _isRemovable
        End Get
    End Property

    ''' <summary>Gets whether the Item can always be created</summary>
    Public ReadOnly Property CanAlwaysBeCreated() As Boolean
        Get
            Return _canAlwaysBeCreated
        End Get
    End Property

    ''' <summary>
    ''' Returns whether user has correct permissions to create this item.
    ''' </summary>
    Public ReadOnly Property Permissible() As Boolean
        Get
            ' CheckPermission always returns True, so every creator is permissible.
            Return CheckPermission()
        End Get
    End Property

#End Region

End Class

#End Region
