' Hosts an embedded screening control in a dialog. Most of the control's data and settings are
' exposed as pass-through properties, and its results and print events are re-raised to the form's
' own subscribers. The Finish and Cancel buttons only set DialogResult. OnClosing then asks for
' confirmation whenever the result is not OK. On first activation the form warns if any model fit
' still needs Control Rmax values.
Imports System
Imports System.ComponentModel
Imports System.Linq
Imports Solrato.ExceptionManagement
Imports Solrato.S200.Evaluation.Shared

Friend Class MainScreeningForm

#Region "Events"
    ''' <summary>
    ''' Re-raised with the form as sender and the embedded control's event args unchanged.
    ''' </summary>
    Public Event ShowResultsDialog As EventHandler(Of ModelFitEventArgs)
    ''' <summary>
    ''' Its args carry this instance in Form, so a handler reaches the form without inspecting
    ''' sender.
    ''' </summary>
    Public Event PrintRequested As EventHandler(Of ActiveMainScreeningFormEventArgs)
#End Region

#Region "Fields"
    ''' <summary>
    ''' Only chooses the wording of the cancel prompt in OnClosing: an edit warns that changes will
    ''' be lost, and a new item warns that it will not be created.
    ''' </summary>
    Private _IsEdit As Boolean
    Private _ScreeningSettings As ScreeningSettings
    Private _IgnoreEvents As Boolean
#End Region

#Region "Properties"
    ''' <summary>
    ''' Like the other pass-through properties, this keeps nothing on the form. Reads and writes go
    ''' straight to the embedded control.
    ''' </summary>
    Public Property Settings() As ThumbnailSettings
        Get
            Return Me._screeningControl.Settings
        End Get
        Set(ByVal value As ThumbnailSettings)
            Me._screeningControl.Settings = value
        End Set
    End Property

    Public Property KinData() As IKineticData
        Get
            Return Me._screeningControl.KinData
        End Get
        Set(ByVal value As IKineticData)
            Me._screeningControl.KinData = value
        End Set
    End Property

    Public Property Columns() As ColumnDefinitionList
        Get
            Return Me._screeningControl.Columns
        End Get
        Set(ByVal value As ColumnDefinitionList)
            Me._screeningControl.Columns = value
        End Set
    End Property

    Public Property AdjustmentSettings() As IAdjustmentSettings
        Get
            Return Me._screeningControl.AdjustmentSettings
        End Get
        Set(ByVal value As IAdjustmentSettings)
            Me._screeningControl.AdjustmentSettings = value
        End Set
    End Property

    Public Property MainScreeningFormSettings() As MainScreeningFormSettings
        Get
            Return Me._screeningControl.MainScreeningFormSettings
        End Get
        Set(ByVal value As MainScreeningFormSettings)
            Me._screeningControl.MainScreeningFormSettings = value
        End Set
    End Property

    Public Property Mode() As EnumsAndHelp.KineticsAffinityMode
        Get
            Return Me._screeningControl.Mode
        End Get
        Set(ByVal value As EnumsAndHelp.KineticsAffinityMode)
            Me._screeningControl.Mode = value
        End Set
    End Property

    Public Property IsEdit() As Boolean
        Get
            Return Me._IsEdit
        End Get
        Set(ByVal value As Boolean)
            Me._IsEdit = value
        End Set
    End Property

    Public Property CreatedByPublishedMethod() As Boolean
        Get
            Return Me._screeningControl.CreatedByPublishedMethod
        End Get
        Set(ByVal value As Boolean)
            Me._screeningControl.CreatedByPublishedMethod = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the pass-through properties, this value is held only on the form and is not handed to
    ''' the embedded control here.
    ''' </summary>
    Public Property ScreeningSettings() As ScreeningSettings
        Get
            Return _ScreeningSettings
        End Get
        Set(ByVal value As ScreeningSettings)
            _ScreeningSettings = value
        End Set
    End Property

    Private Property IgnoreEvents() As Boolean
        Get
            Return Me._IgnoreEvents
        End Get
        Set(ByVal value As Boolean)
            Me._IgnoreEvents = value
        End Set
    End Property
#End Region

#Region "Methods"
    Public Sub New()
        Me.IsEdit = False
        Me.IgnoreEvents = False

        Me.InitializeComponent()
    End Sub

    Public Sub SetSplitter()
        Me._screeningControl.SetSplitter()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Double buffering, with all painting done in WM_PAINT, is enabled after the base load to
        ' reduce flicker on repaint.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or  _
                    ControlStyles.DoubleBuffer, True)
    End Sub

    ''' <summary>
    ''' On first activation, reminds the user to enter Control Rmax values in the Fit Settings dialog
    ''' when a curve set needs them.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        MyBase.OnActivated(e)
        ' A VB Static local in an instance method is kept per form instance. The reminder
        ' therefore shows at most once per form, not on every reactivation.
        Static firstTime As Boolean = True
        If firstTime Then
            firstTime = False
            ' A fit needs the reminder when its model uses a constant Rmax and the expression is
            ' null or empty.
            Dim rmaxNeeded As Func(Of ModelFit, Boolean) = _
                Function(m As ModelFit) m.ModelBase.HasConstRmax AndAlso String.IsNullOrEmpty(m.ModelBase.ConstRmaxExpression)
            ' Any stops at the first matching fit. An empty ModelFits list shows no message.
            If Me.KinData.ModelFits.Any(rmaxNeeded) Then
                Util.EvalMessageBox(Me, "Use the Fit Settings dialog to enter Control Rmax values for the curve sets before performing a fit.", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        If e Is Nothing Then
            Throw New ArgumentNullException("e")
        End If

        ' Only an OK result closes without a question. Closing with Cancel, from the title bar or
        ' any other way goes through the prompt.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            e.Cancel = False
        Else
            Dim msg As String = _
                If(Me.IsEdit, _
                "Do you really want to cancel? Any changes you have made will be lost.", _
                "Do you really want to cancel? The evaluation item will not be created.")
            ' Yes records Cancel so the caller sees a cancelled dialog. No keeps the form open.
            If Util.EvalMessageBox(msg, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        End If

        ' The base call comes last, so Closing subscribers see the Cancel decision already made
        ' here.
        MyBase.OnClosing(e)
    End Sub

    Private Sub _helpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _helpButton.Click
        Try
            KineticsAffinity.ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.ScreeningEdit)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _finishButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _finishButton.Click
        Try
            ' Setting DialogResult on a modal form starts the close, which runs OnClosing with an
            ' OK result.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _cancelButton.Click
        Try
            ' This still reaches the confirmation in OnClosing, because Cancel is not OK.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Public Sub ShowResultsDialogHandler(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _screeningControl.ShowResultsDialog
        Try
            ' Subscribers run synchronously inside RaiseEvent. An exception from any of them lands
            ' in this Catch and is shown in a dialog instead of reaching the control.
            RaiseEvent ShowResultsDialog(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub MainScreeningForm_PrintRequested(ByVal sender As Object, ByVal e As EventArgs) Handles _screeningControl.PrintRequested
        Try
            ' The control's plain EventArgs is replaced by args that carry this form.
            RaiseEvent PrintRequested(Me, New ActiveMainScreeningFormEventArgs(Me))
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
#End Region
End Class

Friend Class ActiveMainScreeningFormEventArgs
    Inherits EventArgs

#Region "Fields"
    ''' <summary>
    ''' Set once by the constructor, then read by print handlers to reach the requesting form.
    ''' </summary>
    Public Form As MainScreeningForm
#End Region

#Region "Methods"
    Public Sub New(ByVal form As MainScreeningForm)
        Me.Form = form
    End Sub
#End Region
End Class

''' <summary>
''' This class is a subclass of System.EventArgs used to pass a ScreeningResultsForm
''' </summary>
''' <remarks>
''' Created on 3/5/2008 To allow access to the ScreeningResultsForm when PrintRequested
''' event is fired in cases where an event handler can't otherwise easily determine
''' the currently active form.
''' </remarks>
Friend Class ActiveScreeningResultsFormEventArgs
    Inherits EventArgs

#Region "Fields"
    Public Form As ScreeningResultsForm
#End Region

#Region "Methods"
    Public Sub New(ByVal form As ScreeningResultsForm)
        Me.Form = form
    End Sub
#End Region
End Class
