''' -----------------------------------------------------------------------------
''' Project	 : DataTransfer
''' Class	 : APPDATASTREAM
''' 
''' -----------------------------------------------------------------------------
'Moved over from Ambassador when it was decided that AppDataStream enum should
'be publicly available; options.
''' <summary>
''' Enumerates data streams available for a given Application Results.
''' </summary>
''' <remarks>The following is an explanation of the available streams.
''' <list type="bullet">
''' <item><c>APPRESULT</c> Contains the data for the given application result.</item>
''' <item><c>APPTEMPLATE</c> Contains the application template used for the 
'''  application in use.</item>
''' <item><c>METHODINITFILE</c> Contains the method init file for the given
'''   method.</item>
''' <item><c>MDLDUMPDATA</c> Contains the <c>MDLDUMP</c> data for the given
'''   application result.</item>
''' <item><c>AUDITTRAIL</c> Contains the audit trail information for the 
'''   given application result.</item>
''' <item><c>DIP</c> Contains the dip information for the given application result.</item>
''' <item><c>PBBIOCONF</c> Contains the BIOCONF input file for the given application result.</item>
''' </list>
''' </remarks>
''' <history>
''' 	2/22/2005	Moved, over form Ambassador_BDR
''' </history>
''' -----------------------------------------------------------------------------
Public Enum AppDataStreams
    ''' <summary>
    ''' Members take implicit values from zero in declaration order, so ApplicationResults is 0 and
    ''' Bioconf is 7. Reordering or inserting a member shifts the number of every member after it.
    ''' </summary>
    ApplicationResults
    ApplicationTemplate
    ApplicationMethod
    MDLDumpData
    AuditTrail
    Dip
    PublishedEvaluationMethod
    ''' <summary>
    ''' A new stream added after Bioconf gets 8 and leaves all existing numbers unchanged.
    ''' </summary>
    Bioconf
End Enum
