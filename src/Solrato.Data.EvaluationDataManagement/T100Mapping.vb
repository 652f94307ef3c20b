' Assigns types to loaded data that came from T100 IndEx files. For each cycle, DoMapping types
' every curve keyword from its key text, every injection from the start of its name, and the
' cycle's assay step purpose from the AssayStepPurpose keyword of one curve. It then sets curve
' types from the curve names. GetASPKeywordValue and GetCycleASPEnum convert between CycleASP
' values and the keyword text, in opposite directions.
Imports Solrato.Data.DataManagementBase

#Region "Class T100Mapping"
Public Class T100Mapping
    ''' <summary>
    ''' A sample keyword key combines this prefix, a number and one of the suffixes below, for
    ''' example "Sample_2_Conc#".
    ''' </summary>
    Private Const _KEYWORD_SAMPLE_PREFIX As String = "Sample_"
    Private Const _KEYWORD_SAMPLE_NAME_SUFFIX As String = "_Sample"
    Private Const _KEYWORD_SAMPLE_CONC_SUFFIX As String = "_Conc#"
    Private Const _KEYWORD_SAMPLE_MW_SUFFIX As String = "_MW#"
    Private Const _KEYWORD_SAMPLE_DILUTION_SUFFIX As String = "_Dilution#"
    Private Const _KEYWORD_SAMPLE_D_SUFFIX As String = "_D#"
    Private Const _KEYWORD_SAMPLE_LIGAND_SUFFIX As String = "_Ligand"
    Private Const _KEYWORD_APROG As String = "APROG"
    Private Const _KEYWORD_FC As String = "Fc"
    Private Const _KEYWORD_DIODE_ROW As String = "DiodeRow"
    Private Const _KEYWORD_ASSAY_STEP As String = "AssayStep"
    Private Const _KEYWORD_ASSAY_STEP_PURPOSE As String = "AssayStepPurpose"
    Private Const _KEYWORD_CYCLE_TYPE As String = "CycleType"

    'Cycle ASP value
    Private Const _ASP_STARTUP As String = "Startup"
    ''' <summary>
    ''' GetCycleASPEnum compares input against these texts ignoring case; GetASPKeywordValue returns
    ''' them exactly as written.
    ''' </summary>
    Private Const _ASP_CONDITIONING As String = "Conditioning"  'SolraTo 3000 using old TCC text 
    Private Const _ASP_SAMPLE As String = "Sample"
    Private Const _ASP_CONTROL_SAMPLE As String = "Control sample"
    Private Const _ASP_SOLVENT_CORRECTION As String = "Solvent correction"
    Private Const _ASP_CALIBRATION As String = "Calibration"
    Private Const _ASP_UNDEFINED As String = "Undefined"
    Private Const _ASP_OTHER As String = "Other"
    'Cycle purpose value
    Private Const _INJECTION_SAMPLE As String = "Sample"
    ''' <summary>
    ''' Injection names are tested against these texts in the order listed, as prefixes, and the
    ''' first match wins, so "Solvent correction" matches the "Solvent" text.
    ''' </summary>
    Private Const _INJECTION_CARRY_OVER As String = "Carry-over"
    Private Const _INJECTION_REGENERATION As String = "Regeneration"
    Private Const _INJECTION_SOLVENT_CORRECTION As String = "Solvent"
    Private Const _INJECTION_CAPTURE As String = "Capture"
    Private Const _INJECTION_ENHANCEMENT As String = "Enhancement"
    Private Const _INJECTION_GENERAL As String = "General"
    Private Const _INJECTION_OTHER As String = "Other"

    ''' <summary>
    ''' Within each cycle, keyword types are set before DefaultCycleMapping runs, because that
    ''' function looks the keyword up by its KeywordType. Curve types are set last.
    ''' </summary>
    Friend Shared Sub DoMapping(ByVal dataManager As DataManagerItem)
        For Each cycle As CycleItem In dataManager.Cycles
            For Each curve As CurveItem In cycle.Curves
                For Each keyword As KeywordItem In curve.KeyWords
                    keyword.SetKeywordType(KeywordMapping(keyword))
                Next
            Next
            For Each injection As InjectionItem In cycle.Injections
                injection.SetInjectionType(InjectionMapping(injection))
            Next
            cycle.SetCycleASP(DefaultCycleMapping(cycle))

            'Update Curve Type
            UpdateCurveTypes(cycle)
        Next
    End Sub


    'T100 IndEx Keyword to KeywordType mapping
    'T100 IndEx does populate the AssayStepInfo as KeywordType.Undefined when exporting
    'the file to .QUA format
    Private Shared Function KeywordMapping(ByVal keyword As KeywordItem) As KeywordType
        '        Sample_%d_Sample  KeywordType.SampleName
        '        Sample_%d_Conc#   KeywordType.SampleConc
        '        Sample_%d_MW#     KeywordType.SampleMW
        '        Sample_%d_Dilution#   KeywordType.SampleDilution
        '        Sample_%d_D#      KeywordType.SampleD
        '        Sample_%d_Ligand  KeywordType.SampleLigand

        '        APROG            KeywordType.APROG
        '        FC               KeywordType.FlowCell
        '        DiodeRow         KeywordType.DiodeRow
        '        AssayStep        KeywordType.AssayStep
        '        AssayStepPurpose KeywordType.AssayStepPurpose
        '        CycleType        keywordType.CycleType

        If keyword.Key.StartsWith(_KEYWORD_SAMPLE_PREFIX) = True Then
            ' Suffixes are tested in order with case-sensitive matching, and the first match wins.
            ' A key that has the prefix but none of the suffixes returns Undefined without
            ' reaching the Select Case.
            If keyword.Key.EndsWith(_KEYWORD_SAMPLE_NAME_SUFFIX) = True Then
                Return KeywordType.SampleName
            ElseIf keyword.Key.EndsWith(_KEYWORD_SAMPLE_CONC_SUFFIX) = True Then
                Return KeywordType.SampleConc
            ElseIf keyword.Key.EndsWith(_KEYWORD_SAMPLE_MW_SUFFIX) = True Then
                Return KeywordType.SampleMW
            ElseIf keyword.Key.EndsWith(_KEYWORD_SAMPLE_DILUTION_SUFFIX) = True Then
                Return KeywordType.SampleDilution
            ElseIf keyword.Key.EndsWith(_KEYWORD_SAMPLE_D_SUFFIX) = True Then
                ' "Sample_1_Dilution#" does not end with "_D#" because the character before "#" is
                ' "n", so the two suffixes cannot be confused.
                Return KeywordType.SampleD
            ElseIf keyword.Key.EndsWith(_KEYWORD_SAMPLE_LIGAND_SUFFIX) = True Then
                Return KeywordType.SampleLigand
            Else
                Return KeywordType.Undefined 'Should not occur
            End If
        End If

        ' Keys without the sample prefix must equal a constant exactly, including case; for
        ' example, only "Fc" maps to FlowCell.
        Select Case keyword.Key
            Case _KEYWORD_APROG
                Return KeywordType.APROG
            Case _KEYWORD_FC
                Return KeywordType.FlowCell
            Case _KEYWORD_DIODE_ROW
                Return KeywordType.DiodeRow
            Case _KEYWORD_CYCLE_TYPE
                Return KeywordType.CycleType
            Case _KEYWORD_ASSAY_STEP
                Return KeywordType.AssayStep
            Case _KEYWORD_ASSAY_STEP_PURPOSE
                Return KeywordType.AssayStepPurpose
            Case Else
                Return KeywordType.Undefined 'Should not occur
        End Select
    End Function

    Private Shared Function DefaultCycleMapping(ByVal cycle As CycleItem) As CycleASP
        Dim keywordValue As KeywordItem
        ' The keyword comes from whichever curve AnyCurve returns. A missing keyword, or a value
        ' made only of spaces such as "  ", gives Undefined without calling GetCycleASPEnum.
        keywordValue = cycle.Curves.AnyCurve.GetKeyword(KeywordType.AssayStepPurpose)

        If keywordValue Is Nothing = True OrElse keywordValue.Value.Trim.Length = 0 Then
            Return CycleASP.Undefined
        End If

        Return GetCycleASPEnum(keywordValue.Value)
    End Function

    'Injection name to InjectionType mapping
    '        "Sample"           -> InjectionType.Sample  value is Sample_n
    '        "Carry-over"       -> InjectionType.CarryOver
    '        "Regeneration"     -> InjectionType.Regeneration
    '        "Solvent"          -> InjectionType.SolventCorrection
    '        "Capture"          -> InjectionType.Capture
    '        "Enhancement"      -> InjectionType.Enhancement
    '        "General"          -> InjectionType.General
    '        "Other_m"          -> InjectionType.Other

    Public Shared Function InjectionMapping(ByVal injection As InjectionItem) As InjectionType

        ' The tests are case-sensitive prefix tests, so a name like "Sample_3" or "Other_2"
        ' matches; a name matching none of the prefixes gives Undefined.
        Dim injectionName As String = injection.Name

        If injectionName.StartsWith(_INJECTION_SAMPLE) = True Then
            Return InjectionType.Sample
        ElseIf injectionName.StartsWith(_INJECTION_CARRY_OVER) = True Then
            Return InjectionType.CarryOver
        ElseIf injectionName.StartsWith(_INJECTION_REGENERATION) = True Then
            Return InjectionType.Regeneration
        ElseIf injectionName.StartsWith(_INJECTION_SOLVENT_CORRECTION) = True Then
            Return InjectionType.SolventCorrection
        ElseIf injectionName.StartsWith(_INJECTION_CAPTURE) = True Then
            Return InjectionType.Capture
        ElseIf injectionName.StartsWith(_INJECTION_ENHANCEMENT) = True Then
            Return InjectionType.Enhancement
        ElseIf injectionName.StartsWith(_INJECTION_GENERAL) = True Then
            Return InjectionType.General
        ElseIf injectionName.StartsWith(_INJECTION_OTHER) = True Then
            Return InjectionType.Other
        Else
            Return InjectionType.Undefined 'Should not occur
        End If

    End Function

    'CycleASP to T100 IndEx keyword AssayStepPurpose value mapping
    Public Shared Function GetASPKeywordValue(ByVal cycleASP As CycleASP) As String

        ' Each of the eight listed values has its own text; any other value falls through to "".
        Select Case cycleASP
            Case CycleASP.Sample
                Return _ASP_SAMPLE
            Case CycleASP.ControlSample
                Return _ASP_CONTROL_SAMPLE
            Case CycleASP.SolventCorrection
                Return _ASP_SOLVENT_CORRECTION
            Case CycleASP.Calibration
                Return _ASP_CALIBRATION
            Case CycleASP.Conditioning
                Return _ASP_CONDITIONING
            Case CycleASP.StartUp
                Return _ASP_STARTUP
            Case CycleASP.Undefined
                Return _ASP_UNDEFINED
            Case CycleASP.Other
                Return _ASP_OTHER
        End Select

        Return "" 'Should not occur

    End Function

    'T100 IndEx keyword AssayStepPurpose value to CycleASP mapping
    Public Shared Function GetCycleASPEnum(ByVal cycleASPKeywordValue As String) As CycleASP

        ' Compares the whole text, ignoring case under the invariant culture, so "control SAMPLE"
        ' gives ControlSample, while " Sample" with a leading space matches nothing. "Undefined"
        ' has no test of its own but ends at Undefined, so GetASPKeywordValue's output still
        ' converts back to the same value.
        If String.Compare(cycleASPKeywordValue, _ASP_SAMPLE, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
            Return CycleASP.Sample
        End If

        If String.Compare(cycleASPKeywordValue, _ASP_CONTROL_SAMPLE, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
            Return CycleASP.ControlSample
        End If

        If String.Compare(cycleASPKeywordValue, _ASP_SOLVENT_CORRECTION, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
            Return CycleASP.SolventCorrection
        End If

        If String.Compare(cycleASPKeywordValue, _ASP_CALIBRATION, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
            Return CycleASP.Calibration
        End If

        If String.Compare(cycleASPKeywordValue, _ASP_CONDITIONING, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
            Return CycleASP.Conditioning
        End If

        If String.Compare(cycleASPKeywordValue, _ASP_STARTUP, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
            Return CycleASP.StartUp
        End If

        If String.Compare(cycleASPKeywordValue, _ASP_OTHER, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
            Return CycleASP.Other
        End If

        'Should not occur
        Return CycleASP.Undefined

    End Function

    'Update Curve Types
    '   -Curve types are assigned based on curve name
    '       - _n    CurveType.Active
    '       - _corr CurveType.Corrected
    '       - _n-_m CurveType.ReferenceSubtracted
    '   -Curve types of a cycle or curve is not defined in T100 binary
    Private Shared Sub UpdateCurveTypes(ByVal cycle As CycleItem)
        ' The first pass resets every curve so the Undefined check in the second pass skips only
        ' curves already typed in this pass. A curve marked Reference by an earlier subtracted
        ' curve is therefore not later turned into Active. A reference curve that comes before its
        ' subtracted curve is set to Active first and then overwritten with Reference.
        Dim referenceCurve As CurveItem
        For Each curve As CurveItem In cycle.Curves
            curve.SetType(CurveType.Undefined)
        Next
        For Each curve As CurveItem In cycle.Curves
            If curve.Type = CurveType.Undefined Then
                ' "corr" is tested before "-" with case-sensitive matching, so a name such as
                ' "2-1corr" becomes Corrected, not ReferenceSubtracted.
                If curve.Name.EndsWith("corr") = True Then
                    curve.SetType(CurveType.Corrected)
                Else
                    If curve.Name.IndexOf("-") >= 0 Then
                        'First set the curve to reference subtracted
                        curve.SetType(CurveType.ReferenceSubtracted)
                        'Then set the reference curve to reference
                        referenceCurve = cycle.Curves.Item(curve.ReferenceCurveName)
                        ' When no curve has the name given by ReferenceCurveName, only the
                        ' subtracted curve gets a type here.
                        If referenceCurve Is Nothing = False Then
                            referenceCurve.SetType(CurveType.Reference)
                        End If
                    Else 'Other default it to Active curve
                        curve.SetType(CurveType.Active)
                    End If
                End If
            End If
        Next
    End Sub

End Class
#End Region
