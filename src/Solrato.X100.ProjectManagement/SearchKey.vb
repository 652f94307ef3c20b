''' <summary>
''' Defines the search key
''' </summary>
Public Class SearchKey
    Implements IComparable

#Region "Members"
    ''' <summary>
    ''' The data set is kept beside the row because Save passes the whole set to the service. A
    ''' key built from a row alone gets a set of its own with a copy of the row when it is saved.
    ''' </summary>
    Private _dataSet As Solrato.X100.DatabaseInterface.KeywordsDataSet
    Private _dataRow As Solrato.X100.DatabaseInterface.KeywordsDataSet.KEYWORDSRow
#End Region

#Region "Construtor"

    ''' <summary>
    ''' Constructor used to create a keyword 
    ''' </summary>
    ''' <remarks>
    ''' Raises a searchkeyupdated event when called
    ''' </remarks>
    Public Sub New(ByVal name As String, ByVal description As String)

        Dim keywordsService As New DatabaseInterface.DataServiceLayer.KeywordsService
        ' Null name and description become empty strings before the insert. The key is stored
        ' at once under the current user's id, then reloaded so that its id and columns come
        ' from the database.
        If name Is Nothing Then name = ""
        If description Is Nothing Then description = ""
        Dim keywordId As Long = keywordsService.CreateKeyword(name, description, SecurityManagement.SecurityManager.Instance.CurrentUser.UserId())

        Me.LoadKeyword(keywordId)

        ' Raised after loading, so handlers see a filled-in key.
        ProjectManager.Instance.RaiseSearchKeyUpdated(New SearchKeyUpdatedEventArgs(UpdateType.Create, Me))
    End Sub

    Public Sub New(ByVal dataRow As DatabaseInterface.KeywordsDataSet.KEYWORDSRow)
        Me._dataRow = dataRow
    End Sub
    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="keywordId">Unique id for keyword, can be obtained from the SearchKeyId property when creating a new object</param>
    ''' <remarks>Creates a new instance of the <see>PSearchKey</see> class.</remarks>
    Public Sub New(ByVal keywordId As Long)
        Me.LoadKeyword(keywordId)
    End Sub

    Private Sub LoadKeyword(ByVal keywordId As Long)
        Dim keywordsService As New DatabaseInterface.DataServiceLayer.KeywordsService
        Me._dataSet = keywordsService.GetKeyword(keywordId)
        ' Only the first row is used. An empty result makes this index throw.
        Me._dataRow = Me._dataSet.KEYWORDS(0)
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' SearchKeyId 
    ''' </summary>
    ''' <value>Is used to get the keyword id of the search key.</value>
    Public ReadOnly Property SearchKeyId() As Long
        Get
            Return Me._dataRow.KEYWORDID
        End Get
    End Property


    ''' <summary>
    ''' Name 
    ''' </summary>
    ''' <value>Is used to get and set the name of the search key</value>
    Public Property Name() As String
        Get
            Return Me._dataRow.NAME
        End Get
        Set(ByVal value As String)
            ' The change stays in memory until Save is called.
            Me._dataRow.NAME = value
        End Set
    End Property

    ''' <summary>
    ''' Description 
    ''' </summary>
    ''' <value>Is used to get and set the description of the search key</value>
    Public Property Description() As String
        Get
            ' A null DESCRIPTION column makes the typed row throw StrongTypingException, so it
            ' reads as an empty string.
            Try
                Return Me._dataRow.DESCRIPTION
            Catch ex As StrongTypingException
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            ' Nothing is stored as an empty string, so this setter never writes a null.
            If value Is Nothing Then
                value = ""
            End If
            Me._dataRow.DESCRIPTION = value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Returns the name of the search key
    ''' </summary>
    ''' <returns>Used to represent the search key as text string and returns the name of the search key</returns>
    Public Overrides Function ToString() As String
        ' The list box shows and sorts keys by this text.
        Return Me.Name
    End Function


    ''' <summary>
    ''' Save the changes made to the search key
    ''' </summary>
    ''' <remarks>Raises a SearchKeyUpdated event when saving search key changes</remarks>
    Public Sub Save()
        Dim keywordsService As New DatabaseInterface.DataServiceLayer.KeywordsService
        If _dataSet Is Nothing Then
            _dataSet = New Solrato.X100.DatabaseInterface.KeywordsDataSet
            _dataSet.KEYWORDS.ImportRow(_dataRow)
            _dataRow = _dataSet.KEYWORDS(0)
        End If
        keywordsService.UpdateKeyword(_dataSet, True)
        ' Raised only after the update returns. If the update throws, no Modify event is sent.
        ProjectManager.Instance.RaiseSearchKeyUpdated(New SearchKeyUpdatedEventArgs(UpdateType.Modify, Me))
    End Sub

    ''' <summary>
    ''' Compare two objects of the <see>SearchKey</see> type. ‘0’ when the compared object is equal to this instance, 
    ''' else ‘1’
    ''' </summary>
    ''' <param name="obj">The searchkey that is being compared</param>
    ''' <returns>Is used to compare this instance with a specified object and returns 0, when the compared object is
    ''' equal to this instance, and returns 1 when it is not equal</returns>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo

        ' Keys match by id alone. The result tells same from different, not which comes first:
        ' any other id gives 1, and any other type gives -1.
        If Not TypeOf obj Is SearchKey Then
            Return -1
        ElseIf CType(obj, SearchKey).SearchKeyId = Me.SearchKeyId Then
            Return 0
        Else
            Return 1
        End If

    End Function
#End Region

End Class
