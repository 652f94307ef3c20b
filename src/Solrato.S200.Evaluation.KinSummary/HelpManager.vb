''' <summary>
''' Opens a help topic for a form, naming it "KinSummary_" followed by the topic's ToString text, so
''' FileProperties becomes "KinSummary_FileProperties". Any error is shown in the exception dialog
''' instead of being thrown.
''' </summary>
Module HelpManager

#Region "Help Manager Shortcuts"

    Friend Sub ShowHelpTopic(ByVal owner As System.Windows.Forms.Form, ByVal topic As HelpTopic)
        Try
            Solrato.Help.HelpManager.Instance.ShowHelp(owner, System.Windows.Forms.HelpNavigator.Topic, HelpTopicToString(topic))

        Catch exc As Exception
            Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(owner, exc)
        End Try
    End Sub

    Private Function HelpTopicToString(ByVal topic As HelpTopic) As String
        Return "KinSummary_" & topic.ToString()
    End Function

#End Region

End Module
