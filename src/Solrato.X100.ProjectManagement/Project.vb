Imports System.IO
Imports Solrato.X100.DatabaseInterface.DataServiceLayer
Imports Solrato.X100.DatabaseInterface
Imports Solrato.X100.SecurityManagement

''' <summary>
'''     Project class is the business object that represents a project in
'''     Project Management.
''' </summary>
''' <remarks></remarks>
Public Class Project
  Implements IComparable
  ''' <summary>
  ''' Nothing only when built from a bare row; InstanceIsReadOnly reports exactly that.
  ''' </summary>
  Dim _dataSet As ProjectDataSet
  Dim _dataRow As ProjectDataSet.PROJECTRow
  Dim _userObject As User = Nothing

  ''' <summary>
  '''     Initialize project business object from the Project Dataset
  '''     with read/write mode
  ''' </summary>
  ''' <param name="dataSet">ProjectDateSet containing Project Row</param>
  Public Sub New(ByVal dataSet As ProjectDataSet)
    _dataSet = dataSet
    ' Only the first PROJECT row is used; an empty table throws here.
    _dataRow = _dataSet.PROJECT(0)
  End Sub

  ''' <summary>
  '''     Initialize project business object from the Project Dataset
  '''     with read/only mode.
  ''' </summary>
  ''' <param name="dataRow">ProjectDateSet.PROJECTRow containing Data</param>
  Public Sub New(ByVal dataRow As ProjectDataSet.PROJECTRow)
    ' No dataset is kept, which makes InstanceIsReadOnly true for this instance.
    _dataSet = Nothing
    _dataRow = dataRow
  End Sub

  ''' <summary>
  '''     Initialize project business object according to the specified id.
  ''' </summary>
  ''' <param name="projectId">Project identifier</param>
  Public Sub New(ByVal projectId As Long)
    Dim service As ProjectService

    service = New ProjectService

    ' The fetched dataset is kept, so this instance counts as read/write.
    _dataSet = service.GetProject(projectId)

    _dataRow = _dataSet.PROJECT(0)

  End Sub

  ''' <summary>
  '''     Initialize project business object according to the specified
  '''     project name and description.
  ''' </summary>
  ''' <param name="name">Project name</param>
  ''' <param name="description">Project Description</param>
  ''' <remarks>
  '''     Creates a new project. If there is already a project having the
  '''     same name or the database operation is failed, then exception
  '''     occurs with the IDENTICAL_NAME message.
  ''' </remarks>
  Public Sub New(ByVal name As String, ByVal description As String)
    Dim service As ProjectService
    Dim id As Long

    service = New ProjectService

    ' Creation is attributed to the current user. The project is then re-read by its new id, so
    ' the row comes from the database rather than from the arguments.
    id = service.CreateProject(name, description, SecurityManager.Instance.CurrentUser.UserId)

    _dataSet = service.GetProject(id)

    _dataRow = _dataSet.PROJECT(0)
    ' Raised only after the row is loaded, so handlers can read ProjectId and Name from this
    ' instance.
    ProjectManager.Instance.RaiseFolderUpdated(New FolderUpdatedEventArgs(UpdateType.Create, Me))
  End Sub

  ''' <summary>
  '''     Returns or sets the project name.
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
  '''     Returns or sets the user who created the project.
  ''' </summary>
  Public Property CreatedByUser() As User
    Get
      ' The cached User is refetched whenever CREATEDBY no longer matches it, for example after
      ' CreatedByUserId assigns a different id.
      If _userObject Is Nothing OrElse _userObject.UserId <> _dataRow.CREATEDBY Then
        _userObject = New User(_dataRow.CREATEDBY)
      End If
      Return _userObject
    End Get
    Set(ByVal value As User)
      ' Only the id is stored; the getter replaces the cached object on next access.
      _dataRow.CREATEDBY = value.UserId
    End Set
  End Property

  ''' <summary>
  ''' Returns or sets the user identifier of the user who created
  ''' the project.
  ''' </summary>
  ''' <remarks>Avoids immediate retrieval of user info when the project is loaded.</remarks>
  Public Property CreatedByUserId() As Long
    Get
      Return _dataRow.CREATEDBY
    End Get
    Set(ByVal value As Long)
      _dataRow.CREATEDBY = value
    End Set
  End Property

  ''' <summary>
  '''     Returns the user name of who created the project.
  ''' </summary>
  ''' <remarks>For backward compatibility!!!!</remarks>
  Public ReadOnly Property CreatedByUserName() As String
    Get
      ' Returns the numeric creator id as text, so 42 gives "42".
      Return _dataRow.CREATEDBY.ToString
    End Get
  End Property

  ''' <summary>
  '''     Returns or sets the project creation data and time.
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
  '''     Returns the project identifier.
  ''' </summary>
  ''' <remarks>
  '''     This property is readonly because project identifier
  '''     cannot be modified by the other objects.
  ''' </remarks>
  Public ReadOnly Property ProjectId() As Long
    Get
      Return _dataRow.PROJECTID
    End Get
  End Property

  ''' <summary>
  ''' Will return true if the project is opened readonly.
  ''' Does not indicate project access rights.
  ''' </summary>
  Public ReadOnly Property InstanceIsReadOnly() As Boolean
    Get
      ' Read-only means no dataset is held; it says nothing about the user's access rights.
      Return _dataSet Is Nothing
    End Get
  End Property

  ''' <summary>
  ''' Creates a project item within the project.
  ''' </summary>
  ''' <param name="name">A name for the new project item</param>
  ''' <param name="itemType">the type of project item to be created</param>
  ''' <returns>A ProjectItem object</returns>
  Public Function CreateProjectItem(ByVal name As String, _
                                    ByVal itemType As Enumerations.ProjectItemType) _
                                     As ProjectItem
    ' A Nothing source file stores the item with no data.
    Return CreateProjectItem(name, itemType, Nothing)
  End Function
  ''' <summary>
  ''' Creates a project item within the project and binds it to the workflow.
  ''' </summary>
  ''' <param name="name">A name for the new project item</param>
  '''  <param name="workflow">the assay workflow containing information 
  '''                          about the instrument to use.</param>
  ''' <param name="itemType">the type of project item to be created</param>
  ''' <returns>A ProjectItem object</returns>
  Public Function CreateProjectItem(ByVal name As String, _
                                    ByVal workflow As Workflow, _
                                    ByVal itemType As Enumerations.ProjectItemType) _
                                     As ProjectItem
    Dim item As ProjectItem
    ' The item is created first and the workflow mapping is written by a separate call. If
    ' binding throws, the item already exists in the database.
    item = CreateProjectItem(name, itemType)
    item.BindToWorkflow(workflow)
    Return item
  End Function

  ''' <summary>
  ''' Creates a project item within the project.
  ''' </summary>
  ''' <param name="name">A name for the new project item</param>
  ''' <param name="itemType">the type of project item to be created</param>
  ''' <param name="sourceFileName">The path to the file containing the data for this project item when imported = null</param>
  ''' <returns>A ProjectItem object</returns>
  Public Function CreateProjectItem(ByVal name As String, _
                                    ByVal itemType As Enumerations.ProjectItemType, _
                                    ByVal sourceFileName As String) As ProjectItem

    Dim service As ProjectItemService = New ProjectItemService

    Dim id As Long
    Dim metaDataList As New List(Of KeyValuePair(Of String, String))
    'reads the input file data into a byte[]
    Dim sourceFileStream As FileStream
    Dim itemData As Byte() = Nothing

    ' Nothing or an empty name leaves itemData as Nothing, so the item is stored without data.
    If Not String.IsNullOrEmpty(sourceFileName) Then
      ' FileShare.ReadWrite lets the file be read while another process still holds it open for
      ' writing.
      sourceFileStream = New FileStream(sourceFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
      Try
        ' CInt throws OverflowException for files longer than Integer.MaxValue bytes. A
        ' zero-length file gives an empty array.
        itemData = New Byte(CInt(sourceFileStream.Length) - 1) {}
        sourceFileStream.Read(itemData, 0, CInt(sourceFileStream.Length))
      Finally
        sourceFileStream.Close()
      End Try
    End If

    ' The metadata list is always empty here, and the wizard result is an empty string.
    id = service.CreateProjectItem(Me.ProjectId, name, _
                                   metaDataList, itemData, _
                                   itemType, SecurityManager.Instance.CurrentUser.UserId, "")

    ' Passing this project avoids reading the project again from the database.
    Return New ProjectItem(id, Me)

  End Function

  ''' <summary>
  '''     Compares the name of the Project object to the name of the 
  '''     another object to see if the other object indicates the same
  '''     name of the same project.
  ''' </summary>
  ''' <param name="obj">The object to compare this Project to.
  ''' The object must be another instance of the Project class.</param>
  ''' <returns>
  '''     Return 0 if the project has the same name.
  ''' 	   Return greater than 0 if the project name is greater than the 
  '''     compared project name.
  '''     Return less than 0 if the project name is less than the compared
  '''     project name.
  ''' </returns>
  Public Function CompareTo(ByVal obj As Object) As Integer _
  Implements IComparable.CompareTo

    ' A non-Project obj throws InvalidCastException, and Nothing throws NullReferenceException.
    ' The comparison uses the current culture.
    Return Me.Name.CompareTo(CType(obj, Project).Name)

  End Function

End Class
