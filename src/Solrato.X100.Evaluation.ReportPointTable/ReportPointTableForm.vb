Option Strict On
Option Explicit On 

Imports Solrato.ExceptionManagement
Imports Solrato.X100.Evaluation.Shared

''' <summary>
''' Class for the GUI of the report point table
''' contains the report point table User control in which data is presented
''' </summary>
Public Class ReportPointTableForm

    '----------------------------------
    ' TYPES
    '----------------------------------

    ' note that data type is in the name 

    Private WithEvents _reportPointTableInstance As ReportPointTable

    ''' <summary>
    ''' Declared WithEvents so the dialog's help request is handled. Each click creates a new
    ''' dialog, and reassigning the field moves the handler to that dialog.
    ''' </summary>
    Private WithEvents _tableColumnsDialog As TableColumnsDialog
    '----------------------------------
    ' METHODS
    '----------------------------------

    ''' <summary>
    ''' default constructor must be public
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' put here to get the design view in the form editor to work 
        InitializeComponent()
    End Sub

    'Public Initialize function
    Friend Sub Initialize(ByVal reportPointTableInstance As ReportPointTable, ByVal name As String)


        ' Assigning the WithEvents field hooks OnShow and OnCloseWindow. Initialize must run
        ' before the window is shown or the evaluation properties are read, because they
        ' dereference this instance.
        _reportPointTableInstance = reportPointTableInstance  ' datamember - instance to access data from the evaluation manager
        Me.Icon = _reportPointTableInstance.Icon
        Me.Name = name
        Me.Text = name

    End Sub

    Private Sub _reportPointTableInstance_OnShow(ByVal MDIParent As System.Windows.Forms.Form) Handles _reportPointTableInstance.OnShow

        ' Exceptions are shown to the user here instead of escaping the event handler.
        Try
            ' Container Form for Window is set to the calling Parent
            Me.MdiParent = MDIParent

            'help
            ReportPointTable.ShowHelpTopic(Me, Evaluation.ReportPointTable.HelpTopic.ReportPointTable, False)

            ' show Window
            Me.Show()
            Me.Focus()
            'Form.Show() tab will take focus
            'Form.Focus() will set cursor on Active window
            '.Net takes care of it depending on user's clicks 

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try


    End Sub

    Private Sub _reportPointTableInstance_OnCloseWindow _
        () Handles _reportPointTableInstance.OnCloseWindow

        Try
            'close child window
            _dontCloseMdiChild = False
            ' The flag is cleared before Close because Close raises the closing events at
            ' once, so any closing handler that reads it sees False.
            Me.Close()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub

    Private Sub _tableColumnsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _tableColumnsBtn.Click
        Dim ColumnString As String
        Dim ColumnList As New ArrayList
        Dim KeywordByDisplayName As New Hashtable
        Try
            ' Value Grid columns ( user chosen)
            'Display is using the configured keywords to rename
            For Each ColumnString In _reportPointTableInstance.ValueGridColumnListFull
                ' The dialog gets display names, not raw keywords, in the same order as
                ' ValueGridColumnListFull.
                ColumnList.Add(ReportPointTableConfigSettings.GetDisplayName(ColumnString))
                KeywordByDisplayName(ReportPointTableConfigSettings.GetDisplayName(ColumnString)) = ColumnString
            Next

            If _tableColumnsDialog IsNot Nothing Then _tableColumnsDialog.Dispose()
            _tableColumnsDialog = New TableColumnsDialog
            _tableColumnsDialog.ColumnListFull = ColumnList
            _tableColumnsDialog.ColumnListChecked = _reportPointTableInstance.ValueGridColumnListChecked
            ' The dialog is told not to accept a selection with no columns.
            _tableColumnsDialog.AtLeastOneColumnMustBeSelected = True

            'Help
            ReportPointTable.ShowHelpTopic(Me, Evaluation.ReportPointTable.HelpTopic.TableColumns, False)

            ' The help topic is TableColumns only while the modal dialog is open. It is
            ' restored before the result is checked, so a cancel restores it too.
            Dim res As DialogResult = _tableColumnsDialog.ShowDialog(Me)

            'Help
            ReportPointTable.ShowHelpTopic(Me, Evaluation.ReportPointTable.HelpTopic.ReportPointTable, False)

            If res = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            ' Clear empties the existing list object, so any other holder of that list sees it
            ' empty, before the property is pointed at the dialog's list.
            Dim KeywordList As New ArrayList
            For Each ColumnString In _tableColumnsDialog.ColumnListFull
                KeywordList.Add(KeywordByDisplayName(ColumnString))
            Next
            _reportPointTableInstance.ValueGridColumnListFull.Clear()
            ' After the list is replaced, the grid is rebuilt in full and then refilled with
            ' data.
            _reportPointTableInstance.ValueGridColumnListFull = KeywordList

            'Call _reportPointTableInstance function InitiateReportPointGrid (forceFullRefresh = true)
            _reportPointTableInstance.InitiateReportPointGrid(True)

            'refresh with data if necessary
            _reportPointTableInstance.UpdateResultForm("", Nothing, Nothing)

        Catch ex As Exception
            ' Unlike the other handlers, this one makes ParentForm the owner of the error
            ' dialog, not this window.
            ExceptionManager.Instance.ShowDialog(Me.ParentForm, ex)
        End Try

    End Sub

    Private Sub _tableColumnsDialog_ShowTableColumnsHelpTopic(ByVal helpTopic As [Shared].HelpTopic) Handles _tableColumnsDialog.ShowTableColumnsHelpTopic
        Try
            ReportPointTable.ShowHelpTopic(Me, Evaluation.ReportPointTable.HelpTopic.TableColumns, True)

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try

    End Sub
    '----------------------------------------------------------------------------------------------------------------
    'Implement abstract base class methods
    '------------------------------------------------------------------------------------------------------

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

    Public Overrides ReadOnly Property HelpTopic() As String
        Get
            ' Both help properties yield "ReportPointTable_ReportPointTable", so renaming the
            ' enum member changes this string.
            Return "ReportPointTable_" & Evaluation.ReportPointTable.HelpTopic.ReportPointTable.ToString
        End Get
    End Property

    Public Overrides ReadOnly Property TutorialHelpTopic() As String
        Get
            Return "ReportPointTable_" & Evaluation.ReportPointTable.HelpTopic.ReportPointTable.ToString
        End Get
    End Property

End Class
