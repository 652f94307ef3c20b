''' <summary>
''' Passes a requested properties change from the code that raises the event to its handlers: the
''' target scope, the affected model, whether a new model should be created, and whether adjustments
''' changed, with their settings. All values are fixed in the constructor and exposed read-only, so
''' no handler can reassign them.
''' </summary>
Friend Class PropertiesChangedEventArgs
	Inherits EventArgs

	Private ReadOnly _applyTo As ApplyTo
	Private ReadOnly _model As ModelBase
	Private ReadOnly _addNewModel As Boolean
	Private ReadOnly _adjustmentsModified As Boolean
	Private ReadOnly _adjustmentSettings As IAdjustmentSettings

	''' <summary>
	''' The target for the change using to apply for.
	''' </summary>
	Public ReadOnly Property ApplyTo() As ApplyTo
		Get
			Return _applyTo
		End Get
	End Property


	Public ReadOnly Property Model() As ModelBase
		Get
			Return _model
		End Get
	End Property

	''' <summary>
	''' Flag if a new model should be generated
	''' </summary>
	Public ReadOnly Property AddNewModel() As Boolean
		Get
			Return _addNewModel
		End Get
	End Property

	Public ReadOnly Property AdjustmentsModified() As Boolean
		Get
			Return _adjustmentsModified
		End Get
	End Property

	Public ReadOnly Property AdjustmentSettings() As IAdjustmentSettings
		Get
			Return _adjustmentSettings
		End Get
	End Property

	''' <summary>
	''' The settings are stored whatever AdjustmentsModified says, since nothing here links the two,
	''' so handlers decide when to read them.
	''' </summary>
	Public Sub New(ByVal applyTo As ApplyTo, ByVal model As ModelBase, ByVal addNewModel As Boolean, ByVal adjustmentsModified As Boolean, ByVal adjustmentSettings As IAdjustmentSettings)
		_applyTo = applyTo
		_model = model
		_addNewModel = addNewModel
		_adjustmentsModified = adjustmentsModified
		_adjustmentSettings = adjustmentSettings
	End Sub

End Class
