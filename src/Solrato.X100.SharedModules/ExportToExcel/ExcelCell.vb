' Holds a fixed row and column pair that ExcelWorkSheet uses to address a cell. The constructor
' stores both values unchecked, so zero or negative indexes pass through unchanged.
Namespace ExportToExcel

Public Class ExcelCell

#Region "Construction"

    Public Sub New(ByVal rowIndex As Integer, ByVal columnIndex As Integer)
        _row = rowIndex
        _column = columnIndex
    End Sub

#End Region


#Region "Properties"
    Public ReadOnly Property RowIndex() As Integer
        Get
            RowIndex = _row
        End Get
    End Property

    Public ReadOnly Property ColumnIndex() As Integer
        Get
            ColumnIndex = _column
        End Get
    End Property
#End Region

#Region "Fields"
    Private _row As Integer
    Private _column As Integer
#End Region

End Class

End Namespace
