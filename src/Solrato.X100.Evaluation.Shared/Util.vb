''' <summary>
''' Shared module Util with common String manipulation code for Evaluation
''' </summary>
Public Module Util
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean
    ''' <summary>
    ''' display standard explanations of error messages
    ''' </summary>
    ''' <param name="prompt">Text to display</param>
    ''' <param name="buttons">Button(s) to display</param>
    ''' <param name="icon">Icon(s) to display</param>
    ''' <returns>Dialog result </returns>
    ''' <remarks></remarks>
    Function EvalMessageBox(ByVal prompt As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        ' Every message box from this module carries this fixed caption; the owner overload
        ' below repeats it, so change both together.
        Return (MessageBox.Show(prompt, "Solrato X100 Evaluation", buttons, icon))
    End Function

    ''' <summary>
    ''' display standard explanations of error messages
    ''' </summary>
    ''' <param name="owner">form that owns a Message box</param>
    ''' <param name="prompt">Text to display</param>
    ''' <param name="buttons">Button(s) to display</param>
    ''' <param name="icon">Icon(s) to display</param>
    ''' <returns>Dialog result </returns>
    ''' <remarks></remarks>
    Function EvalMessageBox(ByVal owner As Form, ByVal prompt As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        Return (MessageBox.Show(owner, prompt, "Solrato X100 Evaluation", buttons, icon))
    End Function

    ''' <summary>
    ''' Display a standard error message about invalid characters
    ''' </summary>
    ''' <param name="entryName">The name of the thing that is being changed, for example "name", or "qualifier"</param>
    ''' <param name="characterString">The list of the characters that are not allowed so it is called "characterString"</param>
    ''' <remarks>This function is simply an extension of the character validation code, because every function that validates characters must have a way to display a message that explains what is happening.</remarks>
    Public Sub DisplayInvalidCharactersErrorMessage(ByVal entryName As String, ByVal characterString As String)
        ' Display a standard error message about invalid characters
        Dim illegalCharString As String = ""
        Dim illegalCharacter As Char
        Dim I As Integer
        ' entryName must hold at least one character, since Substring(0, 1) throws
        ' ArgumentOutOfRangeException on an empty string. Only the first letter is
        ' upper-cased, so "qualifier" reads "Qualifier may not include".
        Dim errormsg As String = "Illegal character(s) in " & entryName.ToLower() & "." & vbLf & entryName.Substring(0, 1).ToUpper() & entryName.Substring(1).ToLower() & " may not include "

        ' CR and LF share the single label [ENTER], so only the first of them found is kept
        ' and [ENTER] never appears twice.
        Dim foundSubstitute As Boolean = False
        For I = 1 To characterString.Length
            illegalCharacter = characterString.Chars(I - 1)
            Select Case illegalCharacter.ToString()
                Case vbCr, vbLf
                    If Not foundSubstitute Then
                        foundSubstitute = True
                        illegalCharString &= illegalCharacter
                    End If
                Case Else
                    illegalCharString &= illegalCharacter
            End Select
        Next
        ' The separator logic below counts the filtered string, not the caller's.
        characterString = illegalCharString
        For I = 1 To characterString.Length
            illegalCharacter = characterString.Chars(I - 1)
            Select Case illegalCharacter.ToString()
                Case " "
                    errormsg &= "[SPACE]"
                Case vbTab
                    errormsg &= "[TAB]"
                Case vbCr, vbLf
                    errormsg &= "[ENTER]"
                Case Else
                    errormsg &= "[" & illegalCharacter & "]"
            End Select
            ' All items but the last two get ", ", the second-to-last gets " or " and the last
            ' gets ".". The IsNameValid set "!@;", tab, LF, CR filters to five items and reads
            ' "[!], [@], [;], [TAB] or [ENTER]." A single item gives "[!]."; an empty list
            ' adds nothing after "may not include ".
            If I < Len(characterString) - 1 Then
                errormsg &= ", "
            ElseIf I = Len(characterString) - 1 Then
                errormsg &= " or "
            Else
                errormsg &= "."
            End If
        Next I
        EvalMessageBox(errormsg, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub


    ''' <summary>
    ''' Combines a base and overlay icon to create a new icon
    ''' </summary>
    ''' <param name="baseIcon">Icon to use as the base layer</param>
    ''' <param name="overlayIcon">Icon to overlay on top of the baseIcon</param>
    ''' <returns>The base icon with the overlay icon ontop of it</returns>
    ''' <remarks>This method will not modify or dispose of the icons passed as parameters</remarks>
    Public Function CreateOverlayIcon(ByVal baseIcon As Icon, ByVal overlayIcon As Icon) As Icon
        Dim baseIconBitmap As Bitmap = baseIcon.ToBitmap()
        Dim iconGraphics As Graphics = Graphics.FromImage(baseIconBitmap)
        ' The overlay is drawn at the top-left corner at its own size, so any part larger than
        ' the base bitmap is clipped.
        iconGraphics.DrawIcon(overlayIcon, 0, 0)
        Dim iconHandle As IntPtr = baseIconBitmap.GetHicon()
        Dim handleIcon As Icon = Icon.FromHandle(iconHandle)
        Dim returnIcon As Icon = CType(handleIcon.Clone(), Icon)
        handleIcon.Dispose()
        DestroyIcon(iconHandle)
        iconGraphics.Dispose()
        baseIconBitmap.Dispose()
        Return returnIcon
    End Function

    ''' <summary>
    ''' Verifies a name entry
    ''' </summary>
    ''' <param name="entryName">The name of the thing that is being checked, for example "name" or "qualifier"</param>
    ''' <param name="name">value to check</param>
    ''' <param name="maxLength">maximum length of value</param>
    ''' <returns>
    ''' <c>True</c> if the name entry is legal
    ''' <c>False</c> if the name entry is not legal
    ''' </returns>
    ''' <remarks>If the name used in the dialogs displaying error messages is not correct those messages can be changed to "label", "area", "enzyme", "protein" and so on.</remarks> 
    Public Function IsNameValid(ByVal entryName As String, ByVal name As String, ByVal maxLength As Integer) As Boolean

        ' Tab, LF and CR are rejected along with the visible characters, and this whole set is
        ' what the user is shown.
        Dim invalidCharacters As String = "!@;" & vbTab & vbLf & vbCr

        ' A name of only whitespace counts as missing, not as too long or illegal.
        If name.Trim.Length = 0 Then
            EvalMessageBox("Missing " & entryName.ToLower, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return (False)
        End If

        ' Leading and trailing whitespace does not count toward maxLength: with maxLength 5, "
        ' abc  " passes. The character check below still uses the untrimmed name.
        If name.Trim.Length > maxLength Then
            EvalMessageBox(entryName & " too long. Enter a " & entryName.ToLower() & " using 1-" & maxLength & " characters", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Return (False)
        End If

        'Check for invalid characters  
        If name.IndexOfAny(invalidCharacters.ToCharArray()) >= 0 Then
            'Display an error message about the invalid characters
            DisplayInvalidCharactersErrorMessage(entryName, invalidCharacters)
            ' The message lists every forbidden character, not only the ones found in name.
            Return (False)
        End If
        Return (True)
    End Function

    ''' <summary>
    ''' Converts a Color to InteropColor standard format (BGR)
    ''' </summary>
    ''' <param name="color">System.Drawing.Color to be converted to uint</param>
    ''' <returns>InteropColor standard format color</returns>
    ''' <remarks></remarks>
    Public Function ColorToUint32(ByVal color As Color) As UInteger
        ' ToOle gives an Integer laid out as 0x00BBGGRR with alpha dropped, so Color.Red
        ' becomes 255. Going through the bytes reinterprets the bits, where CUInt would throw
        ' OverflowException on a value with the high bit set.
        Return BitConverter.ToUInt32(BitConverter.GetBytes(ColorTranslator.ToOle(color)), 0)
    End Function

    ''' <summary>
    ''' Get the File number as integer from a string built like File-Tcn where n is Filenumber and Cycle number.
    ''' </summary>
    ''' <param name="fileAndCycle">string of type File-Tcc where cc is cycle number</param>
    ''' <returns>filenumber as integer</returns>
    ''' <remarks></remarks>
    Public Function GetFileNumber(ByVal fileAndCycle As String) As Integer
        ' i is the index of the first "-" within fileAndCycle
        ' partial file name is fileAndCycle up to i-1 
        ' cycle number is fileAndCycle starting with i+1 up to end of string.
        Dim i As Integer
        ' The first "-" splits the label, so "3-12" gives 3. With no "-", i is -1 and
        ' Substring throws; a non-numeric file part makes Integer.Parse throw FormatException.
        i = fileAndCycle.IndexOf("-")
        Return Integer.Parse(fileAndCycle.Substring(0, i))
    End Function

    ''' <summary>
    ''' Each dataItem belongs group inside the file. The group starts with the file number (1..n). 
    ''' </summary>
    ''' <param name="fileAndCycle">A string appended together to built a specific identifier for Phase sensogram
    ''' the file and cyle information encoded in this string</param>
    ''' <returns>The file number groups together sensograms within the same file</returns>
    ''' <remarks></remarks>
    Public Function GetCycleNumber(ByVal fileAndCycle As String) As Integer
        ' i is the index of the first "-" within fileAndCycle
        ' partial file name is fileAndCycle up to i-1 
        ' cycle number is fileAndCycle starting with i+1 up to end of string.

        Dim i As Integer
        ' Everything after the first "-" must parse as an integer: "3-12" gives 12, but
        ' "3-12-5" throws FormatException. With no "-", i is -1 and the whole string is
        ' parsed, so "7" returns 7.
        i = fileAndCycle.IndexOf("-")
        Return Integer.Parse(fileAndCycle.Substring(i + 1))
    End Function

    ''' <summary>
    ''' Get a Legend text to display in Phase window for reference subtracted data
    ''' </summary>
    ''' <param name="file">Identifies the sample and channel concentration</param>
    ''' <param name="cycle">Identifies the reaction by adding time of Interaction end to the file name.</param>
    ''' <returns>Full qualified legend text of the sensogram</returns>
    ''' <remarks></remarks>
    Public Function FileAndCycleAsString( _
            ByVal file As String, _
            ByVal cycle As String) As String
        ' GetFileNumber and GetCycleNumber read this back only when file holds no "-" and both
        ' parts are integers.
        Return (file & "-" & cycle)
    End Function

    ''' <summary>
    ''' Extracts file-name part of reference surface sensogram's BiaChart curve name
    ''' </summary>
    ''' <param name="referenceSubtractedCurveName">BiaChart curve name in reference subtracted sensogram</param>
    ''' <returns>file-name part of reference surface sensogram's BiaChart curve name</returns>
    ''' <remarks></remarks>
    Public Function GetReferenceCurveName(ByVal referenceSubtractedCurveName As String) As String
        ' Get reference curve name corresponding to reference-subtracted curve name.
        ' If curve not reference subtracted, return empty string.
        If referenceSubtractedCurveName.IndexOf("-") < 0 Then
            Return String.Empty
        Else

            ' Keeps the text up to and including the last "=" and appends the text after the
            ' last "-", so "a=b-c" gives "a=c". With no "=", only the text after the last "-"
            ' remains.
            Dim mainCurveFile As String = referenceSubtractedCurveName.Substring(0, referenceSubtractedCurveName.LastIndexOf("=") + 1)
            Dim referenceCurveFile As String = referenceSubtractedCurveName.Substring(referenceSubtractedCurveName.LastIndexOf("-") + 1)

            Return (mainCurveFile & referenceCurveFile)
        End If
    End Function

End Module
