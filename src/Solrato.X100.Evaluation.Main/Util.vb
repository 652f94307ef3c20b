Friend Enum EvaluationItemAction
	ShowItem
	EditItem
	DeleteItem
	CreateItem
	RenameItem
End Enum

Friend Enum EvaluationItemSelection
	None
	Current
	Selection
	All
End Enum

Friend Module Util

	''' <summary>
	''' Values to select the output in a printer device (E.g. File)
	''' </summary>
	Friend Enum Export
		Excel
		XML
		RptTable
	End Enum

	''' <summary>
	''' HelpTopic names are in curly brackets of this string resource
	''' </summary>
	Friend Enum HelpTopic
		Open_run
		Append_run
		FileProperties
		Preferences
		Print
		Welcome
	End Enum

	''' <summary>
	''' Help errors are shown in a dialog, not thrown.
	''' </summary>
	Friend Sub ShowHelpTopic(ByVal owner As System.Windows.Forms.Form, ByVal topic As HelpTopic)
		Try
			' Topic ID is "Main_" plus the member name, e.g. HelpTopic.Open_run gives
			' "Main_Open_run"; renaming a member changes which topic opens.
			Help.HelpManager.Instance.ShowHelp(owner, System.Windows.Forms.HelpNavigator.Topic, "Main_" + topic.ToString)
		Catch ex As Exception
			ExceptionManagement.ExceptionManager.Instance.ShowDialog(owner, ex)
		End Try
	End Sub

End Module
