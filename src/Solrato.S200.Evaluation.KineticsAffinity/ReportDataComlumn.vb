''' <summary>
''' Holds the description of one report column as plain settable properties: its position, a
''' combined name-and-unit text beside the separate name and unit, a visibility flag, a duplicate
''' flag and an associated export column definition.
''' </summary>
Friend Class ReportDataComlumn
    Private _Index As Integer
    Private _NameAndUnit As String
    Private _Name As String
    Private _Unit As String
    Private _Visiblity As Boolean
    Private _IsDuplicate As Boolean
    Private _AssoicatedExportDataColumn As ExportDataColumnDefinition

    ''' <summary>
    ''' Both flags start False, so a new column is hidden and not a duplicate until the caller sets
    ''' them; Index starts at 0 and the string properties at Nothing.
    ''' </summary>
    Public Sub New()
        Visiblity = False
        IsDuplicate = False
    End Sub

    Public Property Index() As Integer
        Get
            Return _Index
        End Get
        Set(ByVal value As Integer)
            _Index = value
        End Set
    End Property

    ''' <summary>
    ''' NameAndUnit is stored independently of Name and Unit, and no code here keeps the three
    ''' consistent, so whoever sets one must update the others.
    ''' </summary>
    Public Property NameAndUnit() As String
        Get
            Return _NameAndUnit
        End Get
        Set(ByVal value As String)
            _NameAndUnit = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property Unit() As String
        Get
            Return _Unit
        End Get
        Set(ByVal value As String)
            _Unit = value
        End Set
    End Property

    Public Property Visiblity() As Boolean
        Get
            Return _Visiblity
        End Get
        Set(ByVal value As Boolean)
            _Visiblity = value
        End Set
    End Property

    Public Property IsDuplicate() As Boolean
        Get
            Return _IsDuplicate
        End Get
        Set(ByVal value As Boolean)
            _IsDuplicate = value
        End Set
    End Property

    Public Property AssoicatedExportDataColumn() As ExportDataColumnDefinition
        Get
            Return _AssoicatedExportDataColumn
        End Get
        Set(ByVal value As ExportDataColumnDefinition)
            _AssoicatedExportDataColumn = value
        End Set
    End Property
End Class
