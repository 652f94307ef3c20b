' Declares the public and internal enums of the kinetics/affinity evaluation, two functions that
' convert PrmMapTo values to and from their display captions, and a base class that owns a list of
' KinCurveItem objects. The two converters must stay in step, because StringToMapTo only
' recognises the exact captions that MapToToString produces. SubSetItem keeps the curve list and
' its name as protected state, which derived classes refill through Init. It lets callers toggle
' each curve's Included flag and reports the count and cycle names of the included curves.
' Disposing a SubSetItem disposes every curve it holds.
Option Strict On

Public Module EnumsAndHelp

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

    Public Enum PrmInjection
        Always
        OnlyAss
        OnlyDiss
    End Enum

    Public Enum PrmFormat
        Unknown
        Fitted
        Time
        Response
        User
        StdErr
    End Enum

    ''' <summary>
    ''' Returns the caption shown for a mapping. Nada and any value outside the enum both give an
    ''' empty string, so both read back as Nada through StringToMapTo.
    ''' </summary>
    Friend Function MapToToString(ByVal map As PrmMapTo) As String
        Select Case map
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
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Reverses MapToToString by exact, case-sensitive text, including the unit suffix and the µ
    ''' sign. A string that matches no case leaves the Select without a Return, so the function
    ''' yields the enum's default value, Nada.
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

#Region "Internal enums and help"

    Friend Enum KineticsAffinityMode
        Undefined
        Kinetics
        Affinity
        ' The S200 screens' modes, named by the dialogs both items share (031); X100 has no screens.
        KineticScreen
        AffinityScreen
    End Enum

    Friend Enum KineticsMode
        Classic
        Titration
    End Enum

    Friend Enum CurveStatus
        Ok
        IncompleteSampleInjection
        MissingConc
        FailedToInterpretConc
        FailedToConvertConcToMolar
    End Enum

    Friend Enum RelativeToInjection
        AfterInjectionStart
        BeforeInjectionStop
        AfterInjectionStop
    End Enum

    Friend Enum WizardGridMode
        SelectCurves
        CutCurves
    End Enum

    Friend Enum HelpTopic
        WizStepSelectCurves
        WizStepCutCurves
        WizStepAffinityRpt
        WizStepKineticsFit
        WizStepAffinityFit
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
        Results
    End Enum

    Friend Enum ModelEditingMode
        Interaction
        Equation
    End Enum

#End Region

End Module

'Wizard  
Public MustInherit Class SubSetItem
    Implements IEnumerable, IDisposable, IEnumerable(Of KinCurveItem)

#Region "Disposing"

    ''' <summary>
    ''' Disposes the held curves only when called with disposing True. On either path the object is
    ''' marked disposed, so any later call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                For Each curve As KinCurveItem In _curves
                    curve.Dispose()
                Next
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in the Dispose(ByVal disposing As Boolean) sub above.
        Dispose(True)
        ' Runs after Dispose(True), so the runtime skips any finalizer for this object.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "Loading and init"

    ''' <summary>
    ''' Creates the empty curve list that every other member iterates. Until a derived class fills
    ''' it, counts are zero and the cycle-name results are empty.
    ''' </summary>
    Public Sub New()
        _curves = New List(Of KinCurveItem)
    End Sub

    ''' <summary>
    ''' Resets the subset for reuse. Existing curves are disposed before the list is cleared, so
    ''' refilling after Init leaves no old items undisposed; the name is then replaced.
    ''' </summary>
    Protected Sub Init(ByVal curveName As String)
        For Each curve As KinCurveItem In _curves
            curve.Dispose()
        Next
        _curves.Clear()
        _curveName = curveName
    End Sub

#End Region

#Region "Properties"

    Friend ReadOnly Property CurveName() As String
        Get
            Return _curveName
        End Get
    End Property

    ''' <summary>
    ''' Finds a curve by its file number and cycle number and sets its Included flag. Only the first
    ''' match changes. The result is False when no curve has that pair, and the list is then left as
    ''' it was.
    ''' </summary>
    Friend Function SetCurveIncludeState(ByVal fileIndex As Integer, ByVal cycleNumber As Integer, ByVal includeState As Boolean) As Boolean
        For Each curveItem As KinCurveItem In _curves
            If curveItem.FileNumber = fileIndex And curveItem.CycleNumber = cycleNumber Then
                curveItem.Included = includeState
                Return True
            End If
        Next
        Return False
    End Function

    Friend Overloads Sub SetAllCurvesIncludeState(ByVal newIncludeState As Boolean)
        For Each curveItem As KinCurveItem In _curves
            curveItem.Included = newIncludeState
        Next
    End Sub

    Friend ReadOnly Property Count() As Integer
        Get
            Return _curves.Count
        End Get
    End Property

    ''' <summary>
    ''' Walks the whole list on each read instead of keeping a cached total, so the value reflects
    ''' every change to Included.
    ''' </summary>
    Friend ReadOnly Property NumberOfIncludedCurves() As Integer
        Get
            Dim includedCurves As Integer = 0
            For Each curveItem As KinCurveItem In _curves
                If curveItem.Included Then
                    includedCurves += 1
                End If
            Next
            Return includedCurves
        End Get
    End Property

    ''' <summary>
    ''' Joins the included cycle names with ';' and trims the final separator. For example, included
    ''' cycles A and B build 'A;B;', which is returned as 'A;B'. With none included, the early
    ''' return gives an empty string before Substring could be called with a length of -1.
    ''' </summary>
    Friend Function AllIncludedCycleNames() As String
        Dim cycleNames As String = ""
        For Each curveItem As KinCurveItem In _curves
            If curveItem.Included Then
                cycleNames += curveItem.CycleName & ";"
            End If
        Next
        If cycleNames = "" Then Return ""
        cycleNames = cycleNames.Substring(0, cycleNames.Length - 1)
        Return cycleNames
    End Function

    ''' <summary>
    ''' Uses the same selection as AllIncludedCycleNames, but keeps each name as a separate entry,
    ''' so names that contain ';' stay intact. The collection is empty when no curve is included.
    ''' </summary>
    Public Function AllIncludedCycleNamesCollection() As System.Collections.Specialized.StringCollection
        Dim cycleNames As System.Collections.Specialized.StringCollection = New System.Collections.Specialized.StringCollection()
        For Each curveItem As KinCurveItem In _curves
            If curveItem.Included Then
                cycleNames.Add(curveItem.CycleName)
            End If
        Next
        Return cycleNames
    End Function

#End Region

#Region "Methods"

    ''' <summary>
    ''' Passes the same delta to every curve, whether it is included or not.
    ''' </summary>
    Protected Sub UpdateInjectionStartAdjustment(ByVal delta As Double)
        For Each curveItem As KinCurveItem In _curves
            curveItem.UpdateInjectionStartAdjustment(delta)
        Next
    End Sub

    ''' <summary>
    ''' Both enumerators walk _curves directly, so changing the list during a For Each over the
    ''' subset raises an exception from the List enumerator.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return DirectCast(_curves.GetEnumerator, System.Collections.IEnumerator)
    End Function

    Public Function GetCurveEnumerator() As IEnumerator(Of KinCurveItem) Implements IEnumerable(Of KinCurveItem).GetEnumerator
        Return _curves.GetEnumerator
    End Function

#End Region

#Region "Data"

    ''' <summary>
    ''' Set by Dispose(Boolean) so that repeated disposal is skipped. It is protected so derived
    ''' classes can check it.
    ''' </summary>
    Protected disposedValue As Boolean = False
    Protected _curves As List(Of KinCurveItem)
    Protected _curveName As String

#End Region

End Class
