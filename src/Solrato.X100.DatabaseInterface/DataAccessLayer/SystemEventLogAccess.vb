' Reads and writes rows of X100.SYSTEMEVENTLOG, joining X100.SOLRATOUSER for user names, by
' building SQL text with named parameters and handing it to an IDatabaseInterface. The read,
' delete and bulk-save methods use the interface this instance creates in its constructor. The
' insert, the NoTransaction coupling removal and the id lookup take the caller's interface
' instead, so they run on whatever connection the caller holds. CreateSystemEvent stores the id it
' draws in _lastSystemEventLogId, and GetLatestSystemEventLogID returns it. Calling them in that
' order on the same instance therefore yields that insert's id.
Imports System.Text

Namespace DataAccessLayer
''' <summary>
''' This class only can be used internaly in the Namespace Solrato.X100.DatabaseInterface 
''' </summary>
Friend Class SystemEventLogAccess

    ''' <summary>
    ''' Used by the read, delete, coupling and save methods; the methods that take a dbInterface
    ''' argument ignore it.
    ''' </summary>
    Private _dbInterface As IDatabaseInterface

    ''' <summary>
    ''' The id CreateSystemEvent drew last, returned by GetLatestSystemEventLogID.
    ''' </summary>
    Private _lastSystemEventLogId As Long

    Sub New()
        ' Each instance gets its own interface from the factory, so separate instances do not
        ' share this field.
        _dbInterface = Solrato.X100.DatabaseInterface.DataAccessLayer.DatabaseInterface.Create()
    End Sub

    ''' <summary>
    ''' Both the sequence read and the insert go through the dbInterface argument, not _dbInterface,
    ''' so the row is written on the caller's connection without a transaction of its own.
    ''' </summary>
    Friend Sub CreateSystemEvent(ByVal systemEvent As String, _
                                 ByVal instrumentId As Int64, _
                                 ByVal userId As Int64, _
                                 ByVal projectItemId As Int64, _
                                 ByVal result As String, _
                                 ByVal status As Int32, _
                                 ByVal dbInterface As IDatabaseInterface)

        ' The id is drawn from the sequence before the insert and kept for GetLatestSystemEventLogID,
        ' so it is this row's even while other sessions insert.
        Dim idData As New DataSet
        dbInterface.GetDataNoTransaction(idData, "SSYSTEMEVENTLOGID", "SELECT NEXT VALUE FOR X100.SSYSTEMEVENTLOGID")
        ' The query returns one row with one column; CLng converts that value. The number is drawn
        ' even if the insert below then fails, so that value is never written and the stored id
        ' stays at it.
        _lastSystemEventLogId = CLng(idData.Tables("SSYSTEMEVENTLOGID").Rows(0).Item(0))

        Dim aParameterBuilder As New ParameterBuilder
        aParameterBuilder.AddParameter("@SystemEventLogId", SqlDbType.BigInt, _lastSystemEventLogId)
        aParameterBuilder.AddParameter("@SystemEvent", SqlDbType.NVarChar, systemEvent)
        aParameterBuilder.AddParameter("@InstrumentID", SqlDbType.Int, instrumentId)
        aParameterBuilder.AddParameter("@UserID", SqlDbType.Int, userId)

        ' -1 means "no project item" and is stored as NULL; every other value, including 0, is
        ' stored as given.
        If projectItemId = -1 Then
            aParameterBuilder.AddParameter("@ProjectItemId", SqlDbType.Int, DBNull.Value)
        Else
            aParameterBuilder.AddParameter("@ProjectItemId", SqlDbType.Int, projectItemId)
        End If

        ' For a String, VB's = Nothing also matches "", so both checks cover null and empty text;
        ' either is stored as NULL. Any other text is sent to an xml column and must parse as XML
        ' there.
        If (result = Nothing OrElse result = "") Then
            aParameterBuilder.AddParameter(True, "@Result", SqlDbType.Xml, DBNull.Value)
        Else
            aParameterBuilder.AddParameter(True, "@Result", SqlDbType.Xml, result)
        End If

        aParameterBuilder.AddParameter("@Status", SqlDbType.Int, status)

        Dim sqlStr As String = "INSERT INTO X100.SYSTEMEVENTLOG (SYSTEMEVENTLOGID,SYSTEMEVENT,INSTRUMENTID,USERID,PROJECTITEMID,RESULT,STATUS) " & _
            "VALUES(@SystemEventLogId,@SystemEvent,@InstrumentID,@UserID,@ProjectItemId,@Result,@Status)"
        dbInterface.ExecuteNonQueryWithParametersNoTransaction(sqlStr, aParameterBuilder.Build())

    End Sub

    ''' <summary>
    ''' A fromDate left at its default (DateTime.MinValue) adds no date filter. The inner join drops
    ''' events whose USERID has no SOLRATOUSER row. Rows come oldest first.
    ''' </summary>
    Friend Function GetSystemEvents(ByVal instrumentId As Int64, Optional ByVal fromDate As DateTime = Nothing) As SystemEventLogDataSet
        Dim aSQLString As New StringBuilder
        Dim aDataSet As New SystemEventLogDataSet

        Dim aParameterBuilder As New ParameterBuilder
        aParameterBuilder.AddParameter("@InstrumentId", SqlDbType.Int, instrumentId)

        With aSQLString
            .Append("SELECT s.SYSTEMEVENTLOGID,s.EVENTTIME,s.INSTRUMENTID,s.SYSTEMEVENT,s.USERID,s.PROJECTITEMID,s.RESULT,s.STATUS,")
            .Append("b.NAME AS USERNAME,b.FULLNAME USERFULLNAME FROM ")
            ' Each fragment ends in a space so that the optional AND clause and the ORDER BY join
            ' as separate tokens.
            .Append("X100.SYSTEMEVENTLOG s JOIN X100.SOLRATOUSER b ON s.USERID=b.USERID WHERE s.INSTRUMENTID=@InstrumentId ")

            If Not fromDate = Nothing Then
                aParameterBuilder.AddParameter("@fromDate", System.Data.SqlDbType.DateTime2, fromDate)
                .Append("AND s.EVENTTIME >= @fromDate ")
            End If
            .Append("ORDER BY s.EVENTTIME")
        End With
        _dbInterface.GetDataWithParameters(aDataSet, _
                                           aDataSet.SYSTEMEVENTLOG.TableName, _
                                           aSQLString.ToString(), aParameterBuilder.Build())

        Return aDataSet
    End Function

    ''' <summary>
    ''' Returns every event of this instrument whose name contains systemEvent, ignoring case, and
    ''' whose EVENTTIME equals the newest such time; events tied at that time all come back. For
    ''' example, "start" matches "InstrumentStarted". % and _ inside systemEvent act as wildcards.
    ''' The subquery has no user join, so if the newest matching event's user has no SOLRATOUSER
    ''' row, the result is empty rather than an older event.
    ''' </summary>
    Friend Function GetLatestSystemEvents(ByVal instrumentId As Int64, ByVal systemEvent As String) As SystemEventLogDataSet
        Dim aSQLString As New StringBuilder
        Dim aDataSet As New SystemEventLogDataSet

        With aSQLString
            .Append("SELECT s.SYSTEMEVENTLOGID,s.EVENTTIME,s.INSTRUMENTID,s.SYSTEMEVENT,s.USERID,s.PROJECTITEMID,s.RESULT,s.STATUS,")
            .Append("b.FULLNAME AS USERFULLNAME,b.NAME AS USERNAME ")
            .Append("FROM X100.SYSTEMEVENTLOG s ")
            .Append("JOIN X100.SOLRATOUSER b ON s.USERID=b.USERID ")
            .Append("WHERE LOWER(SYSTEMEVENT) LIKE LOWER(@SystemEvent) AND s.INSTRUMENTID=@instrumentId ")
            .Append("AND EVENTTIME=(SELECT max(EVENTTIME) FROM X100.SYSTEMEVENTLOG WHERE LOWER(SYSTEMEVENT) LIKE LOWER(@SystemEvent) ")
            .Append("AND INSTRUMENTID=@instrumentId)")
        End With

        Dim aParameterBuilder As New ParameterBuilder
        ' The % on both ends makes LIKE a substring test; an empty systemEvent gives "%%", which
        ' matches every non-null name.
        aParameterBuilder.AddParameter("@SystemEvent", SqlDbType.NVarChar, String.Concat("%", systemEvent, "%"))
        aParameterBuilder.AddParameter("@instrumentId", SqlDbType.Int, instrumentId)

        _dbInterface.GetDataWithParameters(aDataSet, _
                                           aDataSet.SYSTEMEVENTLOG.TableName, _
                                           aSQLString.ToString(), aParameterBuilder.Build)

        Return aDataSet

    End Function

    ''' <summary>
    ''' Fetches one row by id without the user join, so it is found even when its user is gone; no
    ''' match gives an empty table. It returns the same data set type that UpdateSystemEventLog
    ''' saves.
    ''' </summary>
    Friend Function GetSystemEventSimple(ByVal systemEventLogId As Int64) As SystemEventLogSimpleDataSet
        Dim aSQLString As New StringBuilder
        Dim aDataSet As New SystemEventLogSimpleDataSet
        With aSQLString
            .Append("SELECT SYSTEMEVENTLOGID,EVENTTIME,INSTRUMENTID,SYSTEMEVENT,USERID,PROJECTITEMID,RESULT,STATUS FROM X100.SYSTEMEVENTLOG ")
            .Append("WHERE SYSTEMEVENTLOGID = @SystemEventLogId")
        End With

        Dim aPara = New ParameterBuilder
        aPara.AddParameter("@SystemEventLogId", SqlDbType.Int, systemEventLogId)

        _dbInterface.GetDataWithParameters(aDataSet, _
                                           aDataSet.SYSTEMEVENTLOG.TableName, _
                                           aSQLString.ToString(), aPara.Build)

        Return aDataSet
    End Function

    ''' <summary>
    ''' Same filters as the date-only overload, plus a case-insensitive substring match on the event
    ''' name. A String second argument selects this overload; an Int64 selects the user overload.
    ''' </summary>
    Friend Function GetSystemEvents(ByVal instrumentId As Int64, _
                                    ByVal systemEvent As String, _
                                    Optional ByVal fromDate As DateTime = Nothing) As SystemEventLogDataSet
        Dim aSQLString As New StringBuilder
        Dim aDataSet As New SystemEventLogDataSet
        Dim aPara As New ParameterBuilder

        aPara.AddParameter("@SystemEvent", SqlDbType.NVarChar, String.Concat("%", systemEvent, "%"))

        aPara.AddParameter(False, "@instrumentId", SqlDbType.Int, instrumentId)

        With aSQLString
            .Append("SELECT s.SYSTEMEVENTLOGID,s.SYSTEMEVENT,s.INSTRUMENTID,s.USERID,s.EVENTTIME,s.PROJECTITEMID,s.RESULT,s.STATUS,")
            .Append("b.NAME AS USERNAME,b.FULLNAME AS USERFULLNAME FROM ")
            .Append("X100.SYSTEMEVENTLOG s ")
            .Append("JOIN X100.SOLRATOUSER b ON s.USERID=b.USERID ")
            .Append("WHERE LOWER(SYSTEMEVENT) LIKE LOWER(@SystemEvent) ")
            ' No trailing space here, so each later fragment starts with its own leading space.
            .Append("AND INSTRUMENTID=@instrumentId")
            If Not fromDate = Nothing Then
                aPara.AddParameter("@fromModifiedDate", System.Data.SqlDbType.DateTime2, fromDate)
                .Append(" AND s.EVENTTIME >= @fromModifiedDate")
            End If
            .Append(" ORDER BY s.EVENTTIME")
        End With

        _dbInterface.GetDataWithParameters(aDataSet, _
                                           aDataSet.SYSTEMEVENTLOG.TableName, _
                                           aSQLString.ToString(), aPara.Build)

        Return aDataSet
    End Function

    ''' <summary>
    ''' Filters by instrument and exact user id. Because of the inner join, a user id with no
    ''' SOLRATOUSER row returns no rows even if events exist.
    ''' </summary>
    Friend Function GetSystemEvents(ByVal instrumentId As Int64, _
                                ByVal userId As Int64, _
                                Optional ByVal fromDate As DateTime = Nothing) As SystemEventLogDataSet
        Dim aSQLString As New StringBuilder
        Dim aDataSet As New SystemEventLogDataSet
        Dim aPara As New ParameterBuilder
        aPara.AddParameter("@userId", SqlDbType.Int, userId)
        aPara.AddParameter(False, "@instrumentId", SqlDbType.Int, instrumentId)

        With aSQLString
            .Append("SELECT s.SYSTEMEVENTLOGID,s.SYSTEMEVENT,s.EVENTTIME,s.INSTRUMENTID,s.USERID,s.PROJECTITEMID,s.RESULT,s.STATUS,")
            .Append("b.NAME AS USERNAME,b.FULLNAME AS USERFULLNAME FROM ")
            .Append("X100.SYSTEMEVENTLOG s JOIN X100.SOLRATOUSER b ON s.USERID=b.USERID WHERE s.INSTRUMENTID=@instrumentId")
            .Append(" AND s.USERID=@userId")
            ' As in the other overloads, a fromDate equal to DateTime.MinValue, the value of
            ' Nothing, adds no lower bound.
            If Not fromDate = Nothing Then
                aPara.AddParameter("@fromModifiedDate", System.Data.SqlDbType.DateTime2, fromDate)
                .Append(" AND s.EVENTTIME >= @fromModifiedDate")
            End If
            .Append(" ORDER BY s.EVENTTIME")
        End With


        _dbInterface.GetDataWithParameters(aDataSet, _
                                           aDataSet.SYSTEMEVENTLOG.TableName, _
                                           aSQLString.ToString(), aPara.Build)

        Return aDataSet

    End Function

    ''' <summary>
    ''' Removes every event of the instrument through this instance's interface, using its
    ''' transactional execute rather than the NoTransaction one.
    ''' </summary>
    Friend Sub DeleteSystemEvents(ByVal instrumentId As Int64)
        Dim aSQLString As String
        Dim aParameterBuilder As New ParameterBuilder

        aSQLString = "DELETE FROM X100.SYSTEMEVENTLOG WHERE INSTRUMENTID=@instrumentId"

        aParameterBuilder.AddParameter("@instrumentId", SqlDbType.Int, instrumentId)

        _dbInterface.ExecuteNonQueryWithParameters(aSQLString, aParameterBuilder.Build)
    End Sub

    ''' <summary>
    ''' Runs through this instance's interface; RemoveProjectItemsCouplingNoTransaction runs the
    ''' same statement on the caller's interface. The event rows stay, now with a NULL
    ''' PROJECTITEMID, and the GetSystemEvents overloads still return them.
    ''' </summary>
    Friend Sub RemoveProjectItemsCoupling(ByVal projectItemId As Int64)
        Dim sqlString As String = Nothing
        Dim aParameterList As ArrayList = BuildRemoveProjectItemCoupling(projectItemId, sqlString)
        _dbInterface.ExecuteNonQueryWithParameters(sqlString, aParameterList)
    End Sub

    ''' <summary>
    ''' Returns the statement through the ByRef argument and its parameters as the result, so both
    ''' coupling methods share one definition of the UPDATE.
    ''' </summary>
    Private Function BuildRemoveProjectItemCoupling(ByVal projectItemId As Int64, ByRef sqlString As String) As ArrayList
        sqlString = "UPDATE X100.SYSTEMEVENTLOG SET PROJECTITEMID = Null " & _
            "WHERE PROJECTITEMID=@projectItemId"

        Dim aParameterBuilder As New ParameterBuilder
        aParameterBuilder.AddParameter("@projectItemId", SqlDbType.Int, projectItemId)

        Return aParameterBuilder.Build()
    End Function

    Friend Sub RemoveProjectItemsCouplingNoTransaction(ByVal projectItemId As Int64, ByVal dbInterface As IDatabaseInterface)
        Dim sqlString As String = Nothing
        Dim aParameterList As ArrayList = BuildRemoveProjectItemCoupling(projectItemId, sqlString)
        dbInterface.ExecuteNonQueryWithParametersNoTransaction(sqlString, aParameterList)
    End Sub


    Friend Sub UpdateSystemEventLog(ByVal data As SystemEventLogSimpleDataSet)
        Dim aSQLString As String = "SELECT * FROM X100.SYSTEMEVENTLOG"
        ' The data set's SYSTEMEVENTLOG table and the SELECT text are handed to SaveData together;
        ' how changed rows are written is decided there.
        _dbInterface.SaveData(data, data.SYSTEMEVENTLOG.TableName, aSQLString)
    End Sub

    ''' <summary>
    ''' After an insert on this instance, the id that insert drew. Else Current_Value, the last number
    ''' the sequence handed out to any connection; Rows(0) throws when no sequence with this name exists.
    ''' </summary>
    Friend Function GetLatestSystemEventLogID(ByVal dbInterface As IDatabaseInterface) As Long

        ' A non-zero value means CreateSystemEvent has run on this instance. Its id wins over the
        ' sequence, even if other instances have inserted since.
        If _lastSystemEventLogId <> 0 Then
            Return _lastSystemEventLogId
        End If
        Dim SystemEventLogIDDS As New DataSet
        ' The name filter does not include a schema, so the first row for any sequence with this
        ' name is used.
        Dim aSQLString As String = "SELECT Current_Value from sys.sequences Where name= 'SSYSTEMEVENTLOGID'"
        dbInterface.GetDataNoTransaction(SystemEventLogIDDS, "SSYSTEMEVENTLOGID", aSQLString)
        ' Current_Value is converted to Int32 before being widened to Long, so a value above
        ' Int32.MaxValue throws an OverflowException here.
        Return CType(SystemEventLogIDDS.Tables("SSYSTEMEVENTLOGID").Rows(0)(0), Int32) ' return current valid id value
    End Function

End Class
End Namespace
