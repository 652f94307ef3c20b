Imports Solrato.X100.DatabaseInterface.DataAccessLayer
Imports Solrato.X100.DatabaseInterface.DataObject

Namespace DataServiceLayer

  Public Class GuidedAssayKeywordsService
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Add the GuidedAssay to the specified keyword.
    ''' </summary>
    ''' <param name="gaID"> GuidedAssay uniq identifier </param>
    ''' <param name="keywordId"> Keyword uniq identifier to which to add </param>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    ''' <example> This sample shows how to call the GuidedAssayKeywordsService.AddGuidedAssayToKeyword method.
    ''' <code>
    ''' Dim gacService As New GuidedAssayKeywordsService()
    ''' gacService.AddGuidedAssayToKeyword(1, 1)
    ''' </code>
    ''' </example>
    Public Sub AddGuidedAssayToKeyword(ByVal gaID As Long, ByVal keywordId As Long)
      Dim kwa As New GuidedAssayKeywordsAccess
      Dim dbi As IDatabaseInterface = DatabaseInterface.DataAccessLayer.DatabaseInterface.Create()

      Try
        dbi.BeginTransaction()
        kwa.AddGuidedAssayToKeyword(gaID, keywordId, dbi)
        dbi.CommitTransaction()

      Catch ex As DatabaseInterfaceException
        dbi.RollbackTransaction()
        Throw
      Catch ex As SqlClient.SqlException
        dbi.RollbackTransaction()
        DatabaseErrors.CheckDatabaseException(ex, DatabaseInterface.DatabaseInterfaceExceptionType.AddGuidedAssayToKeywordFailed)
      Catch ex As Exception
        dbi.RollbackTransaction()
        Throw New DatabaseInterfaceException(DatabaseInterface.DatabaseInterfaceExceptionType.AddGuidedAssayToKeywordFailed, ex)
      End Try
    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Get list of all GuidedAssays which belong to specified keyword
    ''' </summary>
    ''' <param name="keywordId"> A KeywordID Of the requested keyword </param>
    ''' <returns>
    ''' GaDataSet - dataset with GuidedAssay and its name. </returns>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    ''' <example> This sample shows how to call the GuidedAssayKeywordsService.GetAllGuidedAssaysKeywordBelongsTo method.
    ''' <code>
    ''' Dim gacService As New GuidedAssayKeywordsService()
    ''' Dim allGuidedAssays As GaDataSet
    ''' allGuidedAssays = gacService.GetAllGuidedAssaysKeywordBelongsTo(1)
    ''' </code>
    ''' </example>
    Public Function GetAllGuidedAssaysKeywordBelongsTo(ByVal keywordId As Long) As GaDataSet
      Dim gacAccess As New GuidedAssayKeywordsAccess

      Try
        Return gacAccess.GetAllGuidedAssaysKeywordBelongsTo(keywordId)

      Catch ex As DatabaseInterfaceException
        Throw
      Catch ex As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(ex, DatabaseInterface.DatabaseInterfaceExceptionType.GetAllGuidedAssaysFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterface.DatabaseInterfaceExceptionType.GetAllGuidedAssaysFailed, ex)
      End Try
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Get list of keywords guided assay belongs to
    ''' </summary>
    ''' <param name="gaId">Guided assay id</param>
    ''' <returns>Returns list of keywords guided assay belongs to</returns>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    ''' <example> This sample shows how to call the GuidedAssayKeywordsService.GetAllKeywordsGuidedAssayBelongsTo method.
    ''' <code>
    ''' Dim gacService As New GuidedAssayKeywordsService()
    ''' Dim allKeywords As KeywordsDataSet
    ''' allKeywords = gacService.GetAllKeywordsGuidedAssayBelongsTo(1)
    ''' </code>
    ''' </example>
    Public Function GetAllKeywordsGuidedAssayBelongsTo(ByVal gaId As Long) As KeywordsDataSet
      Dim gacAccess As New GuidedAssayKeywordsAccess
      Try
        Return gacAccess.GetAllKeywordsGuidedAssayBelongsTo(gaId)

      Catch ex As DatabaseInterfaceException
        Throw
      Catch ex As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(ex, DatabaseInterface.DatabaseInterfaceExceptionType.GetAllKeywordFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterface.DatabaseInterfaceExceptionType.GetAllKeywordFailed, ex)
      End Try
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Remove all keywords from guided assay.
    ''' </summary>
    ''' <param name="gaId">Guided assay Id</param>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    ''' <example> This sample shows how to call the GuidedAssayKeywordsService.RemoveGuidedAssaysFromAllKeywords method.
    ''' <code>
    ''' Dim gacService As New GuidedAssayKeywordsService()
    ''' gacService.RemoveGuidedAssaysFromAllKeywords(1)
    ''' </code>
    ''' </example>
    Public Sub RemoveGuidedAssaysFromAllKeywords(ByVal gaId As Long)
      Dim gacAccess As New GuidedAssayKeywordsAccess
      Try
        gacAccess.RemoveGuidedAssaysFromAllKeywords(gaId)

      Catch ex As DatabaseInterfaceException
        Throw
      Catch ex As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(ex, DatabaseInterface.DatabaseInterfaceExceptionType.RemoveGuidedAssaysFromAllKeywordsFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterface.DatabaseInterfaceExceptionType.RemoveGuidedAssaysFromAllKeywordsFailed, ex)
      End Try
    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Remove keyword from all guided assays
    ''' </summary>
    ''' <param name="keywordId">Keyword ID</param>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    ''' <example> This sample shows how to call the GuidedAssayKeywordsService.RemoveKeywordFromAllGuidedAssay method.
    ''' <code>
    ''' Dim gacService As New GuidedAssayKeywordsService()
    ''' gacService.RemoveKeywordFromAllGuidedAssay(1)
    ''' </code>
    ''' </example>
    Public Sub RemoveKeywordFromAllGuidedAssay(ByVal keywordId As Long)
      Dim gacAccess As New GuidedAssayKeywordsAccess
      Try
        gacAccess.RemoveKeywordFromAllGuidedAssay(keywordId)

      Catch ex As DatabaseInterfaceException
        Throw
      Catch ex As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(ex, DatabaseInterface.DatabaseInterfaceExceptionType.RemoveKeywordFromAllGuidedAssayFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterface.DatabaseInterfaceExceptionType.RemoveKeywordFromAllGuidedAssayFailed, ex)
      End Try
    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Remove the guided assay from the keyword
    ''' </summary>
    ''' <param name="gaId">Guided assay Id</param>
    ''' <param name="keywordId"> Keyword Id</param>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    ''' <example> This sample shows how to call the GuidedAssayKeywordsService.RemoveGuidedAssayFromKeyword method.
    ''' <code>
    ''' Dim gacService As New GuidedAssayKeywordsService()
    ''' gacService.RemoveGuidedAssayFromKeyword(1, 1)
    ''' </code>
    ''' </example>
    Public Sub RemoveGuidedAssayFromKeyword(ByVal gaId As Long, ByVal keywordId As Long)
      Dim gacAccess As New GuidedAssayKeywordsAccess
      Try
        gacAccess.RemoveGuidedAssayFromKeyword(gaId, keywordId)

      Catch ex As DatabaseInterfaceException
        Throw
      Catch ex As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(ex, DatabaseInterface.DatabaseInterfaceExceptionType.RemoveGuidedAssayFromKeywordFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterface.DatabaseInterfaceExceptionType.RemoveGuidedAssayFromKeywordFailed, ex)
      End Try
    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Check that keyword already added to the guided assay
    ''' </summary>
    ''' <param name="gaId"> Guided assay Id</param>
    ''' <param name="keywordId"> Keyword Id</param>
    ''' <returns>
    ''' return boolean value if keyword added - true, not added- false
    '''</returns>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------
    ''' <example> This sample shows how to call the GuidedAssayKeywordsService.IsKeywordAddedToGuidedAssay method.
    ''' <code>
    ''' Dim gacService As New GuidedAssayKeywordsService()
    ''' Dim isKeywordAdded As Boolean
    ''' isKeywordAdded = gacService.IsKeywordAddedToGuidedAssay(1, 1)
    ''' </code>
    ''' </example>
    Public Function IsKeywordAddedToGuidedAssay(ByVal gaId As Long, ByVal keywordId As Long) As Boolean
      Dim gacAccess As New GuidedAssayKeywordsAccess
      Try
        Return gacAccess.IsKeywordAddedToGuidedAssay(gaId, keywordId)

      Catch ex As DatabaseInterfaceException
        Throw
      Catch ex As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(ex, DatabaseInterface.DatabaseInterfaceExceptionType.IsKeywordAddedToGuidedAssayFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterface.DatabaseInterfaceExceptionType.IsKeywordAddedToGuidedAssayFailed, ex)
      End Try
    End Function

  End Class

End Namespace
