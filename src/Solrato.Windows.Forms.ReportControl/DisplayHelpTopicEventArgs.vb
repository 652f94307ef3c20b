' Carries the form and the help button that was pressed when a help topic should be shown. The
' Friend constructor means only this assembly creates it, and both values are read-only
' afterwards.
Imports Solrato.Framework
Imports Solrato.Windows.Forms.ReportControl.Designer
Imports System.Drawing.Printing


#Region "EventArgs for events"

Public Class DisplayHelpTopicEventArgs
    Inherits EventArgs
    Friend Sub New(ByVal parent As System.Windows.Forms.Form, ByVal helpButton As HelpButtons)
        Me._parent = parent
        Me._helpButton = helpButton

    End Sub

    Public ReadOnly Property HelpButton() As HelpButtons
        Get
            Return Me._helpButton
        End Get
    End Property

    Public ReadOnly Property Form() As System.Windows.Forms.Form
        Get
            Return Me._parent
        End Get
    End Property
    Private _helpButton As HelpButtons
    Private _parent As System.Windows.Forms.Form
End Class 'End of class DisplayHelpTopicEventArgs 


#End Region 'EventArgs for events
