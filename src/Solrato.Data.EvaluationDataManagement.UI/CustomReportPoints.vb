''' <summary>
''' Binds a custom report point settings collection to a data reader and modifier. The constructor
''' loads configuration and parses any saved settings text. The ShowDialog overloads pass all three
''' to a list dialog, and GetSettings serializes the collection back to text.
''' DeleteAllCustomReportPoints removes each point through its own item before emptying the
''' collection. Help requests from inside are raised to callers as an event.
''' </summary>
Public Class CustomReportPoints
	Private _dataReader As DataReader
    Private _dataModifier As CustomRptDataModifier
	Private _customRptSettings As CustomRptSettingsCollection

	Public Event ShowCustomReportPointsHelpTopic(ByVal owner As Form, ByVal helpTopic As CustomReportPointsHelpTopic, ByVal fromButton As Boolean)

    Public Sub New(ByVal dataReader As DataReader, ByVal dataModifier As CustomRptDataModifier, ByVal customRptSettings As String)
        _dataReader = dataReader
        _dataModifier = dataModifier

        CustomReportPointConfigSettings.Initialize()

        _customRptSettings = New CustomRptSettingsCollection()
        ' An empty string skips parsing, so the collection simply starts empty.
        If (customRptSettings <> "") Then
            _customRptSettings.Open(customRptSettings, _dataReader)
        End If
    End Sub

	Public Function ShowDialog(ByVal owner As Form, ByVal warningMessage As String) As Boolean
		Dim customPointListDlg As New CustomRptListDialog()
		Return customPointListDlg.DoModal(owner, Me, _dataReader, _dataModifier, _customRptSettings, warningMessage)
	End Function

    ''' <summary>
    ''' The S200 form: changed tells whether report points were added, edited or removed.
    ''' </summary>
    Public Function ShowDialog(ByVal owner As Form, ByRef changed As Boolean) As Boolean
        ' The dialog's result is both stored in changed and returned, so the two values always
        ' match.
        changed = ShowDialog(owner, "")
        Return changed
    End Function

    Friend Sub ShowHelpTopic(ByVal owner As Form, ByVal helpTopic As CustomReportPointsHelpTopic, ByVal fromButton As Boolean)
        RaiseEvent ShowCustomReportPointsHelpTopic(owner, helpTopic, fromButton)
    End Sub

	Public Function GetSettings() As String
		Return _customRptSettings.Save()
	End Function

    Public Function DeleteAllCustomReportPoints() As Boolean
        Dim RemovedCustomRptNames As New System.Collections.Generic.List(Of CustomRptSettingsItem)

        For Each settingsItem As CustomRptSettingsItem In _customRptSettings
            settingsItem.RemoveCustomRpt(_dataReader, _dataModifier)
        Next

        ' Clearing only after the loop keeps the list unchanged while For Each is enumerating it.
        _customRptSettings.Clear()
        Return True

    End Function

End Class
