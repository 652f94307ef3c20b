Imports Solrato.Exceptions

''' <summary>
''' Formating string date-time functions. 
''' Date format example: "2007-06-14 09:29:57.41".
''' </summary>
Public Class DateFormater

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The format pattern.
    ''' SortableDateTime and UniversalSortableDateTime are the only one to use to save exact filehandling times.
    ''' See http://msdn.microsoft.com/en-us/library/8kb3ddd4(VS.71).aspx for details.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DateFormaterPattern
        ''' <summary>Shows date as yyyy-MM-dd.</summary>
        ShortDate
        ''' <summary>Shows date as dddd, MMMM dd, yyyy.</summary>
        LongDate
        ''' <summary>Shows date as yyyy MMMM.</summary>
        YearMonth
        ''' <summary>Shows date as MMMM dd.</summary>
        MonthDay
        ''' <summary>Shows date as yyyy-MM-dd HH:mm.</summary>
        ShortDateShortTime
        ''' <summary>Shows date as yyyy-MM-dd HH:mm:ss.fff.</summary>
        ShortDateLongTime
        ''' <summary>Shows date as dddd, MMMM dd, yyyy HH:mm.</summary>
        LongDateShortTime
        ''' <summary>Shows date as dddd, MMMM dd, yyyy HH:mm:ss.fff.</summary>
        LongDateLongTime
        ''' <summary>Shows date as HH:mm.</summary>
        ShortTime
        ''' <summary>Shows date a HH:mm:ss.fff.</summary>
        LongTime
        ''' <summary>Shows date as yyyy-MM-ddTHH:mm:ss.fff. The time is displayed as GMT.</summary>
        SortableDateTime
        ''' <summary>Shows date as yyyy-MM-dd HH:mm:ss.fff. The time is displayed as AutoAdjust and the date is that of GMT.</summary>
        UniversalSortableDateTime
        ''' <summary>Shows date as dddd, MMMM dd, yyyy HH:mm:ssssssssssssss. The time is displayed as NO AutoAdjust and the date is that of GMT.</summary>
        UniversalLongDateLongTime
    End Enum

    ''' <summary>
    ''' Swedish culture with user overrides off gives a fixed storage form, "yyyy-MM-dd
    ''' HH:mm:ss" for "G", whatever the machine's regional settings are.
    ''' </summary>
    Private Shared _cultureInfo As New Globalization.CultureInfo("sv-SE", False)

    Private Shared _log As log4net.ILog = LogManagement.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType)

    ''' <summary>
    ''' The culture info used for dates in storage.
    ''' </summary>
    ''' <value></value>
    Public Shared ReadOnly Property StorageCultureInfo() As Globalization.CultureInfo
        Get
            Return _cultureInfo
        End Get
    End Property

    ''' <summary>
    ''' Converts a date (DateTime) to a string.
    ''' </summary>
    ''' <param name="dateTime">A date.</param>
    ''' <returns>The string value.</returns>
    Public Shared Function Date2StorageString(ByVal dateTime As DateTime) As String
        ' GetDateTimeFormats returns every pattern the culture has for "G". Only the first is
        ' returned, and the others are only logged at debug level.
        Dim sa As String() = dateTime.GetDateTimeFormats("G"c, _cultureInfo)
        For Each s As String In sa
            _log.Debug("" & "Date2String:" & s)
        Next
        Return sa(0)
    End Function

    ''' <summary>
    ''' Converts a date (DateTime) to a string.
    ''' </summary>
    ''' <param name="dateTime">A date.</param>
    ''' <param name="pattern">Format pattern.</param>
    ''' <returns>The string value.</returns>
    Public Shared Function Date2StorageString(ByVal dateTime As DateTime, ByVal pattern As DateFormaterPattern) As String
        ' Uses the storage culture, so the text is the same on every machine.
        Return dateTime.GetDateTimeFormats(GetFormatChar(pattern), _cultureInfo)(0)
    End Function

    Public Shared Function StorageString2Date(ByVal dateString As String) As DateTime
        Try
            ' Parses with the same culture used for writing, so strings from
            ' Date2StorageString read back. Only FormatException is translated; a Nothing
            ' argument throws ArgumentNullException unchanged.
            Return DateTime.Parse(dateString, _cultureInfo)
        Catch exp As FormatException
            Throw New InvalidArgumentException(InvalidArgumentExceptionType.InvalidProperty)
        End Try
    End Function

    Public Shared Function Now2StorageString() As String
        ' DateTime.Now is local time, and the stored text carries no offset.
        Return Date2StorageString(DateTime.Now)
    End Function

    ''' <summary>
    ''' Converts a date (DateTime) to a string.
    ''' </summary>
    ''' <param name="dateTime">A date.</param>
    ''' <param name="pattern">Format pattern.</param>
    ''' <returns>The string value.</returns>
    Public Shared Function Date2String(ByVal dateTime As DateTime, ByVal pattern As DateFormaterPattern) As String
        ' Uses the current thread culture, so the text follows the user's settings and is
        ' meant for display, not storage.
        Return dateTime.GetDateTimeFormats(GetFormatChar(pattern))(0)
    End Function

    ''' <summary>
    ''' Converts a date (DateTime) to a string.
    ''' </summary>
    ''' <param name="dateTime">A date.</param>
    ''' <returns>The string value.</returns>
    Public Shared Function Date2String(ByVal dateTime As DateTime) As String
        Dim sa As String() = dateTime.GetDateTimeFormats("G"c)
        For Each s As String In sa
            _log.Debug("" & "Date2String:" & s)
        Next
        Return sa(0)
    End Function

    ''' <summary>
    ''' Converts a string into a date.
    ''' </summary>
    ''' <param name="dateString">A date as a string.</param>
    ''' <returns>The date value.</returns>
    ''' <remarks>If not converstion is possible, then an empty date (nothing in VB) is should be returned.</remarks>
    Public Shared Function String2Date(ByVal dateString As String) As DateTime
        Try
            ' On a FormatException the function ends without a Return and so yields Nothing,
            ' i.e. DateTime.MinValue, which callers can test for. A Nothing argument still
            ' throws.
            Return DateTime.Parse(dateString)
        Catch exp As FormatException
            '//Conversion not possible
        End Try
    End Function

    Public Shared Function Now2String() As String
        Return Date2String(DateTime.Now)
    End Function

    ''' <summary>
    ''' An enum value not listed here falls through and returns Chr(0).
    ''' </summary>
    Private Shared Function GetFormatChar(ByVal pattern As DateFormaterPattern) As Char

        Select Case pattern
            Case DateFormaterPattern.ShortDate
                Return "d"c
            Case DateFormaterPattern.LongDate
                Return "D"c
            Case DateFormaterPattern.YearMonth
                Return "y"c
            Case DateFormaterPattern.MonthDay
                Return "m"c
            Case DateFormaterPattern.ShortDateShortTime
                Return "g"c
            Case DateFormaterPattern.ShortDateLongTime
                Return "G"c
            Case DateFormaterPattern.LongDateShortTime
                Return "f"c
            Case DateFormaterPattern.LongDateLongTime
                Return "F"c
            Case DateFormaterPattern.ShortTime
                Return "t"c
            Case DateFormaterPattern.LongTime
                Return "T"c
            Case DateFormaterPattern.SortableDateTime
                ' "s" and "u" use fixed, culture-independent patterns and do not convert the
                ' time zone; "U" converts to UTC before formatting.
                Return "s"c
            Case DateFormaterPattern.UniversalSortableDateTime
                Return "u"c
            Case DateFormaterPattern.UniversalLongDateLongTime
                Return "U"c
        End Select

    End Function

End Class
