Imports System.Drawing
Imports System.Reflection
Imports Solrato.ExceptionManagement

''' <summary>
''' The LigandAttachementOverviewControl displays and edits the LigandAttachementOverview.
''' </summary>
''' <remarks>
''' The LigandAttachementOverview is presented as a control you add to a form. Due to the complexity of the
''' correct positioning of its child-controls, it would be extremely difficult to add these manually. As such,
''' I'd suggest you use a DockStyle of Top, so it takes the whole width of its parent and puts the overview
''' on the top of the parent. Since the height of this control can not be changed, setting its Dock property to
''' anything else than Top will make sure that the controls layout is at risk.
''' How to copy and paste controls over from a Form to a UserControl:
''' 1 copy the form designer file to a new UserControl (All Files, Show Hidden, open Subdir)
''' 2 add the UserControl to the project and use a bookmark on the entry in the designer file
''' 3 click desinger file to hide it as a forms file, not a UserControls file.
''' 4 open the old form and copy the needed controls into the UserControl with the help of the
'''   designer file.
''' </remarks>
Public Class LigandAttachementOverviewControl
    Private _showHeader As Boolean = True
    ''' <summary>
    ''' Friend, so only code in this assembly can subscribe.
    ''' </summary>
    Friend Event EditWorkflow As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Parameterless constructor for user in Visual Studio designer.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        ' Only the designer constructor hides these; the workflow constructor keeps the edit
        ' button and headers visible.
        _editButton.Visible = False
        _ligandHeaderLabel.Visible = False
        _captureHeaderLabel.Visible = False

    End Sub

    Public Sub New(ByVal workflow As Workflow)
        InitializeComponent()

        Dim captureName As String = ""
        ' Without capture the capture name stays empty, whatever the workflow holds.
        If workflow.UseCapture = True Then
            captureName = workflow.CaptureSolutionName
        End If
        SetValues(workflow.UseCapture, workflow.NeedsCapturesolution, captureName, workflow.LigandName, workflow.ChipName, workflow.KitId)
    End Sub

    ''' <summary>
    ''' Set or removes the header from this Control  
    ''' </summary>
    Public Property ShowHeader() As Boolean
        Get
            Return _showHeader
        End Get
        Set(ByVal value As Boolean)
            If value = _showHeader Then Exit Property
            _showHeader = value
            ' Hiding the header shifts the children up by its height; showing it shifts them back.
            _headerLabel.Visible = _showHeader
            Dim offset As Integer = If(_showHeader, _headerLabel.Height, -_headerLabel.Height)

            For Each control As Control In Me.Controls
                ' The header and picture box keep their position.
                If control IsNot _headerLabel AndAlso control IsNot _assayPictureBox Then
                    control.Top += offset
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' The capture icon needs both flags; a capture assay without capture solution gets the direct
    ''' icon. The resource name depends on ProjectManager's namespace, so renaming it breaks the
    ''' lookup.
    ''' </summary>
    Public Shared Function GetImage(ByVal isCaptureAssay As Boolean, ByVal needsCapturesolution As Boolean) As Image
        If isCaptureAssay = True AndAlso needsCapturesolution = True Then
            Using stream As System.IO.Stream = Assembly.GetExecutingAssembly.GetManifestResourceStream(GetType(ProjectManager).Namespace & ".Capture.ico"), icon As New Icon(stream)
                Return icon.ToBitmap
            End Using
        Else
            Using stream As System.IO.Stream = Assembly.GetExecutingAssembly.GetManifestResourceStream(GetType(ProjectManager).Namespace & ".Direct.ico"), icon As New Icon(stream)
                Return icon.ToBitmap
            End Using
        End If
    End Function

    ''' <summary>
    ''' Capture text is set even when hidden; ligand header visibility is left unchanged.
    ''' </summary>
    Public Sub SetValues(ByVal isCaptureAssay As Boolean, ByVal needsCaptureMolecule As Boolean, ByVal captureSolution As String, ByVal ligand As String, ByVal chip As String, ByVal kit As String)

        'Set image
        _assayPictureBox.Image = GetImage(isCaptureAssay, needsCaptureMolecule)

        _captureLabel.Text = captureSolution
        _captureHeaderLabel.Visible = needsCaptureMolecule
        _captureLabel.Visible = needsCaptureMolecule

        'Set assay type
        If isCaptureAssay Then
            _assayTypeLabel.Text = "Capture assay"
        Else
            _assayTypeLabel.Text = "Direct binding"
        End If

        'Set ligand
        _ligandLabel.Text = ligand
        _ligandLabel.Visible = True

        'Set chip
        _chipLabel.Text = chip

    End Sub

    ''' <summary>
    ''' This overload hides the ligand value and capture rows, but not the ligand header.
    ''' </summary>
    Public Sub SetValues(ByVal isCaptureAssay As Boolean, ByVal needsCaptureMolecule As Boolean, ByVal chip As String, ByVal kit As String)

        'Initialize Overview Image
        _assayPictureBox.Image = GetImage(isCaptureAssay, needsCaptureMolecule)
        _assayPictureBox.SizeMode = PictureBoxSizeMode.Zoom

        'Set assay type
        If isCaptureAssay = True Then
            _assayTypeLabel.Text = "Capture assay"
        Else
            _assayTypeLabel.Text = "Direct binding"
        End If

        _captureHeaderLabel.Visible = False
        _captureLabel.Visible = False
        _ligandLabel.Visible = False

        _chipLabel.Text = chip
    End Sub

    ''' <summary>
    ''' Handler exceptions are shown in a dialog owned by the hosting form instead of propagating.
    ''' </summary>
    Private Sub _editButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _editButton.Click
        Try
            RaiseEvent EditWorkflow(Me, New EventArgs)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub
End Class
