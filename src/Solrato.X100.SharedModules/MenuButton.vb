' Shows a ContextMenu below the control when its inner radio button is pressed, and uses the radio
' button's checked state to make it look pressed while the menu is up. Mouse-down either opens the
' menu or, if the button is already checked, only clears it. _onClickMenuEnabled stops the Click
' from that press, and the Click raised while focus is handed over, from opening the menu;
' mouse-up sets it back.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Solrato.Windows.Forms


''' <summary>
''' Description of MenuButton.
''' </summary>
Public Class MenuButton

#Region " API redeclaration "

    Const TPM_LEFTALIGN As Integer = &H0
    Const TPM_TOPALIGN As Integer = &H0
    Const TPM_BOTTOMALIGN As Integer = &H20
    Private Declare Function TrackPopupMenuEx Lib "user32" ( _
    ByVal hMenu As IntPtr, _
    ByVal flags As Integer, _
    ByVal x As Integer, _
    ByVal y As Integer, _
    ByVal hWnd As IntPtr, _
    ByVal lpTPMParams As Integer) As Integer

#End Region


#Region " Private variables "

    Private _text As String = "MenuButton"
    Private _onClickMenuEnabled As Boolean = True

#End Region

#Region " Constructors "

    ''' <summary>
    '''		Constructor.
    ''' </summary>
    Public Sub New()
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()

        ' Starts the inner button's text from the control name; setting Caption replaces it.
        _radioButton.Text = Me.Name
        ' The arrow image is a blank placeholder; the designer resources hold no image stream.
        If _arrowImageList.Images.Count = 0 Then _arrowImageList.Images.Add(New Bitmap(11, 7))
    End Sub

#End Region

#Region " Dispose "

    Private _disposed As Boolean = False

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets or sets the button text.
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(True), DefaultValue(""), Category("Appearance"), Description("The button text")> _
    Public Property Caption() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            ' Keeps the field, the inner radio button and the base Text in step.
            _text = value
            _radioButton.Text = value
            MyBase.Text = value
        End Set
    End Property

    Private _menu As ContextMenu

    ''' <summary>
    ''' Gets or sets the ContextMenu that appears when the button is pressed.
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(True), Category("Behaviour"), Description("The ContextMenu that appears when the button is pressed.")> _
    Public Property Menu() As ContextMenu
        Get
            Return _menu
        End Get
        Set(ByVal value As ContextMenu)
            _menu = value
        End Set
    End Property

#End Region

#Region " Helpers "

    ''' <summary>
    ''' Warns and returns when no menu is assigned. Otherwise it checks the radio button to look
    ''' pressed, shows the menu with its top-left corner at (0, Height), below the control,
    ''' processes pending messages, and then clears the pressed look, but only while _disposed is
    ''' False.
    ''' </summary>
    Protected Sub DisplayMenu()

        If _menu Is Nothing Then
            MessageDialogBox.Show("No menu available. The Menu property isn't assigned.", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        _radioButton.Checked = True

        _menu.Show(Me, New Point(0, Me.Height))

        Application.DoEvents()

        If _disposed = False Then
            _radioButton.Checked = False
        End If

    End Sub

#End Region

#Region " Event handlers "

    ''' <summary>
    ''' Passes focus on to the inner radio button; the flag is cleared around Focus so any Click
    ''' raised during that call does not open the menu.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        _onClickMenuEnabled = False
        _radioButton.Focus()
        _onClickMenuEnabled = True
    End Sub

    ''' <summary>
    ''' Copies the enabled state onto the inner button and repaints it.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
        MyBase.OnEnabledChanged(e)
        _radioButton.Enabled = Me.Enabled
        _radioButton.Invalidate()
    End Sub

    Private Sub _radioButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _radioButton.MouseDown
        ' A press on a button that is already checked only clears it and blocks the Click that
        ' follows; otherwise the menu opens on mouse-down.
        If _radioButton.Checked Then
            _onClickMenuEnabled = False
            _radioButton.Checked = False
        Else
            DisplayMenu()
        End If
    End Sub

    Private Sub _radioButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _radioButton.MouseUp
        _onClickMenuEnabled = True
    End Sub

    Private Sub _radioButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _radioButton.Click
        If _onClickMenuEnabled Then
            DisplayMenu()
        End If
    End Sub

#End Region

End Class
