''' -----------------------------------------------------------------------------
''' Project	 : Data
''' Class	 : SystemKeywords
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' The list of system keywords used in Application Results.
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' 	2/16/2006	Created
''' </history>
''' -----------------------------------------------------------------------------
Public Enum SystemKeywords
    ''' <summary>
    ''' The Flow Cell keyword.
    ''' </summary>
    Fc
    ''' <summary>
    ''' The Spot keyword.
    ''' </summary>
    Spot
    ''' <summary>
    ''' The Diode Array Row keyword.
    ''' </summary>
    DiodeRow
    ''' <summary>
    ''' The A/B settings.
    ''' </summary>
    Aprog
End Enum
