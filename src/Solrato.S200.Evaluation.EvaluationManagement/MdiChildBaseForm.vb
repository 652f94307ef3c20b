Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports Solrato.ExceptionManagement
Imports System.ComponentModel

''' <summary>
''' Base for MDI child windows. It cascades new windows on Show, records its activation time, and
''' sends minimize, maximize and restore through the parent.
''' </summary>
Public Class MDIChildBaseForm : Inherits Form

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
    SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer Or ControlStyles.UserPaint, True)
  End Sub

  ''' <summary>
  ''' Set when the system menu Close command arrives. This class never clears it.
  ''' </summary>
  Protected _dontCloseMdiChild As Boolean

  Private _LastActivation As DateTime

  Private Sub InitializeForm()
    Width = 800
    Height = 600
  End Sub

  ''' <summary>
  ''' Handles the load event.  Clone the form's icon.
  ''' </summary>
  Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    MyBase.OnLoad(e)
    ' Gives each child its own Icon object instead of sharing the designer-loaded instance.
    Icon = CType(Icon.Clone(), System.Drawing.Icon)
  End Sub

  ''' <summary>
  ''' Handles our chart getting the dreaded "events disabled when got focus".
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks>Caused by BChart activeX controls in combination with .NET or .NET 2003 update</remarks>
  Protected Sub _bChart_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
    Try
      ' Me.Focus can raise GotFocus again. This per-instance flag stops that recursion.
      Static _reentrant As Boolean = False
      ' If we've already been entered, don't do anything.
      If (_reentrant) Then
        Return
      End If

      _reentrant = True
      Me.Focus()
      _reentrant = False
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(Me, ex)
    End Try
  End Sub

  Protected Overrides Sub WndProc(ByRef m As Message)
    Try
      Select Case m.Msg
        Case &H112 ' WM_SYSCOMMAND
          ' The low four bits of wParam are used by the system, so they are masked off before
          ' the command is compared.
          Select Case (m.WParam.ToInt32() And &HFFF0)
            Case 61536 ' &HF060     ' Close
              ' Only records the request. The message still reaches the base handler, so the
              ' window closes.
              _dontCloseMdiChild = True
            Case 61472 ' &HF020     ' Minimize
              ' Return skips default handling only when the parent is an MdiParentBaseForm.
              ' Other parents get the standard behaviour.
              Dim parentForm As MdiParentBaseForm = MdiParentBase
              If parentForm IsNot Nothing Then
                parentForm.SetChildWindowState(Me, FormWindowState.Minimized)
                Return
              End If
            Case 61488 ' &HF030     ' Maximize
              Dim parentForm As MdiParentBaseForm = MdiParentBase
              If parentForm IsNot Nothing Then
                parentForm.SetChildWindowState(Me, FormWindowState.Maximized)
                Return
              End If
            Case 61728 ' &HF120    ' Restore
              Dim parentForm As MdiParentBaseForm = MdiParentBase
              If parentForm IsNot Nothing Then
                parentForm.SetChildWindowState(Me, FormWindowState.Normal)
                Return
              End If
          End Select
      End Select
      MyBase.WndProc(m)
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(Me, ex)
    End Try
  End Sub

  Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
    MyBase.OnActivated(e)
    ' Sets the order used by the parent's ItemFormsNewestFirst.
    LastActivation = DateTime.Now
  End Sub

  Private Sub Form_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
    Try

      ' Modal forms are left untouched. A non-modal form is hidden and detached before derived
      ' classes remove their handlers.
      If Not Modal Then
        'Hide child forms
        Hide()
        Parent = Nothing
        RemoveHandlers()
      End If
    Catch ex As Exception
      ExceptionManager.Instance.ShowDialog(Me, ex)
    End Try
  End Sub

  ''' <summary>
  ''' Shows the MDI Child form.  This also adjusts the form location so that
  ''' they don't pile up.
  ''' </summary>
  Public Overloads Sub Show()
    ' Only a hidden form is repositioned, so showing a visible form again keeps its current
    ' location.
    If (Not Visible) Then
      StartPosition = System.Windows.Forms.FormStartPosition.Manual
      Dim captionHeight As Integer = CInt(System.Windows.Forms.SystemInformation.CaptionHeight + System.Windows.Forms.SystemInformation.FrameBorderSize.Height)
      ' MdiParent must be set before Show. Example: caption 23 + border 4 = 27 pixels; with 2
      ' children counted, the form is placed at (54, 54).
      Dim childCount As Integer = MdiParent.MdiChildren.OfType(Of MDIChildBaseForm).Count
      Dim offset As Integer = childCount * captionHeight
      Me.Location = New System.Drawing.Point(offset, offset)
    End If

    MyBase.Show()

    ' Helper for code that needs access to the IName of an active MDIChild
    MdiParent.Tag = Me
  End Sub

  ''' <summary>
  ''' Name of evaluation item (used to generate a unique name)
  ''' </summary>
  ''' <remarks></remarks>
  Public Overridable ReadOnly Property EvaluationItemName() As String
    Get
      ' Empty unless a derived form overrides it.
      Return ""
    End Get
  End Property

  ''' <summary>
  ''' Name of the item managed by this form
  ''' </summary>
  Public Overridable ReadOnly Property EvaluationItemClassDisplayName() As String
    Get
      Return ""
    End Get
  End Property

  ''' <summary>
  ''' Help topic for this type of DisplayItem (as accessed by MDI Forms .Net controls)
  ''' </summary>
  Public Overridable ReadOnly Property HelpTopic() As String
    Get
      Return ""
    End Get
  End Property

  ''' <summary>
  ''' Item windows are closed while the main UI has them disabled (files appended, method applied);
  ''' Mono ignores Close on a disabled form, so the window is enabled first.
  ''' </summary>
  Public Shadows Sub Close()
    Enabled = True
    MyBase.Close()
  End Sub

  ''' <summary>
  ''' Hook for derived forms to detach event handlers when a non-modal form closes.
  ''' </summary>
  Protected Overridable Sub RemoveHandlers()

  End Sub

  ''' <summary>
  ''' Last time form was activated
  ''' </summary>
  ''' <remarks></remarks>
  Friend Property LastActivation() As DateTime
    Get
      Return _LastActivation
    End Get
    Set(ByVal Value As DateTime)
      _LastActivation = Value
    End Set
  End Property

  ''' <summary>
  ''' Access to MdiParent as Strong typed
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Private ReadOnly Property MdiParentBase() As MdiParentBaseForm
    Get
      '
      ' Yes, it could be that the MDIParentBaseForm is replaced by another
      ' Base form, therefore do not do the typecast to much
      '
      Return TryCast(MdiParent, MdiParentBaseForm)
    End Get
  End Property

End Class
