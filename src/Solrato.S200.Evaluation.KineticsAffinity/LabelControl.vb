''' <summary>
''' Shows four text values (curve, ligand, sample and temperature) by passing each property straight
''' through to the Text of its own label, with no backing field, so reads return whatever the label
''' currently displays.
''' </summary>
Friend Class LabelControl

    ''' <summary>
    ''' Assigning a value replaces the curve label's displayed text at once.
    ''' </summary>
    Public Property Curve() As String
        Get
            Return Me._curveLabel.Text
        End Get
        Set(ByVal Value As String)
            Me._curveLabel.Text = Value
        End Set
    End Property

    Public Property Ligand() As String
        Get
            Return Me._ligandLabel.Text
        End Get
        Set(ByVal Value As String)
            Me._ligandLabel.Text = Value
        End Set
    End Property

    Public Property Sample() As String
        Get
            Return Me._sampleLabel.Text
        End Get
        Set(ByVal Value As String)
            Me._sampleLabel.Text = Value
        End Set
    End Property
    Public Property Temperature() As String
        Get
            Return Me._temperatureLabel.Text
        End Get
        Set(ByVal Value As String)
            Me._temperatureLabel.Text = Value
        End Set
    End Property

End Class
