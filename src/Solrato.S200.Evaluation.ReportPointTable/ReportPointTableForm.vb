' MDI child window that displays a report point table and lets the user choose its columns.
' Initialize must run before anything else, because the show and close events of the report point
' table instance drive the window: showing attaches it to an MDI parent, and closing shuts it. The
' column button turns keys into display names, opens a column dialog, maps the chosen names back
' to keys and rebuilds the grid. RemoveHandlers detaches both events and closes the instance's
' view.
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.ExceptionManagement
Imports System.Windows.Forms

Public Class ReportPointTableForm
    Inherits Solrato.S200.Evaluation.EvaluationManagement.MDIChildBaseForm

#Region " Fields "
    Private _reportPointTableInstance As ReportPointTable
    Private WithEvents _tableColumnsDialog As TableColumnsDialog
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Initializes the graphics and data for this control
    ''' </summary>
    ''' <param name="reportPointTableInstance"></param>
    ''' <param name="name"></param>
    Friend Sub Initialize(ByVal reportPointTableInstance As ReportPointTable, ByVal name As String)
        _reportPointTableInstance = reportPointTableInstance

        ' These subscriptions are undone in RemoveHandlers; both must stay paired, or the instance
        ' keeps calling into a closed form.
        AddHandler _reportPointTableInstance.OnShow, AddressOf _reportPointTableInstance_OnShow
        AddHandler _reportPointTableInstance.OnCloseWindow, AddressOf _reportPointTableInstance_OnCloseWindow

        Me.Icon = _reportPointTableInstance.Icon
        Me.Name = name
        Text = name

    End Sub

#Region "Event Handlers"
    Private Sub _reportPointTableInstance_OnShow(ByVal mdiParentForm As System.Windows.Forms.Form)

        Me.MdiParent = mdiParentForm
        Me.Show()
        Me.Focus()

    End Sub


    Private Sub _reportPointTableInstance_OnCloseWindow()
        ' The base form's _dontCloseMdiChild flag is cleared before Close when the instance itself
        ' asks for the window to close.
        _dontCloseMdiChild = False
        Me.Close()
    End Sub

Private Sub _tableColumnsBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _tableColumnsBtn.Click

Dim columnDisplayName As String
Dim fullDisplayColumns As New ArrayList()
Dim fullKeyColumns As New ArrayList()
Dim selectedKeyColumns As New ArrayList()
' The cursor is restored in Finally, so this also happens on cancel and on error.
Dim cursorBak As Cursor = Parent.Cursor

Try
' fullDisplayColumns and fullKeyColumns are filled in step, so the same index links a display name
' to its key.
For Each key As String In _reportPointTableInstance.ValueGridColumnListFull
	columnDisplayName = ReportPointTableConfigSettings.GetDisplayName(key)
	fullDisplayColumns.Add(columnDisplayName)
	fullKeyColumns.Add(key)
Next

' A new dialog is made on each click and disposed in Finally. It is held WithEvents so its help
' request reaches the handler below.
_tableColumnsDialog = New TableColumnsDialog(False)

_tableColumnsDialog.ColumnListFull = fullDisplayColumns
_tableColumnsDialog.ColumnListChecked = _reportPointTableInstance.ValueGridColumnListChecked
_tableColumnsDialog.AtLeastOneColumnMustBeSelected = True

' Return still runs Finally, so a cancelled dialog is disposed and the cursor stays as it was.
If _tableColumnsDialog.ShowDialog(Me) = DialogResult.Cancel Then
	Return
End If
Parent.Cursor = Cursors.WaitCursor
' Clear empties the old list object itself, so any other holder of that reference
' sees it empty.
' The dialog returns display names; map them back to the keys in the returned order.
For Each displayName As String In _tableColumnsDialog.ColumnListFull
	' For example, keys {"A","B"} with display names {"Alpha","B"} and a dialog result of
	' {"B","Alpha"} give {"B","A"}. If two keys share a display name, IndexOf finds only the first
	' one.
	selectedKeyColumns.Add(fullKeyColumns(fullDisplayColumns.IndexOf(displayName)))
Next
_reportPointTableInstance.ValueGridColumnListFull.Clear()
_reportPointTableInstance.ValueGridColumnListFull = selectedKeyColumns
' Initiate grid
_reportPointTableInstance.InitiateReportPointGrid(True)
_reportPointTableInstance.UpdateResultForm("", Nothing, Nothing)
Catch ex As Exception
' Any failure here is shown to the user in a dialog owned by the parent form and is not rethrown.
ExceptionManager.Instance.ShowDialog(ParentForm, ex)
Finally
' The check is needed because an exception in the key loop leaves the dialog unset.
If (Not _tableColumnsDialog Is Nothing) Then
	_tableColumnsDialog.Dispose()
	_tableColumnsDialog = Nothing
End If

Parent.Cursor = cursorBak

End Try
End Sub

    ''' <summary>
    ''' The topic the dialog passes in is ignored, and the TableColumns topic is always shown.
    ''' </summary>
    Private Sub _tableColumnsDialog_ShowTableColumnsHelpTopic(ByVal helpTopic As Solrato.S200.Evaluation.Shared.HelpTopic) Handles _tableColumnsDialog.ShowTableColumnsHelpTopic
        ReportPointTable.ShowHelpTopic(Me, Solrato.S200.Evaluation.ReportPointTable.HelpTopic.TableColumns)
    End Sub


#End Region '.Event Handlers

#Region " Public Properties "
    Public Overrides ReadOnly Property EvaluationItemName() As String
        Get
            Return _reportPointTableInstance.Name
        End Get
    End Property

    Public Overrides ReadOnly Property EvaluationItemClassDisplayName() As String
        Get
            Return _reportPointTableInstance.ClassDisplayName
        End Get
    End Property

''' <summary>
''' Gets the help topic of the form.
''' </summary>
Public Overrides ReadOnly Property HelpTopic() As String
        Get
' Enum ToString gives the member name, so this yields "ReportPointTable_ReportPointTable".
Return "ReportPointTable_" + Solrato.S200.Evaluation.ReportPointTable.HelpTopic.ReportPointTable.ToString()
        End Get
    End Property
#End Region

#Region "IFloatableChildFormHost"
    Protected Overrides Sub RemoveHandlers()
        RemoveHandler _reportPointTableInstance.OnShow, AddressOf _reportPointTableInstance_OnShow
        RemoveHandler _reportPointTableInstance.OnCloseWindow, AddressOf _reportPointTableInstance_OnCloseWindow

        _reportPointTableInstance.CloseView()

    End Sub

#End Region

#Region "Public methods"

    ''' <summary>
    ''' Lets the owning code turn the column selection button on or off.
    ''' </summary>
    Public Sub EnableColloumSelectionButton(ByVal isEnabled As Boolean)
        _tableColumnsBtn.Enabled = isEnabled
    End Sub
#End Region

End Class
