' Runs payment-dispatch schemas against one payment batch and reports the outcome as an XML string
' that is appended to a ByRef argument. ImpRunSimulations and ImplRunSchema follow the same flow.
' They check the batch in VIR_TMP and PAYBATCH, copy it into a working table with
' _CreateTempTables, and reset it with _ReInitTempTables. _ApplySchema then runs a MyRPSchema over
' it and summarises the rows left at STATUS 666, and _DeleteTempTables clears the batch's rows.
' Simulations only report; ImplRunSchema passes p_bApply True, so _ApplySchema changes statuses
' and _UpdateTables writes the working rows back into VIR_TMP inside a transaction guarded by
' g_Semaphore. Every helper must receive the same open Connection, because on SQL Server the
' working table is a session temp table that only that connection can see.
Option Strict Off
Option Explicit On 
Imports ADODB
Imports System.Threading
Imports System.xml

Public Class ImplRPSchema
    Inherits BASE


    <System.Runtime.InteropServices.DllImport("kernel32.dll", _
      CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
      Private Shared Function GetThreadLocale() _
      As Integer
    End Function

    ''' <summary>
    ''' Returns the working table's name. When Dsn_FiType is 1, the leading # makes it a SQL Server
    ''' local temporary table that is private to the session and dropped when the connection closes.
    ''' Otherwise the plain name VT_TEMP is used, which on MySQL matches the TEMPORARY table that
    ''' _CreateTempTables creates.
    ''' </summary>
    Function VT_TEMP() As String
        If Dsn_FiType = 1 Then
            VT_TEMP = "#VT_TEMP"
        Else
            VT_TEMP = "VT_TEMP"
        End If
    End Function

    ''' <summary>
    ''' Runs each schema id in the comma-separated p_sIDSCH against batch p_IDBATCH without saving
    ''' anything, adding one schema block per id inside a simulations element. It returns True both
    ''' on success and when the batch fails the gate check, so callers must read p_sXMLReturn for
    ''' errors. p_sXMLReturn is appended to, not replaced.
    ''' </summary>
    Public Function ImpRunSimulations(ByRef p_sIDSCH As String, ByRef p_IDBATCH As Integer, ByRef p_sXMLReturn As String) As Boolean
        Dim l_Connection As Connection
        Dim l_Command As Command
        Dim l_Recordset As Recordset
        Dim l_sSql As String
        Dim l_dateBegin As Date
        Dim l_sIDSCH_tbl() As String
        Dim l_sIDSCH As String

        l_Connection = New Connection
        l_Command = New Command
        l_Recordset = Nothing

        l_dateBegin = System.DateTime.Now
        Try
            p_sXMLReturn = p_sXMLReturn & "<simulations>"
            p_sXMLReturn = p_sXMLReturn & "<date>" & System.DateTime.Now.ToString & "</date>"
            p_sXMLReturn = p_sXMLReturn & "<batchid>" & p_IDBATCH & "</batchid>"

            InitCommand(l_Command, True)
            'Setup a connection via ado.
            l_Connection.CursorLocation = CursorLocationEnum.adUseClient
            l_Connection.Open(Dsn_Fi)

            'Setting timeout
            InitConnection(l_Connection)
            l_Command.ActiveConnection = l_Connection
            'Check if process can be made
            l_sSql = "select count(VIR_TMP.IDTRSVIR) as cnt,PAYBATCH.status from VIR_TMP " & _
                " left outer join PAYBATCH on PAYBATCH.IDBATCH=" & p_IDBATCH & _
                " where VIR_TMP.STATUS=12 and VIR_TMP.IDBATCH=" & p_IDBATCH & _
                " group by PAYBATCH.status"
            ' The gate query joins PAYBATCH on the batch id alone, so each returned row carries
            ' that batch's status. Because of the GROUP BY, a batch with no VIR_TMP rows at STATUS
            ' 12 gives an empty recordset (EOF) rather than a count of zero.
            l_Command.CommandText = l_sSql
            l_Recordset = l_Command.Execute
            If Not l_Recordset.EOF Then
                ' Simulations go ahead only when PAYBATCH.STATUS is 6, while ImplRunSchema also
                ' accepts 1. Any other status, like the EOF case below, ends the call with a 21002
                ' error element and a closing simulations tag, and still returns True.
                If CInt(l_Recordset.Fields("cnt").Value) <> 0 And CInt(l_Recordset.Fields("STATUS").Value) = 6 Then
                    'ok.
                Else
                    p_sXMLReturn = p_sXMLReturn & "<error>[ 21002 ] No batch (n°" & p_IDBATCH & ") or payment to dispatch</error>"
                    p_sXMLReturn = p_sXMLReturn & "</simulations>"
                    l_Recordset.Close()
                    l_Recordset = Nothing
                    l_Connection.Close()
                    l_Command = Nothing
                    l_Connection = Nothing
                    Return True
                End If
            Else
                p_sXMLReturn = p_sXMLReturn & "<error>[ 21002 ] No batch (n°" & p_IDBATCH & ") or payment to dispatch</error>"
                p_sXMLReturn = p_sXMLReturn & "</simulations>"
                l_Recordset.Close()
                l_Recordset = Nothing
                l_Connection.Close()
                l_Command = Nothing
                l_Connection = Nothing
                Return True
            End If
            l_Recordset.Close()
            l_Recordset = Nothing

            'Ensure the access to the tables loaded.
            _CreateTempTables(l_Connection, p_IDBATCH)

            ' Both counts are read from the working copy, so vir is every row of the batch and
            ' vir_arep the rows at STATUS 12 before any schema runs. For example, a batch of 10
            ' rows of which 7 are at 12 reports 10 and 7.
            l_sSql = "select count(IDTRSVIR) as cnt from " & VT_TEMP() & " where IDBATCH=" & p_IDBATCH
            l_Command.CommandText = l_sSql
            l_Recordset = l_Command.Execute
            If Not l_Recordset.EOF Then
                p_sXMLReturn = p_sXMLReturn & "<vir>" & CInt(l_Recordset.Fields("cnt").Value) & "</vir>"
            End If
            l_Recordset.Close()
            l_Recordset = Nothing
            l_sSql = "select count(IDTRSVIR) as cnt from " & VT_TEMP() & " where STATUS=12 and IDBATCH=" & p_IDBATCH
            l_Command.CommandText = l_sSql
            l_Recordset = l_Command.Execute
            If Not l_Recordset.EOF Then
                p_sXMLReturn = p_sXMLReturn & "<vir_arep>" & CInt(l_Recordset.Fields("cnt").Value) & "</vir_arep>"
            End If
            l_Recordset.Close()
            l_Recordset = Nothing


            ' Blank entries are skipped, so "3,,7" or a trailing comma runs schemas 3 and 7. A
            ' non-numeric entry makes CInt throw, which ends the whole loop in the Catch block
            ' after earlier schemas have already written their output.
            l_sIDSCH_tbl = p_sIDSCH.Split(",")
            For Each l_sIDSCH In l_sIDSCH_tbl
                If l_sIDSCH.Trim() = "" Then
                    Continue For
                End If

                'Init Temp Tables before each run
                _ReInitTempTables(l_Connection, p_IDBATCH)

                ' p_bApply is False, so statuses change only in the working table. The reset above
                ' restores them from VIR_TMP before the next schema, so each schema is measured
                ' against the same starting rows.
                _ApplySchema(l_Connection, CInt(l_sIDSCH), p_IDBATCH, False, p_sXMLReturn)
            Next

            p_sXMLReturn = p_sXMLReturn & "<date_endjob>" & System.DateTime.Now.ToString & "</date_endjob>"
            p_sXMLReturn = p_sXMLReturn & "</simulations>"

            ' The batch rows are deleted while the connection is still open. Where VT_TEMP
            ' outlives the connection, rows left behind would be copied again by the next run's
            ' insert.
            _DeleteTempTables(l_Connection, p_IDBATCH)
            If Not l_Command Is Nothing Then
                l_Command = Nothing
            End If
            l_Connection.Close()

            If Not l_Connection Is Nothing Then
                l_Connection = Nothing
            End If

            Return True
        Catch e As Exception
            ' Any exception in the gate, copy or schema loop lands here. The XML gets a 21001
            ' error and its closing tag, the batch's working rows are deleted, and the connection
            ' is released through FreeDbContext before the error goes to RaiseComException. If
            ' that call returns instead of throwing, control reaches ExitLine and the function
            ' returns False.
            p_sXMLReturn = p_sXMLReturn & "<error>[ 21001 ] " & e.Message & "</error>"
            p_sXMLReturn = p_sXMLReturn & "</simulations>"
            _DeleteTempTables(l_Connection, p_IDBATCH)
            If Not l_Recordset Is Nothing Then
                l_Recordset = Nothing
            End If
            If Not l_Command Is Nothing Then
                l_Command = Nothing
            End If
            FreeDbContext(Nothing, Nothing, l_Connection, 0)
            RaiseComException(" [ 21001 ] " & e.Message)
            GoTo ExitLine
        End Try

ExitLine:
        Return False
    End Function

    ''' <summary>
    ''' Runs one schema against the batch and keeps its result. It uses the same gate, copy and
    ''' reset as ImpRunSimulations, but wraps the output in repartition, accepts PAYBATCH status 6
    ''' or 1, and calls _ApplySchema with p_bApply True so the outcome is written back to VIR_TMP.
    ''' </summary>
    Public Function ImplRunSchema(ByRef p_IDSCH As Integer, ByRef p_IDBATCH As Integer, ByRef p_sXMLReturn As String) As Boolean
        Dim l_Connection As Connection
        Dim l_Command As Command
        Dim l_Recordset As Recordset
        Dim l_sSql As String
        Dim l_dateBegin As Date

        l_Connection = New Connection
        l_Command = New Command
        l_Recordset = Nothing

        l_dateBegin = System.DateTime.Now
        Try
            p_sXMLReturn = p_sXMLReturn & "<repartition>"
            p_sXMLReturn = p_sXMLReturn & "<date>" & System.DateTime.Now.ToString & "</date>"
            p_sXMLReturn = p_sXMLReturn & "<batchid>" & p_IDBATCH & "</batchid>"

            InitCommand(l_Command, True)
            'Setup a connection via ado.
            l_Connection.CursorLocation = CursorLocationEnum.adUseClient
            l_Connection.Open(Dsn_Fi)

            'Setting timeout
            InitConnection(l_Connection)
            l_Command.ActiveConnection = l_Connection
            'Check if process can be made
            l_sSql = "select count(VIR_TMP.IDTRSVIR) as cnt,PAYBATCH.status from VIR_TMP " & _
                " left outer join PAYBATCH on PAYBATCH.IDBATCH=" & p_IDBATCH & _
                " where VIR_TMP.STATUS=12 and VIR_TMP.IDBATCH=" & p_IDBATCH & _
                " group by PAYBATCH.status"
            l_Command.CommandText = l_sSql
            l_Recordset = l_Command.Execute
            If Not l_Recordset.EOF Then
                If CInt(l_Recordset.Fields("cnt").Value) <> 0 And (CInt(l_Recordset.Fields("STATUS").Value) = 6 Or CInt(l_Recordset.Fields("STATUS").Value) = 1) Then
                    'ok.
                Else
                    p_sXMLReturn = p_sXMLReturn & "<error>[ 21002 ] No batch or payment to dispatch</error>"
                    p_sXMLReturn = p_sXMLReturn & "</repartition>"
                    l_Recordset.Close()
                    l_Recordset = Nothing
                    l_Connection.Close()
                    l_Command = Nothing
                    l_Connection = Nothing
                    Return True
                End If
            Else
                p_sXMLReturn = p_sXMLReturn & "<error>[ 21002 ] No batch or payment to dispatch</error>"
                p_sXMLReturn = p_sXMLReturn & "</repartition>"
                l_Recordset.Close()
                l_Recordset = Nothing
                l_Connection.Close()
                l_Command = Nothing
                l_Connection = Nothing
                Return True
            End If
            l_Recordset.Close()
            l_Recordset = Nothing

            'Ensure the access to the tables loaded.
            _CreateTempTables(l_Connection, p_IDBATCH)

            l_sSql = "select count(IDTRSVIR) as cnt from " & VT_TEMP() & " where IDBATCH=" & p_IDBATCH
            l_Command.CommandText = l_sSql
            l_Recordset = l_Command.Execute
            If Not l_Recordset.EOF Then
                p_sXMLReturn = p_sXMLReturn & "<vir>" & CInt(l_Recordset.Fields("cnt").Value) & "</vir>"
            End If
            l_Recordset.Close()
            l_Recordset = Nothing
            l_sSql = "select count(IDTRSVIR) as cnt from " & VT_TEMP() & " where STATUS=12 and IDBATCH=" & p_IDBATCH
            l_Command.CommandText = l_sSql
            l_Recordset = l_Command.Execute
            If Not l_Recordset.EOF Then
                p_sXMLReturn = p_sXMLReturn & "<vir_arep>" & CInt(l_Recordset.Fields("cnt").Value) & "</vir_arep>"
            End If
            l_Recordset.Close()
            l_Recordset = Nothing

            'Init Temp Tables before each run
            _ReInitTempTables(l_Connection, p_IDBATCH)

            ' Only one schema runs here, so a single reset is enough. The reset forces REPARTI to
            ' 0 on every working row before the schema sees them.
            _ApplySchema(l_Connection, p_IDSCH, p_IDBATCH, True, p_sXMLReturn)

            p_sXMLReturn = p_sXMLReturn & "<date_endjob>" & System.DateTime.Now.ToString & "</date_endjob>"
            p_sXMLReturn = p_sXMLReturn & "</repartition>"

            _DeleteTempTables(l_Connection, p_IDBATCH)
            If Not l_Command Is Nothing Then
                l_Command = Nothing
            End If
            l_Connection.Close()

            If Not l_Connection Is Nothing Then
                l_Connection = Nothing
            End If

            Return True
        Catch e As Exception
            ' This Catch reuses code 21002, the same code as the gate failure, so only the message
            ' text tells the two apart.
            p_sXMLReturn = p_sXMLReturn & "<error>[ 21002 ] " & e.Message & "</error>"
            p_sXMLReturn = p_sXMLReturn & "</repartition>"
            _DeleteTempTables(l_Connection, p_IDBATCH)
            If Not l_Command Is Nothing Then
                l_Command = Nothing
            End If
            If Not l_Recordset Is Nothing Then
                l_Recordset = Nothing
            End If
            FreeDbContext(Nothing, Nothing, l_Connection, 0)
            RaiseComException(" [ 21002 ] " & e.Message)
            GoTo ExitLine
        End Try

ExitLine:
        Return False
    End Function
    ''' <summary>
    ''' Loads schema p_IDSCH, lets MyRPSchema.DoIt dispatch the batch in the working table, then
    ''' reports the rows left at STATUS 666 as one summary plus one detail per bank, payer and
    ''' account. A load failure returns False and a DoIt failure returns True; both write the
    ''' schema's m_strError and close the schema element. With p_bApply set, it then commits the
    ''' result to VIR_TMP through _UpdateTables.
    ''' </summary>
    Public Function _ApplySchema(ByRef p_Connection As Connection, ByVal p_IDSCH As Integer, ByVal p_IDBATCH As Integer, ByVal p_bApply As Boolean, ByRef p_sXMLReturn As String) As Boolean
        Dim l_CommandSchema As Command
        Dim l_oRPSchema As MyRPSchema
        Dim l_Recordset As Recordset
        Dim l_Recordset_Details As Recordset
        Dim l_sSQL As String
        Dim l_dateSchema As DateTime

        l_CommandSchema = New Command()
        l_oRPSchema = New MyRPSchema
        l_Recordset = Nothing
        l_Recordset_Details = Nothing

        l_dateSchema = System.DateTime.Now
        p_sXMLReturn = p_sXMLReturn & "<schema>"
        p_sXMLReturn = p_sXMLReturn & "<id>" & p_IDSCH & "</id>"
        p_sXMLReturn = p_sXMLReturn & "<date>" & System.DateTime.Now.ToString & "</date>"

        Try
            l_CommandSchema.ActiveConnection = p_Connection

            'Load Schema
            If l_oRPSchema.LoadFromDatabase(p_Connection, p_IDSCH, Dsn_FiType) = False Then
                p_sXMLReturn = p_sXMLReturn & "<error>" & l_oRPSchema.m_strError & "</error>"
                p_sXMLReturn = p_sXMLReturn & "</schema>"
                l_oRPSchema = Nothing
                Return False
            End If
            p_sXMLReturn = p_sXMLReturn & "<libelle>" & l_oRPSchema.m_SchemaLibelle & "</libelle>"

            'Dispatch Payment
            If l_oRPSchema.DoIt(p_Connection, p_IDBATCH, Entity_Name) = False Then
                p_sXMLReturn = p_sXMLReturn & "<error>" & l_oRPSchema.m_strError & "</error>"
                p_sXMLReturn = p_sXMLReturn & "</schema>"
                l_oRPSchema = Nothing
                Return True
            End If
            ' Each amount is converted using its VPNAME's rows in COURS_DEVISE_WEB and
            ' DEVISE_REF_WEB. With no rate and the same currency as DEVISE_REF_WEB.DEVISE it
            ' counts as is; with no rate and another currency it counts 0; otherwise it is divided
            ' by COURS. For example, AMOUNT 100 at COURS 0.5 adds 200, and 100 in an unrated other
            ' currency adds nothing.
            l_sSQL = "select count(distinct acct_from) as cpt_rep," & _
                "count(*) as vir_rep," & _
                "sum(Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & ".CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN " & VT_TEMP() & ".AMOUNT " & _
                "WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & ".CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0 " & _
                "ELSE " & VT_TEMP() & ".AMOUNT / COURS_DEVISE_WEB.COURS END) as mnt_rep" & "," & _
                "DEVISE_REF_WEB.DEVISE " & _
                "from " & VT_TEMP() & " " & _
            "LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & ".VPNAME " & _
            "left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & ".VPNAME " & _
                "where STATUS=666 and IDBATCH=" & p_IDBATCH & " " & _
                "group by DEVISE_REF_WEB.DEVISE"
            l_CommandSchema.CommandText = l_sSQL
            l_Recordset = l_CommandSchema.Execute
            'output report
            If Not l_Recordset.EOF Then
                ' cpt_rep counts distinct ACCT_FROM values while vir_rep counts rows, so two
                ' transfers from one account give vir_rep 2 and cpt_rep 1.
                p_sXMLReturn = p_sXMLReturn & "<vir_rep>" & CInt(l_Recordset.Fields("vir_rep").Value) & "</vir_rep>"
                p_sXMLReturn = p_sXMLReturn & "<cpt_rep>" & CInt(l_Recordset.Fields("cpt_rep").Value) & "</cpt_rep>"
                p_sXMLReturn = p_sXMLReturn & "<mnt_rep>" & CDbl(l_Recordset.Fields("mnt_rep").Value) & "</mnt_rep>"
                p_sXMLReturn = p_sXMLReturn & "<mntdev_rep>" & CStr(l_Recordset.Fields("devise").Value) & "</mntdev_rep>"
            End If
            l_Recordset.Close()
            l_Recordset = Nothing
            p_sXMLReturn = p_sXMLReturn & "<details>"
            l_sSQL = "select BANKEMET as bank,acct_from as cpte,"

            ' The payer column depends on m_VirType: type 6 reports and groups by PAYE, and other
            ' types by PAYEUR. The same choice is made again for the GROUP BY below, and the two
            ' must stay in step or the query fails.
            If l_oRPSchema.m_VirType = 6 Then
                l_sSQL = l_sSQL & "paye as pay,"
            Else
                l_sSQL = l_sSQL & "payeur as pay,"
            End If
            l_sSQL = l_sSQL & "count(*) as vir_rep," & _
                "sum(Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & ".CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN " & VT_TEMP() & ".AMOUNT " & _
                "WHEN COURS_DEVISE_WEB.COURS IS NULL AND " & VT_TEMP() & ".CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0 " & _
                "ELSE " & VT_TEMP() & ".AMOUNT / COURS_DEVISE_WEB.COURS END) as mnt_rep" & "," & _
             "DEVISE_REF_WEB.DEVISE " & _
                "from " & VT_TEMP() & " " & _
            "LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = " & VT_TEMP() & ".VPNAME " & _
            "left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = " & VT_TEMP() & ".VPNAME " & _
                "where STATUS=666 and IDBATCH=" & p_IDBATCH & " " & _
                "group by DEVISE_REF_WEB.DEVISE,"
            If l_oRPSchema.m_VirType = 6 Then
                l_sSQL = l_sSQL & "paye,"
            Else
                l_sSQL = l_sSQL & "payeur,"
            End If
            l_sSQL = l_sSQL & "BANKEMET,acct_from"
            l_CommandSchema.CommandText = l_sSQL
            l_Recordset_Details = l_CommandSchema.Execute
            'output report details
            While l_Recordset_Details.EOF = False
                ' Bank, payer and account are escaped with SecurityElement.Escape because they are
                ' placed inside single-quoted XML attributes.
                p_sXMLReturn = p_sXMLReturn & "<detail bank='" & System.Security.SecurityElement.Escape(CStr(l_Recordset_Details.Fields("bank").Value)) & "' pay='" & System.Security.SecurityElement.Escape(CStr(l_Recordset_Details.Fields("pay").Value)) & "' cpte='" & System.Security.SecurityElement.Escape(CStr(l_Recordset_Details.Fields("cpte").Value)) & "'>"
                p_sXMLReturn = p_sXMLReturn & "<vir_rep>" & CInt(l_Recordset_Details.Fields("vir_rep").Value) & "</vir_rep>"
                p_sXMLReturn = p_sXMLReturn & "<mnt_rep>" & CDbl(l_Recordset_Details.Fields("mnt_rep").Value) & "</mnt_rep>"
                p_sXMLReturn = p_sXMLReturn & "<mntdev_rep>" & CStr(l_Recordset_Details.Fields("devise").Value) & "</mntdev_rep>"
                p_sXMLReturn = p_sXMLReturn & "</detail>"
                l_Recordset_Details.MoveNext()
            End While
            l_Recordset_Details.Close()
            l_Recordset_Details = Nothing
            p_sXMLReturn = p_sXMLReturn & "</details>"

            'If we apply the results
            If p_bApply Then
                ' Applying moves rows at 666 to STATUS 1 and every remaining STATUS 12 row to 11,
                ' all in the working table. These updates must run before _UpdateTables, which
                ' copies STATUS, REPARTI, ACCT_FROM and BANKEMET from the working table back into
                ' VIR_TMP.
                l_sSQL = "update " & VT_TEMP() & " set STATUS=1 where STATUS=666 and IDBATCH=" & p_IDBATCH
                l_CommandSchema.CommandText = l_sSQL
                l_CommandSchema.Execute()

                l_sSQL = "update " & VT_TEMP() & " set STATUS=11 where STATUS=12 and IDBATCH=" & p_IDBATCH
                l_CommandSchema.CommandText = l_sSQL
                l_CommandSchema.Execute()

                'Save the results of the last DoIt
                _UpdateTables(p_Connection, p_IDBATCH)
            End If

            p_sXMLReturn = p_sXMLReturn & "<date_endjob>" & System.DateTime.Now.ToString & "</date_endjob>"

            If Not l_CommandSchema Is Nothing Then
                l_CommandSchema = Nothing
            End If
            If Not l_Recordset Is Nothing Then
                l_Recordset = Nothing
            End If

        Catch e As Exception
            l_oRPSchema = Nothing
            'Unload Schema

            If Not l_CommandSchema Is Nothing Then
                l_CommandSchema = Nothing
            End If
            If Not l_Recordset Is Nothing Then
                l_Recordset = Nothing
            End If
            ' On error the schema object is released, a 21050 error is written into the XML, and
            ' the message is passed to RaiseComException.
            p_sXMLReturn = p_sXMLReturn & "<error>" & "[ 21050 ]" & e.Message & "</error>"
            p_sXMLReturn = p_sXMLReturn & "</schema>"
            RaiseComException(" [ 21050 ] " & e.Message)
        End Try
        l_oRPSchema = Nothing

        p_sXMLReturn = p_sXMLReturn & "</schema>"
        Return True
    End Function
    ''' <summary>
    ''' Creates the working table where needed and fills it with every VIR_TMP row of the batch. On
    ''' SQL Server the # table gets the database's default collation on each text column, because
    ''' such tables live in tempdb and would otherwise take tempdb's collation, which can clash with
    ''' VIR_TMP columns in comparisons. MySQL gets a TEMPORARY table. For any other Dsn_FiType no
    ''' table is created, and the insert targets a table named VT_TEMP that this code does not
    ''' create.
    ''' </summary>
    Public Function _CreateTempTables(ByRef p_Connection As Connection, ByVal p_IDBATCH As Integer) As Boolean
        Dim l_Command As Command
        Dim l_sSql As String
        Dim l_sDatabase As String
        Dim l_sCollation As String

        l_Command = New Command
        l_sDatabase = ""
        l_sCollation = ""
        Try
            l_Command.ActiveConnection = p_Connection

            If Dsn_FiType = 1 Then 'Sql Server
                l_sDatabase = p_Connection.DefaultDatabase
                ' The database name has its apostrophes doubled before it goes into the string
                ' literal.
                l_Command.CommandText = "SELECT convert(varchar(100),DATABASEPROPERTYEX('" & Replace(l_sDatabase, "'", "''") & "','collation' )) AS COLLATION"
                l_sCollation = l_Command.Execute().Fields.Item(0).Value.ToString()
                Try
                    ' Errors from the CREATE and its indexes are swallowed, for example when the #
                    ' table already exists on this connection. The insert below still runs and
                    ' adds the batch rows to whatever table is there.
                    l_sSql = "CREATE TABLE " & VT_TEMP() & " ( " & _
                        "IDTRSVIR numeric(16) not null, " & _
                        "IDBATCH numeric(16) null, " & _
                        "VPNAME char(8) COLLATE " & l_sCollation & " null, " & _
                        "STATUS smallint null, " & _
                        "REPARTI smallint null, " & _
                        "OP_DATE datetime null, " & _
                        "VIR_TYPE smallint null, " & _
                        "AMOUNT numeric(19,5) null, " & _
                        "CURRENCY_AMOUNT char(3) COLLATE " & l_sCollation & " null, " & _
                        "IDCAT NUMERIC(16) null, " & _
                        "BANKEMET VARCHAR(8) COLLATE " & l_sCollation & " null, " & _
                        "PAYEUR CHAR(8) COLLATE " & l_sCollation & " null, " & _
                        "ACCT_FROM VARCHAR(50) COLLATE " & l_sCollation & " null, " & _
                        "PAYE VARCHAR(35) COLLATE " & l_sCollation & " null, " & _
                        "BENEF_NAME VARCHAR(35) COLLATE " & l_sCollation & " null" & _
                        " )"
                    l_Command.CommandText = l_sSql
                    l_Command.Execute()
                    ' The indexes match the column sets used elsewhere: the payer-and-account
                    ' grouping, the VPNAME and CURRENCY_AMOUNT rate join, and the IDTRSVIR lookups
                    ' by status and batch.
                    l_sSql = "create index FT_VTT_PAYEUR_ACCT on " & VT_TEMP() & " (PAYEUR,ACCT_FROM)"
                    l_Command.CommandText = l_sSql
                    l_Command.Execute()
                    l_sSql = "create index FT_VTT_PAYE_ACCT on " & VT_TEMP() & " (PAYE,ACCT_FROM)"
                    l_Command.CommandText = l_sSql
                    l_Command.Execute()
                    l_sSql = "create index FT_VTT_CURRENCY on " & VT_TEMP() & " (VPNAME,CURRENCY_AMOUNT)"
                    l_Command.CommandText = l_sSql
                    l_Command.Execute()
                    l_sSql = "create index FT_VTT_IDTRSVIR_STATUS on " & VT_TEMP() & " (IDTRSVIR,STATUS)"
                    l_Command.CommandText = l_sSql
                    l_Command.Execute()
                    l_sSql = "create index FT_VTT_IDBATCH_IDTRSVIR on " & VT_TEMP() & " (IDBATCH,IDTRSVIR)"
                    l_Command.CommandText = l_sSql
                    l_Command.Execute()
                Catch e As Exception
                End Try
            ElseIf Dsn_FiType = 3 Then 'MySql
                ' IF NOT EXISTS makes a repeated call on the same connection harmless. IDBATCH,
                ' VPNAME, STATUS and REPARTI are NOT NULL here, unlike in the SQL Server table, so
                ' VIR_TMP rows with nulls in those columns make the insert fail with a 21051
                ' error.
                l_sSql = "CREATE TEMPORARY TABLE IF NOT EXISTS VT_TEMP " & _
                    "(IDTRSVIR BIGINT UNSIGNED not null" & _
                    ",IDBATCH BIGINT UNSIGNED not null" & _
                    ",VPNAME char(8) not null" & _
                    ",STATUS Smallint not null" & _
                    ",REPARTI Smallint not null" & _
                    ",OP_DATE TIMESTAMP null" & _
                    ",VIR_TYPE Smallint null" & _
                    ",AMOUNT Decimal(19,5) null" & _
                    ",CURRENCY_AMOUNT char(3) null" & _
                    ",IDCAT BIGINT UNSIGNED null" & _
                    ",BANKEMET VARCHAR(8) null" & _
                    ",PAYEUR CHAR(8) null" & _
                    ",ACCT_FROM VARCHAR(50) null" & _
                    ",PAYE VARCHAR(35) null" & _
                    ",BENEF_NAME VARCHAR(35) null" & _
                    ")"
                l_Command.CommandText = l_sSql
                l_Command.Execute()
            End If

            'Insert
            l_sSql = "insert into " & VT_TEMP() & " " & _
                "(IDTRSVIR,IDBATCH,VPNAME,STATUS,REPARTI,OP_DATE,VIR_TYPE,AMOUNT,CURRENCY_AMOUNT,IDCAT,BANKEMET,PAYEUR,ACCT_FROM,PAYE,BENEF_NAME) " & _
                "SELECT IDTRSVIR,IDBATCH,VPNAME,STATUS,REPARTI,OP_DATE,VIR_TYPE,AMOUNT,CURRENCY_AMOUNT,IDCAT,BANKEMET,PAYEUR,ACCT_FROM,PAYE,BENEF_NAME " & _
                " FROM VIR_TMP " & _
                " WHERE IDBATCH=" & p_IDBATCH
            ' Calling this twice for one batch without _DeleteTempTables in between copies the
            ' rows twice, which doubles every count and sum in _ApplySchema.
            l_Command.CommandText = l_sSql
            l_Command.Execute()


        Catch e As Exception

            If Not l_Command Is Nothing Then
                l_Command = Nothing
            End If

            RaiseComException(" [ 21051 ] " & e.Message)
        End Try


        ' Returns True whenever RaiseComException does not throw; the runners in this class ignore
        ' the result.
        Return True

    End Function

    ''' <summary>
    ''' Puts the batch's working rows back to their VIR_TMP state before a schema runs. REPARTI goes
    ''' to 0, and STATUS, ACCT_FROM and BANKEMET are re-read from VIR_TMP; other columns keep what
    ''' _CreateTempTables copied.
    ''' </summary>
    Public Function _ReInitTempTables(ByRef p_Connection As Connection, ByRef p_IDBATCH As Integer) As Boolean
        Dim l_Command As Command
        Dim l_sSql As String

        l_Command = New Command
        Try
            l_Command.ActiveConnection = p_Connection

            l_sSql = "update " & VT_TEMP() & " set REPARTI=0," & _
                "STATUS=(select VIR_TMP.STATUS from VIR_TMP where VIR_TMP.IDTRSVIR=" & VT_TEMP() & ".IDTRSVIR and VIR_TMP.IDBATCH=" & p_IDBATCH & ")," & _
                "ACCT_FROM=(select VIR_TMP.ACCT_FROM from VIR_TMP where VIR_TMP.IDTRSVIR=" & VT_TEMP() & ".IDTRSVIR)," & _
                "BANKEMET=(select VIR_TMP.BANKEMET from VIR_TMP where VIR_TMP.IDTRSVIR=" & VT_TEMP() & ".IDTRSVIR)" & _
                " where IDBATCH=" & p_IDBATCH
            ' The ACCT_FROM and BANKEMET subqueries match on IDTRSVIR alone, so they rely on that
            ' id naming a single VIR_TMP row. If two rows shared it, the scalar subquery would
            ' fail and the call would raise 21052.
            l_Command.CommandText = l_sSql
            l_Command.Execute()

        Catch e As Exception

            If Not l_Command Is Nothing Then
                l_Command = Nothing
            End If

            RaiseComException(" [ 21052 ] " & e.Message)
        End Try


        Return True

    End Function

    ''' <summary>
    ''' Copies STATUS, REPARTI, ACCT_FROM and BANKEMET from the working rows back into VIR_TMP for
    ''' the batch. When no row is left at STATUS 11, it also records status 0 in STATUS_PAYBATCH and
    ''' PAYBATCH. All of it runs in one transaction on p_Connection while g_Semaphore is held when
    ''' it can be acquired.
    ''' </summary>
    Public Function _UpdateTables(ByRef p_Connection As Connection, ByVal p_IDBATCH As Integer) As Boolean
        Dim l_Command As Command
        Dim l_Recordset As Recordset
        Dim l_sSQL As String
        Dim l_iCount As Integer
        Dim l_bSemIsWait As Boolean
        Dim l_bInTrans As Boolean

        l_Command = New Command
        l_Recordset = Nothing
        l_bInTrans = False

        Try

            l_Command.ActiveConnection = p_Connection

            ' WaitOne waits up to TIMEOUT; if it times out, the update still proceeds without the
            ' semaphore. l_bSemIsWait ensures Release is called only when the semaphore was
            ' actually acquired, so the count is never raised above what was taken.
            l_bSemIsWait = g_Semaphore.WaitOne(TIMEOUT, False)
            Try
                p_Connection.BeginTrans()
                l_bInTrans = True

                ' MySQL cannot refer to a TEMPORARY table more than once in one statement, so here
                ' each column is copied by its own UPDATE with a single reference to VT_TEMP. The
                ' other branch sets all four columns in one statement.
                If Dsn_FiType = 3 Then
                    l_sSQL = "update VIR_TMP set " & _
                        "STATUS=(" & _
                        "select " & VT_TEMP() & ".STATUS from " & VT_TEMP() & " where " & VT_TEMP() & ".IDTRSVIR=VIR_TMP.IDTRSVIR" & _
                        ") " & _
                        "WHERE VIR_TMP.IDBATCH=" & p_IDBATCH
                    l_Command.CommandText = l_sSQL
                    l_Command.Execute()

                    l_sSQL = "update VIR_TMP set " & _
                        "REPARTI=(" & _
                        "select " & VT_TEMP() & ".REPARTI from " & VT_TEMP() & " where " & VT_TEMP() & ".IDTRSVIR=VIR_TMP.IDTRSVIR" & _
                        ") " & _
                        "WHERE VIR_TMP.IDBATCH=" & p_IDBATCH
                    l_Command.CommandText = l_sSQL
                    l_Command.Execute()

                    l_sSQL = "update VIR_TMP set " & _
                        "ACCT_FROM=(" & _
                        "select " & VT_TEMP() & ".ACCT_FROM from " & VT_TEMP() & " where " & VT_TEMP() & ".IDTRSVIR=VIR_TMP.IDTRSVIR" & _
                        ") " & _
                        "WHERE VIR_TMP.IDBATCH=" & p_IDBATCH
                    l_Command.CommandText = l_sSQL
                    l_Command.Execute()

                    l_sSQL = "update VIR_TMP set " & _
                        "BANKEMET=(" & _
                        "select " & VT_TEMP() & ".BANKEMET from " & VT_TEMP() & " where " & VT_TEMP() & ".IDTRSVIR=VIR_TMP.IDTRSVIR" & _
                        ") " & _
                        "WHERE VIR_TMP.IDBATCH=" & p_IDBATCH
                    l_Command.CommandText = l_sSQL
                    l_Command.Execute()

                Else
                    ' Each subquery matches on IDTRSVIR. A batch row in VIR_TMP with no working
                    ' row would be set to NULL, which cannot happen while the working table was
                    ' filled from this same batch.
                    l_sSQL = "update VIR_TMP set " & _
                        "STATUS=(" & _
                        "select " & VT_TEMP() & ".STATUS from " & VT_TEMP() & " where " & VT_TEMP() & ".IDTRSVIR=VIR_TMP.IDTRSVIR" & _
                        "), " & _
                        "REPARTI=(" & _
                        "select " & VT_TEMP() & ".REPARTI from " & VT_TEMP() & " where " & VT_TEMP() & ".IDTRSVIR=VIR_TMP.IDTRSVIR" & _
                        "), " & _
                        " ACCT_FROM=(" & _
                        "select " & VT_TEMP() & ".ACCT_FROM from " & VT_TEMP() & " where " & VT_TEMP() & ".IDTRSVIR=VIR_TMP.IDTRSVIR" & _
                        "), " & _
                        " BANKEMET=(" & _
                        "select " & VT_TEMP() & ".BANKEMET from " & VT_TEMP() & " where " & VT_TEMP() & ".IDTRSVIR=VIR_TMP.IDTRSVIR" & _
                        ") " & _
                        " WHERE VIR_TMP.IDBATCH=" & p_IDBATCH
                    l_Command.CommandText = l_sSQL
                    l_Command.Execute()
                End If

                'Check to see if it is necessary to add a status=0 batch.
                l_sSQL = "select count(IDTRSVIR) as cnt from VIR_TMP where STATUS=11 and IDBATCH=" & p_IDBATCH
                ' The check runs after the copy-back, so it sees the new statuses. For example, if
                ' a batch has three rows at 12 and all three end at 666 after DoIt, they become 1
                ' and none are at 11, so the batch is set to status 0. If one row stayed at 12, it
                ' becomes 11 and the batch status is left alone.
                l_Command.CommandText = l_sSQL
                l_Recordset = l_Command.Execute()
                If Not l_Recordset.EOF Then
                    l_iCount = CInt(l_Recordset.Fields("cnt").Value)
                Else
                    l_iCount = 0
                End If
                l_Recordset.Close()
                l_Recordset = Nothing

                If l_iCount = 0 Then
                    ' {fn now()} is the ODBC escape for the current date and time. Apostrophes in
                    ' User_Name and FullUser_Name are doubled so they stay inside their string
                    ' literals. The history row and the PAYBATCH change commit together with the
                    ' copy-back.
                    l_sSQL = "insert into STATUS_PAYBATCH (IDBATCH,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) values (" & p_IDBATCH & ",0,{fn now()},'" & Replace(User_Name, "'", "''") & "','" & FullUser_Name.Replace("'", "''") & "')"
                    l_Command.CommandText = l_sSQL
                    l_Command.Execute()
                    l_sSQL = "update PAYBATCH set STATUS=0 where IDBATCH=" & p_IDBATCH
                    l_Command.CommandText = l_sSQL
                    l_Command.Execute()

                End If

                ' The semaphore is released only after the commit, so another holder cannot start
                ' its own write-back while this transaction is open.
                p_Connection.CommitTrans()
                l_bInTrans = False

                If l_bSemIsWait Then
                    g_Semaphore.Release()
                End If
            Catch e As Exception
                ' Errors from the rollback itself are ignored so that the semaphore is still
                ' released and the original message, without a code, is raised. If that raise
                ' throws, the outer Catch raises it again prefixed with 21053.
                If l_bInTrans Then
                    Try
                        p_Connection.RollbackTrans()
                    Catch
                    End Try
                End If
                If l_bSemIsWait Then
                    g_Semaphore.Release()
                End If
                RaiseComException(e.Message)
            End Try

        Catch e As Exception

            If Not l_Command Is Nothing Then
                l_Command = Nothing
            End If

            RaiseComException(" [ 21053 ] " & e.Message)
        End Try


        Return True

    End Function

    ''' <summary>
    ''' Removes this batch's rows from the working table. Both runners call it on success and on
    ''' error, so it must get the same connection that _CreateTempTables used; on failure it raises
    ''' 21054.
    ''' </summary>
    Public Function _DeleteTempTables(ByRef p_Connection As Connection, ByVal p_IDBATCH As Integer) As Boolean
        Dim l_Command As Command
        Dim l_sSql As String

        l_Command = New Command
        Try
            l_Command.ActiveConnection = p_Connection

            ' Rows are deleted rather than the table dropped. The session temp table disappears
            ' with the connection. For other database types the table stays and other runs may share it,
            ' so only this batch's rows go.
            l_sSql = "delete from " & VT_TEMP() & " where IDBATCH=" & p_IDBATCH
            l_Command.CommandText = l_sSql
            l_Command.Execute()

        Catch e As Exception

            If Not l_Command Is Nothing Then
                l_Command = Nothing
            End If

            RaiseComException(" [ 21054 ] " & e.Message)
        End Try


        Return True

    End Function


End Class
