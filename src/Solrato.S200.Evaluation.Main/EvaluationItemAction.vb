''' <summary>
''' Names the actions that can be applied to a single evaluation item: show, edit, delete, create or
''' rename.
''' </summary>
Friend Enum EvaluationItemAction
	ShowItem
	EditItem
	DeleteItem
	CreateItem
	RenameItem
End Enum
