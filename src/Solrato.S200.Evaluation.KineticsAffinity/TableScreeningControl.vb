' Wraps an inner table view of model fits: it passes data, columns and view mode down to that view
' and re-raises the view's events with this control as sender. Setting Settings, KinData or
' Columns re-selects the current fit row. KinData and Columns also rebuild the inner view's
' columns and data before that re-selection. If the view mode is 0 when the control loads, context
' menu items are added that set a status on every selected fit, refresh the view and raise
' SelectionHasChangedStatus.
Imports Solrato.ExceptionManagement
Partial Friend Class TableScreeningControl
    Inherits UserControl

    Public Event RowExcluded As EventHandler(Of ModelFitEventArgs)
    Public Event RowIncluded As EventHandler(Of ModelFitEventArgs)
    Public Event NewArrangeOrder As EventHandler
    Public Event SelectionCleared As EventHandler
    Public Event CurrentRowMoved As EventHandler(Of ModelFitEventArgs)
    Public Event SelectionChanged As EventHandler(Of ItemsChangedEventArgs)
    Public Event RowViewDetails As EventHandler(Of ModelFitEventArgs)
    Public Event SelectionHasChangedStatus As EventHandler(Of SelectionEventArgs(Of FitStatus))
    Public Event AnnotationsChanged As EventHandler(Of ItemsChangedEventArgs)

    ''' <summary>
    ''' The setter leads through InitializeTableView to UpdateCurrent, which does nothing while
    ''' Settings is Nothing, so assigning Nothing leaves the current selection as it was.
    ''' </summary>
    Public Property Settings() As ThumbnailSettings
        Get
            Return _settings
        End Get
        Set(ByVal value As ThumbnailSettings)
            _settings = value
            InitializeTableView()
        End Set
    End Property
    Private _settings As ThumbnailSettings

    Public Property ViewMode() As ScreeningViewMode
        Get
            Return _tableView.ViewMode
        End Get
        Set(ByVal value As ScreeningViewMode)
            _tableView.ViewMode = value
        End Set
    End Property


    ''' <summary>
    ''' The setter assigns the data, rebuilds columns and rows, and only then re-selects the current
    ''' fit, so the selection is applied to the rebuilt rows.
    ''' </summary>
    Public Property KinData() As IKineticData
        Get
            Return _tableView.KinData
        End Get
        Set(ByVal value As IKineticData)
            _tableView.KinData = value
            _tableView.UpdateColumnsAndData()
            InitializeTableView()
        End Set
    End Property

    Public Property Columns() As ColumnDefinitionList
        Get
            Return _tableView.Columns
        End Get
        Set(ByVal value As ColumnDefinitionList)
            ' Uses the same order as KinData: assign, rebuild columns and data, then re-select the
            ' current fit row.
            _tableView.Columns = value
            _tableView.UpdateColumnsAndData()
            InitializeTableView()
        End Set
    End Property

    Public Property Mode() As EnumsAndHelp.KineticsAffinityMode = EnumsAndHelp.KineticsAffinityMode.Undefined

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Does nothing when KinData is Nothing, holds no fits, or Settings is Nothing. Otherwise the
    ''' table selects the row of KinData.Current.
    ''' </summary>
    Public Sub UpdateCurrent()
        ' Select the current fit row
        If Not KinData Is Nothing AndAlso KinData.ModelFitCount > 0 AndAlso Not Settings Is Nothing Then
            _tableView.SelectFitRow(KinData.Current)
        End If
    End Sub
    ''' <summary>
    ''' Uses the same guard as UpdateCurrent. A Nothing Selection is passed as an empty array, so
    ''' the table ends up with no selected rows instead of keeping its old ones.
    ''' </summary>
    Public Sub UpdateSelection()
        ' Select the entire selection
        If Not KinData Is Nothing AndAlso KinData.ModelFitCount > 0 AndAlso Not Settings Is Nothing Then
            If Not KinData.Selection Is Nothing Then
                _tableView.SelectFitRows(KinData.Selection)
            Else
                _tableView.SelectFitRows(Enumerable.Empty(Of ModelFit).ToArray)
            End If
        End If
    End Sub
    Public Sub UpdateColumnsAndData()
        _tableView.UpdateColumnsAndData()
    End Sub
    ''' <summary>
    ''' Tells the inner view that the kinetic data changed, passing False, before redrawing it.
    ''' UpdateStatusOfSelection relies on this so that changed fit statuses show up.
    ''' </summary>
    Public Sub UpdateView()
        _tableView.KineticDataUpdated(False)
        _tableView.UpdateView()
    End Sub
    Public Sub UpdateColumns()
        _tableView.UpdateColumns()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Compares the view mode with its zero value. The status menu items are added only in that
        ' mode, once for each load.
        If ViewMode = 0 Then
            AddTableCustomMenuItems(_tableView)
        End If
    End Sub
    Private Sub InitializeTableView()
        UpdateCurrent()
    End Sub

#Region "Handling Context Menu"
    ''' <summary>
    ''' Adds four status items between two separators. Each handler ignores its sender and arguments
    ''' and passes a new SelectionEventArgs that carries only the target FitStatus.
    ''' </summary>
    Private Sub AddTableCustomMenuItems(ByVal selectionView As SelectionViewUserControl)

        selectionView.AddSeparator()

        ' Reject
        Dim rejectSelectedModels As New Solrato.S200.SharedModules.CustomMenuStripItem( _
                                "Set Selection To Rejected", _
                                My.Resources.Disable, _
                                Sub(p, e) UpdateStatusOfSelection(Me, New SelectionEventArgs(Of FitStatus)(FitStatus.Rejected)))
        selectionView.AddCustomMenu(rejectSelectedModels)

        ' Flag
        Dim flagSelectedModels As New Solrato.S200.SharedModules.CustomMenuStripItem( _
                                "Set Selection To Flagged", _
                                My.Resources.Flag, _
                                Sub(p, e) UpdateStatusOfSelection(Me, New SelectionEventArgs(Of FitStatus)(FitStatus.Flagged)))
        selectionView.AddCustomMenu(flagSelectedModels)

        ' Accept
        Dim acceptSelectedModels As New Solrato.S200.SharedModules.CustomMenuStripItem( _
                                "Set Selection To Accepted", _
                                My.Resources.AllAnnotations_Complete, _
                                Sub(p, e) UpdateStatusOfSelection(Me, New SelectionEventArgs(Of FitStatus)(FitStatus.Accepted)))
        selectionView.AddCustomMenu(acceptSelectedModels)

        ' Clear
        Dim clearSelectedModels As New Solrato.S200.SharedModules.CustomMenuStripItem( _
                                "Clear Status For Selection", _
                                My.Resources.NoFlag, _
                                Sub(p, e) UpdateStatusOfSelection(Me, New SelectionEventArgs(Of FitStatus)(FitStatus.Cleared)))
        selectionView.AddCustomMenu(clearSelectedModels)

        selectionView.AddSeparator()
    End Sub

    ''' <summary>
    ''' Reads KinData.Selection, so KinData must not be Nothing here. If Selection is Nothing,
    ''' nothing changes and no event is raised. For example, with three selected fits where one has
    ''' no results, choosing Accepted changes two of them, while Rejected changes all three. In both
    ''' cases the view is refreshed once and the event is raised once.
    ''' </summary>
    Private Sub UpdateStatusOfSelection(ByVal sender As Object, ByVal newStatus As SelectionEventArgs(Of FitStatus))

        If Not KinData.Selection Is Nothing Then
            For Each f As ModelFit In KinData.Selection()
                ' It's possible to reject and flag a model that have no results (does not fit) 
                ' but its not possible to accept a model that do not producing a result. In that case no change.
                If (f.HasResults OrElse (newStatus.Data <> FitStatus.Accepted)) Then
                    f.ChangeFitStatus(newStatus.Data)
                End If
            Next
            ' The view is refreshed before the event is raised, so subscribers that react to the
            ' new status see the updated rows.
            UpdateView()
            RaiseEvent SelectionHasChangedStatus(Me, newStatus)
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Each forwarding handler below follows this pattern. It re-raises the inner event with this
    ''' control as sender and the same arguments object. Any exception thrown by a subscriber is
    ''' shown in a dialog owned by this control's form and is not passed back into the inner view.
    ''' </summary>
    Private Sub _tableView_NewArrangeOrder(ByVal sender As Object, ByVal e As EventArgs) Handles _tableView.NewArrangeOrder
        Try
            RaiseEvent NewArrangeOrder(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _tableView_RowExcluded(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _tableView.RowExcluded
        Try
            RaiseEvent RowExcluded(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _tableView_RowIncluded(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _tableView.RowIncluded
        Try
            RaiseEvent RowIncluded(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moving the current row is forwarded as it is. This control does not update KinData.Current
    ''' itself.
    ''' </summary>
    Private Sub _tableView_CurrentRowMoved(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _tableView.CurrentRowMoved
        Try
            RaiseEvent CurrentRowMoved(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _tableView_SelectionChanged(ByVal sender As Object, ByVal e As ItemsChangedEventArgs) Handles _tableView.SelectionChanged
        Try
            RaiseEvent SelectionChanged(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _tableView_RowViewDetails(ByVal sender As Object, ByVal e As ModelFitEventArgs) Handles _tableView.RowViewDetails
        Try
            RaiseEvent RowViewDetails(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _tableView_SelectionCleared(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tableView.SelectionCleared
        Try
            RaiseEvent SelectionCleared(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub


    ''' <summary>
    ''' Annotation changes from the table are forwarded with the same ItemsChangedEventArgs
    ''' instance. The same exception dialog is shown if a subscriber throws.
    ''' </summary>
    Private Sub _tableView_AnnotationsChanged(ByVal sender As Object, ByVal e As ItemsChangedEventArgs) Handles _tableView.AnnotationsChanged
        Try
            RaiseEvent AnnotationsChanged(Me, e)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub
End Class
