Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports Solrato.Framework.DynamicMenu
Imports Solrato.Help
Imports Solrato.ExceptionManagement


''' -----------------------------------------------------------------------------
''' <summary>
''' Stateless class to provide "global" methods that are used across the 
''' assembly.
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class KineticsAffinity

#Region " Class Members "

    ''' <summary>
    ''' Created on first access to ModelCreators and dropped again by ClearModelCreators, so the
    ''' next access after a clear builds a new collection.
    ''' </summary>
    Private Shared _modelCreators As ModelCreatorCollection
    ''' <summary>
    ''' Shared by every caller in the process: once set, it changes the prefix of every help
    ''' topic opened until it is reset.
    ''' </summary>
    Private Shared _KineticsSummaryHelp As Boolean

#End Region

#Region " Class Properties "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Property returning a <see cref="ModelCreatorCollection"/> with all the 
    ''' pre-defined kinetics model available in this assembly.
    ''' </summary>
    ''' <remarks>
    ''' For future use (e.g. user defined models created from the user interface) 
    ''' add a different constructor to ModelCreatorCollection that retrieves 
    ''' information from the registry. Registring a new model would be then done
    ''' via another static function in this class 
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Shared ReadOnly Property ModelCreators() As ModelCreatorCollection
        Get
            ' Also true after ClearModelCreators, which sets the field back to Nothing.
            If (_modelCreators Is Nothing) Then
                _modelCreators = New ModelCreatorCollection(False)
            End If

            Return _modelCreators
        End Get
    End Property

    Public Shared Property KineticsSummaryHelp() As Boolean
        Get
            Return _KineticsSummaryHelp
        End Get
        Set(ByVal Value As Boolean)
            _KineticsSummaryHelp = Value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns a rotating list of colors to be applied to curves. 
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Shared Function GetColor(ByVal index As Integer) As Color
        ' The order of colours is what maps an index to a colour, so reordering or inserting
        ' entries changes the colour of curves already shown.
        Dim aColors() As Color

        'Any changes here has to store in the session.
        'Changes has to be incremented at the instance
        'CURRENT_VERSION, VERSION_1 variables and 
        'at the class - SessionColors variable.
        aColors = New Color() {Color.Red, Color.DarkGreen, Color.Blue, Color.Magenta, _
                                Color.DarkTurquoise, Color.Goldenrod, Color.DarkMagenta, _
                                Color.LimeGreen, Color.Tomato, Color.BlueViolet, _
                                Color.Firebrick, Color.Violet, Color.Chocolate, _
                                Color.MediumOrchid, Color.Maroon, Color.CornflowerBlue, _
                                Color.MediumVioletRed, Color.YellowGreen}

        ' The index wraps around the list of 18 colours; for example, index 20 gives remainder
        ' 2, which is DarkGreen.
        Dim r As Integer
        ' Only a zero or positive index gives a valid position: DivRem takes the sign of the
        ' dividend, so -1 gives -1.
        System.Math.DivRem(index, aColors.Length, r)

        Return (aColors(r))
    End Function

    ''' <summary>
    ''' Blank colours are grays that do not appear in the rotating curve list, so blanks stay
    ''' apart from curves.
    ''' </summary>
    Friend Shared Function BlankColor() As Color
        Return Color.LightGray
    End Function

    Friend Shared Function AverageBlankColor() As Color
        Return Color.DarkGray
    End Function

    Friend Shared Sub ClearModelCreators()
        _modelCreators = Nothing
    End Sub

    Friend Shared Function CreateModelFromDisplayName(ByVal modelType As EnumsAndHelp.KineticsAffinityMode, ByVal modelName As String) As ModelBase
        Return KineticsAffinity.ModelCreators.CreateModelFromDisplayName(modelType, modelName)
    End Function

    Friend Shared Function CreateModelFromModelSection(ByVal modelSection As Solrato.XmlManagement.XmlSection) As ModelBase
        Dim aModelBase As ModelBase = Nothing
        Dim aModelName As String = modelSection.GetAttribute("Name").Value
        Dim aModelType As String = modelSection.GetAttribute("Type")?.Value
        Dim aModelDefinition As String = modelSection.GetAttribute("Definition").Value

        Dim aType As EnumsAndHelp.KineticsAffinityMode
        ' Enum.Parse is case-sensitive. Any unknown Type text, including a missing one, is
        ' mapped to Undefined instead of stopping the load.
        Try
            aType = CType(System.Enum.Parse(GetType(EnumsAndHelp.KineticsAffinityMode), aModelType), EnumsAndHelp.KineticsAffinityMode)
        Catch e As ArgumentException
            aType = EnumsAndHelp.KineticsAffinityMode.Undefined
        End Try

        ' Definition must be PreDefined or UserDefined, and a user-defined model must be
        ' Kinetics or Affinity; otherwise no model exists and Nothing is returned.
        Select Case aModelDefinition
            Case "PreDefined"
                aModelBase = KineticsAffinity.ModelCreators.CreateModelFromDisplayName(aType, aModelName)

            Case "UserDefined"
                Select Case aType
                    Case EnumsAndHelp.KineticsAffinityMode.Kinetics
                        aModelBase = New Solrato.S200.Evaluation.KineticsAffinity.ModelKineticsUserDefined(aModelName)

                    Case EnumsAndHelp.KineticsAffinityMode.Affinity
                        aModelBase = New Solrato.S200.Evaluation.KineticsAffinity.ModelAffinityUserDefined(aModelName)

                End Select

        End Select

        ' Whichever way the model was built, its saved settings are read from the same section
        ' afterwards.
        If aModelBase IsNot Nothing Then aModelBase.OpenFromMethod(modelSection)

        Return aModelBase
    End Function


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Shows a help topic, considering instance and user mode, using the general help
    ''' manager. Displays a DialogBox when an error occurs. 
    ''' </summary>
    ''' <param name="owner">the Form used as owener for the dialog box</param>
    ''' <param name="topic">topic to be displayed</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Shared Sub ShowHelpTopic(ByVal owner As System.Windows.Forms.Form, ByVal topic As EnumsAndHelp.HelpTopic)
        ' Errors from the help manager are shown in a dialog over the owner and are not passed
        ' on to the caller.
        Try
            HelpManager.Instance.ShowHelp(owner, HelpNavigator.Topic, HelpTopicToString(topic))

        Catch ex As Exception
            ExceptionManager.Instance.ShowDialog(owner, ex)

        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Converts the <see cref="EnumsAndHelp.HelpTopic"/> enum to a string to
    ''' be passed to the general help manager. Considers user and instance mode.
    ''' </summary>
    ''' <param name="topic">the <see cref="EnumsAndHelp.HelpTopic"/> enum</param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Shared Function HelpTopicToString(ByVal topic As EnumsAndHelp.HelpTopic) As String
        ' For example, topic ModelEditMode becomes "KinSummary_ModelEditMode" when the flag is
        ' set and "KineticsAffinity_ModelEditMode" when it is not.
        If KineticsSummaryHelp Then
            Return ("KinSummary_" + topic.ToString())
        Else
            Return ("KineticsAffinity_" + topic.ToString())
        End If
    End Function

#End Region

End Class
