' Defines the quadratic y = a*x^2 + b*x + c on the base expression class, with all three
' coefficients either to be fitted or fixed, and uses the same Expression-wrapped XML layout as
' the four-parameter curve.
Imports Solrato.XmlManagement

Namespace Expression
  Public Class SecondDegreePolynomial
    Inherits Expression

#Region "Constants"
    Private Const _2ND_DEGREE_EXPRESSION As String = "a*x^2+b*x+c"
    Private Const _2ND_DEGREE_VARIABLE As String = "x"

    Private Const _A As String = "a"
    Private Const _B As String = "b"
    Private Const _C As String = "c"
#End Region 'Constants

#Region "Constructors"

    Public Sub New()
      MyBase.New(_2ND_DEGREE_EXPRESSION, _2ND_DEGREE_VARIABLE)
      ' The fitted variant starts from a line through the origin: a and c start at 0, and b starts
      ' at the slope between the end points. For example, YAtXMax=10, YAtXMin=2, XMax=5 and XMin=1
      ' give (10-2)/(5-1) = 2.
      Me.AddParameter(_A, ParameterFitType.Fit, False, "0")
      Me.AddParameter(_B, ParameterFitType.Fit, False, "(YAtXMax-YAtXMin)/(XMax-XMin)")
      Me.AddParameter(_C, ParameterFitType.Fit, False, "0")
    End Sub

    Public Sub New(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double)
      MyBase.New(_2ND_DEGREE_EXPRESSION, _2ND_DEGREE_VARIABLE)
      Me.AddParameter(_A, a)
      Me.AddParameter(_B, b)
      Me.AddParameter(_C, c)
    End Sub

    Public Sub New(ByVal xmlSection As XmlSection)
      MyBase.New(xmlSection.GetSection("Expression"))
    End Sub

#End Region 'Constructors

#Region "XML"
    Private Const XML_NODE_EXPRESSION_TYPE As String = "SecondDegreePolynomial"

    Public Function ToXML() As XmlSection
      Dim sect As New XmlSection("<Expression></Expression>")
      sect.AddAttribute("TYPE", XML_NODE_EXPRESSION_TYPE)
      sect.AddChildSection(MyBase.ToXML)
      Return sect
    End Function

#End Region 'XML

  End Class
End Namespace
