' Creates the custom report points dialog object, shows it, and answers its help requests by
' opening the matching help topic. EditCustomReportPoints must run before ShowCustomReportPoints,
' since showing uses the instance that call stores.
Imports System.Windows.Forms
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.EvaluationDataManagement.UI
Imports Solrato.ExceptionManagement
Imports Solrato.Help

Public Class CustomReportPointsHandler

#Region "Fields"
  ''' <summary>
  ''' WithEvents makes ShowHelpTopic follow whichever instance is currently assigned here.
  ''' </summary>
  Private WithEvents _customReportPoints As CustomReportPoints
#End Region

  Friend Function EditCustomReportPoints(ByVal dataReader As DataReader, ByVal customRptDataModifier As CustomRptDataModifier, _
                                          ByVal customReportPoints As String) As CustomReportPoints
    _customReportPoints = New CustomReportPoints(dataReader, customRptDataModifier, customReportPoints)
    Return _customReportPoints
  End Function

  Friend Function ShowCustomReportPoints(ByVal parent As Form, ByRef removeEvaluationItems As Boolean) As Boolean
    Return _customReportPoints.ShowDialog(parent, removeEvaluationItems)
  End Function

  Friend Sub ShowHelpTopic(ByVal owner As Form, ByVal topic As CustomReportPointsHelpTopic, ByVal fromButton As Boolean) Handles _customReportPoints.ShowCustomReportPointsHelpTopic

    Try
      HelpManager.Instance.ShowHelp(owner, HelpNavigator.Topic, HelpTopicToString(topic))
    Catch ex As Exception
      ' A help failure is shown to the user instead of propagating out of the dialog's event.
      ExceptionManager.Instance.ShowDialog(owner, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Creates a help rule string from the CustomReportPointsHelpTopic object.
  ''' </summary>
  ''' <param name="topic">The CustomReportPointsHelpTopic object.</param>
  ''' <returns>A string containing the help rule.</returns>
  Friend Shared Function HelpTopicToString(ByVal topic As CustomReportPointsHelpTopic) As String
    ' The topic's enum name with a fixed prefix, e.g. a member named Overview gives
    ' "DataManagement_Overview".
    Return "DataManagement_" & topic.ToString()
  End Function
End Class
