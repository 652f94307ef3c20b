Imports Solrato.ConfigurationManagement.Configuration
 
Namespace ConfigurationManagement.Configuration

#Region " Interfaces "

    ''' <summary>
    ''' Provides a way to acces configuration sections. Mostly used
    ''' by objects implementing IConfigurable.
    ''' </summary>
    Public Interface IConfigurationSection
    
#Region " Properties "

#End Region

#Region " Methods "
        Function GetSetting(ByVal name As String) As String
        Function ContainsSetting(ByVal name As String) As Boolean
        Sub UpdateSetting(ByVal name As String, ByVal value As String)
        Sub AddSetting(ByVal name As String, ByVal value As String)
#End Region
    End Interface

    ''' <summary>
    ''' Provides a way to acces configuration files. Mostly used
    ''' by objects implementing IConfigurable.
    ''' </summary>
    Public Interface IConfiguration

#Region " Properties "
        ''' <summary>
        ''' Read-only here, so implementations decide how the path gets set.
        ''' </summary>
        ReadOnly Property FilePath() As String
#End Region

#Region " Methods "
        Sub LoadConfiguration()
        Sub SaveConfiguration()
        Sub SaveConfiguration(ByVal fileName As String)
        Function GetSetting(ByVal name As String) As String
        Function GetDefaultSetting(ByVal name As String, ByVal defaultValue As String) As String
        Function ContainsSetting(ByVal name As String) As Boolean
        ''' <summary>
        ''' Returns Object rather than IConfigurationSection, so callers must cast to whatever
        ''' section type the implementation returns.
        ''' </summary>
        Function GetSection(ByVal name As String) As Object
        Function ContainsSection(ByVal name As String) As Boolean
        ''' <summary>
        ''' UpdateSetting and AddSetting are separate members; use ContainsSetting to choose between
        ''' them for a given name.
        ''' </summary>
        Sub UpdateSetting(ByVal name As String, ByVal value As String)
        Sub AddSetting(ByVal name As String, ByVal value As String)

        Sub Refresh()
#End Region
    End Interface
#End Region

End Namespace
