''' <summary>
''' Collects the enumerations shared by the kinetics and affinity evaluation code, with a pair of
''' functions that turn a PrmMapTo value into its display label and back again. MapToToString and
''' StringToMapTo are inverses only while their label strings stay identical. No enum here sets
''' explicit values, so each member's value is its position counted from zero, and inserting a
''' member shifts every later value.
''' </summary>
Public Module EnumsAndHelp

#Region " Enums "
 Friend Enum WizardGridMode
  SelectCurves
  CutCurves
 End Enum

 ''' <summary>
 ''' Unknown mode can be Kinetics or Affinity
 ''' </summary>
 Public Enum KineticsAffinityMode
  ''' <summary>
  ''' Undefined is member 0, so an unassigned KineticsAffinityMode variable holds it.
  ''' FitControl.SetChartMode sets X-axis labels only for Kinetics and Affinity, and the other modes
  ''' leave the labels unchanged.
  ''' </summary>
  Undefined
  Kinetics
  Affinity
  KineticScreen
  AffinityScreen
 End Enum

 Friend Enum KineticsMode
  Classic
  Titration
 End Enum

 Friend Enum RelativeToInjection
  AfterInjectionStart
  BeforeInjectionStop
  AfterInjectionStop
 End Enum

 Public Enum CutType
  Master
  Detail
 End Enum

 Public Enum ApplySettingsTo
  None
  Selected
  Flagged
  All
 End Enum

 Friend Enum CurveStatus
  Ok
  IncompleteSampleInjection
  MissingConc
  FailedToInterpretConc
  FailedToConvertConcToMolar
 End Enum

 Friend Enum SingleMultipleMode

  ''' <summary>
  ''' Single is bracketed because it is a Visual Basic keyword.
  ''' </summary>
  [Single]
  Multiple

 End Enum

 Friend Enum ModelEditingMode
  Interaction
  Equation
 End Enum

 Public Enum PrmInjection
  Always ' Default
  OnlyAss
  OnlyDiss
 End Enum

 Public Enum PrmFormat
  Unknown
  Fitted
  Exponential
  Time
  Response
  User
  StdErr
  ThreeDecimal
 End Enum

#Region " PrmMapTo "
 Public Enum PrmMapTo
  Nada
  InjectionStartTime
  InjectionStopTime
  MolarConcentration
  MW
  Flow
  MolarConcentration2
  MW2
  Keyword
 End Enum

 ''' <summary>
 ''' These labels must match the strings in StringToMapTo exactly, or a label no longer maps back
 ''' to its value.
 ''' </summary>
 Friend Function MapToToString(ByVal map As PrmMapTo) As String
  Select Case map
   ' Nada gives an empty label, and StringToMapTo maps an empty string back to Nada, so the round
   ' trip holds.
   Case PrmMapTo.Nada
    Return ""
   Case PrmMapTo.InjectionStartTime
    Return "Injection start time (s)"
   Case PrmMapTo.InjectionStopTime
    Return "Injection stop time (s)"
   Case PrmMapTo.MolarConcentration
    Return "Concentration (M)"
   Case PrmMapTo.MW
    Return "Molecular weight (Da)"
   Case PrmMapTo.Flow
    Return "Flow (µl/min)"
   Case PrmMapTo.MolarConcentration2
    Return "Concentration 2 (M)"
   Case PrmMapTo.MW2
    Return "Molecular weight 2 (Da)"
   Case PrmMapTo.Keyword
    Return "Keyword"
   ' A number outside the enum, such as CType(99, PrmMapTo), also gives an empty label, which
   ' reads back as Nada.
   Case Else
    Return ""
  End Select
 End Function

 ''' <summary>
 ''' Matching is exact and case-sensitive. A string with no matching label reaches the end without
 ''' a Return, so the function yields the default value, Nada.
 ''' </summary>
 Friend Function StringToMapTo(ByVal mapTo As String) As PrmMapTo
  Select Case mapTo
   Case ""
    Return PrmMapTo.Nada
   Case "Injection start time (s)"
    Return PrmMapTo.InjectionStartTime
   Case "Injection stop time (s)"
    Return PrmMapTo.InjectionStopTime
   Case "Concentration (M)"
    Return PrmMapTo.MolarConcentration
   Case "Concentration 2 (M)"
    Return PrmMapTo.MolarConcentration2
   ' The micro sign must be the same character as in MapToToString, because a look-alike such as
   ' the Greek mu would not match.
   Case "Flow (µl/min)"
    Return PrmMapTo.Flow
   Case "Molecular weight (Da)"
    Return PrmMapTo.MW
   Case "Molecular weight 2 (Da)"
    Return PrmMapTo.MW2
   Case "Keyword"
    Return PrmMapTo.Keyword
  End Select
 End Function
#End Region

 Friend Enum HelpTopic
  AdjustInjection
  AffinityRpt
  ParameterSettingsPreDefined
  ParametersUserDefined
  ModelAdministrationKinetics
  ModelAdministrationAffinity
  ImportModels
  ExportModels
  ModelEditMode
  EditInteractionModel
  EditEquationModelKinetics
  EditEquationModelAffinity
  NewReactant
  AddEditParameter
  RateEquations
  Components
  CheckKineticData
  EvaluationDetails
  BatchFitting
  Preferences
  CurveAppearance
  ExportColumns
  ScreeningCreate
  ScreeningEdit
  ScreeningResults
  ScreeningEditColumns
  ScreeningSelectModelAffinity
  ScreeningSelectModelKinetic
  ScreeningSelectData
  ScreeningRanges
  ScreeningCreateMethod
  ScreeningFit
  EditColumns
  ScreeningPrint
 End Enum

#End Region

End Module
