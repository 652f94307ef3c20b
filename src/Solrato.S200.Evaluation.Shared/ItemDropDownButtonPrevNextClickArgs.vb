''' <summary>
''' Which dropdown-button part was clicked, and which item to select.
''' </summary>
Public Enum ItemPreviousNextClickType
	NextClick
	PreviousClick
	DropDownClick
End Enum

Public Enum ItemPreviousNextSelectType
	SelectNext
	SelectPrevious
	SelectFirst
End Enum
