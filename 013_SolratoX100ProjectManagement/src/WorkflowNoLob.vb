Imports Solrato.X100.DatabaseInterface
Imports Solrato.X100.SecurityManagement

''' <summary>
''' Wraps one workflow (guided assay) row read without its large columns, so a list view can show
''' it. New Workflow(workflowNoLob) loads the whole workflow.
''' </summary>
Public Class WorkflowNoLob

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
            If _createdBy Is Nothing OrElse _createdBy.UserId <> _dataRow.CREATEDBY Then
                _createdBy = New User(_dataRow.CREATEDBY)
            End If
            Return _createdBy
        End Get
    End Property

    Public ReadOnly Property CreatedByUserFullName() As String
        Get
            Return _dataRow.USERFULLNAME
        End Get
    End Property

    Public ReadOnly Property Type() As String
        Get
            Return Common.TranslateObjectTypeToName(ViewDataTypes.Workflows)
        End Get
    End Property
End Class
