Imports Solrato.XmlManagement
Imports System.Xml

''' <summary>
''' provides base methods for interaction between client and model objects
''' for predefined affinity models that can not being changed by the user 
''' and are implemented in the application
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ModelAffinityPreDefined
    'pre-defined models always have an XML file with the same name defining 
    'the model parameters and equations
    Inherits ModelAffinity

    ''' <summary>
    ''' read model definition section from embedded XML resource
    ''' </summary>
    ''' <param name="model">the Type of the model that should be initialized</param>
    ''' <param name="embeddedResourceXMLName">the name of the embedded XML resource</param>
    ''' <remarks></remarks>
    Protected Sub ReadFromXML(ByVal model As System.Type, ByVal embeddedResourceXMLName As String)
        ' The resource name is resolved within the namespace of the model type, so the XML
        ' file must be embedded alongside that type.
        Dim XMLString As String
        Using StreamReader As System.IO.Stream = model.Assembly.GetManifestResourceStream(model, embeddedResourceXMLName)
            Using reader As New System.IO.StreamReader(StreamReader)
                XMLString = reader.ReadToEnd()
            End Using
        End Using
        Dim XMLSection As XmlSection = New XmlSection(XMLString, New XmlDocument())

        MyBase.ReadModelFromXML(XMLSection)

    End Sub

    Protected Friend Overrides Function IsPreDefined() As Boolean
        Return True
    End Function

    Protected Friend Overrides Function Prepare(ByVal allowParametersDialog As Boolean, ByVal parametersDialogOwner As System.Windows.Forms.Form, ByRef message As String) As Boolean
        ' The curve set is checked before parameters are initialised, so a rejected curve set
        ' returns with parameters untouched.
        If Not VerifyCurveSet(message) Then Return False

        'check if all fitted parameters have start values set and set model to start behaviour according to flag
        Me.InitParameters()
        If Not AtLeastOneParameterIsMissingStartValue() Then
            Return True
        Else
            If allowParametersDialog = True Then
                Dim dlg As New ParametersDialog(Me)
                ' OK is taken as the start values being complete, without checking them again;
                ' on cancel, message is left unchanged.
                If dlg.DoModal(parametersDialogOwner) = System.Windows.Forms.DialogResult.OK Then
                    Return True
                Else
                    Return False
                End If
            Else
                ' The specific Rmax message is only given when adjustment settings exist and
                ' Rmax is the first parameter missing a start value; the name comparison
                ' ignores case.
                If Not Me.AdjustmentSettings Is Nothing AndAlso String.Equals(Me.FirstParameterMissingStartValue().Name, "Rmax", StringComparison.OrdinalIgnoreCase) Then
                    message = "A valid start value for Rmax cannot be calculated"
                Else
                    ' should not happen except in unforeseen cases
                    message = "At least one parameter is missing start value"
                End If
                Return False
            End If
        End If
    End Function


    Private Function VerifyCurveSet(ByRef message As String) As Boolean
        Dim dummy1 As Double() = Nothing
        Dim c2 As Double() = Nothing
        Dim unique_concentrations As New List(Of Double)
        For Each sample As SampleSubSetItem In Me._curveSet
            unique_concentrations.Clear()
            ' Only the concentrations are used here; the response values go unused.
            sample.GetResponseVsMolarConcentration(dummy1, c2)
            ' Filtering out identical concentrations 
            For Each c As Double In c2
                ' Distinct values are found by exact Double equality, so 1.0 and 1.0000001
                ' count as two concentrations, while concentrations 1, 1, 2 give only two and
                ' fail the check.
                If Not unique_concentrations.Contains(c) Then
                    unique_concentrations.Add(c)
                End If
            Next
            If unique_concentrations.Count < 3 Then
                If Me._curveSet.NoSubsets = 1 Then
                    message = "At least three unique concentrations are necessary."
                Else
                    message = "At least three unique concentrations are necessary for each Rmax."
                End If
                Return False
            End If
        Next
        Return True
    End Function
End Class

''' <summary>
''' class implementing the functionality for user defined affinity models 
''' which can be defined by the user and are not implemented 
''' in the application 
''' </summary>
''' <remarks></remarks>
Public Class ModelAffinityUserDefined
    Inherits ModelAffinity

    Public Sub New(ByVal modelName As String)
        _modelName = modelName
    End Sub

    Friend Sub New(ByVal modelSection As XmlSection)
        Me.ReadModelFromXML(modelSection)
    End Sub

    Protected Friend Overrides Function AddCurveSet(ByVal curveSet As CurveSetItem, ByRef message As String) As Boolean

        ' Parameters are only initialised after the base class has accepted the curve set.
        If Not MyBase.AddCurveSet(curveSet, message) Then Return False

        'initialize parameters
        Me.InitParameters()

        Return True

    End Function

    Protected Friend Overrides Function Prepare(ByVal allowParametersDialog As Boolean, ByVal parametersDialogOwner As System.Windows.Forms.Form, ByRef message As String) As Boolean
        'initialize parameters if neccessary (can be the case if saving an unprepared result)
        If Me._parameters.Count = 0 Then
            Me.InitParameters()
        End If

        'handle case of that there are no parameters at all
        If Me._parameters.Count = 0 Then
            message = "The model contains no parameters."
            Return False
            'handle case that there are only constant parameters
        ElseIf Me.GetNumberOfFittedParameters() = 0 Then
            message = "The model contains only constant parameters."
            Return False
        Else
            'check if all fitted parameters have start values set and set model to start behaviour according to flag
            If Not AtLeastOneParameterIsMissingStartValue() Then
                Return True
            Else
                If allowParametersDialog = True Then
                    Dim dlg As New ParametersDialog(Me)
                    If dlg.DoModal(parametersDialogOwner) = System.Windows.Forms.DialogResult.OK Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    message = "At least one parameter is missing start value"
                    Return False
                End If
            End If

        End If

    End Function

    Protected Friend Overrides Function Clone() As ModelBase
        ' The model name is set by the constructor, and the remaining state is copied into the
        ' new instance by the base Clone.
        Dim clonedModel As New ModelAffinityUserDefined(Me._modelName)
        Me.Clone(clonedModel)
        Return clonedModel

    End Function

    Protected Friend Overrides Function IsPreDefined() As Boolean
        Return False
    End Function
End Class
