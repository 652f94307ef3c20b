Imports System.Reflection.Assembly
Imports Solrato.X100.DatabaseInterface
Imports Solrato.X100.DatabaseInterface.DataServiceLayer
Imports Solrato.X100.DatabaseInterface.Enumerations
Imports Solrato.X100.SecurityManagement
Imports System.ComponentModel
Imports System.IO

''' <summary>
'''     A ProjectItem is the essential business object when storing 
'''     information and analysis data in Project Management.
''' </summary>
''' <remarks></remarks>
Public Class ProjectItem

  ''' <summary>
  ''' Only the row constructor leaves this Nothing; InstanceIsReadOnly depends on it.
  ''' </summary>
  Dim _dataSet As ProjectItemDataSet
  Dim _dataRow As ProjectItemDataSet.PROJECTITEMRow
  Dim _currentProject As Project
  Dim _currentWorkflow As Workflow
  ''' <summary>
  ''' Created once by GetData and shared by every caller of GetData on this item.
  ''' </summary>
  Dim _tempFile As ProjectItemTempFile
  ''' <summary>
  ''' Keyed by FilterKeys. Stored rows whose key does not parse as a FilterKeys member are dropped
  ''' in Load.
  ''' </summary>
  Dim _metaData As New List(Of KeyValuePair(Of FilterKeys, String))

#Region " Constructors "
  ''' <summary>
  ''' Initialize project item object from the dataset
  ''' </summary>
  ''' <param name="dataSet">Project item dataset containing a Project item data table</param>
  ''' <remarks>This constructor provides write access to the data set values</remarks>
  Public Sub New(ByVal dataSet As ProjectItemDataSet)
    _dataSet = dataSet
    _dataRow = _dataSet.PROJECTITEM(0)

    ' A null PROJECTID leaves Project as Nothing. Otherwise the project is read from the
    ' database again, one extra query per item.
    If Not _dataRow.IsPROJECTIDNull Then
      _currentProject = New Project(_dataRow.PROJECTID)
    End If

    ' Every constructor writes the full data blob to a temp file straight away, so loading an
    ' item always costs a disk write of its data.
    Me.GetData()

  End Sub

  ''' <summary>
  ''' Initialize project item object from a data row in a dataset
  ''' </summary>
  ''' <param name="dataRow">Row in a dataset containing a Project item row</param>
  ''' <remarks>Supports easier reading of datarows when the data for instance
  ''' are returned from querying the database.</remarks>
  Public Sub New(ByVal dataRow As ProjectItemDataSet.PROJECTITEMRow)

    ' Metadata is not read from a bare row, so MetaDataList stays empty until AddMetaData is
    ' called.
    _dataSet = Nothing
    _dataRow = dataRow

    If Not _dataRow.IsPROJECTIDNull Then
      _currentProject = New Project(_dataRow.PROJECTID)
    End If

    Me.GetData()

  End Sub

  ''' <summary>
  ''' initialize project item object
  ''' </summary>
  ''' <param name="projectItemNoLob"><see cref="ProjectItemNoLob"></see></param>
  ''' <remarks>Basicly just used to transform a PIL back into a PI.</remarks>
  Public Sub New(ByVal projectItemNoLob As ProjectItemNoLob)
    'This will read all the projectitem data and metadata.
    Load(projectItemNoLob.ProjectItemId)

    If Not _dataRow.IsPROJECTIDNull Then
      _currentProject = New Project(_dataRow.PROJECTID)
    End If

    Me.GetData()
  End Sub

  ''' <summary>
  ''' Initialize project item object according to the specified identifier.
  ''' </summary>
  ''' <param name="projectItemId">Project item identifier</param>
  ''' <remarks>Use read/only mode</remarks>
  Public Sub New(ByVal projectItemId As Long)

    'This will read all the projectitem data and metadata.
    Load(projectItemId)
    If Not _dataRow.IsPROJECTIDNull Then
      _currentProject = New Project(_dataRow.PROJECTID)
    End If
    Me.GetData()
  End Sub

  ''' <summary>
  ''' Initialize project item object according to the specified identifier.
  ''' </summary>
  ''' <param name="projectItemId">Project item identifier</param>
  ''' <param name="workflow">Assay workflow that should be used.</param>
  ''' <remarks>Use read/only mode</remarks>
  Public Sub New(ByVal projectItemId As Long, ByVal workflow As Workflow)

    'This will read all the projectitem data and metadata.
    Load(projectItemId)
    If Not _dataRow.IsPROJECTIDNull Then
      _currentProject = New Project(_dataRow.PROJECTID)
    End If
    ' The workflow is only remembered; unlike BindToWorkflow, no mapping is written to the
    ' database.
    _currentWorkflow = workflow
    Me.GetData()
  End Sub

  ''' <summary>
  ''' Initialize project item object according to the specified id.
  ''' </summary>
  ''' <param name="projectItemId">Project item identifier</param>
  ''' <param name="project">Project object that already have been read.</param>
  ''' <remarks>Use read/only mode, only Project item data is read from 
  ''' the database.</remarks>
  Public Sub New(ByVal projectItemId As Long, ByVal project As Project)
    Dim service As ProjectItemService
    service = New ProjectItemService
    ' Load is not called, so metadata is never read and GetMetaDataValue returns Nothing for
    ' every key.
    _dataSet = service.GetProjectItem(projectItemId)
    _dataRow = _dataSet.PROJECTITEM(0)
    ' Taken as given; it is not checked against the row's PROJECTID.
    _currentProject = project
    Me.GetData()
  End Sub

#End Region

  ''' <summary>
  ''' create a project item within an existing (open) project
  ''' </summary>
  ''' <param name="project">An open project</param>
  ''' <param name="workflow">workflow containing information needed to create the correct result file
  ''' Only used to read information about the instrument and the version.</param>
  ''' <param name="name">A name for this project item</param>
  ''' <param name="metaDataList">- the Ids of the elements in the dataset that belong to this 
  ''' project item</param>
  ''' <param name="itemType">the type of project item to be created</param>
  Public Sub New(ByVal project As Project, _
                 ByVal workflow As Workflow, _
                 ByVal name As String, _
                 ByVal metaDataList As List(Of KeyValuePair(Of String, String)), _
                 ByVal itemType As Enumerations.ProjectItemType)

    Dim service As ProjectItemService

    ' create the project item
    service = New ProjectItemService

    ' Fix for Rev 5667
    Dim projectId As Long = -1
    ' Without a project the service receives -1 as the project id.
    If project IsNot Nothing Then
      projectId = project.ProjectId
    End If

    ' The item is created with no data and an empty wizard result.
    Dim projectItemId As Long = service.CreateProjectItem(projectId, name, metaDataList, Nothing, itemType, SecurityManager.Instance.CurrentUser.UserId, "")
    ' Metadata passed in is visible on this instance only if its keys parse as FilterKeys when
    ' read back.
    Load(projectItemId)
    If workflow IsNot Nothing Then
      ' Binding comes after Load because it needs ProjectItemId from the loaded row.
      Me.BindToWorkflow(workflow)
    End If
    _currentProject = project
    _currentWorkflow = workflow
    Me.GetData()
    ' Raised last, after the temp file exists, so handlers see a fully loaded item.
    ProjectManager.Instance.RaiseProjectItemUpdated(New ProjectItemUpdatedEventArgs(UpdateType.Create, Me))
  End Sub
  ''' <summary>
  ''' create a project item within an existing (open) project
  ''' </summary>
  ''' <param name="name">A name for this project item</param>
  ''' <param name="sourceFileName">The source file for this project item</param>
  ''' <param name="project">the project that contains the run</param>
  ''' <param name="workflow">workflow containing information needed to create the correct result file
  ''' Only used to read information about the instrument and the version.</param>
  ''' <param name="metaDataList">- the Ids of the elements in the dataset that belong to this 
  ''' project item</param>
  ''' <param name="wizardResult">information about how the item was created, sent as a string.</param>
  ''' <param name="itemType">the type of project item to be created</param>
  Public Sub New(ByVal name As String, _
                 ByVal sourceFileName As String, _
                 ByVal project As Project, _
                 ByVal workflow As Workflow, _
                 ByVal metaDataList As List(Of KeyValuePair(Of String, String)), _
                 ByVal wizardResult As String, _
                 ByVal itemType As Enumerations.ProjectItemType)

    Dim service As ProjectItemService

    ' create the project item
    service = New ProjectItemService

    ' Fix for Rev 5667
    Dim projectId As Long = -1
    If project IsNot Nothing Then
      projectId = project.ProjectId
    End If
    ' The source file is read before the database call, so a missing file throws before any item
    ' is created. Nothing or an empty name throws too; this constructor requires a file.
    Dim projectItemId As Long = service.CreateProjectItem(projectId, name, metaDataList, _
           Me.ReadDataFromFile(sourceFileName), itemType, SecurityManager.Instance.CurrentUser.UserId, wizardResult)

    Load(projectItemId)
    If workflow IsNot Nothing Then
      Me.BindToWorkflow(workflow)
    End If
    _currentProject = project
    _currentWorkflow = workflow
    Me.GetData()
    ProjectManager.Instance.RaiseProjectItemUpdated(New ProjectItemUpdatedEventArgs(UpdateType.Create, Me))
  End Sub


  ''' <summary>
  ''' create a project item within an existing (open) project
  ''' </summary>
  ''' <param name="project">An open project</param>
  ''' <param name="name">A name for this project item</param>
  ''' <param name="metaDataList">- the Ids of the elements in the dataset that belong to this
  ''' metaDataList</param>
  ''' <param name="itemType">the type of project item to be created</param>
  Public Sub New(ByVal project As Project, _
                 ByVal name As String, _
                 ByVal metaDataList As List(Of KeyValuePair(Of String, String)), _
                 ByVal itemType As Enumerations.ProjectItemType)

    ' Passes Nothing as the workflow, so no mapping is written.
    Me.New(project, Nothing, name, metaDataList, itemType)

  End Sub


#Region "Properties"

  ''' <summary>
  ''' Returns or sets the project item name.
  ''' </summary>
  Public Property Name() As String
    Get
      Return _dataRow.NAME
    End Get
    Set(ByVal value As String)
      _dataRow.NAME = value
    End Set
  End Property

  ''' <summary>
  ''' Returns or sets the project item type.
  ''' </summary>
  Public Property Type() As Enumerations.ProjectItemType
    Get
      ' Enum.Parse accepts numeric text, so an undefined stored number yields an unnamed enum
      ' value instead of throwing.
      Return CType(System.Enum.Parse(GetType(Enumerations.ProjectItemType), _dataRow.TYPE.ToString), _
                                    Enumerations.ProjectItemType)
    End Get
    Set(ByVal value As Enumerations.ProjectItemType)
      _dataRow.TYPE = CLng(value)
    End Set
  End Property

  ''' <summary>
  ''' Returns project meta data
  ''' </summary>
  ''' <remarks>
  ''' This property should be implemented with the very hot code preformance aspect
  ''' in mind. The property will be accessed every time a new item is inserted into
  ''' the listview.
  ''' </remarks>
  Public ReadOnly Property MetaDataList() As List(Of KeyValuePair(Of String, String))
    Get

      ' A new list is built on each call with keys as member names; changing the returned list
      ' does not affect the item.
      Dim metaDataListToReturn = New List(Of KeyValuePair(Of String, String))

      For Each item As KeyValuePair(Of FilterKeys, String) In _metaData
        metaDataListToReturn.Add(New KeyValuePair(Of String, String)(item.Key.ToString, item.Value))
      Next

      Return metaDataListToReturn
    End Get
  End Property

  Private _createdByUserObject As User
  ''' <summary>
  '''     Returns or sets the user who created the project item.
  ''' </summary>
  Public Property CreatedByUser() As User
    Get
      ' Refetched whenever CREATEDBY no longer matches the cached user.
      If _createdByUserObject Is Nothing OrElse _createdByUserObject.UserId <> _dataRow.CREATEDBY Then
        _createdByUserObject = New User(_dataRow.CREATEDBY)
      End If
      Return _createdByUserObject
    End Get
    Set(ByVal value As User)
      _dataRow.CREATEDBY = value.UserId
    End Set
  End Property

  ''' <summary>
  ''' Returns or sets the user ID of the user who created the project item.
  ''' </summary>
  ''' <remarks>Avoids immediate retrieval of user info when the project item is loaded.</remarks>
  Public Property CreatedByUserId As Long
    Get
      Return _dataRow.CREATEDBY
    End Get
    Set(ByVal value As Long)
      _dataRow.CREATEDBY = value
    End Set
  End Property

  ''' <summary>
  '''     Returns or sets the project item creation data and time.
  ''' </summary>
  Public Property CreateDate() As Date
    Get
      Return _dataRow.CREATEDDATE
    End Get
    Set(ByVal value As Date)
      _dataRow.CREATEDDATE = value
    End Set
  End Property

  ''' <summary>
  '''     Returns the ID of the user who modified project item last.
  ''' </summary>
  Public ReadOnly Property ModifiedByUserId() As Long
    Get
      Return _dataRow.MODIFIEDBY
    End Get
  End Property

  Private _modifiedByUserObject As User
  ''' <summary>
  ''' Returns the user who modified project item last.
  ''' </summary>
  Public ReadOnly Property ModifiedByUser() As User
    Get
      ' Refetched whenever MODIFIEDBY no longer matches the cached user.
      If _modifiedByUserObject Is Nothing OrElse _modifiedByUserObject.UserId <> _dataRow.MODIFIEDBY Then
        _modifiedByUserObject = New User(_dataRow.MODIFIEDBY)
      End If
      Return _modifiedByUserObject
    End Get
  End Property


  ''' <summary>
  ''' Returns the project item last modification data and time. 
  ''' </summary>
  Public ReadOnly Property ModifiedDate() As Date
    Get
      Return _dataRow.MODIFIEDDATE
    End Get
  End Property

  ''' <summary>
  ''' Adds the meta data key and value pair to the meta data list.
  ''' </summary>
  ''' <param name="key">The key.</param>
  ''' <param name="value">The value to assign to the meta data key.</param>
  ''' <param name="allowOnlySingleItemWithKey">
  ''' If true, only one item per key is allowed. If an item with the given
  ''' key already exists, nothing is added.
  '''
  ''' If false, multiple values per key are allowed. Calling this method
  ''' again will add a second value to the given key.
  ''' </param>
  Public Sub AddMetaData(ByVal key As FilterKeys, ByVal value As String, _
                         ByVal allowOnlySingleItemWithKey As Boolean)

    Dim aMetaDataItem As New KeyValuePair(Of FilterKeys, String)(key, value)
    Dim service = New ProjectItemService

    ' An existing key stops the call before anything is added or written, whatever its value.
    If allowOnlySingleItemWithKey Then
      For Each existingItem As KeyValuePair(Of FilterKeys, String) In _metaData
        If existingItem.Key.Equals(key) Then
          Return
        End If
      Next

    End If

    ' An identical key/value pair is never added twice, even when several values per key are
    ' allowed.
    If Not _metaData.Contains(aMetaDataItem) Then
      _metaData.Add(aMetaDataItem)

      ' Written to the database at once, independent of Save. The list is updated first, so if
      ' this call throws, the pair stays in memory but not in the database.
      service.AddProjectItemMetaData(ProjectItemId, key.ToString, value)
    End If

  End Sub

  ''' <summary>
  ''' Produces a temporary file with data contents from the
  ''' data blob.
  ''' </summary>
  ''' <returns>A ProjectItemTempFile object that can be used
  ''' to read or update file data. Call ProjectItemTempFile.Dispose
  ''' to release the file resources.</returns>
  Public Function GetData() As ProjectItemTempFile

    ' Only the first call writes the file. Later calls return the same file even if the blob has
    ' changed since.
    If _tempFile Is Nothing Then
      _tempFile = New ProjectItemTempFile


      ' FileMode.Create truncates the file that GetTempFileName already created.
      Dim destinationFileStream As FileStream = New FileStream(_tempFile.TempFileName, FileMode.Create, FileAccess.ReadWrite)

      ' Handle the case when the data has not yet been uploaded to Projectitem
      If _dataRow.IsDATABLOBNull Then
        ' A null blob leaves a zero-length file.
        destinationFileStream.Write(New Byte() {}, 0, 0)
      Else
        destinationFileStream.Write(_dataRow.DATABLOB, 0, _dataRow.DATABLOB.Length)
      End If

      destinationFileStream.Close()

    End If

    Return _tempFile

  End Function

  ''' <summary>
  ''' Saves the data from the data blob into the temporary file
  ''' to the underlying datarow. You must first use GetData to
  ''' get the ProjectItemTempFile object, that you update, then
  ''' use SetData to put the updated data into the database.
  ''' </summary>
  ''' <remarks>To actually save the project item in the database you have
  ''' to do this by calling Save</remarks>
  Public Sub SetData()

    If _tempFile Is Nothing Then
      ' If a caller has disposed the temp file, TempFileName is Nothing and the read below
      ' throws instead of this.
      Throw New ProjectManagementException(ProjectManagementExceptionType.DataBlobNotInitialized)
    End If

    ' Only the row changes; Save writes it to the database.
    _dataRow.DATABLOB = Me.ReadDataFromFile(_tempFile.TempFileName)

    ' N.B Must call Save to update dataset to a data store
  End Sub

  ''' <summary>
  ''' Reads a data file into a byte array.
  ''' </summary>
  ''' <param name="fileName">The full path to the file.</param>
  ''' <returns>A byte array containing the data read.</returns>
  Private Function ReadDataFromFile(ByVal fileName As String) As Byte()
    Dim sourceFileStream As FileStream

    ' FileShare.ReadWrite allows reading while another handle still writes the file.
    sourceFileStream = New FileStream(fileName, FileMode.Open, _
                                      FileAccess.Read, FileShare.ReadWrite)

    Try
      ' Read Data from the input temp file
      Dim data As Byte() = New Byte(CInt(sourceFileStream.Length) - 1) {}
      ' CInt throws OverflowException above Integer.MaxValue bytes; an empty file gives an empty
      ' array.
      sourceFileStream.Read(data, 0, CInt(sourceFileStream.Length))
      Return data
    Finally
      sourceFileStream.Close()
    End Try

  End Function

  ''' <summary>
  '''     Returns true if the project item data is empty.
  ''' </summary>
  ''' <remarks></remarks>
  Public Function IsDataEmpty() As Boolean
    ' A zero-length but non-null blob does not count as empty.
    Return _dataRow.IsDATABLOBNull
  End Function

  ''' <summary>
  ''' Will return true if the projectItem is opened readonly
  ''' </summary>
  Public ReadOnly Property InstanceIsReadOnly() As Boolean
    Get
      Return _dataSet Is Nothing
    End Get
  End Property

  ''' <summary>
  '''     Returns or sets the project item identifier.
  ''' </summary>
  ''' <remarks></remarks>
  Public Property ProjectItemId() As Long
    Get
      Return _dataRow.PROJECTITEMID
    End Get
    Set(ByVal value As Long)
      _dataRow.PROJECTITEMID = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the Project for this Project Item.
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public ReadOnly Property Project As Project
    Get
      Return _currentProject
    End Get
  End Property


  Public ReadOnly Property Workflow As Workflow
    Get
      Return _currentWorkflow
    End Get
  End Property


  ''' <summary>
  ''' Gets or sets the result information for the project item.
  ''' </summary>
  ''' <value>A WizardResult object</value>
  Public Property WizardResult As WizardResult
    Get
      ' A null RESULTS column gives Nothing instead of an empty result.
      If _dataRow.IsRESULTSNull Then
        Return Nothing
      Else
        Return New WizardResult(_dataRow.RESULTS)
      End If
    End Get
    Set(ByVal value As WizardResult)
      ' Assigning Nothing leaves the stored results unchanged, so this setter cannot clear them.
      If value IsNot Nothing Then
        _dataRow.RESULTS = value.ToString
      End If
    End Set
  End Property

#End Region


#Region "Class methods"

  ''' <summary>
  ''' Replaces _dataSet and _dataRow and appends to _metaData without clearing it. Each
  ''' constructor calls it at most once.
  ''' </summary>
  Private Sub Load(ByVal projectItemId As Long)

    ' CREATE THE PROJECT ITEM DATASET / DATAROW
    Dim service As New ProjectItemService


    'GET PROJECTITEM
    _dataSet = service.GetProjectItem(projectItemId)
    ' Only the first row is used; an unknown id with an empty table throws here.
    _dataRow = _dataSet.PROJECTITEM(0)

    'GET PROJECTITEM METADATA
    Dim metaData = service.GetMetaDataForProjectItem(projectItemId)

    ' set the meta data items that are used in the current search
    Dim aMetaDataItem As KeyValuePair(Of FilterKeys, String)
    For Each row In metaData.PROJECTITEMMETADATA
      ' Rows whose KEY is not a FilterKeys name or number are skipped silently.
      Try
        aMetaDataItem = New KeyValuePair(Of FilterKeys, String) _
                          (CType(System.Enum.Parse(GetType(FilterKeys), row.KEY), FilterKeys), row.VALUE)
        _metaData.Add(aMetaDataItem)
      Catch ex As Exception

      End Try
    Next

  End Sub


  Public Function GetMetaDataValue(ByVal key As String) As String
    For Each aMetaDataItem In _metaData
      ' Matching ignores case in the current culture. When a key holds several values, the first
      ' added wins.
      If String.Equals(key, aMetaDataItem.Key.ToString, StringComparison.CurrentCultureIgnoreCase) Then
        Return aMetaDataItem.Value
      End If
    Next
    Return Nothing
  End Function

  Public Function GetMetaDataValue(ByVal key As FilterKeys) As String
    For Each aMetaDataItem In _metaData
      ' Returns the first value added for the key, or Nothing if there is none.
      If key = aMetaDataItem.Key Then
        Return aMetaDataItem.Value
      End If
    Next
    Return Nothing
  End Function

  Public Sub Save()
    Dim service = New ProjectItemService
    ' Metadata is not part of this update, because AddMetaData has already written it.
    service.UpdateProjectItem(_dataSet, True)

    ' Listeners are notified only after the update call returns without throwing.
    ProjectManager.Instance.RaiseProjectItemUpdated(New ProjectItemUpdatedEventArgs(UpdateType.Create, Me))
  End Sub


  ''' <summary>
  ''' Exports the Projectitem data to the specified file
  ''' </summary>
  ''' <param name="fileName">A fully specified path to the file</param>
  Public Sub ExportData(ByVal fileName As String)

    ' Writes from the row, not the temp file, so temp file edits appear only after SetData. An
    ' existing file is overwritten.
    Dim destinationFileStream As FileStream = New FileStream(fileName, FileMode.Create, FileAccess.ReadWrite)

    Try
      ' Handle the case when the data has not yet been uploaded to Projectitem
      If _dataRow.IsDATABLOBNull Then
        destinationFileStream.Write(New Byte() {}, 0, 0)
      Else
        destinationFileStream.Write(_dataRow.DATABLOB, 0, _dataRow.DATABLOB.Length)
      End If
    Finally
      destinationFileStream.Close()
    End Try

  End Sub
  ''' <summary>
  ''' Binds the project item to the workflow.
  ''' </summary>
  Public Sub BindToWorkflow(ByVal workflow As Workflow)
    Dim mapService = New DataServiceLayer.ProjectItemMapService
    ' Written immediately, independent of Save. The workflow field changes only if this call
    ' succeeds.
    mapService.AddProjectItemToGuidedAssay(ProjectItemId, workflow.WorkflowId, False)
    _currentWorkflow = workflow
  End Sub

#End Region


End Class
