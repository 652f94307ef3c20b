''' <summary>
''' Holds the single failure a number formatter reports here: an invalid number of digits.
''' </summary>
Public Enum NumberFormatterExceptionType
    InvalidNumberOfDigits
End Enum
