Imports System.Text

''' ----------------------------------------------------------------------------
''' Project	: DataManager
''' Class	: KeywordItemBase
''' 
''' ----------------------------------------------------------------------------
''' <summary>
''' Represents curve keyword.
''' </summary>
''' ----------------------------------------------------------------------------
Public MustInherit Class KeywordItemBase
    Implements System.IComparable
    Implements System.IDisposable

#Region "Private Members"
    ''' <summary>Reference to the CurveItem.</summary>
    Protected _curve As CurveItemBase

    ''' <summary>Holds the kewyword's key string.</summary>
    Protected _key As String

    ''' <summary>Holds the kewyword's value string.</summary>
    Protected _value As String

    ''' <summary>Indicates whether this is a system keyword or not.</summary>
    Protected _isSystemKeyword As Boolean
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Creates a new KeywordItem instance.
    ''' </summary>
    ''' <param name="curve">Reference to the CurveItem object.</param>
    Protected Sub New(ByVal curve As CurveItemBase)
        MyBase.New()
        _curve = curve
        ' The key and value start empty, and the keyword is not a system keyword by default.
        _key = ""
        _value = ""
    End Sub

    ''' <summary>
    ''' Creates a new KeywordItem instance.
    ''' </summary>
    ''' <param name="curve">Reference to the CurveItem object.</param>
    ''' <param name="key">Keyword key string.</param>
    ''' <param name="value">Keyword value string.</param>
    ''' <param name="isSystemKeyword">Indicates whether this is a system keyword or not.</param>
    Protected Sub New(ByVal curve As CurveItemBase, ByVal key As String, ByVal value As String, ByVal isSystemKeyword As Boolean)
        MyBase.New()
        _curve = curve
        _key = key
        _value = value
        _isSystemKeyword = isSystemKeyword
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Returns the keyword as a sting.
    ''' </summary>
    ''' <returns>keyword string.</returns>
    Public Function GetSaveStream() As String
        ' For example, key "Dif1" and value "0.5" give "Dif1=0.5". The value is not escaped, so
        ' "=" inside the key would be ambiguous on reading.
        Dim s As New StringBuilder
        s.Append(_key)
        s.Append("=")
        s.Append(_value)
        Return s.ToString
    End Function
#End Region

#Region "Protected Methods"

    ''' <summary>
    ''' Sets the keyword's current value.
    ''' </summary>
    ''' <param name="value">new value.</param>
    Protected Friend Sub SetValue(ByVal value As String)
        ' Only the value and the system flag can change. The key is fixed at construction because
        ' it is the lookup and column name.
        _value = value
    End Sub

    ''' <summary>
    ''' Sets the keyword as whether a system keyword or not.
    ''' </summary>
    ''' <param name="value">value.</param>
    Protected Friend Sub SetIsSystemKeyword(ByVal value As Boolean)
        _isSystemKeyword = value
    End Sub

    ''' <summary>
    ''' Reads the keyword's key string.
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            Return _key
        End Get
    End Property

    ''' <summary>
    ''' Reads the keyword's value string.
    ''' </summary>
    Public ReadOnly Property Value() As String
        Get
            Return _value
        End Get
    End Property

    ''' <summary>
    ''' Indicates whether this keyword is a system keyword or not.
    ''' </summary>
    Public ReadOnly Property IsSystemKeyword() As Boolean
        Get
            Return _isSystemKeyword
        End Get
    End Property

    ''' <summary>
    ''' Reference to the Curve that holds this keyword item.
    ''' </summary>
    Public ReadOnly Property Curve() As CurveItemBase
        Get
            Return _curve
        End Get
    End Property
#End Region

#Region "Interface Implementation"

#Region "IComparable"

    ''' <summary>
    ''' Compares two KeywordItem objects for sorting.
    ''' </summary>
    ''' <param name="obj">KeywordItem object to be compared to.</param>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        ' A non-keyword argument throws InvalidCastException. Nothing throws
        ' NullReferenceException on the next line.
        Dim siblingKeywordItem As KeywordItemBase = CType(obj, KeywordItemBase)
        ' Case-insensitive comparison, so "Dif1" and "dif1" compare equal. Their relative order
        ' after a sort is not defined.
        Return String.Compare(Me.Key, siblingKeywordItem.Key, True)
    End Function

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean = False		' To detect redundant calls

    ''' <summary>
    ''' This code added by Visual Basic to correctly implement the disposable pattern.
    ''' </summary>
    ''' <param name="disposing">Indicates whether the object is being disposed.</param>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only the back-reference is dropped. The curve itself is not disposed from here.
                _curve = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' This code added by Visual Basic to correctly implement the disposable pattern.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean)
        ' above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region
End Class
