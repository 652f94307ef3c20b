' Turns instrument cycle events, given as an integer id plus a packed parameter string, into
' localized display text, and decides which events belong in the event list. FormatEvent first
' unpacks the semicolon-separated parameters into typed locals with defaults, then picks a
' resource format string by event id and fills it in; some ids add a key suffix to choose a
' variant. All text comes from a resource set named after this class through GetResourceString,
' which reports missing keys. One shared EventFormatSettings instance holds the service mode
' level, evaluation flag and temperature decimals that both IsEventVisible and FormatEvent read.
Imports System.Resources
Imports log4net
Imports Solrato.Framework


''' <summary>
''' Class for formatting cycle events.
''' </summary>
Public Class CycleEventFormatter

    ''' <summary>
    ''' Resource base name is this class's full type name, looked up in the assembly that declares
    ''' it, so the format strings must be embedded under that name next to this class.
    ''' </summary>
    Private Shared ReadOnly _resourceManager_st As ResourceManager = New ResourceManager(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
        System.Reflection.Assembly.GetAssembly(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType()))
    ''' <summary>
    ''' Shared field initializers run in the order written, so the resource manager above must stay
    ''' declared before this line; GetResourceString needs it to look up the "NA" text. This text is
    ''' the "not available" default for several location and name parameters, and FormatEvent also
    ''' compares against it to tell whether a parameter arrived.
    ''' </summary>
    Private Shared ReadOnly _notAvailable_st As String = GetResourceString("NA")

    ''' <summary>
    ''' Receives a Fatal entry for every resource key GetResourceString cannot find.
    ''' </summary>
    Private Shared _log_st As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType())
    ''' <summary>
    ''' Only instance of the settings for the whole process. Callers change it through the Settings
    ''' property, and each later IsEventVisible or FormatEvent call uses the new values.
    ''' </summary>
    Private Shared _settings As New EventFormatSettings

    ''' <summary>
    ''' Every member is Shared, so an instance carries no state of its own.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns the shared instance itself, so assigning its fields (for example ServiceModeLevel)
    ''' affects all formatting from then on.
    ''' </summary>
    Public Shared ReadOnly Property Settings() As EventFormatSettings
        Get
            Return _settings
        End Get
    End Property

    ''' <summary>
    ''' Should an event be visible/displayed in the event list or not?
    ''' </summary>
    ''' <param name="eventId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsEventVisible(ByVal eventId As Integer) As Boolean
        ' Visibility depends only on the event id and the shared service mode level. Example: at
        ' ServiceModeLevel 3 the two bottle insertion events are shown but InstrumentWarmUpStarted
        ' is hidden; at level 4 all three are shown; at 0 none of them.
        Select Case eventId

            Case SharedModules.CycleEventIds.RecycleBottleInsertionNeeded
                '// Only display the following events during service mode.
                Return _settings.IsServiceServiceModeActive()

            Case SharedModules.CycleEventIds.BufferBottleInsertionNeeded
                Return _settings.IsServiceServiceModeActive()

            Case CycleEventIds.InstrumentWarmUpStarted
                Return _settings.IsInternalServiceModeActive()

            ' Every other id is always visible, whatever the settings.
            Case Else
                Return True

        End Select
    End Function

    ''' <summary>
    ''' Expects eventParameters to be non-Nothing, since its Length is read. Each segment between
    ''' semicolons is a one-character key followed by its value, for example "xRack1;z12.5" gives
    ''' rackName "Rack1" and captureVolume 12.5. Unknown keys are skipped, and a repeated key
    ''' overwrites the earlier value, except "p", which fills successive slots.
    ''' </summary>
    Public Shared Function FormatEvent(ByVal eventId As Integer, ByVal eventParameters As String) As String
        Dim localizedString As String
        Dim localizedFormat As String
        Dim time As DateTime

        '// Some parameters can be given default values.
        Dim dockedReagentLocForSelectBottle As String = _notAvailable_st
        ' Decoded later by SelectTray into a row and a column.
        Dim newSampleTransferPosition_zeroBased As Integer = 0
        Dim sourceLocationForPosition As String = _notAvailable_st
        Dim destinationLocationForPosition As String = _notAvailable_st
        Dim destinationForSample As String = _notAvailable_st
        Dim bolConcentrationEstimationUsed As Boolean = False
        ' -1 is the value used when no "t", "z", "%" or "f" segment arrives, so events that lack
        ' them show -1.
        Dim fltTemperature As Single = -1
        Dim reagentName As String = _notAvailable_st
        ' Starts empty rather than as the "NA" text because several cases test its Length, or
        ' compare with "", to choose a format variant.
        Dim rackName As String = ""
        Dim injectId As String = ""
        Dim captureVolume As Double = -1
        Dim columnPos As Integer = -1
        Dim flowPathConcentr As Double = -1
        Dim selCycleNumber As Integer = 0
        Dim scriptName As String = ""

        '// Split event parameters into individual parameters.
        If eventParameters.Length > 0 Then
            ' Values cannot contain ';', since it separates segments. Each segment must hold at
            ' least its one-letter key, because Substring(0, 1) reads it.
            Dim parameters() As String = eventParameters.Split(";")
            '// Go through all parameters and check if parameter value is empty or not.
            For Each parameter As String In parameters
                Dim parameterValue As String = parameter.Substring(1)
                ' Keys are lowercased, so "P" and "p" are treated alike; "%" is unaffected.
                Select Case parameter.Substring(0, 1).ToLower
                    Case "c" '// dockedReagentLocForSelectBottle
                        dockedReagentLocForSelectBottle = parameterValue
                    Case "b" '// script
                        scriptName = parameterValue
                    Case "d" '// Date.
                        Dim doubleValueOADate As Double
                        ' Parsed with the invariant culture so "1.5" reads the same on every UI
                        ' culture. The value is an OLE Automation date: the whole part counts days
                        ' and the fraction is the time of day.
                        doubleValueOADate = Double.Parse(parameterValue, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
                        time = DateTime.FromOADate(doubleValueOADate)
                    Case "e" 'New sample transfer position.
                        newSampleTransferPosition_zeroBased = CInt(parameterValue)
                    Case "f"
                        flowPathConcentr = Double.Parse(parameterValue, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
                    Case "i" 'ReagentID/Rack barcode string
                        injectId = parameterValue
                    Case "l" 'Concentration estimation used in a sensor fluidics event.
                        ' Only "0", after trimming, means false; any other text, including an
                        ' empty value, sets the flag to true.
                        If parameterValue.Trim = "0" Then
                            bolConcentrationEstimationUsed = False
                        Else
                            bolConcentrationEstimationUsed = True
                        End If
                    Case "p" 'Source, destination, destination, destination pair.
                        ' The first "p" segment is split on commas into source, destination and
                        ' sample destination. Later "p" segments fill the next free slot instead.
                        ' Example: "pA1,B2" then "pC3" gives source A1, destination B2, sample
                        ' destination C3; "pA1" then "pB2" then "pC3" gives the same.
                        If sourceLocationForPosition = _notAvailable_st Then
                            Dim params() As String = parameterValue.Split(",")
                            sourceLocationForPosition = params(0)
                            ' UBound is the highest index, so a value without commas sets only the
                            ' source and leaves the other slots at the "NA" text.
                            If UBound(params) >= 1 Then
                                destinationLocationForPosition = params(1)
                            End If
                            If UBound(params) >= 2 Then
                                destinationForSample = params(2)
                            End If
                        Else
                            If destinationLocationForPosition = _notAvailable_st Then
                                destinationLocationForPosition = parameterValue
                            Else
                                destinationForSample = parameterValue
                            End If
                        End If
                    Case "q" '// selcycle
                        selCycleNumber = CInt(parameterValue)
                    Case "s" '// runName
                        Dim runNumber As Integer = CInt(parameterValue)
                    Case "t" 'Temperature.
                        ' Parsed as Double with the invariant culture, then narrowed to Single.
                        fltTemperature = CSng(Double.Parse(parameterValue, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
                    Case "v" 'Volume.
                        ' Commas are swapped for the current culture's list separator, so with a
                        ' separator of ";" the value "A,B" is shown as "A;B".
                        reagentName = parameterValue.Replace(",", Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator)
                    Case "x" 'Rack name. The user will see a name like “Rack1” in the GUI and in Insight. Internally the software maintains a relation between that name and the barcode of the rack.
                        rackName = parameterValue
                    Case "z"
                        captureVolume = Double.Parse(parameterValue, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
                    Case "%"
                        columnPos = CInt(parameterValue)
                End Select
            Next
        End If

        Select Case eventId

            ' Each case below looks up a format by key and fills its placeholders with the parsed
            ' values. A key built from an enum member's ToString is that member's name.
            Case SharedModules.CycleEventIds.CycleExecutionStarted
                localizedFormat = GetResourceString(SharedModules.CycleEventIds.CycleExecutionStarted.ToString)
                ' Shown in the current culture's short date and long time formats.
                localizedString = String.Format(localizedFormat, time.ToShortDateString & " " & time.ToLongTimeString)

            Case SharedModules.CycleEventIds.PressureDriftProhibitsCycleStart
                localizedFormat = GetResourceString(SharedModules.CycleEventIds.PressureDriftProhibitsCycleStart.ToString)
                localizedString = String.Format(localizedFormat, rackName)

            Case SharedModules.CycleEventIds.WorkingTemperatureAchieved
                localizedFormat = GetResourceString(SharedModules.CycleEventIds.WorkingTemperatureAchieved.ToString)
                ' Measured temperatures use NumberOfActualTemperatureDecimals (default 2), while
                ' the set point below uses NumberOfSetTemperatureDecimals (default 0).
                localizedString = String.Format(localizedFormat, NumberFormatter.FormatDecimals(fltTemperature, _settings.NumberOfActualTemperatureDecimals, Nothing))

            Case SharedModules.CycleEventIds.WorkingTemperatureSet
                localizedFormat = GetResourceString(SharedModules.CycleEventIds.WorkingTemperatureSet.ToString)
                localizedString = String.Format(localizedFormat, NumberFormatter.FormatDecimals(fltTemperature, _settings.NumberOfSetTemperatureDecimals, Nothing))

            Case SharedModules.CycleEventIds.InjectionStarted
                ' A non-empty rack name selects the "x" variant, which takes the rack name before
                ' the capture volume.
                If rackName.Length > 0 Then
                    localizedFormat = GetResourceString(SharedModules.CycleEventIds.InjectionStarted.ToString & "x")
                    localizedString = String.Format(localizedFormat, rackName, NumberFormatter.FormatToMaxDigits(captureVolume, 3, Nothing))
                Else
                    localizedFormat = GetResourceString(SharedModules.CycleEventIds.InjectionStarted.ToString)
                    localizedString = String.Format(localizedFormat, NumberFormatter.FormatToMaxDigits(captureVolume, 3, Nothing))
                End If

            Case SharedModules.CycleEventIds.InjectionStopped
                localizedFormat = GetResourceString(SharedModules.CycleEventIds.InjectionStopped.ToString)
                localizedString = String.Format(localizedFormat, rackName)

            Case SharedModules.CycleEventIds.ClogReported
                ' Four variants: "q" when a nonzero cycle number arrived and "x" when a rack name
                ' arrived. Example: "q3;xRack1" selects ClogReportedqx filled with "Rack1", while
                ' no segments at all selects ClogReported filled with the "NA" text. The filled
                ' text is held in localizedFormat so the service suffix can be appended below.
                If selCycleNumber = 0 Then
                    If rackName.Length <> 0 Then
                        localizedFormat = GetResourceString(SharedModules.CycleEventIds.ClogReported.ToString & "x")
                        localizedFormat = String.Format(localizedFormat, rackName)
                    Else
                        localizedFormat = GetResourceString(SharedModules.CycleEventIds.ClogReported.ToString)
                        localizedFormat = String.Format(localizedFormat, dockedReagentLocForSelectBottle)
                    End If
                Else
                    If rackName.Length <> 0 Then
                        localizedFormat = GetResourceString(SharedModules.CycleEventIds.ClogReported.ToString & "qx")
                        localizedFormat = String.Format(localizedFormat, rackName)
                    Else
                        localizedFormat = GetResourceString(SharedModules.CycleEventIds.ClogReported.ToString & "q")
                        localizedFormat = String.Format(localizedFormat, dockedReagentLocForSelectBottle)
                    End If
                End If
                ' At service level 3 or higher, the "Service" text is appended, filled with the
                ' cycle number (0 when no "q" segment arrived).
                If _settings.IsServiceServiceModeActive Then
                    Dim textServiceMode As String = ""
                    textServiceMode = GetResourceString(SharedModules.CycleEventIds.ClogReported.ToString & "Service")
                    textServiceMode = String.Format(textServiceMode, selCycleNumber)
                    localizedString = localizedFormat & textServiceMode
                Else
                    localizedString = localizedFormat
                End If

            Case SharedModules.CycleEventIds.SelectTray
                ' The position packs a row and a column as row * 256 + column. Example: 515 \ 256
                ' = 2 and 515 - 512 = 3, shown as "002:003".
                Dim trayRow As Integer = newSampleTransferPosition_zeroBased \ 256
                Dim trayColumn As Integer = newSampleTransferPosition_zeroBased - (trayRow * 256)

                Dim trayRowColumnNumbers As String = String.Format("{0:000}:{1:000}", trayRow, trayColumn)

                localizedFormat = GetResourceString(SharedModules.CycleEventIds.SelectTray.ToString)
                localizedString = String.Format(localizedFormat, trayRowColumnNumbers, rackName)

            Case SharedModules.CycleEventIds.SelectRack
                localizedFormat = GetResourceString(SharedModules.CycleEventIds.SelectRack.ToString)
                localizedString = String.Format(localizedFormat, rackName)

            Case SharedModules.CycleEventIds.SelectBottle
                ' A comma in the "c" value means several locations, which selects the "multi"
                ' variant; both variants take the same argument.
                If dockedReagentLocForSelectBottle.IndexOf(","c) >= 0 Then
                    localizedFormat = GetResourceString(SharedModules.CycleEventIds.SelectBottle.ToString & "multi")
                    localizedString = String.Format(localizedFormat, dockedReagentLocForSelectBottle)
                Else
                    localizedFormat = GetResourceString(SharedModules.CycleEventIds.SelectBottle.ToString)
                    localizedString = String.Format(localizedFormat, dockedReagentLocForSelectBottle)
                End If

            Case SharedModules.CycleEventIds.PressureDriftNoted
                localizedFormat = GetResourceString(SharedModules.CycleEventIds.PressureDriftNoted.ToString)
                ' Placed with String.Format's default Double formatting, which follows the current
                ' culture.
                localizedString = String.Format(localizedFormat, flowPathConcentr)

            Case SharedModules.CycleEventIds.BidirectionalWash, SharedModules.CycleEventIds.ScriptWash
                ' eventId is an Integer, so eventId.ToString gives the numeric id as text, not the
                ' member name. The resources for these cases must therefore be stored under the
                ' number, unlike cases that call ToString on the enum member.
                localizedFormat = GetResourceString(eventId.ToString)
                localizedString = String.Format(localizedFormat, rackName)

            Case SharedModules.CycleEventIds.SampleCounterUpdate
                ' Variant choice: no "p" segment gives the plain text; source and destination give
                ' "pp"; source only plus a "c" value gives "cp"; source alone gives "p".
                If sourceLocationForPosition = _notAvailable_st Then
                    localizedFormat = GetResourceString(SharedModules.CycleEventIds.SampleCounterUpdate.ToString)
                Else
                    If destinationLocationForPosition <> _notAvailable_st Then
                        localizedFormat = GetResourceString(SharedModules.CycleEventIds.SampleCounterUpdate.ToString & "pp")
                        localizedFormat = String.Format(localizedFormat, sourceLocationForPosition, destinationLocationForPosition)
                    Else
                        If dockedReagentLocForSelectBottle <> _notAvailable_st Then
                            localizedFormat = GetResourceString(SharedModules.CycleEventIds.SampleCounterUpdate.ToString & "cp")
                            localizedFormat = String.Format(localizedFormat, dockedReagentLocForSelectBottle, sourceLocationForPosition)
                        Else
                            localizedFormat = GetResourceString(SharedModules.CycleEventIds.SampleCounterUpdate.ToString & "p")
                            localizedFormat = String.Format(localizedFormat, sourceLocationForPosition)
                        End If
                    End If
                End If

                ' The injection id is appended only when one arrived and the settings are at
                ' internal service level (4 or higher) or EvaluationSoftware is set; otherwise it
                ' is dropped silently. The same rule is repeated in several cases below.
                If injectId <> "" Then
                    If _settings.IsInternalServiceModeActive OrElse _settings.EvaluationSoftware Then
                        Dim injectIDformat As String = GetResourceString("InternalInjectId")
                        localizedFormat += String.Format(injectIDformat, injectId)
                    End If
                End If

                localizedString = localizedFormat

            Case SharedModules.CycleEventIds.ObservingTemperature
                localizedString = GetResourceString(SharedModules.CycleEventIds.ObservingTemperature.ToString)

            Case SharedModules.CycleEventIds.TemperatureNotStabilized
                localizedString = GetResourceString(SharedModules.CycleEventIds.TemperatureNotStabilized.ToString)

            Case SharedModules.CycleEventIds.InjectionFlowhogSuspected, SharedModules.CycleEventIds.InstrumentHasBeenCalibrated
                ' Keyed by the numeric id; the "v" value fills the format before the optional
                ' injection id suffix is appended.
                localizedFormat = GetResourceString(eventId.ToString)
                localizedFormat = String.Format(localizedFormat, reagentName)
                If injectId <> "" Then
                    If _settings.IsInternalServiceModeActive OrElse _settings.EvaluationSoftware Then
                        Dim injectIDformat As String = GetResourceString("InternalInjectId")
                        localizedFormat += String.Format(injectIDformat, injectId)
                    End If
                End If
                localizedString = localizedFormat

            Case SharedModules.CycleEventIds.TemperaturBlockNotStable
                localizedFormat = GetResourceString(SharedModules.CycleEventIds.TemperaturBlockNotStable.ToString)
                localizedString = String.Format(localizedFormat, sourceLocationForPosition)

            Case SharedModules.CycleEventIds.AllReagentsUsedUp
                localizedFormat = GetResourceString(SharedModules.CycleEventIds.AllReagentsUsedUp.ToString)
                ' Unformatted text; only the injection id suffix can be added to it.
                If injectId <> "" Then
                    If _settings.IsInternalServiceModeActive OrElse _settings.EvaluationSoftware Then
                        Dim injectIDformat As String = GetResourceString("InternalInjectId")
                        localizedFormat += String.Format(injectIDformat, injectId)
                    End If
                End If
                localizedString = localizedFormat

            Case SharedModules.CycleEventIds.ReagentInfoUsedForInjection
                localizedString = String.Format(GetResourceString(SharedModules.CycleEventIds.ReagentInfoUsedForInjection.ToString), reagentName, sourceLocationForPosition, destinationLocationForPosition)

            Case SharedModules.CycleEventIds.ReagentsUsedUpForLine
                localizedString = String.Format(GetResourceString(SharedModules.CycleEventIds.ReagentsUsedUpForLine.ToString), reagentName, sourceLocationForPosition)

            Case SharedModules.CycleEventIds.IntakeOfSample
                ' Column position comes from "%" and stays -1 if that segment is absent; the three
                ' location values come from the "p" slots.
                localizedString = String.Format(GetResourceString(SharedModules.CycleEventIds.IntakeOfSample.ToString), columnPos, sourceLocationForPosition, destinationLocationForPosition, destinationForSample)

            Case SharedModules.CycleEventIds.IntakeOfSampleFromRack
                localizedString = String.Format(GetResourceString(SharedModules.CycleEventIds.IntakeOfSampleFromRack.ToString), reagentName, sourceLocationForPosition)

            Case SharedModules.CycleEventIds.ReagentsAreUsed
                localizedString = String.Format(GetResourceString(SharedModules.CycleEventIds.ReagentsAreUsed.ToString), reagentName)

            Case SharedModules.CycleEventIds.DispensingToFilledBottleNotPossible
                localizedFormat = GetResourceString(SharedModules.CycleEventIds.DispensingToFilledBottleNotPossible.ToString)
                localizedString = String.Format(localizedFormat, sourceLocationForPosition)

            Case SharedModules.CycleEventIds.FractionReservoirRackReplaced
                localizedFormat = GetResourceString(SharedModules.CycleEventIds.FractionReservoirRackReplaced.ToString)
                localizedString = String.Format(localizedFormat, rackName)

            Case SharedModules.CycleEventIds.InjectIDSetManually
                localizedFormat = GetResourceString(SharedModules.CycleEventIds.InjectIDSetManually.ToString)
                localizedString = String.Format(localizedFormat, reagentName, sourceLocationForPosition)

            Case SharedModules.CycleEventIds.SampleRackReplaced
                localizedFormat = GetResourceString(SharedModules.CycleEventIds.SampleRackReplaced.ToString)
                localizedString = String.Format(localizedFormat, rackName)

            Case SharedModules.CycleEventIds.InjectSample, SharedModules.CycleEventIds.SampleCounterUpdateWithoutSelectBottle, SharedModules.CycleEventIds.InjectSampleFromTray
                ' Keyed by the numeric id. An empty rack name is replaced by the "NoRack" resource
                ' text before formatting.
                localizedFormat = GetResourceString(eventId.ToString)
                If rackName = "" Then
                    rackName = GetResourceString("NoRack")
                End If
                localizedString = String.Format(localizedFormat, rackName)

            Case SharedModules.CycleEventIds.FractionationMode
                localizedFormat = GetResourceString(SharedModules.CycleEventIds.FractionationMode.ToString)
                If injectId <> "" Then
                    If _settings.IsInternalServiceModeActive OrElse _settings.EvaluationSoftware Then
                        Dim injectIDformat As String = GetResourceString("InternalInjectId")
                        localizedFormat += String.Format(injectIDformat, injectId)
                    End If
                End If
                localizedString = localizedFormat

            Case SharedModules.CycleEventIds.SampleInjectionSuspension, SharedModules.CycleEventIds.SampleIntakeSuspension
                ' Both ids use their numeric text as key and share the injection id suffix rule.
                localizedFormat = GetResourceString(eventId.ToString)
                If injectId <> "" Then
                    If _settings.IsInternalServiceModeActive OrElse _settings.EvaluationSoftware Then
                        Dim injectIDformat As String = GetResourceString("InternalInjectId")
                        localizedFormat += String.Format(injectIDformat, injectId)
                    End If
                End If
                localizedString = localizedFormat

            Case SharedModules.CycleEventIds.SampleDispensingStarted
                localizedFormat = GetResourceString(SharedModules.CycleEventIds.SampleDispensingStarted.ToString)
                Dim pressureValue As String
                ' The sign of the "q" value chooses the pressure word: 0 gives Ok, negative gives
                ' Low, positive gives High. Example: "q-2" looks up "PressureLowValue".
                If selCycleNumber = 0 Then
                    pressureValue = "Ok"
                ElseIf selCycleNumber < 0 Then
                    pressureValue = "Low"
                Else
                    pressureValue = "High"
                End If
                pressureValue = GetResourceString(String.Format("Pressure{0}Value", pressureValue))
                localizedString = String.Format(localizedFormat, pressureValue)

            Case SharedModules.CycleEventIds.DualInjectionNeedle, SharedModules.CycleEventIds.SuspendingInjectionNeedle
                localizedFormat = GetResourceString(eventId.ToString)
                ' Keyed by the numeric id; all three "p" slots are passed, so unfilled ones show
                ' the "NA" text.
                localizedString = String.Format(localizedFormat, sourceLocationForPosition, destinationLocationForPosition, destinationForSample)

            Case SharedModules.CycleEventIds.CapillaryFlushStartedDuringIntake
                localizedFormat = GetResourceString(eventId.ToString)
                localizedString = String.Format(localizedFormat, rackName)

            Case SharedModules.CycleEventIds.FractionsReadyForCollection90D, SharedModules.CycleEventIds.FractionsReadyForCollection90T, SharedModules.CycleEventIds.FractionsReadyForCollection180
                ' The three collection ids share one branch, but each looks up its own numeric
                ' key.
                localizedFormat = GetResourceString(eventId.ToString)
                localizedString = String.Format(localizedFormat, sourceLocationForPosition)

            Case SharedModules.CycleEventIds.InstrumentWarmUpStarted
                localizedFormat = GetResourceString(eventId.ToString)
                localizedString = String.Format(localizedFormat, rackName)

            Case SharedModules.CycleEventIds.SetTemperature, SharedModules.CycleEventIds.SetTemperatureDuringRun
                localizedFormat = GetResourceString(eventId.ToString)
                ' CInt rounds to the nearest integer, with halves going to the even neighbour:
                ' 37.5 shows as 38 and 36.5 as 36. Without a "t" segment this shows -1.
                localizedString = String.Format(localizedFormat, CInt(fltTemperature))

            Case SharedModules.CycleEventIds.RunBootedFromDir
                localizedFormat = GetResourceString(eventId.ToString)
                localizedString = String.Format(localizedFormat, scriptName, rackName)

            Case SharedModules.CycleEventIds.NewSeriesStarted
                Dim concentrationEstimationText As String
                ' The flag from "l" chooses between the NewSeriesStartedTrue and
                ' NewSeriesStartedFalse texts, which use the member name, while the main format is
                ' keyed by the numeric id.
                If bolConcentrationEstimationUsed = True Then
                    concentrationEstimationText = GetResourceString(SharedModules.CycleEventIds.NewSeriesStarted.ToString & "True")
                Else
                    concentrationEstimationText = GetResourceString(SharedModules.CycleEventIds.NewSeriesStarted.ToString & "False")
                End If
                localizedFormat = GetResourceString(eventId.ToString)
                localizedString = String.Format(localizedFormat, rackName, concentrationEstimationText)

            Case SharedModules.CycleEventIds.StartUsingNewFlowcells
                localizedFormat = GetResourceString(eventId.ToString)
                localizedString = String.Format(localizedFormat, reagentName)

            Case SharedModules.CycleEventIds.WritingChipCalibrationDataToInstrument, SharedModules.CycleEventIds.CalibratedChipDetected
                localizedFormat = GetResourceString(eventId.ToString)
                localizedString = String.Format(localizedFormat, rackName)

            Case Else
                ' Reads the resource manager directly, so a missing key here causes no log entry
                ' or message box. Any id with a matching resource is shown as that plain text;
                ' otherwise "UnknownEvent" is filled with the id and the raw parameter string.
                localizedFormat = _resourceManager_st.GetString(eventId.ToString)
                If localizedFormat Is Nothing Then
                    localizedFormat = GetResourceString("UnknownEvent")
                    localizedFormat = String.Format(localizedFormat, eventId, eventParameters)
                End If
                localizedString = localizedFormat

        End Select

        Return localizedString
    End Function

    ''' <summary>
    ''' Central lookup for this class. A missing key is logged as Fatal and shown in a modal error
    ''' box, which blocks until the user closes it. Then "#" plus the key is returned so callers
    ''' still get text; it has no placeholders, so String.Format returns it unchanged.
    ''' </summary>
    Private Shared Function GetResourceString(ByVal name As String) As String
        Dim resourceString As String = _resourceManager_st.GetString(name)
        If resourceString Is Nothing Then
            Dim message As String = "Missing resource id '" & name & "' in " & _resourceManager_st.BaseName
            _log_st.Fatal(message)
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            resourceString = "#" & name
        End If
        Return resourceString
    End Function

#Region "EventFormatSettings"

    ''' <summary>
    ''' Plain holder of display options. The Friend constructor lets only this assembly create
    ''' instances, so callers reach it through CycleEventFormatter.Settings.
    ''' </summary>
    Public Class EventFormatSettings
        Public NumberOfActualTemperatureDecimals As Integer = 2
        Public NumberOfSetTemperatureDecimals As Integer = 0
        ''' <summary>
        ''' Level thresholds: 3 or higher counts as service mode and 4 or higher as internal service
        ''' mode, so level 4 satisfies both checks.
        ''' </summary>
        Public ServiceModeLevel As Integer = 0
        Public EvaluationSoftware As Boolean = False

        ''' <summary>
        ''' Gates InstrumentWarmUpStarted visibility and, together with EvaluationSoftware, the
        ''' injection id suffix.
        ''' </summary>
        Public Function IsInternalServiceModeActive() As Boolean
            Return ServiceModeLevel >= 4
        End Function

        ''' <summary>
        ''' Gates the bottle insertion events and the service suffix on ClogReported.
        ''' </summary>
        Public Function IsServiceServiceModeActive() As Boolean
            Return ServiceModeLevel >= 3
        End Function

        Friend Sub New()
        End Sub
    End Class

#End Region

End Class
