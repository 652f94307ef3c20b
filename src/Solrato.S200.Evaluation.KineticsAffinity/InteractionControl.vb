' Wraps a form control that edits one interaction entry: three drop-down selections, ka and kd
' text fields and a read-only sequence number, each exposed as a simple property. The three combos
' share one candidate list, loaded by UpdateComboContents, and the R1 to R3 properties only accept
' values found in that list. Empty strings stand for "nothing selected" in both directions. Focus
' helpers let the hosting form move the user to a particular field, and Delete or Backspace clears
' a combo.
Imports System.Collections.Specialized

Partial Public Class InteractionControl

    #Region "Properties"
        #Region "Internal"
        ''' <summary>
        ''' Reads "" when no item is selected. On write, an empty value or one not in the item list
        ''' clears the selection instead of keeping the old one, so setting "X" on a list without
        ''' "X" reads back as "".
        ''' </summary>
        Friend Property R1() As String
            Get
                If _R1Cb.SelectedIndex = -1 Then
                    Return ""
                Else
                    Return _R1Cb.SelectedItem.ToString
                End If
            End Get
            Set(ByVal Value As String)
                If Value = "" Then
                    _R1Cb.SelectedIndex = -1
                ElseIf _R1Cb.Items.IndexOf(Value) < 0 Then
                    _R1Cb.SelectedIndex = -1
                Else
                    _R1Cb.SelectedItem = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Follows the same empty and not-in-list rules as R1, applied to the second combo.
        ''' </summary>
        Friend Property R2() As String
            Get
                If _R2Cb.SelectedIndex = -1 Then
                    Return ""
                Else
                    Return _R2Cb.SelectedItem.ToString
                End If
            End Get
            Set(ByVal Value As String)
                If Value = "" Then
                    _R2Cb.SelectedIndex = -1
                ElseIf _R2Cb.Items.IndexOf(Value) < 0 Then
                    _R2Cb.SelectedIndex = -1
                Else
                    _R2Cb.SelectedItem = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Follows the same empty and not-in-list rules as R1, applied to the third combo.
        ''' </summary>
        Friend Property R3() As String
            Get
                If _R3Cb.SelectedIndex = -1 Then
                    Return ""
                Else
                    Return _R3Cb.SelectedItem.ToString
                End If
            End Get
            Set(ByVal Value As String)
                If Value = "" Then
                    _R3Cb.SelectedIndex = -1
                ElseIf _R3Cb.Items.IndexOf(Value) < 0 Then
                    _R3Cb.SelectedIndex = -1
                Else
                    _R3Cb.SelectedItem = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The getter trims but the setter stores the value as given, so writing " 5 " reads back
        ''' as "5".
        ''' </summary>
        Friend Property ka() As String
            Get
                Return _kaTextBox.Text.Trim
            End Get
            Set(ByVal Value As String)
                _kaTextBox.Text = Value
            End Set
        End Property

        Friend Property kd() As String
            Get
                Return _kdTextBox.Text.Trim
            End Get
            Set(ByVal Value As String)
                _kdTextBox.Text = Value
            End Set
        End Property

        Friend Property Number() As Integer
            Get
                ' Integer.Parse throws on non-numeric text, so the label must hold a number,
                ' normally set through this property, before it is read.
                Return Integer.Parse(_numberLabel.Text)
            End Get
            Set(ByVal Value As Integer)
                _numberLabel.Text = Value.ToString
            End Set
        End Property
        #End Region
    #End Region

    #Region "Constructor"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
    #End Region

    #Region "Public Methodes"
    ''' <summary>
    ''' The strings are copied into an ArrayList so each combo can receive an object array through
    ''' AddRange. Clearing Items also drops the current selection, so R1 to R3 read "" after a
    ''' reload until they are set again.
    ''' </summary>
    Friend Sub UpdateComboContents(ByVal list As StringCollection)
        Dim al As New ArrayList
        Dim s As String
        For Each s In list
            al.Add(s)
        Next
        _R1Cb.Items.Clear()
        _R1Cb.Items.AddRange(al.ToArray)
        _R2Cb.Items.Clear()
        _R2Cb.Items.AddRange(al.ToArray)
        _R3Cb.Items.Clear()
        _R3Cb.Items.AddRange(al.ToArray)
    End Sub

    Friend Sub R1Focus()
        _R1Cb.Focus()
    End Sub

    Friend Sub R2Focus()
        _R2Cb.Focus()
    End Sub

    Friend Sub R3Focus()
        _R3Cb.Focus()
    End Sub

    ''' <summary>
    ''' With the default -1 the whole text is selected so typing replaces it. Otherwise the
    ''' selection is collapsed first and the caret is placed at cursorPosition, e.g. 3 puts it after
    ''' the third character.
    ''' </summary>
    Friend Sub kaFocus(Optional ByVal cursorPosition As Integer = -1)
        If cursorPosition = -1 Then
            _kaTextBox.SelectAll()
        Else
            _kaTextBox.SelectionLength = 0
            _kaTextBox.SelectionStart = cursorPosition
        End If
        _kaTextBox.Focus()
    End Sub

    Friend Sub kdFocus(Optional ByVal cursorPosition As Integer = -1)
        If cursorPosition = -1 Then
            _kdTextBox.SelectAll()
        Else
            _kdTextBox.SelectionLength = 0
            _kdTextBox.SelectionStart = cursorPosition
        End If
        _kdTextBox.Focus()
    End Sub
    #End Region

    #Region "Event handlers"
    ''' <summary>
    ''' One handler serves all three combos and works on the sender. The drop-down is closed before
    ''' the index is reset so the cleared state is what stays shown.
    ''' </summary>
    Private Sub _R1Cb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _R1Cb.KeyDown, _R2Cb.KeyDown, _R3Cb.KeyDown
        Try
            If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back Then
                With CType(sender, ComboBox)
                    .DroppedDown = False
                    .SelectedIndex = -1
                End With
            End If
        Catch ex As Exception
            ' Errors are reported in a dialog owned by the hosting form instead of propagating out
            ' of the key event.
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm(), ex)
        End Try
    End Sub
    #End Region

End Class
