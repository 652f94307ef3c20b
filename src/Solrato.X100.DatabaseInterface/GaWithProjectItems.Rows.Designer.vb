Partial Public Class GaWithProjectItems
    Inherits Global.System.Data.DataSet
    
    Partial Public Class GARow
        Inherits Global.System.Data.DataRow
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property CREATEDBY() As Long
            Get
                Return CType(Me(Me.tableGA.CREATEDBYColumn),Long)
            End Get
            Set
                Me(Me.tableGA.CREATEDBYColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property CREATEDDATE() As Date
            Get
                Return CType(Me(Me.tableGA.CREATEDDATEColumn),Date)
            End Get
            Set
                Me(Me.tableGA.CREATEDDATEColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property MODIFIEDBY() As Long
            Get
                Try 
                    Return CType(Me(Me.tableGA.MODIFIEDBYColumn),Long)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MODIFIEDBY' in table 'GA' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGA.MODIFIEDBYColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property RESULTS() As String
            Get
                Try 
                    Return CType(Me(Me.tableGA.RESULTSColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'RESULTS' in table 'GA' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGA.RESULTSColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property PROPERTIES() As String
            Get
                Try 
                    Return CType(Me(Me.tableGA.PROPERTIESColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PROPERTIES' in table 'GA' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGA.PROPERTIESColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property MODIFIEDDATE() As Date
            Get
                Try 
                    Return CType(Me(Me.tableGA.MODIFIEDDATEColumn),Date)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MODIFIEDDATE' in table 'GA' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGA.MODIFIEDDATEColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function IsDESCRIPTIONNull() As Boolean
            Return Me.IsNull(Me.tableGA.DESCRIPTIONColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Sub SetDESCRIPTIONNull()
            Me(Me.tableGA.DESCRIPTIONColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function IsMODIFIEDBYNull() As Boolean
            Return Me.IsNull(Me.tableGA.MODIFIEDBYColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Sub SetMODIFIEDBYNull()
            Me(Me.tableGA.MODIFIEDBYColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function IsRESULTSNull() As Boolean
            Return Me.IsNull(Me.tableGA.RESULTSColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Sub SetRESULTSNull()
            Me(Me.tableGA.RESULTSColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function IsPROPERTIESNull() As Boolean
            Return Me.IsNull(Me.tableGA.PROPERTIESColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Sub SetPROPERTIESNull()
            Me(Me.tableGA.PROPERTIESColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function IsMODIFIEDDATENull() As Boolean
            Return Me.IsNull(Me.tableGA.MODIFIEDDATEColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Sub SetMODIFIEDDATENull()
            Me(Me.tableGA.MODIFIEDDATEColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function GetPROJECTITEMMAPRows() As PROJECTITEMMAPRow()
            If (Me.Table.ChildRelations("GA_PROJECTITEMMAP") Is Nothing) Then
                Return New PROJECTITEMMAPRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("GA_PROJECTITEMMAP")),PROJECTITEMMAPRow())
            End If
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function GetGUIDEDASSAYMETADATARows() As GUIDEDASSAYMETADATARow()
            If (Me.Table.ChildRelations("GA_GUIDEDASSAYMETADATA") Is Nothing) Then
                Return New GUIDEDASSAYMETADATARow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("GA_GUIDEDASSAYMETADATA")),GUIDEDASSAYMETADATARow())
            End If
        End Function
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Public Class PROJECTITEMRow
        Inherits Global.System.Data.DataRow
        
        Private tablePROJECTITEM As PROJECTITEMDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tablePROJECTITEM = CType(Me.Table,PROJECTITEMDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property PROJECTITEMID() As Long
            Get
                Return CType(Me(Me.tablePROJECTITEM.PROJECTITEMIDColumn),Long)
            End Get
            Set
                Me(Me.tablePROJECTITEM.PROJECTITEMIDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property PROJECTID() As Long
            Get
                Try 
                    Return CType(Me(Me.tablePROJECTITEM.PROJECTIDColumn),Long)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PROJECTID' in table 'PROJECTITEM' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePROJECTITEM.PROJECTIDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property NAME() As String
            Get
                Return CType(Me(Me.tablePROJECTITEM.NAMEColumn),String)
            End Get
            Set
                Me(Me.tablePROJECTITEM.NAMEColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property DATABLOB() As Byte()
            Get
                Try 
                    Return CType(Me(Me.tablePROJECTITEM.DATABLOBColumn),Byte())
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DATABLOB' in table 'PROJECTITEM' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePROJECTITEM.DATABLOBColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property TYPE() As Long
            Get
                Return CType(Me(Me.tablePROJECTITEM.TYPEColumn),Long)
            End Get
            Set
                Me(Me.tablePROJECTITEM.TYPEColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property CREATEDBY() As Long
            Get
                Return CType(Me(Me.tablePROJECTITEM.CREATEDBYColumn),Long)
            End Get
            Set
                Me(Me.tablePROJECTITEM.CREATEDBYColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property CREATEDDATE() As Date
            Get
                Return CType(Me(Me.tablePROJECTITEM.CREATEDDATEColumn),Date)
            End Get
            Set
                Me(Me.tablePROJECTITEM.CREATEDDATEColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property MODIFIEDBY() As Long
            Get
                Try 
                    Return CType(Me(Me.tablePROJECTITEM.MODIFIEDBYColumn),Long)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MODIFIEDBY' in table 'PROJECTITEM' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePROJECTITEM.MODIFIEDBYColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property RESULTS() As String
            Get
                Try 
                    Return CType(Me(Me.tablePROJECTITEM.RESULTSColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'RESULTS' in table 'PROJECTITEM' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePROJECTITEM.RESULTSColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property MODIFIEDDATE() As Date
            Get
                Try 
                    Return CType(Me(Me.tablePROJECTITEM.MODIFIEDDATEColumn),Date)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MODIFIEDDATE' in table 'PROJECTITEM' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePROJECTITEM.MODIFIEDDATEColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function IsPROJECTIDNull() As Boolean
            Return Me.IsNull(Me.tablePROJECTITEM.PROJECTIDColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Sub SetPROJECTIDNull()
            Me(Me.tablePROJECTITEM.PROJECTIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function IsDATABLOBNull() As Boolean
            Return Me.IsNull(Me.tablePROJECTITEM.DATABLOBColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Sub SetDATABLOBNull()
            Me(Me.tablePROJECTITEM.DATABLOBColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function IsMODIFIEDBYNull() As Boolean
            Return Me.IsNull(Me.tablePROJECTITEM.MODIFIEDBYColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Sub SetMODIFIEDBYNull()
            Me(Me.tablePROJECTITEM.MODIFIEDBYColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function IsRESULTSNull() As Boolean
            Return Me.IsNull(Me.tablePROJECTITEM.RESULTSColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Sub SetRESULTSNull()
            Me(Me.tablePROJECTITEM.RESULTSColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function IsMODIFIEDDATENull() As Boolean
            Return Me.IsNull(Me.tablePROJECTITEM.MODIFIEDDATEColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Sub SetMODIFIEDDATENull()
            Me(Me.tablePROJECTITEM.MODIFIEDDATEColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function GetPROJECTITEMMAPRows() As PROJECTITEMMAPRow()
            If (Me.Table.ChildRelations("PROJECTITEM_PROJECTITEMMAP") Is Nothing) Then
                Return New PROJECTITEMMAPRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("PROJECTITEM_PROJECTITEMMAP")),PROJECTITEMMAPRow())
            End If
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function GetPROJECTITEMMETADATARows() As PROJECTITEMMETADATARow()
            If (Me.Table.ChildRelations("PROJECTITEM_PROJECTITEMMETADATA") Is Nothing) Then
                Return New PROJECTITEMMETADATARow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("PROJECTITEM_PROJECTITEMMETADATA")),PROJECTITEMMETADATARow())
            End If
        End Function
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Public Class PROJECTITEMMAPRow
        Inherits Global.System.Data.DataRow
        
        Private tablePROJECTITEMMAP As PROJECTITEMMAPDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tablePROJECTITEMMAP = CType(Me.Table,PROJECTITEMMAPDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property GAID() As Long
            Get
                Return CType(Me(Me.tablePROJECTITEMMAP.GAIDColumn),Long)
            End Get
            Set
                Me(Me.tablePROJECTITEMMAP.GAIDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property PROJECTITEMID() As Long
            Get
                Return CType(Me(Me.tablePROJECTITEMMAP.PROJECTITEMIDColumn),Long)
            End Get
            Set
                Me(Me.tablePROJECTITEMMAP.PROJECTITEMIDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property GENERATEDCURRENTRESULT() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tablePROJECTITEMMAP.GENERATEDCURRENTRESULTColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'GENERATEDCURRENTRESULT' in table 'PROJECTITEMMAP' is DBNull"& _ 
                            ".", e)
                End Try
            End Get
            Set
                Me(Me.tablePROJECTITEMMAP.GENERATEDCURRENTRESULTColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property GARow() As GARow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("GA_PROJECTITEMMAP")),GARow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("GA_PROJECTITEMMAP"))
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property PROJECTITEMRow() As PROJECTITEMRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("PROJECTITEM_PROJECTITEMMAP")),PROJECTITEMRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("PROJECTITEM_PROJECTITEMMAP"))
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function IsGENERATEDCURRENTRESULTNull() As Boolean
            Return Me.IsNull(Me.tablePROJECTITEMMAP.GENERATEDCURRENTRESULTColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Sub SetGENERATEDCURRENTRESULTNull()
            Me(Me.tablePROJECTITEMMAP.GENERATEDCURRENTRESULTColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Public Class GUIDEDASSAYMETADATARow
        Inherits Global.System.Data.DataRow
        
        Private tableGUIDEDASSAYMETADATA As GUIDEDASSAYMETADATADataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableGUIDEDASSAYMETADATA = CType(Me.Table,GUIDEDASSAYMETADATADataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property GUIDEDASSAYMETADATAID() As Long
            Get
                Return CType(Me(Me.tableGUIDEDASSAYMETADATA.GUIDEDASSAYMETADATAIDColumn),Long)
            End Get
            Set
                Me(Me.tableGUIDEDASSAYMETADATA.GUIDEDASSAYMETADATAIDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property GAID() As Long
            Get
                Return CType(Me(Me.tableGUIDEDASSAYMETADATA.GAIDColumn),Long)
            End Get
            Set
                Me(Me.tableGUIDEDASSAYMETADATA.GAIDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property KEY() As String
            Get
                Try 
                    Return CType(Me(Me.tableGUIDEDASSAYMETADATA.KEYColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'KEY' in table 'GUIDEDASSAYMETADATA' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGUIDEDASSAYMETADATA.KEYColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property VALUE() As String
            Get
                Try 
                    Return CType(Me(Me.tableGUIDEDASSAYMETADATA.VALUEColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VALUE' in table 'GUIDEDASSAYMETADATA' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGUIDEDASSAYMETADATA.VALUEColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Property GARow() As GARow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("GA_GUIDEDASSAYMETADATA")),GARow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("GA_GUIDEDASSAYMETADATA"))
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function IsKEYNull() As Boolean
            Return Me.IsNull(Me.tableGUIDEDASSAYMETADATA.KEYColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Sub SetKEYNull()
            Me(Me.tableGUIDEDASSAYMETADATA.KEYColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Function IsVALUENull() As Boolean
            Return Me.IsNull(Me.tableGUIDEDASSAYMETADATA.VALUEColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "17.0.0.0")>  _
        Public Sub SetVALUENull()
            Me(Me.tableGUIDEDASSAYMETADATA.VALUEColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class PROJECTITEMMETADATARow
        Inherits Global.System.Data.DataRow
        
        Private tablePROJECTITEMMETADATA As PROJECTITEMMETADATADataTable
        
    End Class
    
End Class
