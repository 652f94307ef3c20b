''' <summary>
''' An enumerated type representing the choices a user has when clicking that will
''' result in an item next or previous select of a DropdownListWithButtons item 
''' next/previous select or the ItemPreviousNextButtons item next/previous select.
''' The choices include clicking the next button, the previous button, and the 
''' dropdown button.
''' </summary>
''' <remarks></remarks>
Public Enum ItemPreviousNextClickType
    ''' <summary>
    ''' The trailing numbers are the implicit values from declaration order and hold only while
    ''' members keep this order.
    ''' </summary>
    NextClick ' 0
    PreviousClick ' 1
    DropDownClick ' 2
End Enum
