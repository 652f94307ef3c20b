' Provides expression-string helpers and the data classes for a kinetic model's reactants,
' artefacts and interactions. Reactant settings are kept as expression text. GetExpr and InitVal
' join that text into larger expressions, using AddParenthesis to wrap anything that is not a
' plain number or name. Each SaveAsXML writes its fields as child nodes of the XmlSection it is
' given. CompareTo sorts reactants by kind and then by name.
Imports Solrato.XmlManagement
Imports Solrato.S200.Evaluation.Shared

Friend Module ModelEditHelp
    ''' <summary>
    ''' The text is returned unchanged when it parses as a current-culture number or passes
    ''' IsVarName; anything else is wrapped so it keeps its meaning when joined with * or /. For
    ''' example, "2.5" and "kon" stay as they are, "a+b" becomes "(a+b)", and an empty string comes
    ''' back empty.
    ''' </summary>
    Friend Function AddParenthesis(ByVal inExpression As String) As String
        Dim temp As String = inExpression
        Dim result As Double

        'check if value is a double
        If Double.TryParse(temp, System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.CurrentInfo, result) Then
            Return temp
        End If

        'check if value is a valid variable name
        If IsVarName(temp) Then
            Return temp
        End If

        Return "(" & temp & ")"
    End Function

    ''' <summary>
    ''' A name is any string of letters and digits that does not itself parse as a number. So "2x"
    ''' passes, while "12" and "1E5" fail because Float style accepts exponents. A leading digit,
    ''' non-ASCII letters and an empty string, which has no character to reject, are all accepted.
    ''' </summary>
    Friend Function IsVarName(ByVal variable As String) As Boolean
        Dim result As Double

        If Double.TryParse(variable, System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.CurrentInfo, result) Then
            Return False
        End If

        For Each c As Char In variable.ToCharArray
            If Not (Char.IsDigit(c) Or Char.IsLetter(c)) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' The call delegates to the shared syntax checker, which takes errorPosition before
    ''' errorMessage, the reverse of this signature.
    ''' </summary>
    Friend Function ValidateExpr(ByVal expression As String, ByVal parameters As String, ByRef errorMessage As String, ByRef errorPosition As Integer) As Boolean
        Return Solrato.Math.SyntaxCheck.SyntaxCheckExpression(expression, parameters, errorPosition, errorMessage)
    End Function
End Module

''' <summary>
''' specifies a generic reactant
''' </summary>
Friend MustInherit Class ReactantItem
    Implements IComparable

    Protected _name As String
    Protected _mw As String

    Public Sub New(ByVal name As String)
        _name = name
        ' _mw starts empty, so subclasses can compare it with "" and add it to an expression only
        ' when it has been set.
        _mw = ""
    End Sub

    Friend ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Friend Property MW() As String
        Get
            Return _mw
        End Get
        Set(ByVal Value As String)
            _mw = Value
        End Set
    End Property

    Friend MustOverride ReadOnly Property NeedsRateEq() As Boolean
    Friend MustOverride ReadOnly Property InitVal() As String
    Friend MustOverride ReadOnly Property ReactType() As String
    Friend MustOverride Sub SaveAsXML(ByVal reactantSection As XmlSection)
    ''' <summary>
    ''' The flag chooses between the form used in generated code and the display form; of the
    ''' subclasses here, only AnalyteItem's result depends on it.
    ''' </summary>
    Friend MustOverride Function GetExpr(ByVal code As Boolean) As String

    Friend Function Clone() As ReactantItem
        ' MemberwiseClone makes a shallow copy, but every field in these reactant classes is a
        ' string or Boolean, so changing the copy's properties leaves the original as it was.
        Return CType(MemberwiseClone(), ReactantItem)
    End Function

    Public Overrides Function ToString() As String
        Return _name
    End Function

    ''' <summary>
    ''' Analytes sort first, then ligands, then complexes, and reactants of the same kind are
    ''' ordered by name using culture-sensitive comparison. A LigandItem compared with an
    ''' AnalyteItem falls through every test and gets 1. Anything that is not a ReactantItem
    ''' compares as equal.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim reactantItem As ReactantItem = TryCast(obj, ReactantItem)
        If reactantItem Is Nothing Then
            Return 0
        End If

        If Me.GetType Is obj.GetType Then
            Return _name.CompareTo(reactantItem.Name)
        End If

        If (TypeOf Me Is AnalyteItem And TypeOf reactantItem Is LigandItem) Or (TypeOf Me Is AnalyteItem And TypeOf reactantItem Is ComplexItem) Then
            'analyte < others
            Return -1
        End If

        If (TypeOf Me Is LigandItem And TypeOf reactantItem Is ComplexItem) Then
            'ligand < complex
            Return -1
        End If

        Return 1
    End Function

End Class

''' <summary>
''' specifies an analyte
''' </summary>
Friend Class AnalyteItem
    Inherits ReactantItem

    Private _conc As String
    ''' <summary>
    ''' These defaults for the time window are written out unchanged by SaveAsXML when never set.
    ''' </summary>
    Private _from As String = "tOn"
    Private _to As String = "tOff"
    Private _masstransfer As String

    Friend Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Friend Property Conc() As String
        Get
            Return _conc
        End Get
        Set(ByVal Value As String)
            _conc = Value
        End Set
    End Property

    Friend Property FromTime() As String
        Get
            Return _from
        End Get
        Set(ByVal Value As String)
            _from = Value
        End Set
    End Property

    Friend Property ToTime() As String
        Get
            Return _to
        End Get
        Set(ByVal Value As String)
            _to = Value
        End Set
    End Property

    Friend Property MassTransfer() As String
        Get
            Return _masstransfer
        End Get
        Set(ByVal Value As String)
            _masstransfer = Value
        End Set
    End Property

    Friend Overrides ReadOnly Property ReactType() As String
        Get
            Return "Analyte"
        End Get
    End Property

    ''' <summary>
    ''' Without mass transfer, code output uses the concentration expression and the display form
    ''' uses the name; with mass transfer, the name is always used. A non-empty _mw is then
    ''' multiplied on. For example, name A, _conc "10" and _mw "150" give "10*150" for code and
    ''' "A*150" for display.
    ''' </summary>
    Friend Overrides Function GetExpr(ByVal code As Boolean) As String
        Dim concExpr As String = AddParenthesis(_conc)
        Dim massTransferExpr As String = AddParenthesis(_masstransfer)
        Dim mwExpr As String = AddParenthesis(_mw)
        Dim result As String

        If Not massTransferExpr = "" Then
            result = _name
        Else
            If code Then
                result = concExpr
            Else
                result = _name
            End If
        End If
        If Not _mw = "" Then
            result = result & "*" & mwExpr
        End If

        Return result
    End Function

    Friend Overrides ReadOnly Property InitVal() As String
        Get
            ' With mass transfer the analyte starts from 0 and gets a rate equation; otherwise its
            ' start value is the concentration, e.g. "c1+c2" becomes "(c1+c2)".
            If Me.NeedsRateEq Then
                Return "0"
            Else
                Return AddParenthesis(_conc)
            End If
        End Get
    End Property

    Friend Overrides ReadOnly Property NeedsRateEq() As Boolean
        Get
            ' A non-empty mass-transfer expression switches GetExpr to the name and InitVal to
            ' "0".
            Return Not _masstransfer = ""
        End Get
    End Property

    ''' <summary>
    ''' Every field, including the time window and mass transfer, is written as a value node in a
    ''' fixed order.
    ''' </summary>
    Friend Overrides Sub SaveAsXML(ByVal reactantSection As XmlSection)
        reactantSection.AddChildNode("Name", _name, XmlSectionValueNodeType.Value)
        reactantSection.AddChildNode("MW", _mw, XmlSectionValueNodeType.Value)
        reactantSection.AddChildNode("Conc", _conc, XmlSectionValueNodeType.Value)
        reactantSection.AddChildNode("From", _from, XmlSectionValueNodeType.Value)
        reactantSection.AddChildNode("To", _to, XmlSectionValueNodeType.Value)
        reactantSection.AddChildNode("MassTransfer", _masstransfer, XmlSectionValueNodeType.Value)
    End Sub
End Class

''' <summary>
''' specifies a ligand
''' </summary>
Friend Class LigandItem
    Inherits ReactantItem

    Private _rMax As String

    Friend Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Friend Property RMax() As String
        Get
            Return _rMax
        End Get
        Set(ByVal Value As String)
            _rMax = Value
        End Set
    End Property

    Friend Overrides ReadOnly Property NeedsRateEq() As Boolean
        Get
            Return True
        End Get
    End Property

    Friend Overrides ReadOnly Property ReactType() As String
        Get
            Return "Ligand"
        End Get
    End Property

    Friend Overrides Function GetExpr(ByVal code As Boolean) As String
        Return _name
    End Function

    ''' <summary>
    ''' RMax is divided by _mw when _mw is set. For example, RMax "100" with _mw "m" gives "100/m",
    ''' and "a+b" over "50" gives "(a+b)/50".
    ''' </summary>
    Friend Overrides ReadOnly Property InitVal() As String
        Get
            Dim rMaxExpr As String = AddParenthesis(_rMax)

            ' The getter rewrites a null _mw to empty, so reading InitVal changes the object, and
            ' the division below is then skipped.
            If _mw Is Nothing Then
                _mw = ""
            End If

            Dim mwExpr As String = AddParenthesis(_mw)
            If Not mwExpr = "" Then
                rMaxExpr = rMaxExpr & "/" & mwExpr
            End If
            Return rMaxExpr
        End Get
    End Property

    Friend Overrides Sub SaveAsXML(ByVal reactantSection As XmlSection)
        reactantSection.AddChildNode("Name", _name, XmlSectionValueNodeType.Value)
        reactantSection.AddChildNode("MW", _mw, XmlSectionValueNodeType.Value)
        reactantSection.AddChildNode("Rmax", _rMax, XmlSectionValueNodeType.Value)
    End Sub
End Class

''' <summary>
''' specifies a complex
''' </summary>
Friend Class ComplexItem
    Inherits ReactantItem

    Private _generatesResponse As Boolean = True

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Friend Property GeneratesResponse() As Boolean
        Get
            Return _generatesResponse
        End Get
        Set(ByVal Value As Boolean)
            _generatesResponse = Value
        End Set
    End Property

    ''' <summary>
    ''' The code flag is ignored: a complex is its name, divided by _mw when one is set. For
    ''' example, "AL" with "m1+m2" gives "AL/(m1+m2)".
    ''' </summary>
    Friend Overrides Function GetExpr(ByVal code As Boolean) As String
        Dim result As String = _name
        If Not _mw = "" Then
            result = result & "/" & AddParenthesis(_mw)
        End If
        Return result
    End Function

    Friend Overrides ReadOnly Property InitVal() As String
        Get
            ' Complexes always start at zero and, like ligands, always report that they need a
            ' rate equation.
            Return "0"
        End Get
    End Property

    Friend Overrides ReadOnly Property NeedsRateEq() As Boolean
        Get
            Return True
        End Get
    End Property

    Friend Overrides ReadOnly Property ReactType() As String
        Get
            Return "Complex"
        End Get
    End Property

    Friend Overrides Sub SaveAsXML(ByVal reactantSection As XmlSection)
        reactantSection.AddChildNode("Name", _name, XmlSectionValueNodeType.Value)
        reactantSection.AddChildNode("MW", _mw, XmlSectionValueNodeType.Value)
        ' GeneratesResponse is written with the overload that takes no node type, unlike the
        ' string fields.
        reactantSection.AddChildNode("GeneratesResponse", _generatesResponse)
    End Sub
End Class

''' <summary>
''' a specification of an artefact
''' </summary>
Friend Class ArtefactItem
    Private _artefact As String
    Private _fromTime As String
    Private _toTime As String

    Friend Sub New(ByVal artefact As String)
        _artefact = artefact
    End Sub

    Friend Property Artefact() As String
        Get
            Return _artefact
        End Get
        Set(ByVal Value As String)
            _artefact = Value
        End Set
    End Property

    Friend Property FromTime() As String
        Get
            Return _fromTime
        End Get
        Set(ByVal Value As String)
            _fromTime = Value
        End Set
    End Property

    Friend Property ToTime() As String
        Get
            Return _toTime
        End Get
        Set(ByVal Value As String)
            _toTime = Value
        End Set
    End Property

    ''' <summary>
    ''' The flag is ignored; the artefact expression is wrapped by AddParenthesis only when it is
    ''' not a plain number or name.
    ''' </summary>
    Friend Function GetExpr(ByVal bCode As Boolean) As String
        Return AddParenthesis(_artefact)
    End Function

    Friend Sub SaveAsXML(ByVal artefactSection As XmlSection)
        ' Only the artefact expression is written to the section; FromTime and ToTime are not
        ' included.
        artefactSection.AddChildNode("Artefact", _artefact, XmlSectionValueNodeType.Value)
    End Sub
End Class

''' <summary>
''' a specification of an interaction
''' </summary>
Friend Class InteractionItem
    Private _R1 As String
    Private _R2 As String
    Private _R3 As String
    Private _ka As String
    Private _kd As String

    ''' <summary>
    ''' All five strings are stored as given, with no checking, and SaveAsXML writes them back under
    ''' their own names in the same order.
    ''' </summary>
    Friend Sub New(ByVal R1 As String, ByVal R2 As String, ByVal R3 As String, ByVal ka As String, ByVal kd As String)
        _R1 = R1
        _R2 = R2
        _R3 = R3
        _ka = ka
        _kd = kd
    End Sub

    Friend Property R1() As String
        Get
            Return _R1
        End Get
        Set(ByVal Value As String)
            _R1 = Value
        End Set
    End Property

    Friend Property R2() As String
        Get
            Return _R2
        End Get
        Set(ByVal Value As String)
            _R2 = Value
        End Set
    End Property

    Friend Property R3() As String
        Get
            Return _R3
        End Get
        Set(ByVal Value As String)
            _R3 = Value
        End Set
    End Property

    Friend Property ka() As String
        Get
            Return _ka
        End Get
        Set(ByVal Value As String)
            _ka = Value
        End Set
    End Property

    Friend Property kd() As String
        Get
            Return _kd
        End Get
        Set(ByVal Value As String)
            _kd = Value
        End Set
    End Property

    Friend Sub SaveAsXML(ByVal interactionSection As XmlSection)
        interactionSection.AddChildNode("R1", _R1, XmlSectionValueNodeType.Value)
        interactionSection.AddChildNode("R2", _R2, XmlSectionValueNodeType.Value)
        interactionSection.AddChildNode("R3", _R3, XmlSectionValueNodeType.Value)
        interactionSection.AddChildNode("ka", _ka, XmlSectionValueNodeType.Value)
        interactionSection.AddChildNode("kd", _kd, XmlSectionValueNodeType.Value)
    End Sub
End Class
