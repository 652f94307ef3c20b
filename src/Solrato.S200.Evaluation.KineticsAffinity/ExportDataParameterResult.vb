' Holds one immutable parameter result for data export, in one of three shapes: a finite number
' with a display format, a text, or a non-OK status with neither. Each constructor builds exactly
' one shape and checks its input, so the Has properties tell the shapes apart. CompareTo uses
' those shapes to sort results.
Imports Solrato.S200.SharedModules.Parameters
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.Math


Public Class ExportDataParameterResult
    Implements IComparable(Of ExportDataParameterResult)

    Private ReadOnly _status As ParameterResultStatus
    ''' <summary>
    ''' Left empty by the text and status constructors, so reading Value on those results throws.
    ''' </summary>
    Private ReadOnly _nullableValue As Double?
    Private ReadOnly _text As String
    Private ReadOnly _format As EnumsAndHelp.PrmFormat

    Public ReadOnly Property Status() As ParameterResultStatus
        Get
            Return Me._status
        End Get
    End Property

    Public ReadOnly Property HasValue() As Boolean
        Get
            Return Me._nullableValue.HasValue
        End Get
    End Property

    Public ReadOnly Property Value() As Double
        Get
            Return Me._nullableValue.Value
        End Get
    End Property

    Public ReadOnly Property HasText() As Boolean
        Get
            Return Not (Me._text Is Nothing)
        End Get
    End Property

    Public ReadOnly Property Text() As String
        Get
            Dim text_ As String

            If Not (Me._text Is Nothing) Then
                text_ = Me._text
            Else
                ' Callers should check HasText first; numeric and status results carry no text.
                Throw New InvalidOperationException("Text is Nothing.")
            End If

            Return text_
        End Get
    End Property

    Public ReadOnly Property Format() As EnumsAndHelp.PrmFormat
        Get
            Return Me._format
        End Get
    End Property

    Public Sub New(ByVal value As Double, ByVal format As EnumsAndHelp.PrmFormat)
        ' Only finite numbers are stored, so Value is always a real number when HasValue is true.
        If Double.IsNaN(value) OrElse Double.IsInfinity(value) Then
            Throw New ArgumentException("Invalid value.", "value")
        End If

        Me._status = ParameterResultStatus.OK
        Me._nullableValue = value
        Me._text = Nothing
        Me._format = format
    End Sub

    Public Sub New(ByVal value As Double)
        ' Numbers given without a format count as Fitted.
        Me.New(value, EnumsAndHelp.PrmFormat.Fitted)
    End Sub

    Public Sub New(ByVal text As String)
        If text Is Nothing Then
            Throw New ArgumentNullException("text")
        End If

        Me._status = ParameterResultStatus.OK
        Me._nullableValue = New Double?
        Me._text = text
        Me._format = EnumsAndHelp.PrmFormat.Unknown
    End Sub

    Public Sub New(ByVal status As ParameterResultStatus)
        ' A status-only result must carry a failure code. Both the zero value and OK are rejected
        ' here.
        If CInt(status) = 0 OrElse (status = ParameterResultStatus.OK) Then
            Throw New ArgumentException("Invalid status.", "status")
        End If

        Me._status = status
        Me._nullableValue = New Double?
        Me._text = Nothing
        Me._format = EnumsAndHelp.PrmFormat.Unknown
    End Sub

    Public Function CompareTo(ByVal other As ExportDataParameterResult) As Integer _
    Implements IComparable(Of ExportDataParameterResult).CompareTo
        Dim comparison As Integer

        ' A Nothing argument compares as equal rather than lower.
        If other Is Nothing Then
            comparison = 0
        ElseIf Me.HasValue AndAlso other.HasValue Then
            comparison = Me.Value.CompareTo(other.Value)
        ElseIf Me.HasText AndAlso other.HasText Then
            comparison = Me.Text.CompareTo(other.Text)
        Else
            ' Mixed shapes fall back to Status. A number against a text, both OK, gives 0. A
            ' number against a failure is ordered by the enum values.
            comparison = Me.Status.CompareTo(other.Status)
        End If

        Return comparison
    End Function

End Class
