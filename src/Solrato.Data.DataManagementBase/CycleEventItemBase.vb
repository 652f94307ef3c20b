' Represents one timed event of a cycle: an id, a time kept as whole milliseconds, and a
' semicolon-separated parameter string. Each parameter entry is one letter followed by its value.
' GetSaveStream writes "F<ms>;<id>;<params>" and ParseSaveStream reads that layout back. CompareTo
' orders events by time so a collection can sort them.
Imports System

Public MustInherit Class CycleEventItemBase
    Implements IComparable, IDisposable

    Protected Sub New()
        MyBase.New()
    End Sub

    Protected Sub New(ByVal eventId As Integer, ByVal time As Double, ByVal parameters As String)
        MyBase.New()

        _eventId = eventId
        ' Seconds are converted to milliseconds with rounding, not truncation. 1.2345 s gives
        ' 1234.5, and CType rounds half to even, so the result is 1234. Times above about 2147483
        ' s overflow Integer.
        _time = CType(time * 1000, Integer)
        _parameters = parameters
    End Sub

    Public Function GetSaveStream() As String
        ' For example, id 7 at 1.5 s with parameters "F2;Sx" gives "F1500;7;F2;Sx".
        Return "F" + _time.ToString() + ";" + _eventId.ToString() + ";" + _parameters
    End Function

    Protected Sub ParseSaveStream(ByVal stream As String)
        Dim separator As Integer
        Dim nextSeparator As Integer

        ' The first character is skipped as the prefix. The parameters are everything after the
        ' second ";", so they may contain further semicolons. Without a second ";" nextSeparator
        ' is -1 and the Substring call throws.
        separator = stream.IndexOf(";"c)
        nextSeparator = stream.IndexOf(";"c, separator + 1)

        _time = Integer.Parse(stream.Substring(1, separator - 1))
        _eventId = Integer.Parse(stream.Substring(separator + 1, nextSeparator - separator - 1))
        _parameters = stream.Substring(nextSeparator + 1)
    End Sub

    Public ReadOnly Property EventId() As Integer
        Get
            Return _eventId
        End Get
    End Property

    Public ReadOnly Property Time() As Double
        Get
            ' Converts back to seconds: 1500 gives 1.5.
            Return CType(_time, Double) / 1000
        End Get
    End Property

    Public ReadOnly Property TimeInMilliseconds() As Integer
        Get
            Return _time
        End Get
    End Property

    Public Function GetParameter(ByVal parameter As String) As String
        Dim param As String
        Dim allParameters As String
        Dim count As Integer
        Dim parameterValue As String = ""

        allParameters = _parameters
        Dim allParams() As String
        allParams = Strings.Split(allParameters, ";")

        For count = 0 To UBound(allParams)
            param = allParams(count)

            ' Only the first character of each entry is compared, ignoring case, so a parameter
            ' name longer than one letter never matches. For "F2;Sx", GetParameter("f") returns
            ' "2". The first match wins, and "" is returned if none matches.
            If Strings.StrComp(Strings.Left(param, 1), parameter, CompareMethod.Text) = 0 Then
                parameterValue = Strings.Right(param, Len(param) - 1)
                Exit For
            End If
        Next

        Return parameterValue
    End Function

    ''' <summary>
    ''' Uses the same one-letter lookup as the instance overload, but on a caller-supplied string.
    ''' </summary>
    Public Shared Function GetParameter(ByVal parameters As String, ByVal parameter As String) As String
        Dim param As String
        Dim count As Integer
        Dim parameterValue As String = ""

        Dim allParams() As String
        allParams = Strings.Split(parameters, ";")

        For count = 0 To UBound(allParams)
            param = allParams(count)

            If Strings.StrComp(Strings.Left(param, 1), parameter, CompareMethod.Text) = 0 Then
                parameterValue = Strings.Right(param, Len(param) - 1)
                Exit For
            End If
        Next

        Return parameterValue
    End Function

    Public ReadOnly Property Parameters() As String
        Get
            Return _parameters
        End Get
    End Property

    Public ReadOnly Property Flow() As Integer
        Get
            Dim s As String
            s = GetParameter("F")
            ' If no F entry exists, "" is converted and the conversion throws.
            Return CType(s, Integer)
        End Get
    End Property

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim item As CycleEventItemBase = CType(obj, CycleEventItemBase)
        ' Compares the millisecond integers. An argument that is not a CycleEventItemBase throws
        ' on the cast.
        Return _time.CompareTo(item._time)
    End Function

#Region "IDisposable Support"

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        ' No resources are held, so disposing only sets the flag.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing as Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region ' Io Dispose_Pattern

    Protected _time As Integer
    Protected _eventId As Integer
    Protected _parameters As String

End Class 'CycleEventItemBase
