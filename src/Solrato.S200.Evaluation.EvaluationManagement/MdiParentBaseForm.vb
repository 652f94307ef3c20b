Option Explicit On 
Option Strict On
Imports System.ComponentModel

''' <summary>
''' Base for all MDIParentForms used in Solrato.Evaluation.
''' 
''' demand: A consequent use of a base for parent forms will lower the code size
''' in the various EOF, DMG and R&amp;D strains. 
''' </summary>
Public Class MdiParentBaseForm : Inherits System.Windows.Forms.Form

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  Private _IsActivating As Boolean

  ''' <summary>
  ''' True while SetChildWindowState changes a child's state, so derived forms can tell those
  ''' activations apart.
  ''' </summary>
  Protected Property IsActivating() As Boolean
    Get
      Return _IsActivating
    End Get
    Set(ByVal Value As Boolean)
      _IsActivating = Value
    End Set
  End Property

  ''' <summary>
  ''' Get an enumeration of ItemForms that is sortet descending by last activation,
  ''' so that the last activated form is returned first.
  ''' </summary>
  Public ReadOnly Property ItemFormsNewestFirst() As IEnumerable(Of MDIChildBaseForm)
    Get
      ' Children never activated keep DateTime.MinValue and sort last. Ties keep MdiChildren
      ' order. The sort runs on each enumeration.
      Return ItemForms.OrderByDescending(Function(f) f.LastActivation)
    End Get
  End Property

  ''' <summary>
  ''' Get an enumeration of the children of this MDIParentBase that are of type
  ''' MDIChildBase.
  ''' </summary>
  Protected ReadOnly Property ItemForms() As IEnumerable(Of MDIChildBaseForm)
    Get
      ' MDI children of other types are skipped.
      Return MdiChildren.OfType(Of MDIChildBaseForm)()
    End Get
  End Property


  ' NOTE: no suitable for safty.
  ' Activating MdiChildForms destroys the undocking/docking behaviour
  ' Therefore we now try to exchange the active MdiChildForm by a new MdiChilForm.
  '
  ' Should work for MDIChild Forms.
  Public Overridable Sub SetChildWindowState(ByVal child As Form, ByVal state As FormWindowState)
    ' A Nothing child is ignored.
    If (child IsNot Nothing) Then
      ' Temporarily suspend layout to avoid sizing animations.
      SuspendLayout()
      ' The previous flag value is restored rather than False, so nested calls keep the outer
      ' state. Finally restores it even if the state change throws.
      Dim wasActivating As Boolean = IsActivating
      IsActivating = True
      Try
        child.WindowState = state
      Finally
        IsActivating = wasActivating
        ResumeLayout()
      End Try
    End If
  End Sub

End Class
