' Shows the fitted results of one CalibrationFreeConc evaluation in a concentration fit control
' hosted as an MDI child. Construct it through the instance-taking constructor, which binds the
' evaluation and initializes the control. UpdateResults, the name properties and the exports all
' rely on that binding, and Close removes it.
Imports Solrato.ExceptionManagement
Imports Solrato.X100.SharedModules
Imports Solrato.XmlManagement

Public Class ResultsForm

#Region "Members"

    Private _calibrationFreeConcInstance As CalibrationFreeConc
#End Region

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The fit control is initialized even when no icon can be assigned, because the icon failure
    ''' is swallowed.
    ''' </summary>
    Public Sub New(ByVal calibrationFreeConcInstance As CalibrationFreeConc, ByVal pubishedMode As Boolean)
        InitializeComponent()
        _calibrationFreeConcInstance = calibrationFreeConcInstance
        Try
            Me.Icon = _calibrationFreeConcInstance.Icon
        Catch ex As Exception
            ' file may not exist; no big deal: continue
        End Try
        _concentrationFitControl.Init(calibrationFreeConcInstance, pubishedMode)
    End Sub

    ''' <summary>
    ''' The title is refreshed on every call, but the grid is rebuilt only when dataChanged is True.
    ''' Exceptions are shown in a dialog on the MDI parent and are not rethrown, so callers continue
    ''' either way.
    ''' </summary>
    Public Sub UpdateResults(ByVal dataChanged As Boolean, ByVal wizardSettings As WizardSettingsItem)
        Try

            Me.Text = _calibrationFreeConcInstance.Name

            If dataChanged Then
                'Update the viewer
                Dim firstIncludedSeriesIndex As Integer = _calibrationFreeConcInstance.CurveSet.LastIncludedSeriesIndex
                ' The grid is prepared for the display unit before DisplayResults fills it, and
                ' the selection is set only afterwards.
                _concentrationFitControl.PrepareGrid(wizardSettings.ConcentrationDisplayUnit)
                _calibrationFreeConcInstance.DisplayResults(_concentrationFitControl, firstIncludedSeriesIndex)
                _concentrationFitControl.SetSelectedSeries()
                Me.Width = 976
            End If

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.MdiParent, ex)
        End Try
    End Sub

#Region "Methods"

    Friend Sub ExportToExcel(ByVal workSheet As ExportToExcel.ExcelWorkSheet)
        _concentrationFitControl.ExportToExcel(workSheet)
    End Sub

    Friend Sub ExportToXML(ByRef section As XmlSection)
        _concentrationFitControl.ExportToXMLItem(section)
    End Sub

    ''' <summary>
    ''' The MDI parent is assigned before Show so the form opens as a child window; the width is
    ''' forced to the same 976 pixels that UpdateResults uses.
    ''' </summary>
    Friend Overloads Sub Show(ByVal MDIParent As Form)

        Try
            Me.MdiParent = MDIParent
            Me.Show()
            Me.Focus()
            Me.Width = 976
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.MdiParent, ex)
        End Try

    End Sub

    ''' <summary>
    ''' After this call, EvaluationItemName and EvaluationItemClassDisplayName dereference a cleared
    ''' field and throw.
    ''' </summary>
    Friend Sub Close()
        _calibrationFreeConcInstance = Nothing
        MyBase.Close()
    End Sub

#End Region

#Region "Overrides Properties"

    Public Overrides ReadOnly Property EvaluationItemName() As String
        Get
            Return _calibrationFreeConcInstance.Name
        End Get
    End Property

    Public Overrides ReadOnly Property EvaluationItemClassDisplayName() As String
        Get
            Return _calibrationFreeConcInstance.ClassDisplayName
        End Get
    End Property

    Public Overrides ReadOnly Property HelpTopic() As String
        Get
            Return [CalibrationFreeConc].HelpTopicToString(EnumsAndHelp.HelpTopic.Results)
        End Get
    End Property

#End Region

#Region "Form Events"

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        Try
            ' For example, a 1200 by 900 parent gives 1024 by 768, while a 1200 by 700 parent
            ' gives 800 by 600. With no parent, the resulting exception goes to the dialog instead
            ' of stopping the load.
            If (Me.Parent.Size.Width > 1100 And Me.Parent.Size.Height > 800) Then  'Adding check for window size.
                Me.Size = New System.Drawing.Size(1024, 768)
            Else
                Me.Size = New System.Drawing.Size(800, 600) 'Changed this from 1024, 768 to 800,600.
            End If
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.MdiParent, ex)
        End Try
    End Sub

#End Region

End Class
