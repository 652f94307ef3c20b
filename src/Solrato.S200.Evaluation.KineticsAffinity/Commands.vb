Imports Solrato.XmlManagement

''' <summary>
''' Description of AdjustmentResults.
''' </summary>
Public Class AdjustmentResults
	Implements ICloneable

#Region "Constants"
	''' <summary>
	''' These element names are used both by the section constructor and by Save. Renaming one
	''' means values saved earlier are no longer read back under that name.
	''' </summary>
	Private Const _INITIAL_RMAX_NODE As String = "initialRmax"

	Private Const _ADJUSTED_RMAX_NODE As String = "adjustedRmax"

	Private Const _FINAL_RMAX_NODE As String = "finalRmax"

#End Region

#Region "Member Variables"
	Private ReadOnly _initialRmax As Double

	Private ReadOnly _adjustedRmax As Double

	Private ReadOnly _finalRmax As Double

#End Region

#Region "Properties"
	''' <summary>
	''' Initial value of Rmax
	''' </summary>
	Public ReadOnly Property InitialRmax() As Double
		Get
			Return _initialRmax
		End Get
	End Property

	Public ReadOnly Property AdjustedRmax() As Double
		Get
			Return _adjustedRmax
		End Get
	End Property

	''' <summary>
	''' Final value of Rmax
	''' </summary>
	Public ReadOnly Property FinalRmax() As Double
		Get
			Return _finalRmax
		End Get

	End Property
#End Region

#Region "Construction"
	''' <summary>
	''' Creates new instance and initilazes the variables with given parameters.
	''' </summary>
	'''<param name="initialRmax"><see cref="InitialRmax"/></param>
	'''<param name="adjustedRmax"><see cref="AdjustedRmax"/></param>
	'''<param name="finalRmax"><see cref="FinalRmax"/></param>
	Public Sub New(ByVal initialRmax As Double, _
				  ByVal adjustedRmax As Double, _
				  ByVal finalRmax As Double)
		_initialRmax = initialRmax
		_adjustedRmax = adjustedRmax
		_finalRmax = finalRmax
	End Sub

	''' <summary>
	''' Initializes instance from configuration file
	''' </summary>
	Public Sub New(ByVal section As XmlSection)
		If (section Is Nothing) Then Throw New ArgumentNullException("section")

		_initialRmax = section.GetDouble(_INITIAL_RMAX_NODE)
		_adjustedRmax = section.GetDouble(_ADJUSTED_RMAX_NODE)
		_finalRmax = section.GetDouble(_FINAL_RMAX_NODE)
	End Sub
#End Region

#Region "interface"
	''' <summary>
	''' Saves the values in the section.
	''' </summary>
	Public Sub Save(ByVal section As XmlSection)
		If (section Is Nothing) Then Throw New ArgumentNullException("section")
		section.AddChildNode(_INITIAL_RMAX_NODE, _initialRmax)
		section.AddChildNode(_ADJUSTED_RMAX_NODE, _adjustedRmax)
		section.AddChildNode(_FINAL_RMAX_NODE, _finalRmax)
	End Sub

	''' <summary>
	''' Creates a clone
	''' </summary>
	Public Function Clone() As AdjustmentResults
		' The three fields are ReadOnly Doubles, so building a new instance from them gives a
		' full, independent copy.
		Return New AdjustmentResults(_initialRmax, _adjustedRmax, _finalRmax)
	End Function

	Public Function CloneMe() As Object
		Return Clone()
	End Function

	''' <summary>
	''' ICloneable.Clone goes through CloneMe to Clone, so all three entry points return the
	''' same kind of copy.
	''' </summary>
	Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
		Return Me.CloneMe()
	End Function

#End Region

End Class

''' <summary>
''' <see cref="DetailsCutDialog">Details Cut Dialog</see>
''' event args.
''' </summary>
Public Class CurrentItemChangedEventArgs
	Inherits EventArgs

	''' <summary>
	''' Creates new instance and initilazes the variable with given parameter.
	''' </summary>
	''' <param name="model"><see cref="Model"/></param>
	Public Sub New(ByVal model As ModelFit)
		Me.Model = model
	End Sub

	' ************************************************************************

	''' <summary>
	''' Gets the selected fit on Dialog.
	''' </summary>
	Private _Model As ModelFit
	''' <summary>
	''' Holds the fit selected in the dialog. It can still be replaced after construction.
	''' </summary>
	Public Property Model() As ModelFit
		Get
			Return _Model
		End Get
		Set(ByVal value As ModelFit)
			_Model = value
		End Set
	End Property

End Class
