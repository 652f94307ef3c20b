' Provides a compound control in which previous, next and drop-down buttons surround a panel
' holding a text box. Every button press is reported through one Click event tagged with an
' ItemPreviousNextClickType. Drop-down requests come from the drop-down button or from a
' mouse-down in the text box. These are not raised at once; they start a timer whose tick raises
' the event. Resize keeps the buttons square and HidePreviousNextButtons reflows the panel, and
' both then call PositionTextBox, which depends on the panel's current size.
Imports Solrato.ExceptionManagement
Imports System.Windows.Forms

''' <exclude/>
Public Class ItemPreviousNext
    Inherits UserControl

    Public Event Click(ByVal caller As ItemPreviousNext, ByVal clickType As ItemPreviousNextClickType)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub EnablePreviousNextButtons(ByVal enableState As Boolean)
        _previousButton.Enabled = enableState
        _nextButton.Enabled = enableState
    End Sub

    ''' <summary>
    ''' With the buttons shown, take a Width of 200, a previous button ending at 20, and drop-down
    ''' and next buttons 20 wide each: the panel gets Left 20 and Width 200 - 20 - 20 - 20 = 140.
    ''' </summary>
    Public Sub HidePreviousNextButtons(ByVal hideState As Boolean)
        _previousButton.Visible = Not hideState
        _nextButton.Visible = Not hideState

        If hideState Then
            _textBoxPanel.Left = 0
            _textBoxPanel.Width = MyBase.Width
        Else
            _textBoxPanel.Left = _previousButton.Right
            _textBoxPanel.Width = _
             MyBase.Width - _previousButton.Right - _dropDownButton.Width - _nextButton.Width
        End If

        PositionTextBox()
    End Sub

    Private Sub _nextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _nextButton.Click
        Try
            RaiseEvent Click(Me, ItemPreviousNextClickType.NextClick)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _previousButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _previousButton.Click
        Try
            RaiseEvent Click(Me, ItemPreviousNextClickType.PreviousClick)
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub ItemPreviousNext_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Try
            ' Each button's width follows its height, so the buttons stay square whatever height
            ' the control is resized to.
            _previousButton.Width = _previousButton.Height
            _nextButton.Width = _nextButton.Height
            _dropDownButton.Width = _dropDownButton.Height

            PositionTextBox()
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Insets the text box 2 pixels inside the panel and centres it vertically; for a 20-high panel
    ''' and a 13-high text box, (20 - 13) / 2 = 3.5, which CInt rounds to 4.
    ''' </summary>
    Private Sub PositionTextBox()
        With _textBox
            .Left = 2
            .Width = _textBoxPanel.Width - .Left
            .Top = CInt((_textBoxPanel.Height - .Height) / 2)
        End With
    End Sub

    Private Sub _dropDownButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _dropDownButton.Click
        Try
            _dropDownClickTimer.Enabled = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub

    Private Sub _dropDownClickTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _dropDownClickTimer.Tick
        ' Disabling the timer first means each start of the timer yields only one DropDownClick,
        ' even if it was started twice before ticking.
        _dropDownClickTimer.Enabled = False
        RaiseEvent Click(Me, ItemPreviousNextClickType.DropDownClick)
    End Sub

    Private Sub _textBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _textBox.MouseDown

        Try
            _dropDownButton.Focus()
            _dropDownClickTimer.Enabled = True
        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

    Public Property Text() As String
        Get
            Return _textBox.Text
        End Get
        Set(ByVal Value As String)
            _textBox.Text = Value
        End Set
    End Property

    ReadOnly Property AlignmentControl() As Control
        Get
            Return _textBoxPanel
        End Get
    End Property

    ReadOnly Property MinWidth() As Integer
        Get
            ' Covers the panel and the drop-down button but not the previous and next buttons.
            Return _textBoxPanel.Width + _dropDownButton.Width
        End Get
    End Property

End Class
