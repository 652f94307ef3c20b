Imports Solrato.X100.DatabaseInterface
Imports Solrato.X100.SecurityManagement

''' <summary>
''' Wraps one workflow (guided assay) row read without its large columns, so a list view can show
''' it and sort and group it through IGroupableListViewItem. New Workflow(workflowNoLob) loads the whole workflow.
''' </summary>
Public Class WorkflowNoLob

    Implements Solrato.X100.SharedModules.IGroupableListViewItem

    ''' <summary>
    ''' Every property reads this row on each call, so later changes to the row show through.
    ''' </summary>
    Private _dataRow As GaDataSetNoLob.GARow
    Private _createdBy As User

    Public Sub New(ByVal dataRow As GaDataSetNoLob.GARow)
        _dataRow = dataRow
    End Sub

    Public ReadOnly Property WorkflowId() As Long
        Get
            Return _dataRow.GAID
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return _dataRow.NAME
        End Get
    End Property

    Public ReadOnly Property ModifiedDate() As Date
        Get
            Return _dataRow.MODIFIEDDATE
        End Get
    End Property

    Public ReadOnly Property CreatedBy() As User
        Get
            ' Rebuilt when nothing is cached or when the row's CREATEDBY no longer matches the
            ' cached UserId. For example, a row changed from user 5 to 7 yields New User(7).
            If _createdBy Is Nothing OrElse _createdBy.UserId <> _dataRow.CREATEDBY Then
                _createdBy = New User(_dataRow.CREATEDBY)
            End If
            Return _createdBy
        End Get
    End Property

    Public ReadOnly Property CreatedByUserFullName() As String
        Get
            ' Read straight from the row, so no User is built; GetStringValue uses this for the
            ' CreatedBy column.
            Return _dataRow.USERFULLNAME
        End Get
    End Property

    Public ReadOnly Property Type() As String
        Get
            ' The same text for every workflow: the display name of the Workflows data type.
            Return Common.TranslateObjectTypeToName(ViewDataTypes.Workflows)
        End Get
    End Property

    Public Function GetTypeOfValue(ByVal key As System.Enum) As Solrato.X100.SharedModules.GroupableListViewItemDataType Implements Solrato.X100.SharedModules.IGroupableListViewItem.GetTypeOfValue
        ' Only ModifiedDate is date-typed, and every other key reports string, including keys
        ' GetStringValue has no case for.
        If CType(key, DataColumns) = DataColumns.ModifiedDate Then Return Solrato.X100.SharedModules.GroupableListViewItemDataType.TypeDate
        Return Solrato.X100.SharedModules.GroupableListViewItemDataType.TypeString
    End Function

    ''' <summary>
    ''' The Workflow column shows the workflow's own name, as the fill puts it there.
    ''' </summary>
    Public Function GetStringValue(ByVal key As System.Enum) As String Implements Solrato.X100.SharedModules.IGroupableListViewItem.GetStringValue
        Select Case CType(key, DataColumns)
            Case DataColumns.CreatedBy
                Return CreatedByUserFullName
            Case DataColumns.Type
                Return Type
            Case DataColumns.Name, DataColumns.AssayWorkflowName
                Return Name
        End Select
        ' Keys without a case here, ModifiedDate among them, give Nothing; dates come from
        ' GetDateValue.
        Return Nothing
    End Function

    Public Function GetDateValue(ByVal key As System.Enum) As Date Implements Solrato.X100.SharedModules.IGroupableListViewItem.GetDateValue
        ' The key is ignored, which matches GetTypeOfValue marking only ModifiedDate as a date.
        Return ModifiedDate
    End Function

    Default ReadOnly Property IsGroupable(ByVal key As System.Enum) As Boolean Implements Solrato.X100.SharedModules.IGroupableListViewItem.IsGroupable
        Get
            ' Every column may be used for grouping.
            Return True
        End Get
    End Property
End Class
