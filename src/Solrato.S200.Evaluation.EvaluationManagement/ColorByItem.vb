' Wraps an arbitrary object together with the value it is grouped and colored by: a number, a
' text, a file number, a file-and-cycle pair, or nothing. The constructor that is called fixes the
' ColorByType. That type decides which fields CompareTo, Equals and ToString look at. CompareTo
' sorts items of the same type by their value and puts undefined items after defined ones.
' ToString builds the label, using two shared strings that are set once for every instance.
Imports Solrato.Data.EvaluationDataManagement

Public Class ColorByItem
  Implements IComparable

#Region "Fields"

  ''' <summary>
  ''' Both strings are shared by all instances and used only by ToString: the separator goes between
  ''' file and cycle, and the undefined name is the whole label of an Undefined item.
  ''' </summary>
  Private Shared _fileCycleSeparator As String
  Private Shared _undefinedName As String

  ''' <summary>
  ''' Set once by the constructor and decides which of the value fields below carry meaning; the
  ''' others keep their defaults.
  ''' </summary>
  Private _type As ColorByType
  Private _numeric As Double
  Private _text As String
  ''' <summary>
  ''' Used by both FileAndCycle and FileNumber; _cycle stays 0 for FileNumber.
  ''' </summary>
  Private _file, _cycle As Integer
  ''' <summary>
  ''' The object this value belongs to; CompareTo and Equals never compare it.
  ''' </summary>
  Private _item As Object
  ''' <summary>
  ''' Only the three-argument Text constructor sets this; it plays no part in comparison or
  ''' equality.
  ''' </summary>
  Private _colorIsPredefined As Boolean = False

#End Region

#Region "Constructors"

  ''' <summary>
  ''' Item with no grouping value; CompareTo sorts it after every defined item.
  ''' </summary>
  Public Sub New(ByVal item As Object)
    _item = item
    _type = Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Undefined
  End Sub

  Public Sub New(ByVal numeric As Double, ByVal item As Object)
    _numeric = numeric
    _item = item
    _type = Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Numeric
  End Sub

  Public Sub New(ByVal text As String, ByVal item As Object)
    _text = text
    _item = item
    _type = Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Text
  End Sub

  ''' <summary>
  ''' Constructor that is used for predefined curve color items (e.g. used by UnprocessedCyclesControl).
  ''' </summary>
  ''' <param name="text">The text of the color item.</param>
  ''' <param name="item">The color item.</param>
  ''' <param name="colorIsPredefined">Signals if the colo is predefined or evaluation color scheme.</param>
  Public Sub New(ByVal text As String, ByVal item As Object, ByVal colorIsPredefined As Boolean)
    _text = text
    _item = item
    _type = Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Text
    _colorIsPredefined = colorIsPredefined
  End Sub

  Public Sub New(ByVal file As Integer, ByVal cycle As Integer, ByVal item As Object)
    _file = file
    _cycle = cycle
    _item = item
    _type = Solrato.S200.Evaluation.EvaluationManagement.ColorByType.FileAndCycle
  End Sub

  Public Sub New(ByVal file As Integer, ByVal item As Object)
    _file = file
    _item = item
    _type = Solrato.S200.Evaluation.EvaluationManagement.ColorByType.FileNumber
  End Sub

#End Region

#Region "Public Properties"

  Public ReadOnly Property ColorByType() As ColorByType
    Get
      Return _type
    End Get
  End Property

  Public ReadOnly Property Text() As String
    Get
      Return _text
    End Get
  End Property

  Public ReadOnly Property Numeric() As Double
    Get
      Return _numeric
    End Get
  End Property

  Public ReadOnly Property File() As Integer
    Get
      Return _file
    End Get
  End Property

  Public ReadOnly Property Cycle() As Integer
    Get
      Return _cycle
    End Get
  End Property

  Public ReadOnly Property Item() As Object
    Get
      Return _item
    End Get
  End Property

  ''' <summary>
  ''' Signals if the color is predefined or evaluation color scheme.
  ''' </summary>
  Public ReadOnly Property ColorIsPredefined() As Boolean
    Get
      Return _colorIsPredefined
    End Get
  End Property

  ''' <summary>
  ''' Retrieve or set curve cycle separator.
  ''' </summary>
  Public Shared Property FileCycleSeparator() As String
    Get
      Return _fileCycleSeparator
    End Get
    Set(ByVal Value As String)
      _fileCycleSeparator = Value
    End Set
  End Property

  ''' <summary>
  ''' Retrieve or set undifined name.
  ''' </summary>
  Public Shared Property UnDefinedName() As String
    Get
      Return _undefinedName
    End Get
    Set(ByVal Value As String)
      _undefinedName = Value
    End Set
  End Property

#End Region

#Region "Public Methods"

  ''' <summary>
  ''' The result depends on both types. For the same type it compares the number, the text, the
  ''' file, or the file and then the cycle. Defined against Undefined gives -1, Undefined against
  ''' defined gives 1, and two Undefined items give 0. Any other pair, such as Numeric against Text,
  ''' or an obj that is not a ColorByItem, leaves the function without a Return and so yields 0.
  ''' </summary>
  Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
    If TypeOf obj Is ColorByItem Then
      Dim cv As ColorByItem = CType(obj, ColorByItem)
      Select Case _type
        Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Numeric
          Select Case cv._type
            Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Numeric
              Return _numeric.CompareTo(cv._numeric)
            Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Undefined
              Return -1
          End Select
        Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Text
          Select Case cv._type
            Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Text
              ' String.CompareTo orders by the current culture's rules.
              Return _text.CompareTo(cv._text)
            Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Undefined
              Return -1
          End Select
        Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.FileAndCycle
          Select Case cv._type
            Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.FileAndCycle
              ' File decides first and cycle only breaks ties: (1, 9) sorts before (2, 0), and (2,
              ' 5) before (2, 7).
              If (_file <> cv.File) Then
                Return _file.CompareTo(cv.File)
              End If
              Return _cycle.CompareTo(cv.Cycle)
            Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Undefined
              Return -1
          End Select
        Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.FileNumber
          Select Case cv._type
            Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.FileNumber
              Return _file.CompareTo(cv._file)
            Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Undefined
              Return -1
          End Select
        Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Undefined
          Select Case cv._type
            Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Undefined
              Return 0
            Case Else
              Return 1
          End Select
      End Select
    End If
  End Function

  Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
    ' The exact runtime type must match, so an instance of a derived class never equals a plain
    ' ColorByItem.
    If (obj Is Nothing) OrElse (Me.GetType() IsNot obj.GetType()) Then
      Return False
    End If
    Dim cv As ColorByItem = CType(obj, ColorByItem)
    If (_type <> cv._type) Then
      Return False
    End If
    ' Only the field belonging to the type is compared. Two Undefined items are always equal
    ' whatever their Item, and Item and ColorIsPredefined are never looked at.
    Select Case _type
      Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Numeric
        If (_numeric <> cv._numeric) Then
          Return False
        End If
      Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Text
        If (_text <> cv._text) Then
          Return False
        End If
      Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.FileAndCycle
        If (_file <> cv._file) Or _
        (_cycle <> cv._cycle) Then
          Return False
        End If
      Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.FileNumber
        If (_file <> cv._file) Then
          Return False
        End If
    End Select
    Return True
  End Function

  Public Overrides Function ToString() As String
    Select Case _type
      Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.FileAndCycle
        ' E.g. file 3 and cycle 2 with separator "/" give "3/2".
        Return _file.ToString() & _fileCycleSeparator & _
          _cycle.ToString()
      Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.FileNumber
        Return _file.ToString()
      Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Numeric
        ' Formatted with the current culture, so the decimal separator follows the user's regional
        ' settings.
        Return _numeric.ToString(System.Globalization.NumberFormatInfo.CurrentInfo)
      Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Text
        Return _text
      Case Solrato.S200.Evaluation.EvaluationManagement.ColorByType.Undefined
        Return _undefinedName
      Case Else
        ' Reached only if _type holds a value outside the cases above.
        Return ""
    End Select
  End Function

#End Region
End Class
