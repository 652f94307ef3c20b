Imports Solrato.X100.DatabaseInterface.DataAccessLayer

Namespace DataServiceLayer
  ''' <summary>
  ''' Class to Write and Read SystemEventLog Information from Database
  ''' </summary>
  Public Class SystemEventLogService


#Region "Creates"
    ''' <summary>
    ''' Creates a new System Event on Database 
    ''' </summary>
    Public Function CreateSystemEvent(ByVal systemEvent As String, ByVal instrumentId As Long, ByVal userId As Long, ByVal projectItemId As Long, _
                                      ByVal result As String, ByVal status As Enumerations.SystemEventStatus) As Long
      ' Each method creates its own SystemEventLogAccess, so no state is shared between calls.
      Dim access As New SystemEventLogAccess
      Dim db As IDatabaseInterface = DataAccessLayer.DatabaseInterface.Create()

      Try
        db.BeginTransaction()
        access.CreateSystemEvent(systemEvent, instrumentId, userId, projectItemId, result, status, db)
        ' As in ProjectService.CreateProject, the new ID is read on the same db before commit,
        ' inside the transaction that inserted the event.
        Dim systemEventId = access.GetLatestSystemEventLogID(db)
        db.CommitTransaction()
        Return systemEventId
      Catch dbEx As DatabaseInterfaceException
        db.RollbackTransaction()
        Throw
      Catch sqlEx As SqlClient.SqlException
        db.RollbackTransaction()
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.CreateSystemEventFailed)
      Catch ex As Exception
        db.RollbackTransaction()
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.CreateSystemEventFailed, ex)
      End Try
    End Function
#End Region

#Region "Deletes"
    ''' <summary>
    ''' deletes all system events for a given instrument id
    ''' </summary>
    Public Sub DeleteSystemEvents(ByVal instrumentId As Long)
      Dim access As New SystemEventLogAccess
      Try
        ' No transaction is opened here. All events for the instrument go in a single access call.
        access.DeleteSystemEvents(instrumentId)
      Catch dbEx As DatabaseInterfaceException
        Throw
      Catch sqlEx As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.DeleteSystemEventFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.DeleteSystemEventFailed, ex)
      End Try
    End Sub
#End Region

#Region "RemoveCoupling"
    ''' <summary>
    ''' sets all projectItemIds to Nothing to decouple all deleted items from the log
    ''' </summary>
    Public Sub RemoveProjectItemsCoupling(ByVal projectItemId As Long)
      Dim access As New SystemEventLogAccess
      Try
        ' This runs outside any caller's transaction. During project deletion the NoTransaction
        ' variant on a shared db is used instead.
        access.RemoveProjectItemsCoupling(projectItemId)
      Catch dbEx As DatabaseInterfaceException
        Throw
      Catch sqlEx As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.RemoveProjectItemsCouplingFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.RemoveProjectItemsCouplingFailed, ex)
      End Try
    End Sub
#End Region

#Region "Gets"
    ''' <summary>
    ''' Gets all System event since a given date information for a given instrument
    ''' </summary>
    ''' <returns>System Event Information</returns>
    Public Function GetSystemEvents(ByVal instrumentId As Long, Optional ByVal fromDate As DateTime = Nothing) As SystemEventLogDataSet
      Dim access As New SystemEventLogAccess
      Dim data As New SystemEventLogDataSet
      Try
        ' The default fromDate is DateTime.MinValue (1/1/0001), because Nothing for a DateTime is
        ' not null.
        data = access.GetSystemEvents(instrumentId, fromDate)
        Return data
      Catch dbEx As DatabaseInterfaceException
        Throw
      Catch sqlEx As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.GetSystemEventFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetSystemEventFailed, ex)
      End Try
    End Function

    ''' <summary>
    ''' Gets the system events since a given date for the given instrument and the given system event.
    ''' </summary>
    ''' <returns>System Event log information</returns>
    ''' <remarks>if from date is nothing all system events will be returned</remarks>
    Public Function GetSystemEvents(ByVal instrumentId As Long, ByVal systemEvent As String, Optional ByVal fromDate As DateTime = Nothing) As SystemEventLogDataSet
      Dim access As New SystemEventLogAccess
      Dim data As New SystemEventLogDataSet
      Try
        ' This overload is selected only when the second argument is a String. A numeric second
        ' argument selects the userId overload instead.
        data = access.GetSystemEvents(instrumentId, systemEvent, fromDate)
        Return data
      Catch dbEx As DatabaseInterfaceException
        Throw
      Catch sqlEx As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.GetSystemEventFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetSystemEventFailed, ex)
      End Try
    End Function

    ''' <summary>
    ''' gets the latest system events for the given instrument and the given system event.
    ''' </summary>
    Public Function GetLatestSystemEvents(ByVal instrumentId As Long, ByVal systemEvent As String) As SystemEventLogDataSet
      Dim access As New SystemEventLogAccess
      Dim data As SystemEventLogDataSet
      Try
        ' There is no date filter here; which rows count as latest is decided by
        ' SystemEventLogAccess.
        data = access.GetLatestSystemEvents(instrumentId, systemEvent)
        Return data
      Catch dbEx As DatabaseInterfaceException
        Throw
      Catch sqlEx As SqlClient.SqlException
        ' All getters report GetSystemEventFailed, so the exception type alone does not show which
        ' query failed.
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.GetSystemEventFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetSystemEventFailed, ex)
      End Try
    End Function

    ''' <summary>
    ''' Gets System Event Simple for a given sytemeventlogid.
    ''' </summary>
    Public Function GetSystemEventSimple(ByVal systemEventLogId As Long) As SystemEventLogSimpleDataSet
      Dim access As New SystemEventLogAccess
      Dim data As SystemEventLogSimpleDataSet
      Try
        data = access.GetSystemEventSimple(systemEventLogId)
        Return data
      Catch dbEx As DatabaseInterfaceException
        Throw
      Catch sqlEx As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.GetSystemEventFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetSystemEventFailed, ex)
      End Try
    End Function

    ''' <summary>
    ''' Returns a list of system event for a given instrument, a given user and a given fromData.
    ''' </summary>
    Public Function GetSystemEvents(ByVal instrumentId As Long, ByVal userId As Long, Optional ByVal fromDate As DateTime = Nothing) As SystemEventLogDataSet
      Dim access As New SystemEventLogAccess
      Dim data As New SystemEventLogDataSet
      Try
        ' A user id stored in a String would bind to the systemEvent overload and filter by event
        ' name instead, so pass it as a number.
        data = access.GetSystemEvents(instrumentId, userId, fromDate)
        Return data
      Catch dbEx As DatabaseInterfaceException
        Throw
      Catch sqlEx As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.GetSystemEventFailed)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.GetSystemEventFailed, ex)
      End Try
    End Function
#End Region

#Region "Updates"
    ''' <summary>
    ''' Updates the system event
    ''' </summary>
    Public Sub UpdateSystemEventLog(ByVal data As SystemEventLogSimpleDataSet)
      Dim access As New SystemEventLogAccess
      Try
        access.UpdateSystemEventLog(data)
      Catch dbEx As DatabaseInterfaceException
        Throw
      Catch sqlEx As SqlClient.SqlException
        DatabaseErrors.CheckDatabaseException(sqlEx, DatabaseInterfaceExceptionType.UpdateSystemEventLogFailed)
      Catch ex As Data.DBConcurrencyException
        ' A DBConcurrencyException is not a SqlException, so it reaches this clause and gets its
        ' own concurrency type rather than UpdateSystemEventLogFailed.
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UpdatesystemEventLogFailedConcurrencyViolation, ex)
      Catch ex As Exception
        Throw New DatabaseInterfaceException(DatabaseInterfaceExceptionType.UpdateSystemEventLogFailed, ex)
      End Try
    End Sub
#End Region

  End Class
End Namespace
