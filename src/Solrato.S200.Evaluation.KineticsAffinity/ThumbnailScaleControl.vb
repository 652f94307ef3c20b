''' <summary>
''' Orders ModelFit items by up to two column keys, each ascending or descending, and provides a
''' control for picking how thumbnails are scaled. ArrangeBy changes the key pair that Compare
''' reads. The pair is written to an XML section by Save and read back by the Friend constructor.
''' ThumbnailScaleControl maps three radio buttons to a ThumbnailScaleMode. For manual mode it keeps
''' a min/max range, which ValidateInput parses and checks before the range is used.
''' </summary>
Public Class ModelFitComparer
    Implements IComparer(Of ModelFit)

    Private _PRIMARY_ARRANGE_NODE As String = "primaryArrange"
    Private _PRIMARY_ASCENDING_NODE As String = "primaryAscending"
    Private _SECONDARY_ARRANGE_NODE As String = "secondaryArrange"
    Private _SECONDARY_ASCENDING_NODE As String = "secondaryAscending"

    Private _primaryArrange As ColumnDefinition = Nothing
    Private _primaryAscending As Boolean = True
    Private _secondaryArrange As ColumnDefinition = Nothing
    Private _secondaryAscending As Boolean = True

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A missing arrange setting leaves that key Nothing, which Compare treats as no ordering. Both
    ''' ascending flags are read whether or not their arrange setting exists.
    ''' </summary>
    Friend Sub New(ByVal section As Solrato.XmlManagement.XmlSection, ByVal columnDefinitionList As ColumnDefinitionList)
        With section
            If .ContainsSetting(_PRIMARY_ARRANGE_NODE) Then
                _primaryArrange = columnDefinitionList.GetColumnOrNothing(.GetString(_PRIMARY_ARRANGE_NODE))
            Else
                _primaryArrange = Nothing
            End If
            _primaryAscending = .GetBoolean(_PRIMARY_ASCENDING_NODE)

            If .ContainsSetting(_SECONDARY_ARRANGE_NODE) Then
                _secondaryArrange = columnDefinitionList.GetColumnOrNothing(.GetString(_SECONDARY_ARRANGE_NODE))
            Else
                _secondaryArrange = Nothing
            End If
            _secondaryAscending = .GetBoolean(_SECONDARY_ASCENDING_NODE)
        End With
    End Sub

    ''' <summary>
    ''' Nothing clears both keys. Choosing the current primary column flips its direction. Any other
    ''' column becomes the ascending primary, and the old primary with its direction moves to
    ''' secondary. Example: starting from primary A ascending, ArrangeBy(B) gives B ascending then A
    ''' ascending, and calling ArrangeBy(B) again gives B descending then A ascending.
    ''' </summary>
    Public Sub ArrangeBy(ByVal type As ColumnDefinition)
        If (type Is Nothing) Then
            _primaryArrange = Nothing
            _primaryAscending = True
            _secondaryArrange = Nothing
            _secondaryAscending = True
        Else
            If type Is _primaryArrange Then
                _primaryAscending = Not _primaryAscending
            Else
                _secondaryArrange = _primaryArrange
                _secondaryAscending = _primaryAscending
                _primaryArrange = type
                _primaryAscending = True
            End If
        End If
    End Sub

    Public Sub GetCurrentArrange(ByRef primaryType As ColumnDefinition, ByRef primaryIsAscending As Boolean, _
        ByRef secondaryType As ColumnDefinition, ByRef secondaryIsAscending As Boolean)

        primaryType = _primaryArrange
        primaryIsAscending = _primaryAscending
        secondaryType = _secondaryArrange
        secondaryIsAscending = _secondaryAscending
    End Sub

    ''' <summary>
    ''' Arrange nodes are written only when a key is set, which matches the ContainsSetting checks
    ''' in the constructor. The ascending flags are always written.
    ''' </summary>
    Friend Sub Save(ByVal section As Solrato.XmlManagement.XmlSection)
        With section
            If _primaryArrange IsNot Nothing Then
                .AddChildNode(_PRIMARY_ARRANGE_NODE, _primaryArrange.NameAndUnit, Solrato.XmlManagement.XmlSectionValueNodeType.OneAttribute)
            End If
            .AddChildNode(_PRIMARY_ASCENDING_NODE, _primaryAscending)
            If _secondaryArrange IsNot Nothing Then
                .AddChildNode(_SECONDARY_ARRANGE_NODE, _secondaryArrange.NameAndUnit, Solrato.XmlManagement.XmlSectionValueNodeType.OneAttribute)
            End If
            .AddChildNode(_SECONDARY_ASCENDING_NODE, _secondaryAscending)
        End With
    End Sub

    ''' <summary>
    ''' The secondary key is consulted only when the primary key ranks both items equal.
    ''' </summary>
    Private Function Compare(ByVal x As ModelFit, ByVal y As ModelFit) As Integer Implements IComparer(Of ModelFit).Compare
        Dim result1 As Integer = CompareModelFit(x, y, _primaryArrange, _primaryAscending)
        If result1 <> 0 Then
            Return result1
        End If
        Return CompareModelFit(x, y, _secondaryArrange, _secondaryAscending)
    End Function

    ''' <summary>
    ''' A Nothing key returns 0, so both items rank equal under it. For descending order, the
    ''' ascending comparison is computed and its sign negated.
    ''' </summary>
    Private Shared Function CompareModelFit(ByVal x As ModelFit, ByVal y As ModelFit, ByVal type As ColumnDefinition, ByVal ascending As Boolean) As Integer
        If type Is Nothing Then
            Return 0
        End If
        If Not ascending Then
            Return -CompareModelFit(x, y, type, True)
        End If
        Return type.GetValue(x).CompareTo(type.GetValue(y))
    End Function
End Class

''' <summary>
''' The manual range fields change only in Initialize and when ValidateInput parses a value.
''' </summary>
Public Class ThumbnailScaleControl

    ''' <summary>
    ''' Raised just before each message box is shown.
    ''' </summary>
    Public Event ShowMe As EventHandler
    Private _manualMin As Single
    Private _manualMax As Single
    Private _format As String

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' SameManual is returned whenever neither the individual nor the auto button is checked.
    ''' </summary>
    Public ReadOnly Property ScaleMode() As ThumbnailScaleMode
        Get
            If _individualRadioButton.Checked Then
                Return ThumbnailScaleMode.Individual
            ElseIf _autoRadioButton.Checked Then
                Return ThumbnailScaleMode.SameAuto
            Else
                Return ThumbnailScaleMode.SameManual
            End If
        End Get
    End Property

    Public ReadOnly Property ManualMin() As Single
        Get
            Return _manualMin
        End Get
    End Property

    Public ReadOnly Property ManualMax() As Single
        Get
            Return _manualMax
        End Get
    End Property

    Public Sub Initialize(ByVal name As String, ByVal scaleMode As ThumbnailScaleMode, ByVal manualMin As Single, _
        ByVal manualMax As Single, ByVal unit As String, ByVal format As String)

        ' The current label text is used as a composite format, and its placeholder receives the
        ' name. The unit labels below work the same way with the unit.
        _scaleLabel.Text = String.Format(System.Globalization.NumberFormatInfo.CurrentInfo, _scaleLabel.Text, name)

        ' A scaleMode outside these three values leaves the radio buttons as they are.
        Select Case scaleMode
            Case ThumbnailScaleMode.Individual
                _individualRadioButton.Checked = True
            Case ThumbnailScaleMode.SameAuto
                _autoRadioButton.Checked = True
            Case ThumbnailScaleMode.SameManual
                _manualRadioButton.Checked = True
        End Select

        _manualMin = manualMin
        _manualMax = manualMax
        _format = format
        _minTextBox.Text = manualMin.ToString(_format, System.Globalization.NumberFormatInfo.CurrentInfo)
        _maxTextBox.Text = manualMax.ToString(_format, System.Globalization.NumberFormatInfo.CurrentInfo)

        _minUnitLabel.Text = String.Format(Globalization.NumberFormatInfo.CurrentInfo, _minUnitLabel.Text, unit)
        _maxUnitLabel.Text = String.Format(Globalization.NumberFormatInfo.CurrentInfo, _maxUnitLabel.Text, unit)
    End Sub

    ''' <summary>
    ''' Returns True without parsing unless manual mode is selected. The checks run in this order:
    ''' min parse, max parse, min below max, then positivity for log scales. Example: min 5 and max
    ''' 5 fails the ordering check. Min 0 and max 10 with isLog fails the log check, and focus moves
    ''' to the min box.
    ''' </summary>
    Public Function ValidateInput(ByVal isLog As Boolean) As Boolean
        If Not _manualRadioButton.Checked Then
            Return True
        End If

        Dim manualMin, manualMax As Single

        If Not ParseValue(_minTextBox, "Min value must be a number", manualMin) Then
            Return False
        Else
            _manualMin = manualMin
        End If

        If Not ParseValue(_maxTextBox, "Max value must be a number", manualMax) Then
            Return False
        Else
            _manualMax = manualMax
        End If


        If (_manualMin >= _manualMax) Then
            ShowMessageBox("Min value must be less than max value")
            Return False
        End If

        If isLog AndAlso (_manualMin <= 0 OrElse _manualMax <= 0) Then
            ShowMessageBox("Negative or zero values cannot be plotted correctly with logarithmic scale")
            _minTextBox.Focus()
            _minTextBox.SelectAll()
            Return False
        End If

        Return True
    End Function

    Protected Overridable Sub OnShowMe(ByVal e As EventArgs)
        RaiseEvent ShowMe(Me, e)
    End Sub

    ''' <summary>
    ''' The loop runs twice. The first pass parses the text and rewrites it using _format. The
    ''' second pass parses that rewritten text, so result matches what the box shows. Example: with
    ''' format "0.0", typing 1.26 makes the text 1.3, and result becomes 1.3.
    ''' </summary>
    Private Function ParseValue(ByVal textBox As TextBox, ByVal message As String, ByRef result As Single) As Boolean
        For i As Integer = 0 To 1
            If Not Single.TryParse(textBox.Text, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.CurrentInfo, result) Then
                ShowMessageBox(message)
                textBox.Focus()
                textBox.SelectAll()
                Return False
            End If
            If i = 0 Then
                textBox.Text = result.ToString(_format, Globalization.NumberFormatInfo.CurrentInfo)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' ShowMe is raised first, then the message box is shown with the containing form as its owner.
    ''' </summary>
    Private Sub ShowMessageBox(ByVal prompt As String)
        OnShowMe(EventArgs.Empty)
        [Shared].Util.EvalMessageBox(Me.FindForm(), prompt, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' This handler is shared by all three buttons, so the manual panel is visible only while
    ''' manual mode is checked. Exceptions are shown in a dialog rather than propagated.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _manualRadioButton.CheckedChanged, _autoRadioButton.CheckedChanged, _individualRadioButton.CheckedChanged
        Try
            _manualPanel.Visible = _manualRadioButton.Checked
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(FindForm, ex)
        End Try
    End Sub
End Class
