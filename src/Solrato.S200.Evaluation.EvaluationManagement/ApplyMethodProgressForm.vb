Option Explicit On
Option Strict On

Imports Solrato.ExceptionManagement
Imports System.Windows.Forms

''' <summary>
''' Wait dialog bound to an owner form. It centres itself on the owner when loaded and loops the
''' image list frames while it is open.
''' </summary>
Public Class ApplyMethodProgressForm : Inherits Form

  ''' <summary>
  ''' For the designer only. Callers must pass an owner because OnLoad and OnClosed use Owner
  ''' without a Nothing check.
  ''' </summary>
  Private Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  Private Const _DEFAULT_PROGRESS_LABEL_TEXT As String = "Please wait..."

  ''' <summary>
  ''' Get/set the progress label text.
  ''' </summary>
  Public Property ProgressLabelText() As String
    Get
      Return _progressLabel.Text
    End Get
    Set(ByVal value As String)
      _progressLabel.Text = value
    End Set
  End Property

  ''' <summary>
  ''' Create an instance of the ApplyMethodProgressForm
  ''' </summary>
  ''' <param name="ownerForm">Owner form</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal ownerForm As Form)
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

    Icon = ownerForm.Icon
    Owner = ownerForm
    ' 250 ms per frame, so the three frames set up in the designer loop every 750 ms.
    _animationTimer.Interval = 250
    ResetProgressLabelText()
  End Sub

  ''' <summary>
  ''' Reset the progress label to the default text
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub ResetProgressLabelText()
    _progressLabel.Text = _DEFAULT_PROGRESS_LABEL_TEXT
  End Sub

  ''' <summary>
  ''' On load override
  ''' </summary>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    Dim centeredLocation As New Point

    ' Call base.
    MyBase.OnLoad(e)

    ' Center form to owner.
    centeredLocation.X = CInt(Owner.Left + (Owner.Width \ 2) - (Width \ 2))
    ' Integer division. Example: an owner at Left 100 and Width 800 with a dialog Width of 250
    ' gives X = 100 + 400 - 125 = 375.
    centeredLocation.Y = CInt(Owner.Top + (Owner.Height \ 2) - (Height \ 2))

    ' Manual start position keeps the computed Location from being replaced by default
    ' placement.
    StartPosition = FormStartPosition.Manual
    Me.Location = centeredLocation

    ' Start the animation
    _animationTimer.Start()
  End Sub

  ''' <summary>
  ''' On closed
  ''' Remove the owned forms and stop the animation 
  ''' </summary>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Protected Overrides Sub OnClosed(ByVal e As EventArgs)

    ' Detaches from the owner so the owner no longer lists this dialog among its owned forms.
    If Owner IsNot Nothing Then
      Owner.RemoveOwnedForm(Me)
      Owner = Nothing
    End If

    ' Stop the animation
    _animationTimer.Stop()

    MyBase.OnClosed(e)
  End Sub

  ''' <summary>
  ''' On visible changed
  ''' When hide, activate the owner form
  ''' </summary>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
    If Not Visible Then
      ' Only reactivates the owner while this application has an active form, so hiding does not
      ' take focus from another application.
      If Owner IsNot Nothing AndAlso Form.ActiveForm IsNot Nothing Then
        Owner.Activate()
      End If
    End If
    MyBase.OnVisibleChanged(e)
  End Sub

  ''' <summary>
  ''' Change the animation image
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub _animationTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _animationTimer.Tick
    Try
      ' A Static local keeps its value between ticks for this instance. A dialog shown again
      ' resumes at the frame it stopped on.
      Static frameCount As Integer = 0

      _animationPictureBox.Image = _animationImageList.Images(frameCount)

      frameCount += 1
      If frameCount = _animationImageList.Images.Count Then
        frameCount = 0
      End If
    Catch ex As Exception
      ' Reported here, because an exception escaping a timer tick would reach the message loop.
      ExceptionManager.Instance.ShowDialog(Me, ex)
    End Try
  End Sub

End Class
