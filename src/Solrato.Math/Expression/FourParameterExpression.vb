' Defines the four-parameter logistic curve y = Rhi - (Rhi - Rlo)/(1 + (x/A1)^A2) on the base
' expression class, either with all four parameters to be fitted or with fixed values. At x = A1
' the power term is 1, so with Rhi = 10 and Rlo = 2 the curve gives 10 - 8/2 = 6, halfway between
' the two limits.
Imports Solrato.XmlManagement

Namespace Expression
  Public Class FourParameterExpression
    Inherits Expression

#Region "Constants"
    Private Const _4_PARAMETER_EXPRESSION As String = "Rhi - (Rhi - Rlo)/(1+((x/A1)^A2))"
    Private Const _4_PARAMETER_VARIABLE As String = "x"

    Private Const _RHI As String = "Rhi"
    Private Const _RLO As String = "Rlo"
    Private Const _A1 As String = "A1"
    Private Const _A2 As String = "A2"
#End Region 'Constants

#Region "Constructors"

    Public Sub New()
      MyBase.New(_4_PARAMETER_EXPRESSION, _4_PARAMETER_VARIABLE)
      ' Start values are expression text, and only A1 is flagged positive.
      Me.AddParameter(_RHI, ParameterFitType.Fit, False, "YAtXMax")
      Me.AddParameter(_RLO, ParameterFitType.Fit, False, "YAtXMin")
      Me.AddParameter(_A1, ParameterFitType.Fit, True, "XMedian")
      Me.AddParameter(_A2, ParameterFitType.Fit, False, "1")
    End Sub

    Public Sub New(ByVal Rhi As Double, ByVal Rlo As Double, ByVal A1 As Double, ByVal A2 As Double)
      MyBase.New(_4_PARAMETER_EXPRESSION, _4_PARAMETER_VARIABLE)
      Me.AddParameter(_RHI, Rhi)
      Me.AddParameter(_RLO, Rlo)
      Me.AddParameter(_A1, A1)
      Me.AddParameter(_A2, A2)
    End Sub

    Public Sub New(ByVal xmlSection As XmlSection)
      MyBase.New(xmlSection.GetSection("Expression"))
    End Sub

#End Region 'Constructors

#Region "XML"
    Private Const XML_NODE_EXPRESSION_TYPE As String = "FourParameter"

    Public Function ToXML() As XmlSection
      ' The type tag sits on an outer Expression element with the base XML nested inside it, and
      ' the XmlSection constructor reads that nested Expression section.
      Dim sect As New XmlSection("<Expression></Expression>")
      sect.AddAttribute("TYPE", XML_NODE_EXPRESSION_TYPE)
      sect.AddChildSection(MyBase.ToXML)
      Return sect
    End Function

#End Region 'XML

  End Class
End Namespace
