' Lists transfers, batches and files for one entity as XML strings, and changes the status of
' batches, files and their transfers and remises. Every method opens its own ADODB connection from
' Dsn_Fi and builds its SQL text in a StringBuilder; queries on VIR filter VPNAME to Entity_Name.
' The list methods walk a client-side recordset and emit <lst><row>…</row></lst>. The operation
' methods run all their statements inside one BeginTrans/CommitTrans and write STATUS_VIR and
' STATUS_REMISE history rows before the matching UPDATE. On any exception a method calls
' FreeDbContext and raises a COM error tagged with a numeric code, adding the stack trace only
' while WriteStackTrace is still False.
Imports System
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Runtime.InteropServices
Imports System.Text
Imports ADODB
Imports System.Math
''' <summary>
''' Keeps no fields of its own: each call creates and releases its own connection and command, so
''' calls share only WriteStackTrace and the entity and user values.
''' </summary>
Public Class ImplPROCEDURE
Inherits BASE
    ''' <summary>
    ''' Win32 call returning the locale identifier of the calling thread; the list methods compare
    ''' it with CLocaleId.CEnglish_United_States to choose month-first or day-first dates.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetThreadLocale", CharSet:=CharSet.Auto)> _
		Private Shared Function GetThreadLocale() As Integer
    End Function 'GetThreadLocale
#Region "LIST"
    ''' <summary>
    ''' Returns one &lt;row&gt; per VIR transfer of Entity_Name, joined to its REMISE of the same
    ''' entity when there is one. p_strTypeSearch picks a single filter: "1" exact IDTRSVIR, "2"
    ''' REFERENCE prefix, "3" exact IDREMISE, "4" LIB_REMISE prefix. Any other value, including
    ''' Nothing, adds no filter and lists all of the entity's transfers. Numeric filters go through
    ''' Long.Parse, so a non-numeric search text throws and surfaces as error [17000].
    ''' </summary>
    Public Function ImplLstProcExcep(ByVal p_strTypeSearch As String, ByVal p_strTxtSearch As String) As String
        Dim l_strRes As New StringBuilder("", 4096)
        Dim l_strWhere As New StringBuilder("", 1024)
        Dim l_rs As ADODB.Recordset
        Dim l_cn As ADODB.Connection
        Dim l_cmm As ADODB.Command
        ImplLstProcExcep = ""
        l_cn = New ADODB.Connection

        l_cmm = New ADODB.Command
        l_rs = Nothing
        Try
            l_strWhere.Append("SELECT VIR.IDBATCH,REMISE.IDREMISE,REMISE.LIB_REMISE,VIR.IDTRSVIR,VIR.REFERENCE,VIR.OP_DATE,VIR.VIR_TYPE,VIR.STATUS AS VS,REMISE.STATUS AS RS,VIR.MOTIF FROM VIR")
            ' The LEFT OUTER JOIN keeps transfers that have no matching REMISE; their LIB_REMISE
            ' and RS come back as DBNull and are written as empty elements, since DBNull.ToString
            ' gives an empty string.
            l_strWhere.Append(" LEFT OUTER JOIN REMISE ON VIR.IDREMISE = REMISE.IDREMISE AND REMISE.VPNAME = '")
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("'")
            l_strWhere.Append(" WHERE ")
            l_strWhere.Append(" VIR.VPNAME = '")
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("'")

            If String.Compare(p_strTypeSearch, "1") = 0 Then
                'ID TRS
                l_strWhere.Append(" AND VIR.IDTRSVIR = ")
                ' Only the parsed number's text is appended, so " 42 " becomes 42, while "4x"
                ' throws FormatException before any SQL runs.
                l_strWhere.Append(Long.Parse(p_strTxtSearch))
            ElseIf String.Compare(p_strTypeSearch, "2") = 0 Then
                'REFERENCE
                l_strWhere.Append(" AND VIR.REFERENCE like N'")
                ' Doubling single quotes keeps the N'...' literal closed, and the trailing % makes
                ' the match a prefix: O'B becomes LIKE N'O''B%'.
                l_strWhere.Append(p_strTxtSearch.Replace("'", "''"))
                l_strWhere.Append("%'")
            ElseIf String.Compare(p_strTypeSearch, "3") = 0 Then
                'ID REMISE
                l_strWhere.Append(" AND VIR.IDREMISE = ")
                l_strWhere.Append(Long.Parse(p_strTxtSearch))
            ElseIf String.Compare(p_strTypeSearch, "4") = 0 Then
                'LIB REMISE
                l_strWhere.Append(" AND REMISE.LIB_REMISE like N'")
                l_strWhere.Append(p_strTxtSearch.Replace("'", "''"))
                l_strWhere.Append("%'")
            End If
            ' CursorLocation must be set before Open to take effect. With adUseClient the
            ' recordset is a static client-side copy, which is read with MoveNext until EOF.
            Call InitCommand(l_cmm, True)
            l_cn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_cn.Open(Dsn_Fi)
            Call InitConnection(l_cn)
            l_cmm.ActiveConnection = l_cn
            l_cmm.CommandText = l_strWhere.ToString
            ' When no rows match, EOF is True at once and the result is just <lst></lst>.
            l_rs = l_cmm.Execute
            l_strRes.Append("<lst>")
            While Not l_rs.EOF
                l_strRes.Append("<row>")
                l_strRes.Append("<idbatch>")
                l_strRes.Append(l_rs.Fields("IDBATCH").Value.ToString)
                l_strRes.Append("</idbatch>")
                l_strRes.Append("<idrem>")
                l_strRes.Append(l_rs.Fields("IDREMISE").Value.ToString)
                l_strRes.Append("</idrem>")
                ' Free-text fields are wrapped in CDATA so characters such as < or & do not break
                ' the XML; identifier, code and count fields are written bare.
                l_strRes.Append("<lib_rem><![CDATA[")
                l_strRes.Append(l_rs.Fields("LIB_REMISE").Value.ToString)
                l_strRes.Append("]]></lib_rem>")
                l_strRes.Append("<idtrs>")
                l_strRes.Append(l_rs.Fields("IDTRSVIR").Value.ToString)
                l_strRes.Append("</idtrs>")
                l_strRes.Append("<ref><![CDATA[")
                l_strRes.Append(l_rs.Fields("REFERENCE").Value.ToString)
                l_strRes.Append("]]></ref>")
                ' The locale is read again for each row. en-US gives MM/dd/yyyy and any other
                ' locale gives dd/MM/yyyy; the / in the pattern is replaced by the current
                ' culture's date separator. OP_DATE must be non-null, because CDate of DBNull
                ' throws.
                If GetThreadLocale() = CLocaleId.CEnglish_United_States Then 'ANG
                    l_strRes.Append("<op_date>")
                    l_strRes.Append(CDate(l_rs.Fields("OP_DATE").Value).ToString("MM/dd/yyyy"))
                    l_strRes.Append("</op_date>")
                Else
                    l_strRes.Append("<op_date>")
                    l_strRes.Append(CDate(l_rs.Fields("OP_DATE").Value).ToString("dd/MM/yyyy"))
                    l_strRes.Append("</op_date>")
                End If
                l_strRes.Append("<vir_type>")
                l_strRes.Append(l_rs.Fields("VIR_TYPE").Value.ToString)
                l_strRes.Append("</vir_type>")
                l_strRes.Append("<vs>")
                l_strRes.Append(l_rs.Fields("VS").Value.ToString)
                l_strRes.Append("</vs>")
                l_strRes.Append("<rs>")
                l_strRes.Append(l_rs.Fields("RS").Value.ToString)
                l_strRes.Append("</rs>")
                l_strRes.Append("<m>")
                l_strRes.Append(l_rs.Fields("MOTIF").Value.ToString)
                l_strRes.Append("</m>")
                l_strRes.Append("</row>")
                l_rs.MoveNext()
            End While
            ' The recordset and connection are closed here only on success. On failure the Catch
            ' block hands them to FreeDbContext, passing 0 where the operation methods pass their
            ' BeginTrans level.
            l_strRes.Append("</lst>")
            l_rs.Close()
            l_rs = Nothing
            l_cmm = Nothing
            l_cn.Close()
            l_cn = Nothing
            ImplLstProcExcep = l_strRes.ToString
        Catch e As Exception
            Call FreeDbContext(l_rs, l_cmm, l_cn, 0)
            ' WriteStackTrace gates the stack trace. The first failure sets it and appends
            ' e.StackTrace inside <!-- --> after the message; later failures send the message
            ' alone. This class only ever sets it to True.
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[17000]" & e.Message & _
                    "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[17000]" & e.Message)
            End If
        Finally
            ' Runs on both paths but only drops the builders; the database objects are handled in
            ' Try or Catch.
            l_strWhere = Nothing
            l_strRes = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns one row per combination of batch, transfer type and category, carrying two
    ''' batch-wide counts. CNTRM is the number of distinct IDREMISE values among the entity's VIR
    ''' rows of the batch, and CNTTRS is the number of those rows. A batch whose three transfers sit
    ''' in remises 10, 10 and 11 gives CNTRM 2 and CNTTRS 3. A batch with two VIR_TYPE values yields
    ''' two rows with the same counts. Only search type "1" filters, by IDBATCH.
    ''' </summary>
    Public Function ImplLstProcExcepBatch(ByVal p_strTypeSearch As String, ByVal p_strTxtSearch As String) As String
        Dim l_strRes As New StringBuilder("", 4096)
        Dim l_strWhere As New StringBuilder("", 1024)
        Dim l_strTmp As New StringBuilder("", 1024)
        Dim l_rs As ADODB.Recordset
        Dim l_cn As ADODB.Connection
        Dim l_cmm As ADODB.Command
        ImplLstProcExcepBatch = ""
        l_cn = New ADODB.Connection

        l_cmm = New ADODB.Command
        l_rs = Nothing
        Try
            ' l_strTmp is built once and pasted into both count subqueries and into the outer
            ' WHERE, so the counts and the rows cover the same batch. When it is empty, all three
            ' places get nothing.
            If String.Compare(p_strTypeSearch, "1") = 0 Then
                'ID batch
                l_strTmp.Append(" AND VIR.IDBATCH = ")
                l_strTmp.Append(Long.Parse(p_strTxtSearch))
            End If

            ' RM and TRS are derived tables, each grouped by IDBATCH, so each batch matches
            ' exactly one count row in each.
            l_strWhere.Append("SELECT PAYBATCH.IDBATCH,PAYBATCH.APP_DESC,VIR.VIR_TYPE,CAT_TRANS_PAY.LIBELLE,PAYBATCH.REC_DATE,RM.CNTRM,TRS.CNTTRS,PAYBATCH.STATUS FROM CAT_TRANS_PAY,PAYBATCH,VIR, ")
            ' Grouping by IDREMISE,IDBATCH first leaves one row per distinct remise, so the outer
            ' COUNT(*) counts remises, not transfers. Transfers with a NULL IDREMISE form one
            ' group and count as one remise.
            l_strWhere.Append(" (SELECT COUNT(*) AS CNTRM, TAB.IDBATCH FROM (SELECT VIR.IDREMISE,VIR.IDBATCH FROM VIR WHERE VIR.VPNAME = '")
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("'")
            l_strWhere.Append(l_strTmp.ToString)
            l_strWhere.Append(" GROUP BY VIR.IDREMISE,VIR.IDBATCH) TAB GROUP BY TAB.IDBATCH) RM,")
            l_strWhere.Append(" (SELECT COUNT(*) AS CNTTRS,VIR.IDBATCH FROM VIR WHERE VIR.VPNAME = '")
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("'")
            l_strWhere.Append(l_strTmp.ToString)
            l_strWhere.Append(" GROUP BY VIR.IDBATCH) TRS")
            l_strWhere.Append(" WHERE ")
            l_strWhere.Append(" VIR.VPNAME = '")
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("'")
            ' These are inner joins, so a batch is listed only if it has a PAYBATCH row, a
            ' matching CAT_TRANS_PAY category and VIR rows for the entity.
            l_strWhere.Append(" AND CAT_TRANS_PAY.IDCAT = VIR.IDCAT AND PAYBATCH.IDBATCH = VIR.IDBATCH AND VIR.IDBATCH = RM.IDBATCH AND VIR.IDBATCH = TRS.IDBATCH ")
            l_strWhere.Append(l_strTmp.ToString)
            ' Grouping by every selected column collapses the per-transfer join rows into one row
            ' per distinct combination.
            l_strWhere.Append(" GROUP BY PAYBATCH.IDBATCH,PAYBATCH.APP_DESC,VIR.VIR_TYPE,CAT_TRANS_PAY.LIBELLE,PAYBATCH.REC_DATE,RM.CNTRM,TRS.CNTTRS,PAYBATCH.STATUS")

            Call InitCommand(l_cmm, True)
            l_cn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_cn.Open(Dsn_Fi)
            Call InitConnection(l_cn)
            l_cmm.ActiveConnection = l_cn
            l_cmm.CommandText = l_strWhere.ToString
            l_rs = l_cmm.Execute
            l_strRes.Append("<lst>")
            While Not l_rs.EOF
                l_strRes.Append("<row>")
                l_strRes.Append("<idbatch>")
                l_strRes.Append(l_rs.Fields("IDBATCH").Value.ToString)
                l_strRes.Append("</idbatch>")
                l_strRes.Append("<desc><![CDATA[")
                l_strRes.Append(l_rs.Fields("APP_DESC").Value.ToString)
                l_strRes.Append("]]></desc>")
                l_strRes.Append("<vtype>")
                l_strRes.Append(l_rs.Fields("VIR_TYPE").Value.ToString)
                l_strRes.Append("</vtype>")
                l_strRes.Append("<cat><![CDATA[")
                l_strRes.Append(l_rs.Fields("LIBELLE").Value.ToString)
                l_strRes.Append("]]></cat>")
                ' REC_DATE follows the same locale choice as OP_DATE in ImplLstProcExcep and must
                ' also be non-null.
                If GetThreadLocale() = CLocaleId.CEnglish_United_States Then 'ANG
                    l_strRes.Append("<dcrea>")
                    l_strRes.Append(CDate(l_rs.Fields("REC_DATE").Value).ToString("MM/dd/yyyy"))
                    l_strRes.Append("</dcrea>")
                Else
                    l_strRes.Append("<dcrea>")
                    l_strRes.Append(CDate(l_rs.Fields("REC_DATE").Value).ToString("dd/MM/yyyy"))
                    l_strRes.Append("</dcrea>")
                End If
                l_strRes.Append("<nbrm>")
                l_strRes.Append(l_rs.Fields("CNTRM").Value.ToString)
                l_strRes.Append("</nbrm>")
                l_strRes.Append("<nbtrs>")
                l_strRes.Append(l_rs.Fields("CNTTRS").Value.ToString)
                l_strRes.Append("</nbtrs>")
                l_strRes.Append("<s>")
                l_strRes.Append(l_rs.Fields("STATUS").Value.ToString)
                l_strRes.Append("</s>")
                l_strRes.Append("</row>")
                l_rs.MoveNext()
            End While
            l_strRes.Append("</lst>")
            l_rs.Close()
            l_rs = Nothing
            l_cmm = Nothing
            l_cn.Close()
            l_cn = Nothing
            ImplLstProcExcepBatch = l_strRes.ToString
        Catch e As Exception
            ' [17001] marks failures of this method.
            Call FreeDbContext(l_rs, l_cmm, l_cn, 0)
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[17001]" & e.Message & _
                    "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[17001]" & e.Message)
            End If
        Finally
            l_strWhere = Nothing
            l_strRes = Nothing
            l_strTmp = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns per-file statistics built from PAYCORRID. CNTRM is the number of distinct remises,
    ''' CNTTRS the number of PAYCORRID rows per IDFIC, and CNTTRSANNU the number of the entity's VIR
    ''' rows at STATUS 13 linked to the file. Search type "1" restricts the result to one IDFIC; any
    ''' other value lists every file, one row per combination of file, transfer type and category.
    ''' </summary>
    Public Function ImplLstProcExcepFile(ByVal p_strTypeSearch As String, ByVal p_strTxtSearch As String) As String
        Dim l_strRes As New StringBuilder("", 4096)
        Dim l_strWhere As New StringBuilder("", 1024)
        Dim l_strTmp As New StringBuilder("", 1024)
        Dim l_rs As ADODB.Recordset
        Dim l_cn As ADODB.Connection
        Dim l_cmm As ADODB.Command
        ImplLstProcExcepFile = ""
        l_cn = New ADODB.Connection

        l_cmm = New ADODB.Command
        l_rs = Nothing
        Try
            ' l_strTmp is always a complete predicate, either " PAYCORRID.IDFIC = n" or the
            ' always-true " 1 = 1". That keeps valid SQL in each of the four places it is pasted
            ' right after WHERE.
            If String.Compare(p_strTypeSearch, "1") = 0 Then
                'ID FICHIER
                l_strTmp.Append(" PAYCORRID.IDFIC = ")
                l_strTmp.Append(Long.Parse(p_strTxtSearch))
            Else
                'NO FILTER
                l_strTmp.Append(" 1 = 1")
            End If
            ' Here the connection opens before the SQL is built; the order does not matter, since
            ' the text is only sent at Execute.
            Call InitCommand(l_cmm, True)
            l_cn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_cn.Open(Dsn_Fi)
            Call InitConnection(l_cn)
            l_cmm.ActiveConnection = l_cn

            ' The outer rows come from PAYCORRID joined to VIR, so a transfer appears once for
            ' each link it has to a file.
            l_strWhere.Append("SELECT PAYCORRID.IDFIC,VIR.VIR_TYPE,CAT_TRANS_PAY.LIBELLE,RM.CNTRM,TRS.CNTTRS,TRSANNU.CNTTRSANNU FROM CAT_TRANS_PAY,VIR,")
            l_strWhere.Append(" (SELECT COUNT(*) AS CNTRM,TAB.IDFIC FROM (SELECT PAYCORRID.IDREMISE,PAYCORRID.IDFIC FROM PAYCORRID WHERE ")
            l_strWhere.Append(l_strTmp.ToString)
            l_strWhere.Append(" GROUP BY PAYCORRID.IDREMISE,PAYCORRID.IDFIC) TAB GROUP BY TAB.IDFIC) RM,")
            ' CNTTRS counts PAYCORRID rows without a VPNAME filter, while the outer WHERE keeps
            ' only rows whose VIR belongs to Entity_Name.
            l_strWhere.Append(" (SELECT COUNT(*) AS CNTTRS,PAYCORRID.IDFIC FROM PAYCORRID WHERE ")
            l_strWhere.Append(l_strTmp.ToString)
            l_strWhere.Append(" GROUP BY PAYCORRID.IDFIC) TRS, PAYCORRID LEFT OUTER JOIN ")
            ' TRSANNU is LEFT OUTER JOINed, so a file with no STATUS 13 transfers still appears;
            ' its CNTTRSANNU is DBNull and is written as an empty <nbtrsannu>.
            l_strWhere.Append(" (SELECT COUNT(*) AS CNTTRSANNU,PAYCORRID.IDFIC FROM VIR,PAYCORRID WHERE ")
            l_strWhere.Append(l_strTmp.ToString)
            l_strWhere.Append(" AND VIR.STATUS = 13 AND VIR.VPNAME = '")
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("' AND VIR.IDTRSVIR = PAYCORRID.IDTRSVIR GROUP BY PAYCORRID.IDFIC) TRSANNU ON PAYCORRID.IDFIC = TRSANNU.IDFIC ")
            l_strWhere.Append(" WHERE ")
            l_strWhere.Append(l_strTmp.ToString)
            l_strWhere.Append(" AND VIR.VPNAME = '")
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("'")
            l_strWhere.Append(" AND CAT_TRANS_PAY.IDCAT = VIR.IDCAT AND PAYCORRID.IDTRSVIR = VIR.IDTRSVIR AND PAYCORRID.IDFIC = RM.IDFIC AND PAYCORRID.IDFIC = TRS.IDFIC ")
            l_strWhere.Append(" GROUP BY PAYCORRID.IDFIC,VIR.VIR_TYPE,CAT_TRANS_PAY.LIBELLE,RM.CNTRM,TRS.CNTTRS,TRSANNU.CNTTRSANNU")

            l_cmm.CommandText = l_strWhere.ToString
            ' CommandText already holds its own string, so the builder can be cleared before
            ' Execute.
            l_strWhere.Remove(0, l_strWhere.Length)
            l_rs = l_cmm.Execute
            l_strRes.Append("<lst>")
            While Not l_rs.EOF
                l_strRes.Append("<row>")
                l_strRes.Append("<idfic>")
                l_strRes.Append(l_rs.Fields("IDFIC").Value.ToString)
                l_strRes.Append("</idfic>")
                l_strRes.Append("<vtype>")
                l_strRes.Append(l_rs.Fields("VIR_TYPE").Value.ToString)
                l_strRes.Append("</vtype>")
                l_strRes.Append("<cat><![CDATA[")
                l_strRes.Append(l_rs.Fields("LIBELLE").Value.ToString)
                l_strRes.Append("]]></cat>")
                l_strRes.Append("<nbrm>")
                l_strRes.Append(l_rs.Fields("CNTRM").Value.ToString)
                l_strRes.Append("</nbrm>")
                l_strRes.Append("<nbtrs>")
                l_strRes.Append(l_rs.Fields("CNTTRS").Value.ToString)
                l_strRes.Append("</nbtrs>")
                l_strRes.Append("<nbtrsannu>")
                l_strRes.Append(l_rs.Fields("CNTTRSANNU").Value.ToString)
                l_strRes.Append("</nbtrsannu>")
                l_strRes.Append("</row>")
                l_rs.MoveNext()
            End While
            l_strRes.Append("</lst>")
            l_rs.Close()
            l_rs = Nothing
            l_cmm = Nothing
            l_cn.Close()
            l_cn = Nothing
            ImplLstProcExcepFile = l_strRes.ToString
        Catch e As Exception
            Call FreeDbContext(l_rs, l_cmm, l_cn, 0)
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[17002]" & e.Message & _
                    "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[17002]" & e.Message)
            End If
        Finally
            l_strWhere = Nothing
            l_strRes = Nothing
            l_strTmp = Nothing
        End Try
    End Function
#End Region

#Region "OPERATIONS"
    ''' <summary>
    ''' In one transaction, moves the PAYBATCH row from status 2 to 7. Only if that UPDATE touched a
    ''' row does it go on to record the change in STATUS_PAYBATCH, set every VIR of the batch and
    ''' entity not yet at 13 to 13 with cause 12, and set the related REMISE rows to 6, each with
    ''' history. A batch that is missing or not at status 2 changes nothing, yet the transaction is
    ''' still committed.
    ''' </summary>
    Public Sub ImplAnnulBatch(ByVal p_strIdBatch As String)
        Dim l_strWhere As New StringBuilder("", 1024)
        Dim l_cn As ADODB.Connection
        Dim l_cmm As ADODB.Command
        Dim l_lngTransID As Integer = 0
        ' Receives the RecordsAffected count from Execute by reference; it is an Object because
        ' ADODB passes that argument as a Variant.
        Dim l_lngNbLine As Object = Nothing
        l_cn = New ADODB.Connection
        l_cmm = New ADODB.Command
        Try
            Call InitCommand(l_cmm, True)
            l_cn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_cn.Open(Dsn_Fi)
            Call InitConnection(l_cn)
            l_cmm.ActiveConnection = l_cn
            ' BeginTrans returns the nesting level, which is kept so the Catch path can pass it to
            ' FreeDbContext.
            l_lngTransID = l_cn.BeginTrans

            ' The STATUS = 2 guard makes a repeated call harmless: a second cancel of the same
            ' batch updates 0 rows and skips every later statement.
            l_strWhere.Append("UPDATE PAYBATCH SET STATUS = 7 WHERE STATUS = 2 AND IDBATCH = ")
            l_strWhere.Append(Long.Parse(p_strIdBatch))
            'EXECUTION DE LA REQUETE
            l_cmm.CommandText = l_strWhere.ToString
            l_strWhere.Remove(0, l_strWhere.Length)
            l_cmm.Execute(l_lngNbLine, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            ' CLng converts the Variant count; 0 means the guard did not match.
            If CLng(l_lngNbLine) <> 0 Then
                l_strWhere.Append("INSERT INTO STATUS_PAYBATCH (IDBATCH,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) VALUES (")
                l_strWhere.Append(Long.Parse(p_strIdBatch))
                ' {fn now()} is the ODBC escape for the current date and time, evaluated by the
                ' data source, so history timestamps follow the data source's clock.
                l_strWhere.Append(",7,{fn now()},'")
                l_strWhere.Append(User_Name)
                l_strWhere.Append("',N'")
                ' Single quotes in FullUser_Name are doubled so the value stays inside the N'...'
                ' literal.
                l_strWhere.Append(FullUser_Name.Replace("'", "''"))
                l_strWhere.Append("')")
                'EXECUTION DE LA REQUETE
                l_cmm.CommandText = l_strWhere.ToString
                l_strWhere.Remove(0, l_strWhere.Length)
                l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                ' This INSERT...SELECT runs before the VIR UPDATE below because it picks rows by
                ' STATUS <> 13. After that UPDATE every such row would be at 13, and no history
                ' would be written.
                l_strWhere.Append("INSERT INTO STATUS_VIR (IDTRSVIR,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME,IDCAUSE) SELECT IDTRSVIR")
                l_strWhere.Append(",13,{fn now()},'")
                l_strWhere.Append(User_Name)
                l_strWhere.Append("',N'")
                l_strWhere.Append(FullUser_Name.Replace("'", "''"))
                ' 12 is stored as IDCAUSE here; ImplAnnulFile stores 14 and ImplModifyFile 15 for
                ' their own history rows.
                l_strWhere.Append("',12 FROM VIR WHERE STATUS <> 13 AND IDBATCH = ")
                l_strWhere.Append(Long.Parse(p_strIdBatch))
                l_strWhere.Append(" AND VPNAME = '")
                l_strWhere.Append(Entity_Name)
                l_strWhere.Append("'")
                'EXECUTION DE LA REQUETE
                l_cmm.CommandText = l_strWhere.ToString
                l_strWhere.Remove(0, l_strWhere.Length)
                l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                l_strWhere.Append("UPDATE VIR SET STATUS = 13 WHERE STATUS <> 13 AND IDBATCH = ")
                l_strWhere.Append(Long.Parse(p_strIdBatch))
                l_strWhere.Append(" AND VPNAME = '")
                l_strWhere.Append(Entity_Name)
                l_strWhere.Append("'")
                'EXECUTION DE LA REQUETE
                l_cmm.CommandText = l_strWhere.ToString
                l_strWhere.Remove(0, l_strWhere.Length)
                l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                ' Remises are found through the batch's VIR rows; GROUP BY IDREMISE lists each
                ' remise once, and STATUS <> 6 skips remises already at 6 so they get no second
                ' history row.
                l_strWhere.Append("INSERT INTO STATUS_REMISE (IDREMISE,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) SELECT IDREMISE")
                l_strWhere.Append(",6,{fn now()},'")
                l_strWhere.Append(User_Name)
                l_strWhere.Append("',N'")
                l_strWhere.Append(FullUser_Name.Replace("'", "''"))
                l_strWhere.Append("' FROM REMISE WHERE STATUS <> 6 AND IDREMISE IN (SELECT IDREMISE FROM VIR WHERE IDBATCH = ")
                l_strWhere.Append(Long.Parse(p_strIdBatch))
                l_strWhere.Append(" AND VPNAME = '")
                l_strWhere.Append(Entity_Name)
                l_strWhere.Append("' GROUP BY IDREMISE)")
                'EXECUTION DE LA REQUETE
                l_cmm.CommandText = l_strWhere.ToString
                l_strWhere.Remove(0, l_strWhere.Length)
                l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                ' Uses the same selection as the history insert above, so it must run after it,
                ' for the same reason as the VIR pair.
                l_strWhere.Append("UPDATE REMISE SET STATUS = 6 WHERE STATUS <> 6 AND IDREMISE IN (SELECT IDREMISE FROM VIR WHERE IDBATCH = ")
                l_strWhere.Append(Long.Parse(p_strIdBatch))
                l_strWhere.Append(" AND VPNAME = '")
                l_strWhere.Append(Entity_Name)
                l_strWhere.Append("' GROUP BY IDREMISE)")
                'EXECUTION DE LA REQUETE
                l_cmm.CommandText = l_strWhere.ToString
                l_strWhere.Remove(0, l_strWhere.Length)
                l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            End If
            ' Reached on both branches of the row-count check, so a cancel that matched nothing
            ' still ends its transaction.
            l_cn.CommitTrans()
            l_cmm = Nothing
            l_cn.Close()
            l_cn = Nothing
        Catch e As Exception
            ' No recordset exists in this method, hence Nothing; unlike the list methods, the
            ' BeginTrans level is passed.
            Call FreeDbContext(Nothing, l_cmm, l_cn, l_lngTransID)
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[17003]" & e.Message & _
                    "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[17003]" & e.Message)
            End If
        Finally
            l_strWhere = Nothing
            l_lngNbLine = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' In one transaction, sets to 13, with cause 14, every VIR of Entity_Name that is linked to
    ''' the file through PAYCORRID and not already at 13. It then sets those transfers' REMISE rows
    ''' to 6, writing STATUS_VIR and STATUS_REMISE history before each UPDATE. There is no guard on
    ''' a parent status, so the statements run for any numeric file id; an id with no PAYCORRID rows
    ''' changes nothing.
    ''' </summary>
    Public Sub ImplAnnulFile(ByVal p_strIdFile As String)
        Dim l_strWhere As New StringBuilder("", 1024)
        Dim l_cn As ADODB.Connection
        Dim l_cmm As ADODB.Command
        Dim l_lngTransID As Integer = 0
        l_cn = New ADODB.Connection
        l_cmm = New ADODB.Command
        Try
            Call InitCommand(l_cmm, True)
            l_cn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_cn.Open(Dsn_Fi)
            Call InitConnection(l_cn)
            l_cmm.ActiveConnection = l_cn
            l_lngTransID = l_cn.BeginTrans

            ' This insert must come before the VIR UPDATE, since both select by STATUS <> 13 and
            ' the UPDATE makes every selected row 13.
            l_strWhere.Append("INSERT INTO STATUS_VIR (IDTRSVIR,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME,IDCAUSE) SELECT IDTRSVIR")
            l_strWhere.Append(",13,{fn now()},'")
            l_strWhere.Append(User_Name)
            l_strWhere.Append("',N'")
            l_strWhere.Append(FullUser_Name.Replace("'", "''"))
            l_strWhere.Append("',14 FROM VIR WHERE STATUS <> 13 AND IDTRSVIR IN (SELECT IDTRSVIR FROM PAYCORRID WHERE IDFIC = ")
            l_strWhere.Append(Long.Parse(p_strIdFile))
            l_strWhere.Append(")")
            l_strWhere.Append(" AND VPNAME = '")
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("'")
            'EXECUTION DE LA REQUETE
            l_cmm.CommandText = l_strWhere.ToString
            l_strWhere.Remove(0, l_strWhere.Length)
            l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            l_strWhere.Append("UPDATE VIR SET STATUS = 13 WHERE STATUS <> 13 AND IDTRSVIR IN (SELECT IDTRSVIR FROM PAYCORRID WHERE IDFIC = ")
            l_strWhere.Append(Long.Parse(p_strIdFile))
            l_strWhere.Append(")")
            l_strWhere.Append(" AND VPNAME = '")
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("'")
            'EXECUTION DE LA REQUETE
            l_cmm.CommandText = l_strWhere.ToString
            l_strWhere.Remove(0, l_strWhere.Length)
            l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            l_strWhere.Append("INSERT INTO STATUS_REMISE (IDREMISE,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) SELECT IDREMISE")
            l_strWhere.Append(",6,{fn now()},'")
            l_strWhere.Append(User_Name)
            l_strWhere.Append("',N'")
            l_strWhere.Append(FullUser_Name.Replace("'", "''"))
            ' Here VPNAME filters REMISE itself, outside the subquery, whereas ImplAnnulBatch
            ' applies it to VIR inside the subquery.
            l_strWhere.Append("' FROM REMISE WHERE STATUS <> 6 AND IDREMISE IN (SELECT IDREMISE FROM PAYCORRID WHERE IDFIC = ")
            l_strWhere.Append(Long.Parse(p_strIdFile))
            l_strWhere.Append(" GROUP BY IDREMISE)")
            l_strWhere.Append(" AND VPNAME = '")
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("'")
            'EXECUTION DE LA REQUETE
            l_cmm.CommandText = l_strWhere.ToString
            l_strWhere.Remove(0, l_strWhere.Length)
            l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            ' Must follow the history insert above, which selects the same remises by STATUS <> 6.
            l_strWhere.Append("UPDATE REMISE SET STATUS = 6 WHERE STATUS <> 6 AND IDREMISE IN (SELECT IDREMISE FROM PAYCORRID WHERE IDFIC = ")
            l_strWhere.Append(Long.Parse(p_strIdFile))
            l_strWhere.Append(" GROUP BY IDREMISE)")
            l_strWhere.Append(" AND VPNAME = '")
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("'")
            'EXECUTION DE LA REQUETE
            l_cmm.CommandText = l_strWhere.ToString
            l_strWhere.Remove(0, l_strWhere.Length)
            l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            l_cn.CommitTrans()
            l_cmm = Nothing
            l_cn.Close()
            l_cn = Nothing
        Catch e As Exception
            Call FreeDbContext(Nothing, l_cmm, l_cn, l_lngTransID)
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[17004]" & e.Message & _
                    "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[17004]" & e.Message)
            End If
        Finally
            l_strWhere = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' In one transaction, checks that the batch exists at PAYBATCH status 2. If it does, its
    ''' entity VIR rows at any status other than 13 move to 6, with cause 13 in history, and their
    ''' REMISE rows at any status other than 6 move to 7. Transfers at 13 and remises at 6 are left
    ''' as they are, and the PAYBATCH row itself is not changed. Failures raise [17003], the same
    ''' code as ImplAnnulBatch.
    ''' </summary>
    Public Sub ImplReplayBatch(ByVal p_strIdBatch As String)
        Dim l_strWhere As New StringBuilder("", 1024)
        Dim l_cn As ADODB.Connection
        Dim l_cmm As ADODB.Command
        Dim l_lngTransID As Integer = 0
        Dim l_bytFound As Boolean = False
        l_cn = New ADODB.Connection
        l_cmm = New ADODB.Command
        Try
            Call InitCommand(l_cmm, True)
            l_cn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_cn.Open(Dsn_Fi)
            Call InitConnection(l_cn)
            l_cmm.ActiveConnection = l_cn
            l_lngTransID = l_cn.BeginTrans

            ' COUNT(*) always returns exactly one row, so CNT can be read without an EOF check; 0
            ' means the batch is missing or not at status 2.
            l_strWhere.Append("SELECT COUNT(*) AS CNT FROM PAYBATCH WHERE STATUS = 2 AND IDBATCH = ")
            l_strWhere.Append(Long.Parse(p_strIdBatch))
            l_cmm.CommandText = l_strWhere.ToString
            l_strWhere.Remove(0, l_strWhere.Length)
            ' l_rs is declared inside Try, so the Catch path passes Nothing for it to
            ' FreeDbContext.
            Dim l_rs As Recordset = l_cmm.Execute
            If CInt(l_rs.Fields("CNT").Value) = 0 Then
                l_bytFound = False
            Else
                l_bytFound = True
            End If
            l_rs.Close()
            If l_bytFound = True Then
                ' The STATUS <> 13 filter matches the UPDATE below, so transfers already at 6 are
                ' selected too and get another history row with status 6.
                l_strWhere.Append("INSERT INTO STATUS_VIR (IDTRSVIR,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME,IDCAUSE) SELECT IDTRSVIR")
                l_strWhere.Append(",6,{fn now()},'")
                l_strWhere.Append(User_Name)
                l_strWhere.Append("',N'")
                l_strWhere.Append(FullUser_Name.Replace("'", "''"))
                l_strWhere.Append("',13 FROM VIR WHERE STATUS <> 13 AND IDBATCH = ")
                l_strWhere.Append(Long.Parse(p_strIdBatch))
                l_strWhere.Append(" AND VPNAME = '")
                l_strWhere.Append(Entity_Name)
                l_strWhere.Append("'")
                'EXECUTION DE LA REQUETE
                l_cmm.CommandText = l_strWhere.ToString
                l_strWhere.Remove(0, l_strWhere.Length)
                l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                l_strWhere.Append("UPDATE VIR SET STATUS = 6 WHERE STATUS <> 13 AND IDBATCH = ")
                l_strWhere.Append(Long.Parse(p_strIdBatch))
                l_strWhere.Append(" AND VPNAME = '")
                l_strWhere.Append(Entity_Name)
                l_strWhere.Append("'")
                'EXECUTION DE LA REQUETE
                l_cmm.CommandText = l_strWhere.ToString
                l_strWhere.Remove(0, l_strWhere.Length)
                l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                l_strWhere.Append("INSERT INTO STATUS_REMISE (IDREMISE,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) SELECT IDREMISE")
                l_strWhere.Append(",7,{fn now()},'")
                l_strWhere.Append(User_Name)
                l_strWhere.Append("',N'")
                l_strWhere.Append(FullUser_Name.Replace("'", "''"))
                l_strWhere.Append("' FROM REMISE WHERE STATUS <> 6 AND IDREMISE IN (SELECT IDREMISE FROM VIR WHERE IDBATCH = ")
                l_strWhere.Append(Long.Parse(p_strIdBatch))
                l_strWhere.Append(" AND VPNAME = '")
                l_strWhere.Append(Entity_Name)
                l_strWhere.Append("' GROUP BY IDREMISE)")
                'EXECUTION DE LA REQUETE
                l_cmm.CommandText = l_strWhere.ToString
                l_strWhere.Remove(0, l_strWhere.Length)
                l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                ' Every remise reached through the batch's VIR rows becomes 7 unless it is already
                ' at 6, including remises that were already at 7.
                l_strWhere.Append("UPDATE REMISE SET STATUS = 7 WHERE STATUS <> 6 AND IDREMISE IN (SELECT IDREMISE FROM VIR WHERE IDBATCH = ")
                l_strWhere.Append(Long.Parse(p_strIdBatch))
                l_strWhere.Append(" AND VPNAME = '")
                l_strWhere.Append(Entity_Name)
                l_strWhere.Append("' GROUP BY IDREMISE)")
                'EXECUTION DE LA REQUETE
                l_cmm.CommandText = l_strWhere.ToString
                l_strWhere.Remove(0, l_strWhere.Length)
                l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            End If
            l_cn.CommitTrans()
            l_cmm = Nothing
            l_cn.Close()
            l_cn = Nothing
        Catch e As Exception
            Call FreeDbContext(Nothing, l_cmm, l_cn, l_lngTransID)
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[17003]" & e.Message & _
                    "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[17003]" & e.Message)
            End If
        Finally
            l_strWhere = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' In one transaction, sets the VIR and REMISE rows of the file and entity to the caller's
    ''' status, but only rows at status 8 or strictly between 2000 and 20000; history is written
    ''' first with cause 15. Rows at 2001, 8 or 19999 change, while rows at 2000, 20000 or 13 do
    ''' not. p_strNewStatus and p_strIdFile are both parsed before the first Execute, so a
    ''' non-numeric value runs no statement and raises [17003].
    ''' </summary>
    Public Sub ImplModifyFile(ByVal p_strIdFile As String, ByVal p_strNewStatus As String)
        Dim l_strWhere As New StringBuilder("", 1024)
        Dim l_cn As ADODB.Connection
        Dim l_cmm As ADODB.Command
        Dim l_lngTransID As Integer = 0
        l_cn = New ADODB.Connection
        l_cmm = New ADODB.Command
        Try
            Call InitCommand(l_cmm, True)
            l_cn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_cn.Open(Dsn_Fi)
            Call InitConnection(l_cn)
            l_cmm.ActiveConnection = l_cn
            l_lngTransID = l_cn.BeginTrans

            ' The history insert must precede the VIR UPDATE: if the new status lies outside the
            ' range, updated rows no longer match and would be missed, as with new status 1 on a
            ' row at 3000.
            l_strWhere.Append("INSERT INTO STATUS_VIR (IDTRSVIR,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME,IDCAUSE) SELECT IDTRSVIR")
            l_strWhere.Append(",")
            ' The same parsed status goes into the history rows and the UPDATE, so the two always
            ' agree.
            l_strWhere.Append(Long.Parse(p_strNewStatus))
            l_strWhere.Append(",{fn now()},'")
            l_strWhere.Append(User_Name)
            l_strWhere.Append("',N'")
            l_strWhere.Append(FullUser_Name.Replace("'", "''"))
            l_strWhere.Append("',15 FROM VIR WHERE ((STATUS > 2000 AND STATUS < 20000) OR STATUS = 8) AND IDTRSVIR IN (SELECT IDTRSVIR FROM PAYCORRID WHERE IDFIC = ")
            l_strWhere.Append(Long.Parse(p_strIdFile))
            l_strWhere.Append(")")
            l_strWhere.Append(" AND VPNAME = '")
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("'")
            'EXECUTION DE LA REQUETE
            l_cmm.CommandText = l_strWhere.ToString
            l_strWhere.Remove(0, l_strWhere.Length)
            l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            l_strWhere.Append("UPDATE VIR SET STATUS = ")
            l_strWhere.Append(Long.Parse(p_strNewStatus))
            l_strWhere.Append(" WHERE ((STATUS > 2000 AND STATUS < 20000) OR STATUS = 8) AND IDTRSVIR IN (SELECT IDTRSVIR FROM PAYCORRID WHERE IDFIC = ")
            l_strWhere.Append(Long.Parse(p_strIdFile))
            l_strWhere.Append(")")
            l_strWhere.Append(" AND VPNAME = '")
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("'")
            'EXECUTION DE LA REQUETE
            l_cmm.CommandText = l_strWhere.ToString
            l_strWhere.Remove(0, l_strWhere.Length)
            l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            ' Remises use the same status range as transfers and are filtered by VPNAME on REMISE
            ' itself, outside the subquery.
            l_strWhere.Append("INSERT INTO STATUS_REMISE (IDREMISE,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) SELECT IDREMISE")
            l_strWhere.Append(",")
            l_strWhere.Append(Long.Parse(p_strNewStatus))
            l_strWhere.Append(",{fn now()},'")
            l_strWhere.Append(User_Name)
            l_strWhere.Append("',N'")
            l_strWhere.Append(FullUser_Name.Replace("'", "''"))
            l_strWhere.Append("' FROM REMISE WHERE ((STATUS > 2000 AND STATUS < 20000) OR STATUS = 8) AND IDREMISE IN (SELECT IDREMISE FROM PAYCORRID WHERE IDFIC = ")
            l_strWhere.Append(Long.Parse(p_strIdFile))
            l_strWhere.Append(" GROUP BY IDREMISE)")
            l_strWhere.Append(" AND VPNAME = '")
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("'")
            'EXECUTION DE LA REQUETE
            l_cmm.CommandText = l_strWhere.ToString
            l_strWhere.Remove(0, l_strWhere.Length)
            l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            l_strWhere.Append("UPDATE REMISE SET STATUS = ")
            l_strWhere.Append(Long.Parse(p_strNewStatus))
            l_strWhere.Append(" WHERE ((STATUS > 2000 AND STATUS < 20000) OR STATUS = 8) AND IDREMISE IN (SELECT IDREMISE FROM PAYCORRID WHERE IDFIC = ")
            l_strWhere.Append(Long.Parse(p_strIdFile))
            l_strWhere.Append(" GROUP BY IDREMISE)")
            l_strWhere.Append(" AND VPNAME = '")
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("'")
            'EXECUTION DE LA REQUETE
            l_cmm.CommandText = l_strWhere.ToString
            l_strWhere.Remove(0, l_strWhere.Length)
            l_cmm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            ' Reached only if all four statements succeeded; any failure goes to Catch with the
            ' transaction's level.
            l_cn.CommitTrans()
            l_cmm = Nothing
            l_cn.Close()
            l_cn = Nothing
        Catch e As Exception
            Call FreeDbContext(Nothing, l_cmm, l_cn, l_lngTransID)
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[17003]" & e.Message & _
                    "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[17003]" & e.Message)
            End If
        Finally
            l_strWhere = Nothing
        End Try
    End Sub
#End Region
End Class
