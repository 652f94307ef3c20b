' Presents one row of the ProjectItemDataSetNoLob dataset as an item for a groupable list view.
' Its properties read from, or write to, the wrapped PROJECTITEM row. The IGroupableListViewItem
' members switch on a DataColumns key: they return the matching property as text or as a date, and
' they report whether that column can be grouped. The row is either passed in by the caller or
' fetched by id through ProjectItemService.
Imports Solrato.X100.DatabaseInterface.DataServiceLayer
Imports Solrato.X100.DatabaseInterface.Enumerations
Imports Solrato.X100.SharedModules
Imports Solrato.X100.SecurityManagement

Public Class ProjectItemNoLob

    Implements Solrato.X100.SharedModules.IGroupableListViewItem

#Region " Private Attributes "
    ''' <summary>
    ''' All values come from this row, so changes to the row show up in the properties at once.
    ''' </summary>
    Private _dataRow As DatabaseInterface.ProjectItemDataSetNoLob.PROJECTITEMRow
#End Region

#Region " Constructors "

    Public Sub New(ByVal dataRow As DatabaseInterface.ProjectItemDataSetNoLob.PROJECTITEMRow)
        _dataRow = dataRow
    End Sub

    ''' <summary>
    ''' Loads the item by id and keeps the first row returned, so the service must return at least
    ''' one row for this id.
    ''' </summary>
    Public Sub New(ByVal itemId As Long)
        Dim itemService As New ProjectItemService()
        Dim projectItemData As DatabaseInterface.ProjectItemDataSetNoLob = itemService.GetProjectItemNoLob(itemId)
        _dataRow = projectItemData.PROJECTITEM(0)
    End Sub

#End Region

#Region " Properties "

    Public Property Name() As String
        Get
            Return _dataRow.NAME
        End Get
        Set(ByVal value As String)
            ' Changes only the in-memory row; nothing is saved here.
            _dataRow.NAME = value
        End Set
    End Property

    Public ReadOnly Property CreatedByUser() As User
        Get
            ' The User is built once and reused while CREATEDBY stays the same; if the row's
            ' creator changes, a new User is loaded on the next read.
            If _createdbyUser Is Nothing OrElse _createdbyUser.UserId <> _dataRow.CREATEDBY Then
                _createdbyUser = New User(_dataRow.CREATEDBY)
            End If
            Return _createdbyUser
        End Get
    End Property
    Private _createdbyUser As User

    Public ReadOnly Property CreatedByUserFullName() As String
        Get
            Return _dataRow.USERFULLNAME
        End Get
    End Property

    Public ReadOnly Property CreatedByUserId() As Long
        Get
            Return _dataRow.CREATEDBY
        End Get
    End Property

    Public ReadOnly Property CreateDate() As DateTime
        Get
            Return _dataRow.CREATEDDATE
        End Get
    End Property

    Public ReadOnly Property ModifiedByUserId() As Long
        Get
            Return _dataRow.MODIFIEDBY
        End Get
    End Property

    Public ReadOnly Property ModifiedDate() As DateTime
        Get
            Return _dataRow.MODIFIEDDATE
        End Get
    End Property

    Public ReadOnly Property ProjectItemId() As Long
        Get
            Return _dataRow.PROJECTITEMID
        End Get
    End Property

    Public ReadOnly Property ProjectId() As Long
        Get
            ' A null PROJECTID is reported as -1 instead of reading the typed column, which raises
            ' an exception on DBNull.
            If _dataRow.IsPROJECTIDNull Then
                Return -1
            Else
                Return _dataRow.PROJECTID
            End If
        End Get
    End Property

    Public ReadOnly Property BelongToWorkflows() As String
        Get
            ' A null workflow name reads as an empty string, so the list shows a blank cell.
            If _dataRow.IsWORKFLOWNAMENull Then
                Return String.Empty
            Else
                Return _dataRow.WORKFLOWNAME
            End If
        End Get
    End Property

    Public ReadOnly Property Type() As ProjectItemType
        Get
            ' Enum.Parse accepts either a member name or a numeric string, so TYPE can match in
            ' either form; a value that is neither makes this getter throw.
            Return CType([Enum].Parse(GetType(ProjectItemType), _dataRow.TYPE.ToString()), ProjectItemType)
        End Get
    End Property

    Public ReadOnly Property TypeAsText() As String
        Get
            ' Only Result, Template and EvaluationResult get display text, and any other type
            ' gives an empty string. The text comes from TranslateObjectTypeToName, so it matches
            ' the names used for views.
            Select Case Type
                Case ProjectItemType.Result
                    Return TranslateObjectTypeToName(ViewDataTypes.Results)

                Case ProjectItemType.Template
                    Return TranslateObjectTypeToName(ViewDataTypes.Templates)

                Case ProjectItemType.EvaluationResult
                    Return TranslateObjectTypeToName(ViewDataTypes.EvaluationResults)

            End Select

            Return ""

        End Get
    End Property

#End Region

#Region " Methods "
    Public Function GetTypeOfValue(ByVal key As System.Enum) As Solrato.X100.SharedModules.GroupableListViewItemDataType Implements Solrato.X100.SharedModules.IGroupableListViewItem.GetTypeOfValue
        ' The key is cast to DataColumns, so callers must pass members of that enum. Only the two
        ' date columns are typed as dates; every other column is treated as text.
        Select Case CType(key, DataColumns)
            Case DataColumns.CreatedDate, DataColumns.ModifiedDate
                Return GroupableListViewItemDataType.TypeDate

            Case Else
                Return GroupableListViewItemDataType.TypeString

        End Select
    End Function

    Public Function GetStringValue(ByVal key As System.Enum) As String Implements Solrato.X100.SharedModules.IGroupableListViewItem.GetStringValue
        Select Case CType(key, DataColumns)

            Case DataColumns.CreatedBy
                Return CreatedByUserFullName

            Case DataColumns.Name
                Return Name
            Case DataColumns.Type
                Return TypeAsText

            Case DataColumns.AssayWorkflowName
                Return BelongToWorkflows

        End Select

        ' Columns without a case, including the two date columns, come back as Nothing.
        Return Nothing

    End Function

    Public Function GetDateValue(ByVal key As System.Enum) As Date Implements Solrato.X100.SharedModules.IGroupableListViewItem.GetDateValue
        Select Case CType(key, DataColumns)

            Case DataColumns.CreatedDate
                Return CreateDate

            Case DataColumns.ModifiedDate
                Return ModifiedDate

        End Select

        ' Columns other than the two dates return Date.MinValue.
        Return Date.MinValue
    End Function

    ''' <summary>
    ''' Default property, so item(key) tells whether a column can be grouped; ProjectItemData is the
    ''' only column excluded.
    ''' </summary>
    Default ReadOnly Property IsGroupable(ByVal key As System.Enum) As Boolean Implements Solrato.X100.SharedModules.IGroupableListViewItem.IsGroupable
        Get
            Select Case CType(key, DataColumns)

                Case DataColumns.ProjectItemData
                    Return False

                Case Else
                    Return True

            End Select
        End Get
    End Property

#End Region

End Class
