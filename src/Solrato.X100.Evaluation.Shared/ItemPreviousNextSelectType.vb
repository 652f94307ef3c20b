''' <summary>
''' An enumerated type representing the choices a user has when doing an
''' item next or previous select in a DropdownListWithButtons item next/previous
''' select or the ItemPreviousNextButtons item next/previous select. The choices
''' include selecting the next or previous item in the list and selecting the first
''' item in the list.
''' </summary>
''' <remarks></remarks>
Public Enum ItemPreviousNextSelectType
    ''' <summary>
    ''' The trailing numbers are the implicit values from declaration order and hold only while
    ''' members keep this order.
    ''' </summary>
    SelectNext ' 0
    SelectPrevious ' 1
    SelectFirst ' 2
    All ' 3: every item
End Enum
