' Shared helpers for the evaluation UI: message boxes with one fixed caption, name validation,
' icon composition, colour conversion, parsing of "file-cycle" and curve-name strings, ligand
' level lookup and curve tooltips. Name checks run IsNameValid, then
' DisplayInvalidCharactersErrorMessage, then EvalMessageBox, and ValidateItemName adds a text box
' and an outside name check on top. GetLigandLevel and GetTooltipText read report points, chip
' information, keywords and cycles through a DataReader the caller passes in. Every message box
' here goes through EvalMessageBox, so all share its caption and its Cancel-to-No mapping.
Imports System.Globalization
Imports System.Text
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataManagementBase
Imports System.Drawing

Public Module Util
    ''' <summary>
    ''' Frees a native icon handle; CreateOverlayIcon needs it because Icon.FromHandle leaves the
    ''' handle made by GetHicon to the caller.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean
    Public Function EvalMessageBox(ByVal prompt As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        Return EvalMessageBox(Nothing, prompt, buttons, icon)
    End Function

    Public Function EvalMessageBox(ByVal owner As IWin32Window, ByVal prompt As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        ' All evaluation boxes share this fixed caption; only owner, text, buttons and icon vary.
        Dim result As DialogResult = MessageBox.Show(owner, prompt, "Solrato S200 Evaluation", buttons, icon)
        ' Mono answers Escape with Cancel also where the box has no Cancel button: that is No there.
        Return If(result = DialogResult.Cancel AndAlso buttons = MessageBoxButtons.YesNo, DialogResult.No, result)
    End Function

    ''' <summary>
    ''' The text of a message by its key: the questions the plot window asks on cancel.
    ''' </summary>
    Public Function GetMessage(ByVal key As String) As String
        Select Case key
            Case "MSG_NOT_SAVE_CHANGE_PLOT_NONCONTROL" : Return "The changes to the plot will not be saved. Do you want to continue?"
            Case "MSG_DONT_CREATE_NEW_PLOT_NONCONTROL" : Return "The plot will not be created. Do you want to continue?"
        End Select
        ' Unknown keys come back unchanged, so a missing entry shows the key itself instead of
        ' failing.
        Return key
    End Function

    ''' <summary>
    ''' Builds and shows a message that names entryName and lists each character of characterString
    ''' in brackets, with [SPACE], [TAB] and [ENTER] for whitespace. Example from IsNameValid: "!@;"
    ''' plus Tab, LF and CR shrinks to five characters and ends "may not include [!], [@], [;],
    ''' [TAB] or [ENTER]."
    ''' </summary>
    Public Sub DisplayInvalidCharactersErrorMessage(ByVal entryName As String, ByVal characterString As String)
        Dim errString As String
        Dim iCtr1 As Integer
        Dim thisChar As Char
        Dim modifiedString As String
        Dim strToAdd, prevChar As String
        Dim enteredEnter As Boolean
        modifiedString = ""

        ' entryName must be non-empty, as Substring(0, 1) throws otherwise; "Sample name" gives
        ' "Illegal character(s) in sample name.", then a new line starting "Sample name may not
        ' include ".
        errString = "Illegal character(s) in " + entryName.ToLower + "." + ControlChars.Lf + _
                    entryName.Substring(0, 1).ToUpper + entryName.Substring(1).ToLower + " may not include "

        enteredEnter = False
        ' enteredEnter is never reset, so only the first CR or LF anywhere in the string survives,
        ' and the list shows a single [ENTER].
        For iCtr1 = 1 To characterString.Length
            thisChar = characterString.Chars(iCtr1 - 1)
            prevChar = thisChar.ToString()
            If prevChar = ControlChars.Cr Or prevChar = ControlChars.Lf Then
                'if there is a "pair" of returns, it will parse the first return or first line feed into the error message
                If Not enteredEnter Then
                    enteredEnter = True
                    modifiedString += thisChar
                End If
            Else
                modifiedString += thisChar
            End If
        Next

        characterString = modifiedString

        For iCtr1 = 1 To characterString.Length
            thisChar = characterString.Chars(iCtr1 - 1)
            Select Case thisChar.ToString()
                Case " "
                    strToAdd = "[SPACE]"
                Case vbTab
                    strToAdd = "[TAB]"
                Case ControlChars.Cr, ControlChars.Lf
                    strToAdd = "[ENTER]"
                Case Else
                    strToAdd = "[" + thisChar + "]"
            End Select
            errString += strToAdd
            ' Separators: ", " after every entry but the last two, " or " between the last two,
            ' and "." after the last; a one-character string gets only ".".
            If iCtr1 < Len(characterString) - 1 Then
                errString += ", "
            ElseIf iCtr1 = Len(characterString) - 1 Then
                errString += " or "
            Else
                errString += "."
            End If
        Next

        EvalMessageBox(errString, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

    End Sub

	''' <summary>
	''' Draws overlayIcon at the top-left of a bitmap of baseIcon and turns the result into a new
	''' icon. The clone is taken before the temporary Icon and its native handle are released, and
	''' the clone is what is returned.
	''' </summary>
	Public Function CreateOverlayIcon(ByVal baseIcon As Icon, ByVal overlayIcon As Icon) As Icon
		Dim bitmap As Bitmap = baseIcon.ToBitmap()
		Dim surface As Graphics = Graphics.FromImage(bitmap)
		surface.DrawIcon(overlayIcon, 0, 0)

		Dim iconHandle As IntPtr = bitmap.GetHicon()
		Dim handleIcon As Icon = Drawing.Icon.FromHandle(iconHandle)
		Dim newIcon As Icon = CType(handleIcon.Clone(), Icon)

		handleIcon.Dispose()
		DestroyIcon(iconHandle)
		surface.Dispose()
		bitmap.Dispose()

		Return newIcon
	End Function

    ''' <summary>
    ''' Shows a message and returns False at the first failed rule: empty after trimming, longer
    ''' than maxLength after trimming, or holding a forbidden character. The length rules use the
    ''' trimmed name, but the character check uses name as given, so a trailing tab or line break
    ''' passes the length checks and is still rejected. Example with maxLength 30: a 31-character
    ''' name gets "... using 1-30 characters".
    ''' </summary>
    Public Function IsNameValid(ByVal entryName As String, ByVal name As String, ByVal maxLength As Integer) As Boolean
        'INVALID_CHARS is a string of illegal characters:
        '!@; TAB LF CR
        Dim INVALID_CHARS As String = "!@;" + ControlChars.Tab + ControlChars.Lf + ControlChars.Cr

        If name.Trim.Length = 0 Then
            EvalMessageBox("Missing " + entryName.ToLower, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf name.Trim.Length > maxLength Then
            EvalMessageBox(entryName + " too long. Enter a " + entryName.ToLower + " using 1-" + CStr(maxLength) + " characters", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        'Name must not contain any of the illegal characters in INVALID_CHARS
        If name.IndexOfAny(INVALID_CHARS.ToCharArray) >= 0 Then
            ' The message lists the whole forbidden set, not the character actually found.
            DisplayInvalidCharactersErrorMessage(entryName, INVALID_CHARS)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Checks a text box entry against a fixed limit of 30 characters, then asks nameService. On
    ''' either failure the text is selected and the box is focused for retyping. This method shows
    ''' no message of its own when nameService rejects the name.
    ''' </summary>
    Public Function ValidateItemName(ByVal entryName As String, ByRef tb As TextBox, ByVal nameService As IVerifyItemName) As Boolean
        Dim name As String = Trim(tb.Text)

        If Not Util.IsNameValid(entryName, name, 30) Then
            tb.SelectAll()
            tb.Focus()
            Return False
        End If

        If nameService.VerifyItemName(name) = False Then
            tb.SelectAll()
            tb.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Convert a Color to 32 bit value
    ''' </summary>
    Public Function ColorToUint32(ByVal color As Color) As UInt32
        ' ToOle puts red in the low byte, then green, then blue. Going through the bytes
        ' reinterprets those bits, so a negative Integer becomes a large unsigned value where
        ' CUInt would throw. Example: pure red gives 255.
        Return BitConverter.ToUInt32(BitConverter.GetBytes(ColorTranslator.ToOle(color)), 0)
    End Function

    ''' <summary>
    ''' Without a "-" the result is empty. Otherwise it keeps the text up to and including the last
    ''' "=" and appends the text after the last "-". So "Fc=2-1" gives "Fc=1", and with no "=" only
    ''' the tail remains: "2-1" gives "1".
    ''' </summary>
    Public Function GetReferenceCurveName(ByVal referenceSubtractedCurveName As String) As String
        If referenceSubtractedCurveName.IndexOf("-") < 0 Then
            Return String.Empty
        End If
        Return referenceSubtractedCurveName.Substring(0, referenceSubtractedCurveName.LastIndexOf("=") + 1) + _
                referenceSubtractedCurveName.Substring(referenceSubtractedCurveName.LastIndexOf("-") + 1)
    End Function

    ''' <summary>
    ''' Inverse of FileAndCycleAsString: "3-12" gives 3. The input needs a "-", since Substring(0,
    ''' -1) throws without one.
    ''' </summary>
    Public Function GetFileNumber(ByVal fileAndCycle As String) As Integer
        Dim idx As Integer = fileAndCycle.IndexOf("-")
        Return Integer.Parse(fileAndCycle.Substring(0, idx))
    End Function


    ''' <summary>
    ''' "3-12" gives 12. Without a "-" the index is -1, so the whole string is parsed and "12" also
    ''' gives 12.
    ''' </summary>
    Public Function GetCycleNumber(ByVal fileAndCycle As String) As Integer
        Dim idx As Integer = fileAndCycle.IndexOf("-")
        Return Integer.Parse(fileAndCycle.Substring(idx + 1))
    End Function

    Public Function FileAndCycleAsString(ByVal file As String, ByVal cycle As String) As String
        Return file & "-" & cycle
    End Function


    ''' <summary>
    ''' Calculates the ligand level based on the responses of a curve
    ''' </summary>
    ''' <remarks>Calculates the difference between the baseline and the capture baseline report points of the given curve. If the curve
    ''' has no capture baseline report point, the ligand level recorded for the flow cell is returned instead. isCapture determines
    ''' whether or not the ligand level calculation data is obtained using the capture method.</remarks>
    Public Function GetLigandLevel(ByVal dataReader As DataReader, ByVal curve As CurveItem, ByRef isCapture As Boolean) As Nullable(Of Double)
        'First try to get ligand level based on Capture_X level
        isCapture = True
        ' Takes the first report point whose name starts with capture_baseline in any case.
        ' isCapture stays True for every return in this branch, so True with Nothing means the
        ' capture point was invalid or no valid baseline was found.
        Dim captureBaselineReportPoint As ReportPointItem = (From t As ReportPointItem In curve.ReportPoints Where t.Name.StartsWith("capture_baseline", StringComparison.OrdinalIgnoreCase)).FirstOrDefault
        If captureBaselineReportPoint IsNot Nothing Then

            If captureBaselineReportPoint.IsValid = False Then
                Return Nothing
            Else
                ' The "baseline" prefix does not match "capture_baseline", so the two lookups
                ' never find the same point. Example: baseline 1200 and capture baseline 450 give
                ' 750.
                Dim baseLine As ReportPointItem = (From t As ReportPointItem In curve.ReportPoints Where t.Name.StartsWith("baseline", StringComparison.OrdinalIgnoreCase)).FirstOrDefault
                If baseLine IsNot Nothing AndAlso baseLine.IsValid Then
                    Return baseLine.AbsoluteResponse - captureBaselineReportPoint.AbsoluteResponse
                Else
                    Return Nothing
                End If
            End If
        Else
            'No capture levels, check direct immobilization
            isCapture = False

            ' Flow cell text is cut at the first "-", so "2-1" and "2" both give 2; non-numeric
            ' text makes CInt throw.
            Dim fcNumber As Integer = CInt(curve.FlowCell.Split("-"c)(0))
            ' OfType keeps only the SpotInformationItem entries in the chip information of the
            ' curve's result file, and the first one with a matching flow cell number wins.
            Dim spotInfo As SpotInformationItem = (From si As SpotInformationItem In CType(dataReader.GetChipInformation(curve.Cycle.FileNumber).SpotInformations, IEnumerable). _
                                                        OfType(Of SpotInformationItem)() Where si.FlowCellNumber = fcNumber).FirstOrDefault

            If spotInfo Is Nothing Then
                Return Nothing
            End If

            Dim lig As String = spotInfo.LigandLevel(Globalization.NumberFormatInfo.InvariantInfo)

            If String.IsNullOrEmpty(lig) Then
                Return Nothing
            End If

            Dim result As Double = 0

            ' Invariant culture with Float style: "1234.5" parses, but a thousands separator as in
            ' "1,234.5" fails and yields Nothing.
            If Double.TryParse(lig, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, result) Then
                Return result
            Else
                Return Nothing
            End If

        End If

    End Function

    ''' <summary>
    ''' The header is "#file-cycle: name" when dataReader reports more than one result file, else
    ''' "#cycle: name". File 2, cycle 5 and curve "Fc=2" give "#2-5: Fc=2" or "#5: Fc=2". Sample,
    ''' control, regeneration and blank cycles add a line with the sample of the first sample
    ''' injection and, if present, its concentration and unit.
    ''' </summary>
    Public Function GetTooltipText(ByVal dataReader As DataReader, ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal curveName As String) As String
        Dim tt As String
        If dataReader.NumberOfResultFiles > 1 Then
            tt = "#" & fileNumber & "-" & cycleNumber & ": " & curveName
        Else
            tt = "#" & cycleNumber & ": " & curveName
        End If

        Dim c As CycleItem = dataReader.GetCycle(fileNumber, cycleNumber)
        Select Case c.CycleASP

            Case CycleASP.Sample, CycleASP.ControlSample, CycleASP.Regeneration, CycleASP.Blank

                Dim sample, concentration, cunit As String
                Try
                    Dim curve = c.Curves.Item(curveName)

                    Dim keyw As KeywordItem = curve.GetKeyword(KeywordType.Sample, curve.FirstSampleInjectionName)

                    If keyw IsNot Nothing Then

                        sample = keyw.Value.Trim()

                        keyw = curve.GetKeyword(KeywordType.Concentration, curve.FirstSampleInjectionName)

                        If keyw IsNot Nothing Then
                            concentration = keyw.Value
                            If concentration.Length > 0 Then
                                ' Val reads the leading number with "." as the decimal point and
                                ' ignores trailing text; ToString writes it back in the current
                                ' culture, so "10.0" becomes "10".
                                concentration = Val(concentration).ToString
                                cunit = dataReader.GetConcentrationUnit(fileNumber, Nothing)
                                Return tt + ControlChars.Lf + "Sample=" + sample + ", Conc=" + concentration + " " + cunit
                            Else
                                Return tt + ControlChars.Lf + "Sample=" + sample
                            End If
                        Else
                            Return tt + ControlChars.Lf + "Sample=" + sample
                        End If

                    Else
                        Return tt
                    End If

                Catch ex As DataManagementException
                    ' A CouldNotFindItem failure gives just the header; other data management
                    ' errors propagate.
                    If ex.Type = DataManagementExceptionType.CouldNotFindItem Then
                        Return tt
                    End If
                    Throw ex
                End Try

            Case CycleASP.Conditioning
                ' Conditioning and solvent correction cycles get a fixed second line with a
                ' leading space; other cycle types get only the header.
                Return tt + ControlChars.Lf + " Conditioning"

            Case CycleASP.SolventCorrection
                Return tt + ControlChars.Lf + " Solvent correction"

            Case Else
                Return tt

        End Select

    End Function

End Module
