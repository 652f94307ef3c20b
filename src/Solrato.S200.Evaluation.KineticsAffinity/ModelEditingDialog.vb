' Declares the state and controls of a closeable dialog form, along with how it is built and torn
' down. Instance fields hold a template parameter list, report parameter names, used model names,
' an original name, mode flags, an expression, interaction and reactant lists, three artefact
' items and a selected reactant. Fixed constants give grid column and tab indices. The constructor
' creates the WithEvents controls through InitializeComponent, and Dispose frees the components
' container before the base form cleans up.
Imports Solrato.S200.SharedModules.DataTypes

Imports Syncfusion.Windows.Forms.Grid
Imports System.Collections
Imports Solrato.X100.SharedModules.Grid
Imports Syncfusion.Grid
Imports Solrato.Windows.Forms.InputControls
Imports System.Windows.Forms
Imports Solrato.S200.Evaluation.EvaluationManagement.Transport
Imports Solrato.S200.Evaluation.KineticsAffinity.EnumsAndHelp
Imports Solrato.Framework
Imports Solrato.S200.Evaluation.EvaluationManagement

''' <summary>
''' UI for defining a new Kinetics or Affinity model
''' </summary>
Partial Friend Class ModelEditingDialog
    Inherits Solrato.Windows.Forms.CloseableBaseForm

#Region "Member variables"
    Private _parameters As TemplateParameterListItem
    Private _reportParameters As System.Collections.Specialized.StringCollection
    Private _parameterGridWrapper As GridWrapper
    Private _reportGridWrapper As GridWrapper
    Private _mode As KineticsAffinityMode
    Private _new As Boolean
    Private _usedModelNames As System.Collections.Specialized.StringCollection
    Private _originalName As String
    Private _editingMode As ModelEditingMode
    Private _asTemplate As Boolean
    Private _expression As String
    Private _interactions As ArrayList
    Private _reactants As ArrayList
    Private _bulk1 As ArtefactItem
    Private _bulk2 As ArtefactItem
    Private _drift As ArtefactItem
    Private _selectedReactant As ReactantItem
    Private _autoDefineParameters As Boolean
    Private Const _COL_NAME As Integer = 1
    Private Const _COL_VALUE As Integer = 2
    ''' <summary>
    ''' _COL_FIT has index 2, the same as _COL_VALUE, so the two constants can never address
    ''' different columns of the same grid.
    ''' </summary>
    Private Const _COL_FIT As Integer = 2
    Private Const _COL_INIT_VAL_ATTACH_TO As Integer = 3
    Private Const _COL_NEGATIVE As Integer = 4
    Private Const _COL_DESCRIPTION As Integer = 5

    ''' <summary>
    ''' Positions in a TabControl's page collection, where index 0 is the first page and index 1 the
    ''' second.
    ''' </summary>
    Private Const _TAB_INTERACTION As Integer = 0
    Private Const _TAB_PARAMETERS As Integer = 1

    ''' <summary>
    ''' Literal role labels; any text compared against them must match exactly, including case under
    ''' ordinary string comparison.
    ''' </summary>
    Private Const _ANALYTE As String = "Analyte"
    Private Const _LIGAND As String = "Ligand"
    Private Const _COMPLEX As String = "Complex"
#End Region

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These fields stay Nothing until InitializeComponent assigns them; WithEvents lets Handles
    ''' clauses in the class attach to their events.
    ''' </summary>
    Friend WithEvents _formulaGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _topPanel As System.Windows.Forms.Panel
    Friend WithEvents _descriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _descriptionLabel As System.Windows.Forms.Label
    Friend WithEvents _modelNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _nameLabel As System.Windows.Forms.Label
    Friend WithEvents _formulaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _independentVariableLabel As System.Windows.Forms.Label
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _reactionGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _reactionHeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents _tabControl As System.Windows.Forms.TabControl
    Friend WithEvents _interactionTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _parametersTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _bulkAndDriftGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _analytePanel As System.Windows.Forms.Panel
    Friend WithEvents _analyteCategoryLabel As System.Windows.Forms.Label
    Friend WithEvents _analyteLabel As System.Windows.Forms.Label
    Friend WithEvents _concentrationLabel As System.Windows.Forms.Label
    Friend WithEvents _massTransferCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _ligandPanel As System.Windows.Forms.Panel
    Friend WithEvents _massTransferTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _concentrationTextBox As System.Windows.Forms.TextBox

    ''' <summary>
    ''' InitializeComponent has to run first, because code that touches a control field before then
    ''' finds Nothing and throws.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit dispose; when disposing is False (a
        ' finalizer call) other managed objects may already be collected, so they are left alone.
        If disposing Then
            ' The container can be Nothing when nothing was placed in it, which is why the check
            ' comes before the Dispose call.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If

        End If
        ' The base call runs on both paths so the form always frees its own handle and resources.
        MyBase.Dispose(disposing)
    End Sub

End Class
