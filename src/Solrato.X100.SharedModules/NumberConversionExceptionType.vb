''' <summary>
''' Names the reasons a conversion between numbers and text can fail: bad decimal or grouping
''' characters, separator clashes, unreadable strings, a found group separator, and overflow.
''' </summary>
Public Enum NumberConversionExceptionType
    InvalidNumericDecimalCharacter
    InvalidNumericDigitGroupingCharacter
    InvalidCurrencyDecimalCharacter
    InvalidCurrencyDigitGroupingCharacter
    SeparatorCharacterConflict
    InvalidStringValue
    DigitGroupSeparatorFound
    Overflow
    DecimalSeparatorCharacterConflict
    ThousandSeparatorCharacterConflict
End Enum
