Option Explicit On
Option Strict On

Imports System.Text
Imports System.Globalization
Imports Solrato.Framework

''' -----------------------------------------------------------------------------
''' Project	 : DataManagementBase
''' Class	 : SpotInformationItemBase
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Abstract base class for the Spot Information of a flow cell (Spot).  
''' This class will hold the information that describes the cell and it's contents
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' 2/17/2006	Created
''' </history>
''' -----------------------------------------------------------------------------
Public MustInherit Class SpotInformationItemBase
    Implements IDisposable

#Region "Declarations"

#Region "KEYS for Spot Info"
    ''' <summary>
    ''' Every saved key is followed by the flow cell and spot numbers, so Ligand for flow cell 2,
    ''' spot 1 is written as "Ligand2,1=...".
    ''' </summary>
    Protected Const _KEY_LIGAND As String = "Ligand"
    Protected Const _KEY_LIGAND_MOLECULAR_WEIGHT As String = "LigandMW"

    Protected Const _KEY_IMMOBFILE As String = "ImmobFile"
    Protected Const _KEY_COMMENT As String = "Comment"
    Protected Const _KEY_IMMOBDATE As String = "ImmobDate"
    Protected Const _KEY_LEVEL As String = "Level"

    ''' <summary>
    ''' These prefixes are shared and can be replaced through the properties below, which affects
    ''' every name built afterwards. Changing them after spots were added to a collection makes
    ''' Item(flowCell, spot) build names that no longer match the stored keys.
    ''' </summary>
    Private Shared _flowCellTagResourceString_st As String = "Fc="
    Private Shared _spotTagResourceString_st As String = "Spot="

    Protected Const _SPOTINFO_NAME As String = "SpotName="
    Protected Const _SPOTINFO_LIGAND_NAME As String = "LigandName="
    Protected Const _SPOTINFO_LIGAND_LEVEL As String = "LigandLevel="
    Protected Const _SPOTINFO_IMM_DATE As String = "ImmDate="
    Protected Const _SPOTINFO_IMM_COMMENT As String = "ImmComment="
    Protected Const _SPOTINFO_IMM_RESULT_FILE As String = "ImmResultFile="

    ''' <summary>
    ''' This identifier carries the weight inside the comment text. A comment "buf" with weight 150
    ''' is saved as "buf;LigandMW=150".
    ''' </summary>
    Protected Const _LIGAND_MOLECULAR_WEIGH_COMMENT_IDENTIFIER As String = ";LigandMW="
    ''' <summary>
    ''' -1 means no weight is defined. LigandMolecularWeightIsDefined treats every value of 0 or
    ''' less as undefined.
    ''' </summary>
    Protected Const _LIGAND_MOLECULAR_WEIGHT_DEFAULT As Integer = -1
#End Region

#Region "Public Shared Properties"
    Public Shared Property FlowCellTagResourceString() As String
        Get
            Return _flowCellTagResourceString_st
        End Get
        Set(ByVal value As String)
            _flowCellTagResourceString_st = value
        End Set
    End Property

    Public Shared Property SpotTagResourceString() As String
        Get
            Return _spotTagResourceString_st
        End Get
        Set(ByVal value As String)
            _spotTagResourceString_st = value
        End Set
    End Property
#End Region

#Region "Public Shared Methods"
    ''' <summary>
    ''' Flow cell 2, spot 1 gives "Fc=2 Spot=1" when spot information is displayed and "Fc=2"
    ''' otherwise. In the second case, all spots of one flow cell share a name.
    ''' </summary>
    Public Shared Function CreateSpotName(ByVal flowCellNumber As Integer, ByVal spotNumber As Integer, ByVal displaySpotInformation As Boolean) As String

        Dim sb As New StringBuilder(32)
        sb.Append(_flowCellTagResourceString_st)
        sb.Append(flowCellNumber.ToString)

        If displaySpotInformation Then
            sb.Append(" ")
            sb.Append(_spotTagResourceString_st)
            sb.Append(spotNumber.ToString)
        End If

        Return sb.ToString
    End Function

#End Region

    Protected _chipInformation As ChipInformationBase

    Protected _spotName As String = ""

    Protected _ligandName As String = ""

    Protected _ligandMolecularWeight As Integer = _LIGAND_MOLECULAR_WEIGHT_DEFAULT

    ''' <summary>
    ''' NaN means no level is set. GetSaveStream then omits the Level line.
    ''' </summary>
    Protected _ligandLevel As Double = Double.NaN

    ''' <summary>
    ''' Nothing is DateTime.MinValue and means no date is set. GetSaveStream then omits the
    ''' ImmobDate line.
    ''' </summary>
    Protected _immobilizationDate As DateTime = Nothing

    Protected _immobilizationComment As String = ""

    Protected _immobilizationResultFile As String = ""

    ''' <summary>
    ''' These stay 0 with the first constructor, so that instance reads and writes keys such as
    ''' "Ligand0,0".
    ''' </summary>
    Protected _flowCellNumber As Integer = 0
    Protected _spotNumber As Integer = 0

#End Region

#Region "Protected Constructors"

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="usedInChipInformation"></param>
    ''' <remarks></remarks>
    Protected Sub New(ByVal usedInChipInformation As ChipInformationBase)
        _chipInformation = usedInChipInformation
    End Sub

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="usedInChipInformation"></param>
    ''' <param name="flowCellNumber"></param>
    ''' <param name="spotNumber"></param>
    ''' <remarks></remarks>
    Protected Sub New(ByVal usedInChipInformation As ChipInformationBase, ByVal flowCellNumber As Integer, ByVal spotNumber As Integer)
        _chipInformation = usedInChipInformation
        ' This constructor dereferences usedInChipInformation, so it must not be Nothing here.
        _spotName = CreateSpotName(flowCellNumber, spotNumber, usedInChipInformation.DisplaySpotInformation)
        _flowCellNumber = flowCellNumber
        _spotNumber = spotNumber
    End Sub

#End Region

#Region "Protected Internal Methods"

    ''' <summary>
    ''' Writes one LF-terminated line per key for this flow cell and spot. ImmobDate and Level are
    ''' written only when set, and a missing key parses back as not set.
    ''' </summary>
    Protected Friend Function GetSaveStream(Optional ByVal preserveOS9Compatiblity As Boolean = False) As String

        Dim sb As New StringBuilder

        sb.Append(_KEY_LIGAND & _flowCellNumber & "," & _spotNumber & "=" & _ligandName)
        sb.Append(ControlChars.Lf)

        ' Appending Ligand molecular weight
        If _ligandMolecularWeight > 0 Then
            sb.Append(_KEY_LIGAND_MOLECULAR_WEIGHT & _flowCellNumber & "," & _spotNumber & "=" & _ligandMolecularWeight.ToString(NumberFormatInfo.InvariantInfo))
        Else
            sb.Append(_KEY_LIGAND_MOLECULAR_WEIGHT & _flowCellNumber & "," & _spotNumber & "=" & _LIGAND_MOLECULAR_WEIGHT_DEFAULT)
        End If
        sb.Append(ControlChars.Lf)

        ' In this mode the result file is split into rows of at most 75 characters, with the
        ' continuation keys suffixed "(2)", "(3)" and so on.
        If preserveOS9Compatiblity Then
            sb.Append(GenerateIniFileMultiRowValue(_KEY_IMMOBFILE & _flowCellNumber & "," & _spotNumber, _immobilizationResultFile))
        Else
            sb.Append(_KEY_IMMOBFILE & _flowCellNumber & "," & _spotNumber & "=" & _immobilizationResultFile)
        End If
        sb.Append(ControlChars.Lf)

        If _immobilizationDate <> Nothing Then
            ' The date is stored as an OLE Automation date in invariant format, so the time of day
            ' survives as a fraction, for example .5 for noon.
            sb.Append(_KEY_IMMOBDATE & _flowCellNumber & "," & _spotNumber & "=" & _immobilizationDate.ToOADate.ToString(NumberFormatInfo.InvariantInfo))
            sb.Append(ControlChars.Lf)
        End If

        If Not Double.IsNaN(_ligandLevel) Then
            sb.Append(_KEY_LEVEL & _flowCellNumber & "," & _spotNumber & "=" & _ligandLevel.ToString(NumberFormatInfo.InvariantInfo))
            sb.Append(ControlChars.Lf)
        End If

        ' The weight is also appended to the comment, so it can be recovered from the comment when
        ' no LigandMW key can be read.
        sb.Append(_KEY_COMMENT & _flowCellNumber & "," & _spotNumber & "=" & AddLigandMolecularWeight(_immobilizationComment, _ligandMolecularWeight))
        sb.Append(ControlChars.Lf)

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Only the keys for this instance's flow cell and spot are read, so those numbers must be set
    ''' first. A missing key resets its field to the not-set default.
    ''' </summary>
    Protected Friend Sub ParseSaveStream(ByVal stream As String)

        Dim streamToParse As String() = stream.Split(ControlChars.Lf)
        _ligandName = GetValue(streamToParse, _KEY_LIGAND, _flowCellNumber, _spotNumber)

        Dim ligandMolecularWeightString As String = GetValue(streamToParse, _KEY_LIGAND_MOLECULAR_WEIGHT, _flowCellNumber, _spotNumber)

        ' A missing or non-integer weight becomes -1. A failed TryParse writes 0, which is why -1
        ' is set again.
        If String.IsNullOrEmpty(ligandMolecularWeightString) Then
            _ligandMolecularWeight = -1
        ElseIf Integer.TryParse(ligandMolecularWeightString, NumberStyles.Integer, NumberFormatInfo.InvariantInfo, _ligandMolecularWeight) = False Then
            _ligandMolecularWeight = -1
        End If

        _immobilizationResultFile = GetValue(streamToParse, _KEY_IMMOBFILE, _flowCellNumber, _spotNumber)

        Dim resultString As String

        resultString = GetValue(streamToParse, _KEY_IMMOBDATE, _flowCellNumber, _spotNumber)

        If resultString = "" Then
            _immobilizationDate = Nothing
        Else
            ' Double.Parse throws FormatException on a malformed date value. The same applies to
            ' the level below.
            _immobilizationDate = Date.FromOADate(Double.Parse(resultString, NumberFormatInfo.InvariantInfo))
        End If

        resultString = GetValue(streamToParse, _KEY_LEVEL, _flowCellNumber, _spotNumber)

        If resultString = "" Then
            _ligandLevel = Double.NaN
        Else
            _ligandLevel = Double.Parse(resultString, NumberFormatInfo.InvariantInfo)
        End If

        Dim immobilizationComment As String = GetValue(streamToParse, _KEY_COMMENT, _flowCellNumber, _spotNumber)
        Dim ligandMolecularWeight As Integer

        ' The weight found in the comment is used only when the key gave a negative value. Either
        ' way, it is stripped from the comment so it does not pile up over save and load round
        ' trips.
        If ExtractLigandMolecularWeight(immobilizationComment, ligandMolecularWeight) Then
            If _ligandMolecularWeight < 0 Then
                _ligandMolecularWeight = ligandMolecularWeight
            End If
        End If

        _immobilizationComment = immobilizationComment

    End Sub

    ''' <summary>
    ''' Parse the single save stream for a spot.
    ''' </summary>
    ''' <param name="streamSplit">Not having [] and not contain id [].</param>
    ''' <returns>The items value.</returns>
    Private Function GetValue(ByVal streamSplit() As String, ByVal keyBase As String, ByVal flowCellNumber As Integer, ByVal spotNumber As Integer) As String
        ' The key is built from the instance's flow cell and spot numbers, for example "Level2,1".
        Dim searchKey As String = keyBase & _flowCellNumber & "," & _spotNumber
        Dim positionEquals As Integer
        Dim key As String
        Dim value As String
        ' The whole key is compared, case-sensitively, and the first match wins. "Ligand2,1"
        ' therefore matches neither "Ligand2,10" nor "LigandMW2,1".
        For Each line As String In streamSplit
            positionEquals = line.IndexOf("=")
            ' It should not be an index of 0.
            If positionEquals > 0 Then
                key = line.Substring(0, positionEquals)
                value = line.Substring(positionEquals + 1)
                If searchKey = key Then
                    Return value
                End If
            End If
        Next
        ' An empty string means the key was not found. Callers cannot tell that apart from an
        ' empty stored value.
        Return ""
    End Function

    ''' <summary>
    ''' Extracts ligand molecular weight from the comment string if a valid ligand molecular weight
    ''' is present. The method returns false if no valid ligand molecular weight can be extracted,
    ''' true otherwise. If the method returns true, the ligand molecular weight is removed from the
    ''' immobilization comment string.
    ''' </summary>
    ''' <param name="commentString"></param>
    ''' <param name="ligandMolecularWeight"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function ExtractLigandMolecularWeight(ByRef commentString As String, ByRef ligandMolecularWeight As Integer) As Boolean
        ' The early False returns leave -1 here. A failed parse further down leaves 0.
        ligandMolecularWeight = _LIGAND_MOLECULAR_WEIGHT_DEFAULT

        ' Return false (=not found), if the comment string is null or empty, or does not come with the
        ' given identifier.
        If String.IsNullOrEmpty(commentString) Then
            Return False
        End If

        Dim ligandMolecularWeightCommentStartIndex As Integer = commentString.IndexOf(_LIGAND_MOLECULAR_WEIGH_COMMENT_IDENTIFIER)
        If ligandMolecularWeightCommentStartIndex < 0 Then
            Return False
        End If

        ' At least one character must follow the identifier, so "x;LigandMW=" returns False.
        If ligandMolecularWeightCommentStartIndex + _LIGAND_MOLECULAR_WEIGH_COMMENT_IDENTIFIER.Length + 1 > commentString.Length Then
            Return False
        End If

        ' Excluding LigandMW identifier
        Dim commentHead As String, ligandMolecularWeightCommentTail As String, ligandMolecularWeightCommentContent As String
        ' The search starts one character past the identifier's own ";", so the index is relative
        ' to that point. For "buf;LigandMW=150;pH7", start is 3 and this gives 12.
        Dim indexOfMolecularWeightCommentEnd As Integer = commentString.Substring(ligandMolecularWeightCommentStartIndex + 1).IndexOf(";")

        commentHead = commentString.Substring(0, ligandMolecularWeightCommentStartIndex)
        ligandMolecularWeightCommentTail = String.Empty
        ' With that example, content is "150" and the tail is ";pH7". Without a later ";", the
        ' weight runs to the end of the text.
        If indexOfMolecularWeightCommentEnd > 0 Then
            ' The final character ";" not included
            ligandMolecularWeightCommentContent = commentString.Substring(ligandMolecularWeightCommentStartIndex + _LIGAND_MOLECULAR_WEIGH_COMMENT_IDENTIFIER.Length, indexOfMolecularWeightCommentEnd - (_LIGAND_MOLECULAR_WEIGH_COMMENT_IDENTIFIER.Length - 1))
            ligandMolecularWeightCommentTail = commentString.Substring(ligandMolecularWeightCommentStartIndex + indexOfMolecularWeightCommentEnd + 1)
        Else
            ligandMolecularWeightCommentContent = commentString.Substring(ligandMolecularWeightCommentStartIndex + _LIGAND_MOLECULAR_WEIGH_COMMENT_IDENTIFIER.Length)
        End If

        If String.IsNullOrEmpty(ligandMolecularWeightCommentContent) Then
            Return False
        End If

        ' On failure, the comment is left unchanged with the identifier still inside it.
        If Integer.TryParse(ligandMolecularWeightCommentContent.Trim(), ligandMolecularWeight) Then
            ' With the example, the comment becomes "buf;pH7".
            commentString = commentHead & ligandMolecularWeightCommentTail
            Return True
        Else
            Return False
        End If

    End Function

    ' Add ligand molecular weight to comment string
    Private Function AddLigandMolecularWeight(ByVal commentString As String, ByVal ligandMolecularWeight As Integer) As String
        ' Only the -1 default is omitted. Any other value is appended after the identifier.
        If ligandMolecularWeight = _LIGAND_MOLECULAR_WEIGHT_DEFAULT Then
            Return commentString
        End If

        Return commentString & _LIGAND_MOLECULAR_WEIGH_COMMENT_IDENTIFIER & ligandMolecularWeight
    End Function

    ' Each key-value pair may consist of multiple lines or rows
    Private Function GenerateIniFileMultiRowValue(ByVal key As String, ByVal value As String) As String
        Dim keyWithSeparator As String
        ' The 75-character limit includes the key and the "=". Key "ImmobFile2,1" leaves 62 value
        ' characters on row 1, and "ImmobFile2,1(2)" leaves 59 on row 2.
        Const lengthLimitPerRow As Integer = 75
        Dim lineCount As Integer = 1    ' Starting with line 1
        Dim appendValue As String
        Dim index As Integer
        Dim iniDataBuilder As New Text.StringBuilder

        ' An empty value produces no rows at all.
        While value.Length > 0

            keyWithSeparator = key
            If lineCount >= 2 Then
                keyWithSeparator &= "(" & lineCount.ToString() & ")"
            End If
            iniDataBuilder.Append(keyWithSeparator)
            iniDataBuilder.Append("=")

            'Use the length limitation decided to calculate the number of characters the next row can hold
            index = Math.Min(lengthLimitPerRow - keyWithSeparator.Length - "=".Length, value.Length)

            appendValue = value.Substring(0, index)
            'Update the remaining string
            value = value.Substring(index)

            'Attach the next chunk
            iniDataBuilder.Append(appendValue)
            iniDataBuilder.Append(vbLf)

            lineCount += 1

        End While
        Return iniDataBuilder.ToString()
    End Function
#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Returns the flow cell number.
    ''' </summary>
    Public ReadOnly Property FlowCellNumber() As Integer
        Get
            Return _flowCellNumber
        End Get
    End Property

    ''' <summary>
    ''' Returns the spot number.
    ''' </summary>
    Public ReadOnly Property SpotNumber() As Integer
        Get
            Return _spotNumber
        End Get
    End Property

    ''' <summary>
    ''' A name given to the spot. 
    ''' It displays also the flow cell number which includes the spot.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return _spotName
        End Get
    End Property

    ''' <summary>
    ''' The name of the ligand.
    ''' </summary>
    Public ReadOnly Property LigandName() As String
        Get
            Return _ligandName
        End Get
    End Property

    ''' <summary>
    ''' Returns ligand molecular weight defined in the EU.
    ''' </summary>
    ''' <value>The molecular weight is an integer value. If a molecular weight is not defined,
    ''' -1 is returned.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property LigandMolecularWeight() As Integer
        Get
            Return _ligandMolecularWeight
        End Get
    End Property

    Public ReadOnly Property LigandMolecularWeightIsDefined() As Boolean
        Get
            ' Only positive weights count as defined, so 0 is treated as undefined.
            Return _ligandMolecularWeight > 0
        End Get
    End Property

    ''' <summary>
    ''' Return ligand level.
    ''' </summary>
    ''' <param name="formatProvider">An implementation of the 
    ''' <see cref="NumberFormatInfo"/>CultureInfo.CurrentInfo</see>.NumberFormatInfo
    ''' interface specifying the formatting preference to use.</param>
    ''' <remarks>The value is always formatted with one fraction digit, so only a single
    ''' overload of the method is provided.</remarks>
    ''' <history>
    ''' 	2/25/2006	Changed signature. Prior implementation created a string
    ''' 	from a double value with one fraction digit using the default locale
    ''' </history>
    Public ReadOnly Property LigandLevel(Optional ByVal formatProvider As IFormatProvider = Nothing) As String
        Get
            ' The level is reported only when a ligand name is set. A formatProvider that is
            ' passed must be a NumberFormatInfo, or the DirectCast throws InvalidCastException.
            If _ligandName.Length > 0 Then
                If Double.IsNaN(_ligandLevel) Then
                    Return ""
                End If
                If formatProvider Is Nothing Then
                    formatProvider = NumberFormatInfo.CurrentInfo
                End If
                Return _ligandLevel.ToString("F1", DirectCast(formatProvider, NumberFormatInfo))
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' The immobilization date of the ligand.
    ''' </summary>
    ''' <param name="formatProvider">An implementation of the 
    ''' <see cref="DateTimeFormatInfo"/>CultureInfo.CurrentInfo</see>.DateTimeFormatInfo
    ''' interface specifying the formatting preference to use.</param>
    ''' <history>
    ''' 	2/25/2006	Changed signature. Prior implementation created a string
    ''' 	from a <see cref="DateTime"/> value using the default locale, the product culture
    ''' 	of the OS culture 
    ''' </history>
    Public ReadOnly Property ImmobilizationDate(Optional ByVal formatProvider As IFormatProvider = Nothing) As String
        Get
            ' The date is shown only when a result file is also set.
            If _immobilizationResultFile.Length > 0 AndAlso _immobilizationDate <> Nothing Then
                If formatProvider Is Nothing Then
                    formatProvider = NumberFormatInfo.CurrentInfo
                End If
                Return _immobilizationDate.ToString("d", formatProvider)
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Return ligand molecular weight as a string.
    ''' </summary>
    ''' <param name="formatProvider">An implementation of the 
    ''' <see cref="NumberFormatInfo"/>CultureInfo.CurrentInfo</see>.NumberFormatInfo
    ''' interface specifying the formatting preference to use.</param>
    ''' <remarks>The value is always formatted with one fraction digit, so only a single
    ''' overload of the method is provided.</remarks>
    ''' <history>
    ''' 	2/25/2006	Changed signature. Prior implementation created a string
    ''' 	from a double value with one fraction digit using the default locale
    ''' </history>
    Public ReadOnly Property LigandMolecularWeightString(Optional ByVal formatProvider As IFormatProvider = Nothing) As String
        Get
            If _ligandMolecularWeight > 0 Then
                If formatProvider Is Nothing Then
                    formatProvider = NumberFormatInfo.CurrentInfo
                End If
                ' "F1" on an integer gives one zero fraction digit, so 150 becomes "150.0".
                Return _ligandMolecularWeight.ToString("F1", formatProvider)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the immobilization comment.
    ''' </summary>
    ''' <value>The immobilization comment.</value>
    ''' <remarks></remarks>
    ''' <history>
    ''' 	10/25/2007	Created.
    ''' </history>
    Public ReadOnly Property ImmobilizationComment() As String
        Get
            Return _immobilizationComment
        End Get
    End Property

    ''' <summary>
    ''' Returns the immobilization result file.
    ''' </summary>
    ''' <value>The immobilization result file.</value>
    ''' <remarks></remarks>
    ''' <history>
    ''' 	10/26/2007	Created.
    ''' </history>
    Public ReadOnly Property ImmobilizationResultFile() As String
        Get
            Return _immobilizationResultFile
        End Get
    End Property

#End Region

#Region "IDisposable Pattern"

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Releases any unmanaged resources and calls the <see cref="IDisposable.Dispose"/> method of any
    ''' objects that are aggregated by the instance.
    ''' </summary>
    ''' <param name="disposing">Indicates explicit disposal of resources.</param>
    ''' <remarks>If the object instance is not disposed explicitly with the <see cref="IDisposable.Dispose"/>
    ''' or <see cref="M:IDisposable.SpotInformationItemBase.Dispose"/> methods, then this method gets called by the
    ''' garbage collector with <paramref name="disposing"/> receiving a value of <see langword="False" />.
    ''' When the method is called with <paramref name="disposing"/> hvaing a value of <see langword="True" />,
    ''' it is safe to dispose any managed object references as well as free unmanaged resources.</remarks>
    ''' <history>
    ''' 	2/15/2006	Created
    ''' </history>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only the reference to the chip information is dropped. It is not disposed.
                _chipInformation = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Releases the resources internally managed by the current instance.
    ''' </summary>
    ''' <remarks>If a third-party is required to dispose this instance of the object, then 
    ''' <see cref="IDisposable.Dispose"/> or <see cref="M:IDisposable.SpotInformationItemBase.Dispose"/> methods 
    ''' must be explicitly called by the thrid-party's code.</remarks>
    ''' <history>
    ''' 	2/15/2006	Created
    ''' </history>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
