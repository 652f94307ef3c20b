' Shows the chips of a SetupRecommendation as radio buttons under "Recommended" and "Other"
' headings and reports the user's pick. Assigning Recommendation or AllChips rebuilds all child
' controls through LoadData. Each radio button carries its RecommendedChip in Tag, and its
' CheckedChanged handler stores that chip as the selection and raises ChipSelectionChanged.
' SetSelectedRecommendation and SelectedRecommendation both use the chip's DisplayText, which is
' also the button text, so a value read from one can be passed back to the other.
Imports Solrato.X100.SharedModules
Imports Solrato.X100.DatabaseInterface
Imports Solrato.ExceptionManagement

Partial Friend Class SetupRecommendationUserControl

#Region " Constructor "
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
#End Region

#Region " Private attributes "
    Private _currentRecommendation As SetupRecommendation
    Private _allChips As SetupRecommendation
    ''' <summary>
    ''' Cleared on every rebuild and set when a button becomes checked, so it stays Nothing until
    ''' something is checked.
    ''' </summary>
    Private _selectedChip As RecommendedChip = Nothing

#End Region


#Region " Events "

    Public Event ChipSelectionChanged(ByVal sender As Object, ByVal e As ChipSelectionChangedEventArgs)

#End Region

#Region " Properties "
    ''' <summary>
    ''' Setting this rebuilds the buttons at once, which clears the current selection unless exactly
    ''' one chip is recommended.
    ''' </summary>
    Public Property Recommendation() As SetupRecommendation
        Set(ByVal value As SetupRecommendation)
            _currentRecommendation = value
            LoadData()
        End Set
        Get
            Return _currentRecommendation
        End Get
    End Property

    Public Property AllChips() As SetupRecommendation
        Set(ByVal value As SetupRecommendation)
            _allChips = value
            LoadData()
        End Set
        Get
            Return _allChips
        End Get
    End Property

    Public ReadOnly Property SelectedChip() As RecommendedChip
        Get
            Return _selectedChip
        End Get
    End Property
#End Region

#Region " Public methods "
    Public Sub SetSelectedRecommendation(ByVal recommendationText As String)

        ' First Loop through all raiodbuttons
        For Each childControl As Control In Me.Controls
            If TypeOf (childControl) Is RadioButton Then
                Dim button As RadioButton = CType(childControl, RadioButton)

                If button.Text = recommendationText Then
                    button.Checked = True
                    Return
                End If

            End If
        Next

    End Sub

    Public ReadOnly Property SelectedRecommendation() As String
        Get
            If _selectedChip Is Nothing Then
                Return Nothing
            End If
            Return _selectedChip.DisplayText
        End Get
    End Property


#End Region

#Region " Private methods "

    ''' <summary>
    ''' Rebuilds the layout from top to bottom. Example with chips [recommended A, other B,
    ''' recommended C]: A is not preselected, because two chips are recommended. The "Recommended"
    ''' label goes at 10 with A below it, then the "Other" label 10 pixels lower, then B, then C.
    ''' Each label appears where the first chip of its kind occurs; the chips are not sorted into
    ''' groups.
    ''' </summary>
    Private Sub LoadData()

        Dim topPosistion As Integer = 0
        Dim numberOfRecommendedChips As Integer = 0

        Try
            ' Layout stays suspended while the controls are swapped, and the Finally block runs
            ' ResumeLayout even after the early Exit Sub below.
            Me.SuspendLayout()
            ' First clear the controls
            Dim oldControls(Me.Controls.Count - 1) As Control
            ' The old controls are copied out first so they can still be disposed after Clear,
            ' which removes them but does not dispose them.
            Me.Controls.CopyTo(oldControls, 0)
            Me.Controls.Clear()
            For Each oldControl As Control In oldControls
                oldControl.Dispose()
            Next
            ' Clear the selected chip
            _selectedChip = Nothing

            ' If there is no data - return
            If _currentRecommendation Is Nothing Then
                Exit Sub
            End If

            Dim recommendedLabel As Label = Nothing
            Dim otherLabel As Label = Nothing

            ' Counted first because a recommended chip is preselected only when it is the only
            ' one; with zero or several, nothing starts checked.
            For Each currentChip As RecommendedChip In _currentRecommendation.Chips
                If currentChip.Recommended Then
                    numberOfRecommendedChips += 1
                End If
            Next

            For Each currentChip As RecommendedChip In _currentRecommendation.Chips
                ' Add the label if needed
                If currentChip.Recommended Then

                    If recommendedLabel Is Nothing Then
                        recommendedLabel = New Label
                        topPosistion += 10
                        recommendedLabel.Top = topPosistion
                        recommendedLabel.Text = "Recommended"
                        Me.Controls.Add(recommendedLabel)

                        topPosistion += recommendedLabel.Height
                    End If
                Else
                    If otherLabel Is Nothing Then
                        otherLabel = New Label
                        topPosistion += 10
                        otherLabel.Top = topPosistion
                        otherLabel.Text = "Other"
                        Me.Controls.Add(otherLabel)

                        topPosistion += otherLabel.Height
                    End If

                End If
                ' Add the radio button, select it if it is the only recommendation
                topPosistion += AddRadioButton(currentChip.DisplayText, currentChip, topPosistion, currentChip.Recommended AndAlso numberOfRecommendedChips = 1)

            Next


        Finally
            Me.ResumeLayout()
        End Try

    End Sub

    ''' <summary>
    ''' Places one button at topPos, indented 10 and as wide as this control, and returns its height
    ''' so the caller can move down for the next control.
    ''' </summary>
    Private Function AddRadioButton(ByVal buttonText As String, ByVal chip As RecommendedChip, ByVal topPos As Integer, ByVal checked As Boolean) As Integer
        Dim newRadioButton As New RadioButton

        newRadioButton.Text = buttonText
        newRadioButton.Tag = chip

        Me.Controls.Add(newRadioButton)

        AddHandler newRadioButton.CheckedChanged, AddressOf RadioButtonEventHandler

        newRadioButton.Width = Me.Width
        newRadioButton.Top = topPos
        newRadioButton.Left = 10

        ' This must stay after AddHandler: setting True here triggers RadioButtonEventHandler,
        ' which records the chip and raises ChipSelectionChanged while LoadData is still running.
        newRadioButton.Checked = checked


        Return newRadioButton.Height
    End Function

    ''' <summary>
    ''' Radio buttons in the same container uncheck each other, so one click raises CheckedChanged
    ''' twice; the early exit ignores the button that is being unchecked.
    ''' </summary>
    Private Sub RadioButtonEventHandler(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim chipArgs As ChipSelectionChangedEventArgs = Nothing
            ' Only do something if the radio button is checked
            If Not CType(sender, RadioButton).Checked Then
                Exit Sub
            End If
            Dim chip As RecommendedChip = Nothing
            If Not CType(sender, RadioButton).Tag Is Nothing Then
                chip = CType(CType(sender, RadioButton).Tag, RecommendedChip)
            End If

            ' With no chip in the Tag, the Tag of a ComboBox among the child controls is used; if
            ' there are several, the last one wins.
            If chip Is Nothing Then
                For Each item As Control In Me.Controls
                    If (TypeOf item Is ComboBox) Then
                        chip = CType(CType(item, ComboBox).Tag, RecommendedChip)

                    End If
                Next
            End If


            ' Create the event object
            chipArgs = New ChipSelectionChangedEventArgs(chip)
            ' Set the selected chip
            _selectedChip = chip


            ' Throw the event


            RaiseEvent ChipSelectionChanged(Me, chipArgs)

        Catch ex As Exception
            ' Errors are shown in a dialog over the owning form and do not leave the event
            ' handler.
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

    Private Sub ComboBoxEventHandler(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Takes the combo box's selected item as the chip and raises the same event that the
            ' radio buttons raise.
            _selectedChip = CType(CType(sender, ComboBox).SelectedItem, RecommendedChip)
            RaiseEvent ChipSelectionChanged(Me, New ChipSelectionChangedEventArgs(_selectedChip))

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try

    End Sub

#End Region


End Class
