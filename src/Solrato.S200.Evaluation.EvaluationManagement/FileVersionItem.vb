''' <summary>
''' One version of the audit trail: its number, time, user and an ordered list of change/comment
''' entries. The user defaults to the name of the account running the process when the object is
''' created. Number and time keep their defaults until AuditTrailSettings.UpdateSettings fills them,
''' while LoadSettings sets every field and replaces the entry list. AddAuditTrailEntry appends an
''' AuditTrailEntryItem to the list. NumberOfEntries reports the list's size, which
''' AuditTrailSettings uses to decide whether unsaved changes exist.
''' </summary>
Public Class FileVersionItem

#Region "Fields"

  Private _version As Integer
  Private _date As DateTime
  Private _user As String = Environment.UserName
  Private _auditTrailEntryItemCollection As ArrayList = New ArrayList

#End Region

#Region "Constructor"

  Public Sub New()
  End Sub

#End Region

#Region "Internal Properties"

  Friend Property Version() As Integer
    Get
      Return _version
    End Get
    Set(ByVal Value As Integer)
      _version = value
    End Set
  End Property

  Friend Property DateAndTime() As DateTime
    Get
      Return _date
    End Get
    Set(ByVal Value As DateTime)
      _date = value
    End Set
  End Property

  Friend Property User() As String
    Get
      Return _user
    End Get
    Set(ByVal Value As String)
      _user = value
    End Set
  End Property

  Friend Property AuditTrailEntryItemCollection() As ArrayList
    Get
      Return _auditTrailEntryItemCollection
    End Get
    Set(ByVal value As ArrayList)
      _auditTrailEntryItemCollection = value
    End Set
  End Property

  ''' <summary>
  ''' How many entries exist in this version.
  ''' </summary>
  Friend ReadOnly Property NumberOfEntries() As Integer
    Get
      Return _auditTrailEntryItemCollection.Count
    End Get
  End Property

#End Region

#Region "Internal Methods"

  ''' <summary>
  ''' Add an AuditTrailEntryItem to the FileVersionAuditTrail
  ''' </summary>
  ''' <param name="change">The change which occurred</param>
  ''' <param name="comment">Motivation for the change</param>
  Friend Sub AddAuditTrailEntry(ByVal change As String, ByVal comment As String)
    Dim addAuditTrailEntry As New AuditTrailEntryItem(change, comment)
    If Not _auditTrailEntryItemCollection Is Nothing Then
      _auditTrailEntryItemCollection.Add(addAuditTrailEntry)
    End If

  End Sub

  ''' <summary>
  ''' Clears the collection.
  ''' </summary>
  Friend Sub Clear()
    _auditTrailEntryItemCollection.Clear()
  End Sub

#End Region

End Class
