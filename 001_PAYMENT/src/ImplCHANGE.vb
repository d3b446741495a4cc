Imports COMMONPAY
Imports ADODB
Imports SERVEROBRLib
Imports System.Text
Imports System.Runtime.InteropServices
Imports COMMONPAY.BaseGlobal


''' <summary>
''' Runs bulk status and data changes on payment transactions stored in VIR or, for type "7", in
''' ORDERPAYDATA, and builds paged XML listings of type-7 rows. ImplAnnulTrn moves selected rows to
''' STATUS 13, ImplMdfMasse and ImplMdfMasseRm rewrite operation dates, debit accounts or MOTIF, and
''' ImplMdfValTrn edits a single row. ImplValTrn turns STATUS 1 into 2 or 3 and ImplAutTrn turns
''' STATUS 2 into 4 or 5, which are the rows that ImplListPayToBeVal and ImplListPayToBeAut list.
''' The selection-driven methods first let goAsyncMode decide whether to defer the work; otherwise
''' they run every statement in one transaction, taking ids from an "ALL" marker with the NB_REF_RQ
''' text or from name=value entries gathered into comma lists. The private helpers execute through
''' the caller's command and append XML to the caller's StringBuilder, which becomes the public
''' method's return value, and failures go out through RaiseComException with a five-digit code.
''' </summary>
Public Class ImplCHANGE
    Inherits BASE

    ''' <summary>
    ''' Win32 GetThreadLocale returns the locale identifier of the calling thread. Every date this
    ''' class formats or parses compares it with CLocaleId.CEnglish_United_States: month-first order
    ''' for that locale, day-first order for every other one.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetThreadLocale", CharSet:=CharSet.Auto)>
    Private Shared Function GetThreadLocale() As Integer
    End Function

    ''' <summary>
    ''' Runs p_strSQL through the caller's command, which must return IDTRSVIR, REFERENCE, AMOUNT
    ''' and CURRENCY_AMOUNT in that column order. For each row it inserts a history row with STATUS
    ''' 13, the current time and both user names, then appends one &lt;item&gt; inside a single
    ''' &lt;annu&gt; element of p_strXml. The inserts run on the caller's command, so they share the
    ''' connection and the open transaction of ImplAnnulTrn. An empty result still appends
    ''' &lt;annu&gt;&lt;/annu&gt;.
    ''' </summary>
    Private Sub m_AnnuInsertStatusVir(ByVal p_strSQL As String, ByRef p_oCmd As ADODB.Command, ByRef p_strXml As StringBuilder, ByVal p_strVirType As String)
        Dim oRs As ADODB.Recordset = Nothing
        ' STATUS_VIR is the default history table; only type "7" switches it.
        Dim tablename As String = "STATUS_VIR"
        Dim vVirs As System.Array
        Dim i As Integer
        Dim strSql As New StringBuilder("", 1024)

        Try

            ' Type "7" transactions live in ORDERPAYDATA, so their history goes to ORDERPAYSTATUS.
            ' Every other type, including an empty or unknown one, keeps STATUS_VIR.
            If String.Compare(p_strVirType, "7") = 0 Then
                tablename = "ORDERPAYSTATUS"
            End If

            ' The same command object is first used for the SELECT and then, inside the loop, for
            ' every INSERT, so its CommandText is overwritten on each step.
            p_oCmd.CommandText = p_strSQL
            oRs = p_oCmd.Execute
            p_strXml.Append("<annu>")
            If Not oRs.EOF Then
                ' GetRows returns a two-dimensional array indexed (column, row), so GetValue(0, i)
                ' is IDTRSVIR of row i and GetValue(3, i) its currency. The recordset is closed
                ' before the loop that reuses p_oCmd.
                vVirs = oRs.GetRows()
                oRs.Close()
                oRs = Nothing

                ' GetLength(1) is the number of rows fetched. For example, three rows give i = 0,
                ' 1 and 2, which means three inserts and three <item> elements.
                For i = 0 To vVirs.GetLength(1) - 1

                    strSql.Append(" INSERT INTO ")
                    strSql.Append(tablename)
                    strSql.Append(" (IDTRSVIR,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) VALUES (")
                    ' The id is written without quotes, so it goes into the statement as the
                    ' numeric value read from the row.
                    strSql.Append(vVirs.GetValue(0, i).ToString())
                    strSql.Append(",")
                    strSql.Append("13")
                    ' {fn now()} is the ODBC escape for the current timestamp, so the database
                    ' clock stamps the history row, not the application server.
                    strSql.Append(",{fn now()}")
                    strSql.Append(",'")
                    strSql.Append(User_Name)
                    strSql.Append("',N'")
                    ' Single quotes in the full name are doubled so the N'...' literal stays
                    ' closed; a name such as L'X becomes L''X. User_Name is appended as read.
                    strSql.Append(FullUser_Name.Replace("'", "''"))
                    strSql.Append("')")
                    p_oCmd.CommandText = strSql.ToString
                    ' The builder is emptied as soon as its text has been handed to the command,
                    ' so the next row starts a fresh INSERT.
                    strSql.Remove(0, strSql.Length)

                    p_oCmd.Execute()

                    p_strXml.Append("<item>")
                    p_strXml.Append("<id>")
                    ' The id written to the XML is the same value just inserted into the history
                    ' table, so each <item> matches exactly one history row.
                    p_strXml.Append(vVirs.GetValue(0, i).ToString())
                    p_strXml.Append("</id>")
                    ' REFERENCE is wrapped in CDATA so markup characters in it cannot break the
                    ' XML document.
                    p_strXml.Append("<ref><![CDATA[")
                    p_strXml.Append(vVirs.GetValue(1, i).ToString())
                    p_strXml.Append("]]></ref>")
                    p_strXml.Append("<dev>")
                    p_strXml.Append(vVirs.GetValue(3, i).ToString())
                    p_strXml.Append("</dev>")
                    ' The amount element stays empty when the AMOUNT cell is Nothing. Otherwise
                    ' FormatISOAmount gets the currency code from column 3 and the amount from
                    ' column 2 converted with CDbl.
                    If vVirs.GetValue(2, i) Is Nothing Then
                        p_strXml.Append("<amount></amount>")
                    Else
                        p_strXml.Append("<amount>")
                        p_strXml.Append(FormatISOAmount(vVirs.GetValue(3, i).ToString(), CDbl(vVirs.GetValue(2, i))))
                        p_strXml.Append("</amount>")
                    End If
                    p_strXml.Append("</item>")
                Next
            End If
            ' Closing tag appended whether or not rows were found; each call produces exactly one
            ' <annu> block.
            p_strXml.Append("</annu>")
            strSql = Nothing
            oRs = Nothing

        Catch exp As Exception
            strSql = Nothing
            If Not oRs Is Nothing Then
                oRs = Nothing
            End If
            ' The first failure raised while WriteStackTrace is false sets the flag and carries
            ' the stack trace inside an XML comment. While the flag is set, only the code [15000]
            ' and the message are raised.
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[15000]" + exp.Message + "<!--" + exp.StackTrace + "-->") ' version sans log fichier
            Else
                RaiseComException("[15000]" + exp.Message) ' version sans log fichier
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Moves the selected transactions of one type to STATUS 13 within one transaction. The
    ''' returned XML holds one or more &lt;annu&gt; blocks from m_AnnuInsertStatusVir, followed by
    ''' &lt;ntrn&gt; with the count of changed rows and &lt;idbatch&gt;. ANNUL = "OK" works on the
    ''' whole batch IDBATCH; otherwise the selection comes from NB_REF_ALL and NB_REF_RQ or from the
    ''' vModVirs entries. When goAsyncMode answers True and the call is not already asynchronous,
    ''' p_blnGoAsyncMode is set, nothing is changed, and an empty string is returned.
    ''' </summary>
    Public Function ImplAnnulTrn(ByRef p_objValues As REQUESTDATA, ByVal p_strTypeTrans As String, ByRef p_blnGoAsyncMode As Boolean, ByRef p_lngNbTrnAnnu As Long, ByVal p_blnAsyncMode As Boolean) As String

        Dim strModVirsIn As String, strModVirsOut As String, strModVirsAll As String, strModVirsRq As String
        Dim strStatus As String
        Dim vModVirs() As String = Nothing
        Dim i As Integer, j As Integer
        Dim strSql As New StringBuilder("", 3072)
        Dim strCompReq As New StringBuilder("", 4096)
        Dim strReturnXml As New StringBuilder("", 4096)
        Dim p As Object = Nothing
        Dim strIdBatch As String
        Dim strAnnulDb As String
        Dim strTable As String
        Dim oConn As New ADODB.Connection
        Dim oCmd As New ADODB.Command
        Dim iTrans As Integer = 0

        ImplAnnulTrn = ""

        Try
            ' Reset first so the caller always sees False unless the async test below sets it.
            p_blnGoAsyncMode = False
            ' The four NB_REF values go to goAsyncMode unchanged. Afterwards only NB_REF_ALL,
            ' compared with "ALL" without trimming, and NB_REF_RQ, pasted inside IN (...), are
            ' read again in this method.
            strModVirsIn = p_objValues.Item("NB_REF").ToString
            strModVirsOut = p_objValues.Item("NB_REF_RMV").ToString
            strModVirsAll = p_objValues.Item("NB_REF_ALL").ToString
            strModVirsRq = p_objValues.Item("NB_REF_RQ").ToString
            ' IDBATCH is pasted into SQL without quotes. In the non-OK paths, the value "0"
            ' selects rows whose IDBATCH is null instead of comparing with zero.
            strIdBatch = p_objValues.Item("IDBATCH").ToString
            ' ANNUL is trimmed. Only the exact value "OK" selects the whole-batch path.
            ' "PROCEXCEP" keeps the id-list path but drops its status filter.
            strStatus = p_objValues.Item("ANNUL").ToString.Trim

            ' Every WHERE clause uses the alias VIR. With Dsn_FiType 2 the alias is part of the
            ' table text ("ORDERPAYDATA VIR"), so UPDATE ... SET ... WHERE VIR.x works directly.
            ' Other backends update the bare name ORDERPAYDATA and add a FROM ORDERPAYDATA VIR
            ' clause to supply the alias. Types other than "7" use VIR itself.
            If String.Compare(p_strTypeTrans, "7") = 0 Then
                If Dsn_FiType = 2 Then
                    strTable = "ORDERPAYDATA VIR"
                Else
                    strTable = "ORDERPAYDATA"
                End If
            Else
                strTable = "VIR"
            End If

            ' The command is prepared and bound to the open connection before goAsyncMode runs,
            ' because goAsyncMode receives oCmd and can run queries through it.
            InitCommand(oCmd, True)
            ' CursorLocation 3 is adUseClient, so recordsets are fetched to the client and can be
            ' moved through and converted with GetRows.
            oConn.CursorLocation = 3
            oConn.Open(Dsn_Fi)
            InitConnection(oConn)
            oCmd.ActiveConnection = oConn

            ' goAsyncMode receives the selection inputs plus strSql and vModVirs. Whatever it
            ' leaves in strSql is used below as a NOT IN exclusion list in the ALL path, and
            ' vModVirs is read as the entry list of the id-list path.
            If goAsyncMode(strModVirsAll, strModVirsRq, strModVirsOut, strModVirsIn, strSql, vModVirs, oCmd, "VIR", "VIR.IDTRSVIR", "", False) Then
                ' Async mode is only requested when this call is not itself running
                ' asynchronously. With p_blnAsyncMode True the work proceeds here whatever
                ' goAsyncMode answered.
                If Not p_blnAsyncMode Then
                    p_blnGoAsyncMode = True
                End If
            End If

            ' All database writes sit inside this test, so an async hand-off changes nothing and
            ' returns the still-empty strReturnXml.
            If Not p_blnGoAsyncMode Then

                ' The counter is reset before the transaction. The OK path and the ALL path assign
                ' it once; the id-list path adds each chunk's count to it.
                p_lngNbTrnAnnu = 0
                ' BeginTrans returns the nesting level. It is kept in iTrans so the Catch block
                ' can pass it to FreeDbContext; it stays 0 when a failure happens before this
                ' point.
                iTrans = oConn.BeginTrans()

                ' Whole-batch path. Rows of this type, entity and IDBATCH whose STATUS is below 2
                ' or one of 3, 5, 7 or 19 move to 13. The batch record and its history are touched
                ' only when at least one row changed.
                If String.Compare(strStatus, "OK") = 0 Then
                    strCompReq.Append("UPDATE ")
                    strCompReq.Append(strTable)
                    strCompReq.Append(" SET STATUS = 13 ")
                    ' For type 7 on backends other than 2, the UPDATE ... FROM form supplies the
                    ' VIR alias; for Dsn_FiType 2 the alias is already in strTable.
                    If Dsn_FiType <> 2 AndAlso String.Compare(p_strTypeTrans, "7") = 0 Then
                        strCompReq.Append(" FROM ORDERPAYDATA VIR ")
                    End If
                    ' This status list decides which rows may be moved. The same list recurs in
                    ' the ALL path, so a row outside it is left untouched and not counted.
                    strCompReq.Append(" WHERE (VIR.STATUS <2 or VIR.STATUS = 3 or VIR.STATUS = 5 or VIR.STATUS = 7 or VIR.STATUS = 19) AND VIR.VIR_TYPE = ")
                    strCompReq.Append(p_strTypeTrans)
                    strCompReq.Append("  and VIR.VPNAME = '")
                    strCompReq.Append(Entity_Name)
                    strCompReq.Append("' AND VIR.IDBATCH = ")
                    strCompReq.Append(strIdBatch)

                    ' CommandText takes a copy of the text, so the builder can be cleared
                    ' immediately and reused for the next statement.
                    oCmd.CommandText = strCompReq.ToString
                    strCompReq.Remove(0, strCompReq.Length)

                    ' The first Execute argument receives the affected-row count.
                    ' adExecuteNoRecords tells ADO that no recordset comes back.
                    oCmd.Execute(p, , ExecuteOptionEnum.adExecuteNoRecords)
                    p_lngNbTrnAnnu = CLng(p)

                    ' A Long used as a condition is True when non-zero, so the batch update, its
                    ' history and the report follow only if some row moved to 13.
                    If p_lngNbTrnAnnu Then
                        ' PAYBATCH gets STATUS 7, and a STATUS_PAYBATCH history row records the
                        ' same value with the ODBC timestamp escape and both user names, the full
                        ' name with doubled quotes.
                        strCompReq.Append("UPDATE PAYBATCH SET PAYBATCH.STATUS = 7 WHERE PAYBATCH.IDBATCH = ")
                        strCompReq.Append(strIdBatch)

                        oCmd.CommandText = strCompReq.ToString
                        strCompReq.Remove(0, strCompReq.Length)

                        oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)

                        strCompReq.Append("INSERT INTO STATUS_PAYBATCH (IDBATCH,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) values (")
                        strCompReq.Append(strIdBatch)
                        strCompReq.Append(",")
                        strCompReq.Append("7")
                        strCompReq.Append(",{fn now()}")
                        strCompReq.Append(",'")
                        strCompReq.Append(User_Name)
                        strCompReq.Append("',N'")
                        strCompReq.Append(FullUser_Name.Replace("'", "''"))
                        strCompReq.Append("')")

                        oCmd.CommandText = strCompReq.ToString
                        strCompReq.Remove(0, strCompReq.Length)

                        oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)

                        ' This SELECT runs after the UPDATE and picks every row of the batch now
                        ' at STATUS 13, which includes the rows just changed.
                        ' m_AnnuInsertStatusVir then writes one history row and one XML item per
                        ' match.
                        strCompReq.Append(" SELECT IDTRSVIR,REFERENCE,AMOUNT,CURRENCY_AMOUNT FROM ")
                        strCompReq.Append(strTable)
                        ' For backends other than 2 the alias is appended, giving "FROM
                        ' ORDERPAYDATA VIR" for type 7 and "FROM VIR VIR" otherwise; with
                        ' Dsn_FiType 2 strTable already carries it.
                        If Dsn_FiType <> 2 Then
                            strCompReq.Append(" VIR ")
                        End If

                        strCompReq.Append(" WHERE VIR.VIR_TYPE = ")
                        strCompReq.Append(p_strTypeTrans)
                        strCompReq.Append("  and VIR.VPNAME = '")
                        strCompReq.Append(Entity_Name)
                        strCompReq.Append("' AND VIR.IDBATCH = ")
                        strCompReq.Append(strIdBatch)
                        strCompReq.Append(" and VIR.STATUS = 13 ")

                        ' The text is passed as a string, so strCompReq still holds it afterwards;
                        ' it is never cleared on this path because nothing else is built before
                        ' the commit.
                        m_AnnuInsertStatusVir(strCompReq.ToString, oCmd, strReturnXml, p_strTypeTrans)

                    End If

                Else
                    ' IDBATCH "0" selects rows without a batch. Any other value is compared as a
                    ' number; for example, "42" gives " AND VIR.IDBATCH = 42".
                    If String.Compare(strIdBatch, "0") = 0 Then
                        strAnnulDb = " AND VIR.IDBATCH is null "
                    Else
                        strAnnulDb = " AND VIR.IDBATCH = " & strIdBatch
                    End If


                    ' ALL path. NB_REF_ALL = "ALL" means the selection is the NB_REF_RQ text
                    ' placed inside IN (...), minus any ids left in strSql. An empty NB_REF_RQ
                    ' changes nothing and reports 0.
                    If String.Compare(strModVirsAll, "ALL") = 0 Then

                        If Not (strModVirsRq = "") Then
                            ' The SELECT and its history inserts come before the UPDATE because
                            ' both use the status filter (below 2, or 3, 5, 7, 19). Once the rows
                            ' have moved to 13 the same filter would no longer match them.
                            strCompReq.Append(" SELECT IDTRSVIR,REFERENCE,AMOUNT,CURRENCY_AMOUNT FROM ")
                            strCompReq.Append(strTable)
                            If Dsn_FiType <> 2 Then
                                strCompReq.Append(" VIR ")
                            End If

                            strCompReq.Append(" WHERE VIR.VIR_TYPE = ")
                            strCompReq.Append(p_strTypeTrans)
                            strCompReq.Append("  and VIR.VPNAME = '")
                            strCompReq.Append(Entity_Name)
                            strCompReq.Append("' and VIR.IDTRSVIR in (")
                            strCompReq.Append(strModVirsRq)
                            strCompReq.Append(") ")
                            ' The status filter here includes 19, the same list as the whole-batch
                            ' path, and is fixed; PROCEXCEP only affects the id-list path.
                            strCompReq.Append(" and (VIR.STATUS <2 or VIR.STATUS = 3 or VIR.STATUS = 5 or VIR.STATUS = 7 or VIR.STATUS = 19) ")
                            strCompReq.Append(strAnnulDb)
                            ' Ids left in strSql by goAsyncMode are excluded from both the SELECT
                            ' and the UPDATE, so the two statements cover the same rows.
                            If Not (strSql.Length = 0) Then
                                strCompReq.Append(" and VIR.IDTRSVIR not in (")
                                strCompReq.Append(strSql.ToString)
                                strCompReq.Append(")")
                            End If

                            ' The history rows are inserted while the rows still have their old
                            ' status; the UPDATE below brings the rows to the 13 those history
                            ' rows already record, inside the same transaction.
                            m_AnnuInsertStatusVir(strCompReq.ToString, oCmd, strReturnXml, p_strTypeTrans)

                            strCompReq.Remove(0, strCompReq.Length)

                            ' The UPDATE uses the same WHERE as the SELECT just run, so it targets
                            ' the rows just reported in <annu>.
                            strCompReq.Append("UPDATE ")
                            strCompReq.Append(strTable)
                            strCompReq.Append(" SET STATUS = 13")
                            If Dsn_FiType <> 2 AndAlso String.Compare(p_strTypeTrans, "7") = 0 Then
                                strCompReq.Append(" FROM ORDERPAYDATA VIR ")
                            End If
                            strCompReq.Append(" WHERE VIR.VIR_TYPE = ")
                            strCompReq.Append(p_strTypeTrans)
                            strCompReq.Append("  and VIR.VPNAME = '")
                            strCompReq.Append(Entity_Name)
                            strCompReq.Append("' and VIR.IDTRSVIR in (")
                            strCompReq.Append(strModVirsRq)
                            strCompReq.Append(") ")
                            ' The statuses are checked again in the UPDATE itself, so only rows
                            ' that still qualify when it runs are counted in p.
                            strCompReq.Append(" and (VIR.STATUS <2 or VIR.STATUS = 3 or VIR.STATUS = 5 or VIR.STATUS = 7 or VIR.STATUS = 19) ")
                            strCompReq.Append(strAnnulDb)
                            If Not (strSql.Length = 0) Then
                                strCompReq.Append(" and VIR.IDTRSVIR not in (")
                                strCompReq.Append(strSql.ToString)
                                strCompReq.Append(")")
                            End If

                            oCmd.CommandText = strCompReq.ToString
                            strCompReq.Remove(0, strCompReq.Length)

                            ' The named Options argument skips the unused Parameters argument; p
                            ' receives the affected-row count.
                            oCmd.Execute(p, Options:=ExecuteOptionEnum.adExecuteNoRecords)

                            ' The ALL path assigns the count once; it is the number of rows the
                            ' single UPDATE changed.
                            p_lngNbTrnAnnu = CLng(p)
                        End If
                    Else

                        ' Id-list path. Each vModVirs entry from index 1 onward holds name=value,
                        ' and the value after the first "=" is an id appended to the comma list in
                        ' strSql; index 0 is skipped. A list with only index 0 runs no statement
                        ' and reports 0.
                        For i = 1 To vModVirs.GetLength(0) - 1
                            ' For example, the entry "k=1234" gives j = 1 and Substring(2, 6 - 1 -
                            ' 1 = 4) = "1234". An entry without "=" gives j = -1 and the whole
                            ' entry is taken.
                            j = vModVirs(i).IndexOf("="c)
                            If strSql.Length = 0 Then
                                strSql.Append(vModVirs(i).Substring(j + 1, vModVirs(i).Length - 1 - j))
                            Else
                                strSql.Append(",")
                                strSql.Append(vModVirs(i).Substring(j + 1, vModVirs(i).Length - 1 - j))
                            End If

                            ' A chunk is flushed once the list passes 2500 characters or at the
                            ' last entry. With ten-digit ids a list of n ids is 11n - 1 characters
                            ' long, so the first flush comes at n = 228 (2507 characters). The
                            ' non-short-circuit Or evaluates both cheap tests.
                            If strSql.Length > 2500 Or i = vModVirs.GetLength(0) - 1 Then
                                strCompReq.Append("UPDATE ")
                                strCompReq.Append(strTable)
                                strCompReq.Append(" SET STATUS = 13")
                                If Dsn_FiType <> 2 AndAlso String.Compare(p_strTypeTrans, "7") = 0 Then
                                    strCompReq.Append(" FROM ORDERPAYDATA VIR ")
                                End If
                                strCompReq.Append(" WHERE VIR.VIR_TYPE = ")
                                strCompReq.Append(p_strTypeTrans)
                                strCompReq.Append("  and VIR.VPNAME = '")
                                strCompReq.Append(Entity_Name)
                                strCompReq.Append("' and VIR.IDTRSVIR in (")
                                strCompReq.Append(strSql.ToString)
                                strCompReq.Append(") ")
                                ' ANNUL = "PROCEXCEP" lifts the status filter, so rows of any
                                ' status in the chunk move to 13. Any other non-OK value keeps the
                                ' filter below 2, or 3, 5, 7 or 19.
                                If Not String.Compare(strStatus, "PROCEXCEP") = 0 Then
                                    strCompReq.Append(" and (VIR.STATUS <2 or VIR.STATUS = 3 or VIR.STATUS = 5 or VIR.STATUS = 7 or VIR.STATUS = 19) ")
                                End If

                                ' The batch condition is appended last, so only rows of the
                                ' requested batch, or rows without a batch for "0", are changed.
                                strCompReq.Append(strAnnulDb)
                                oCmd.CommandText = strCompReq.ToString
                                strCompReq.Remove(0, strCompReq.Length)

                                ' Here the UPDATE runs before the SELECT, which finds the chunk's
                                ' rows by STATUS = 13 rather than by the eligibility filter. Chunk
                                ' rows that were already at 13 are therefore reported and get a
                                ' history row too.
                                oCmd.Execute(p, , ExecuteOptionEnum.adExecuteNoRecords)
                                p_lngNbTrnAnnu += CLng(p)

                                ' The SELECT and the history inserts run only when this chunk
                                ' changed at least one row. Each reported chunk adds its own
                                ' <annu> block to strReturnXml.
                                If CLng(p) Then
                                    strCompReq.Append(" SELECT IDTRSVIR,REFERENCE,AMOUNT,CURRENCY_AMOUNT FROM ")
                                    strCompReq.Append(strTable)
                                    If Dsn_FiType <> 2 Then
                                        strCompReq.Append(" VIR ")
                                    End If
                                    strCompReq.Append(" WHERE VIR.VIR_TYPE = ")
                                    strCompReq.Append(p_strTypeTrans)
                                    strCompReq.Append("  and VIR.VPNAME = '")
                                    strCompReq.Append(Entity_Name)
                                    strCompReq.Append("' and VIR.IDTRSVIR in (")
                                    strCompReq.Append(strSql.ToString)
                                    strCompReq.Append(") ")
                                    strCompReq.Append(" and VIR.STATUS = 13 ")
                                    strCompReq.Append(strAnnulDb)

                                    ' m_AnnuInsertStatusVir receives the chunk's SELECT; its
                                    ' inserts run on oCmd inside the transaction opened above.
                                    m_AnnuInsertStatusVir(strCompReq.ToString, oCmd, strReturnXml, p_strTypeTrans)

                                End If

                                ' Both builders are cleared so the next chunk starts an empty
                                ' statement and an empty id list.
                                strCompReq.Remove(0, strCompReq.Length)
                                ' Without this reset the next flush would repeat the ids already
                                ' processed.
                                strSql.Remove(0, strSql.Length)
                            End If
                        Next

                    End If
                End If

                ' The single commit follows every chunk, so all chunks of the id-list path are
                ' committed together.
                oConn.CommitTrans()

                ' The counters follow the <annu> blocks, so the result is an XML fragment without
                ' a single root element.
                strReturnXml.Append("<ntrn>")
                strReturnXml.Append(p_lngNbTrnAnnu.ToString)
                strReturnXml.Append("</ntrn>")
                strReturnXml.Append("<idbatch>")
                strReturnXml.Append(strIdBatch)
                strReturnXml.Append("</idbatch>")

            End If

            ' The command is released before the connection is closed.
            oCmd = Nothing
            oConn.Close()
            oConn = Nothing
            strCompReq = Nothing
            strSql = Nothing
            ImplAnnulTrn = strReturnXml.ToString

        Catch ex As Exception
            strCompReq = Nothing
            strSql = Nothing
            strReturnXml = Nothing
            ' FreeDbContext receives the command, the connection and iTrans. The recordset slot is
            ' empty because this method never holds a recordset of its own.
            FreeDbContext(, oCmd, oConn, iTrans)
            If Not oCmd Is Nothing Then
                oCmd = Nothing
            End If
            If Not oConn Is Nothing Then
                oConn = Nothing
            End If
            ' Same WriteStackTrace rule as in m_AnnuInsertStatusVir, with the code [15001] for
            ' failures anywhere in this method.
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[15001]" + ex.Message + "<!--" + ex.StackTrace + "-->") ' version sans log fichier
            Else
                RaiseComException("[15001]" + ex.Message) ' version sans log fichier
            End If
        End Try
    End Function

    ''' <summary>
    ''' Name of the scratch id table used by ImplMdfMasse: "#VT_TEMP" for Dsn_FiType 1 and "VT_TEMP"
    ''' for other backends. ImplMdfMasse creates and fills it, and the cut-off recalculation and
    ''' m_ReactiveRm read it back through a subquery on IDBATCH.
    ''' </summary>
    Private Function VT_TEMP() As String

        ' Every reference to the table goes through this function, so the CREATE, the INSERT and
        ' the later subqueries always name the same table for a given backend.
        If Dsn_FiType = 1 Then
            VT_TEMP = "#VT_TEMP"
        Else
            VT_TEMP = "VT_TEMP"
        End If

    End Function


    ''' <summary>
    ''' Runs a query returning IDREMISE, LIB_REMISE and a count CN, as built by ImplMdfMasseRm, and
    ''' appends one &lt;mdf&gt; block with one &lt;item&gt; per row. Nothing is written to the
    ''' database. An empty result still appends &lt;mdf&gt;&lt;/mdf&gt;.
    ''' </summary>
    Private Sub m_GenRptMdfRm(ByVal p_strSQL As String, ByRef p_oCmd As ADODB.Command, ByRef p_strXml As StringBuilder)
        Dim oRs As ADODB.Recordset = Nothing
        Dim vVirs As System.Array
        Dim i As Integer
        Dim strSql As New StringBuilder("", 1024)

        Try

            ' The query runs on the caller's command and therefore inside the caller's open
            ' transaction.
            p_oCmd.CommandText = p_strSQL
            oRs = p_oCmd.Execute
            p_strXml.Append("<mdf>")
            ' On an empty result only the opening and closing tags are written.
            If Not oRs.EOF Then
                vVirs = oRs.GetRows()
                oRs.Close()
                oRs = Nothing

                ' Each row of the grouped result becomes one <item>: the remise id, its label in
                ' CDATA and the count under <cn>.
                For i = 0 To vVirs.GetLength(1) - 1
                    p_strXml.Append("<item>")
                    p_strXml.Append("<id>")
                    p_strXml.Append(vVirs.GetValue(0, i).ToString)
                    p_strXml.Append("</id>")
                    p_strXml.Append("<ref><![CDATA[")
                    ' The object is appended directly; StringBuilder.Append(Object) writes its
                    ' ToString text.
                    p_strXml.Append(vVirs.GetValue(1, i))
                    p_strXml.Append("]]></ref>")
                    p_strXml.Append("<cn>")
                    p_strXml.Append(vVirs.GetValue(2, i).ToString)
                    p_strXml.Append("</cn>")
                    p_strXml.Append("</item>")
                Next

            End If
            p_strXml.Append("</mdf>")

            oRs = Nothing

        Catch exp As Exception
            ' Empty command and connection variables are passed, so FreeDbContext deals only with
            ' the recordset; the caller's command and connection remain with the caller.
            Dim oCo As ADODB.Command = Nothing
            Dim oCn As ADODB.Connection = Nothing
            Me.FreeDbContext(oRs, oCo, oCn, 0)
            ' Same WriteStackTrace rule, with the code [15007] for this report helper.
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[15007]" + exp.Message + "<!--" + exp.StackTrace + "-->") ' version sans log fichier
            Else
                RaiseComException("[15007]" + exp.Message) ' version sans log fichier
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Runs the report query built by ImplMdfMasse and appends one &lt;mdf&gt; block with id,
    ''' reference, operation date, account, status, currency and amount per row. Columns are read by
    ''' position: 0 IDTRSVIR, 1 REFERENCE, 2 AMOUNT, 3 OP_DATE, 4 ACCT_FROM, 5 CURRENCY_AMOUNT and 6
    ''' STATUS, plus 7 PROFORMNAME and 8 BANKEMET for non-type-7 queries. For non-type-7 rows, when
    ''' the bank profile is not "YES", it first calls m_UpdateStatus on each row through the same
    ''' command.
    ''' </summary>
    Private Sub m_GenRptMdf(ByVal p_strSQL As String, ByRef p_oCmd As ADODB.Command, ByRef p_strXml As StringBuilder, _
                             ByVal p_strBankEmet As String, ByVal p_strTypeTrans As String)
        Dim oRs As ADODB.Recordset = Nothing
        Dim vVirs As System.Array
        Dim i As Integer
        Dim strSql As New StringBuilder("", 1024)

        Try

            ' The caller's command runs the SELECT, and m_UpdateStatus reuses it for its own
            ' queries inside the loop.
            p_oCmd.CommandText = p_strSQL
            oRs = p_oCmd.Execute
            p_strXml.Append("<mdf>")
            If Not oRs.EOF Then
                vVirs = oRs.GetRows()
                oRs.Close()
                oRs = Nothing

                ' One <item> per fetched row. The loop runs after the recordset has been closed,
                ' so m_UpdateStatus is free to reuse p_oCmd.
                For i = 0 To vVirs.GetLength(1) - 1
                    ' m_UpdateStatus needs columns 7 and 8, which only the non-type-7 SELECT in
                    ' ImplMdfMasse returns. The type test keeps the seven-column type-7 result
                    ' from being indexed past its end.
                    If String.Compare(p_strBankEmet, "YES") <> 0 AndAlso String.Compare(p_strTypeTrans, "7") <> 0 Then
                        ' The row values were fetched before m_UpdateStatus runs, so the <status>
                        ' written below shows the status as read, even when m_UpdateStatus has
                        ' just set it to 0.
                        m_UpdateStatus(p_oCmd:=p_oCmd, p_lngIDTRSVIR:=CLng(vVirs.GetValue(0, i).ToString), p_strPROFORMNAME:=vVirs.GetValue(7, i).ToString, p_strTypeTrans:=p_strTypeTrans, p_strBankEmet:=vVirs.GetValue(8, i).ToString, p_strCompte:=vVirs.GetValue(4, i).ToString)

                    End If
                    p_strXml.Append("<item>")

                    p_strXml.Append("<id>")
                    p_strXml.Append(vVirs.GetValue(0, i).ToString)
                    p_strXml.Append("</id>")

                    p_strXml.Append("<ref><![CDATA[")
                    p_strXml.Append(vVirs.GetValue(1, i))
                    p_strXml.Append("]]></ref>")

                    p_strXml.Append("<opdate><![CDATA[")
                    ' Month-first order for the US English thread locale, day-first otherwise;
                    ' this matches the order in which ImplMdfMasse parses dates typed by the user.
                    If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                        p_strXml.Append(CDate(vVirs.GetValue(3, i)).ToString("MM/dd/yyyy"))
                    Else
                        p_strXml.Append(CDate(vVirs.GetValue(3, i)).ToString("dd/MM/yyyy"))
                    End If
                    p_strXml.Append("]]></opdate>")

                    p_strXml.Append("<acct><![CDATA[")
                    p_strXml.Append(vVirs.GetValue(4, i).ToString)
                    p_strXml.Append("]]></acct>")

                    p_strXml.Append("<status>")
                    p_strXml.Append(vVirs.GetValue(6, i).ToString)
                    p_strXml.Append("</status>")

                    ' The currency code goes inside CDATA like the other text columns of this
                    ' report.
                    p_strXml.Append("<dev><![CDATA[")
                    p_strXml.Append(vVirs.GetValue(5, i).ToString)
                    p_strXml.Append("]]></dev>")

                    ' The Nothing test is made on the currency cell. The amount passed to
                    ' FormatISOAmount is column 2 converted with CDbl and formatted for that
                    ' currency.
                    If vVirs.GetValue(5, i) Is Nothing Then
                        p_strXml.Append("<amount><![CDATA[]]></amount>")
                    Else
                        ' The whole formatted amount sits in CDATA, so thousand or decimal
                        ' separators of any kind are carried unchanged.
                        p_strXml.Append("<amount><![CDATA[" + FormatISOAmount(vVirs.GetValue(5, i).ToString, CDbl(vVirs.GetValue(2, i))) + "]]></amount>")
                    End If


                    p_strXml.Append("</item>")
                Next

            End If
            p_strXml.Append("</mdf>")

            oRs = Nothing

        Catch exp As Exception
            ' Same cleanup as m_GenRptMdfRm: only the recordset goes to FreeDbContext. The code
            ' [15000] is shared with m_AnnuInsertStatusVir.
            Dim oCo As ADODB.Command = Nothing
            Dim oCn As ADODB.Connection = Nothing
            Me.FreeDbContext(oRs, oCo, oCn, 0)
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[15000]" + exp.Message + "<!--" + exp.StackTrace + "-->") ' version sans log fichier
            Else
                RaiseComException("[15000]" + exp.Message) ' version sans log fichier
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Checks one transaction's debit account against the bank recorded on the row. For types 1 to
    ''' 5 a per-type profile value read with GetValueProfilEx (default "NO") decides whether to
    ''' check, type 6 always checks, and any other type leaves the value empty and does nothing.
    ''' When the account's LIBBANK differs from p_strBankEmet, the row is set to STATUS 0 if its
    ''' status is below 2 or one of 3, 5, 7, and UpdateTableStatus records status 0 in STATUS_VIR.
    ''' </summary>
    Private Sub m_UpdateStatus(ByRef p_oCmd As ADODB.Command, ByVal p_lngIDTRSVIR As Long, ByVal p_strPROFORMNAME As String, ByVal p_strTypeTrans As String, ByVal p_strBankEmet As String, ByVal p_strCompte As String)

        Dim strValueProfil As String = ""
        Dim sql As New StringBuilder("", 512)
        Dim oRs As ADODB.Recordset = Nothing

        Try

            ' Each type reads its own profile key for the transaction's PROFORMNAME on the
            ' application DSN. The default "NO" means a profile without the key gets checked.
            If String.Compare(p_strTypeTrans, "1") = 0 Then
                strValueProfil = Me.GetValueProfilEx(Service_Name, Dsn_App, p_strPROFORMNAME, "Vtalldebitaccount", "NO")
            ElseIf String.Compare(p_strTypeTrans, "2") = 0 Then
                strValueProfil = Me.GetValueProfilEx(Service_Name, Dsn_App, p_strPROFORMNAME, "Vdalldebitaccount", "NO")
            ElseIf String.Compare(p_strTypeTrans, "3") = 0 Then
                strValueProfil = Me.GetValueProfilEx(Service_Name, Dsn_App, p_strPROFORMNAME, "Vialldebitaccount", "NO")
            ElseIf String.Compare(p_strTypeTrans, "4") = 0 Then
                strValueProfil = Me.GetValueProfilEx(Service_Name, Dsn_App, p_strPROFORMNAME, "vcalldebitaccount", "NO")
            ElseIf String.Compare(p_strTypeTrans, "5") = 0 Then
                strValueProfil = Me.GetValueProfilEx(Service_Name, Dsn_App, p_strPROFORMNAME, "chqalldebitaccount", "NO")
            ElseIf String.Compare(p_strTypeTrans, "6") = 0 Then
                ' Type 6 is always checked, without reading any profile.
                strValueProfil = "NO"
            End If


            ' Only the exact value "NO" runs the check; any other profile value, and the empty
            ' string left for unlisted types, skips it.
            If String.Compare(strValueProfil, "NO") = 0 Then
                ' LIBBANK of the account comes from CPTE joined to AGENCE on CODEAGENCE. If the
                ' account is not in CPTE the recordset is empty and nothing changes.
                sql.Append("select LIBBANK from CPTE,AGENCE WHERE CPTE.CODEAGENCE = AGENCE.CODEAGENCE and COMPTE = N'")
                sql.Append(p_strCompte)
                sql.Append("'")

                p_oCmd.CommandText = sql.ToString
                sql.Remove(0, sql.Length)

                ' The lookup runs on the caller's command, so the status change below belongs to
                ' the caller's transaction.
                oRs = p_oCmd.Execute

                If Not oRs.EOF Then

                    ' Both sides are trimmed before a case-sensitive comparison, so "ABC " and
                    ' "ABC" match while "abc" and "ABC" do not.
                    If String.Compare(p_strBankEmet.Trim, oRs.Fields("LIBBANK").Value.ToString.Trim) <> 0 Then

                        ' The reset is scoped to this id and the current entity, so a row of
                        ' another entity with the same id is never touched.
                        sql.Append("UPDATE VIR SET STATUS = 0 WHERE IDTRSVIR = ")
                        sql.Append(p_lngIDTRSVIR.ToString)
                        sql.Append(" AND VPNAME = '")
                        sql.Append(Entity_Name)
                        sql.Append("'")
                        ' Status 19 is not in this list, unlike the status filters of the bulk
                        ' updates.
                        sql.Append(" and (VIR.STATUS <2 or VIR.STATUS = 3 or VIR.STATUS = 5 or VIR.STATUS = 7) ")
                        p_oCmd.CommandText = sql.ToString

                        p_oCmd.Execute()

                        ' UpdateTableStatus receives the id, the status "0", both user names and
                        ' the table name STATUS_VIR; its remaining arguments are passed empty.
                        Me.UpdateTableStatus(p_oCmd, p_lngIDTRSVIR.ToString, "0", User_Name, FullUser_Name, "", "", "", "", "", "STATUS_VIR", "")

                    End If
                End If

                ' Closing happens inside the "NO" branch because the recordset exists only there.
                oRs.Close()
                oRs = Nothing

            End If

        Catch exp As Exception
            ' On failure only the recordset is handed to FreeDbContext, because the command
            ' belongs to the caller; the code raised is [15002].
            Dim oCo As ADODB.Command = Nothing
            Dim oCn As ADODB.Connection = Nothing
            Me.FreeDbContext(oRs, oCo, oCn, 0)
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[15002]" + exp.Message + "<!--" + exp.StackTrace + "-->") ' version sans log fichier
            Else
                RaiseComException("[15002]" + exp.Message) ' version sans log fichier
            End If

        Finally
            ' Finally releases the builder on both the normal and the error path.
            sql = Nothing

        End Try
    End Sub

    'Réactivation des remises
    Public Sub m_ReactiveRm(ByRef p_oCmd As ADODB.Command, ByVal p_strWhere As String)

        ' Restores remises after their transactions change. For each IDREMISE having a VIR row
        ' that matches p_strWhere, a remise of this entity with no row left at STATUS 19 gets back
        ' its most recent STATUS_REMISE status other than 9, in REMISE and as a new history row.
        ' Errors are caught and not raised, so the caller's work goes on.
        Dim strSQL As New StringBuilder("", 512)
        Dim oRs As ADODB.Recordset = Nothing
        Dim j As Integer
        Dim vRems As System.Array
        Dim i As Integer
        Dim iStatus As Integer

        Try
            ' The subquery collects the remises touched by p_strWhere, and the outer DISTINCT
            ' returns each of them once. p_strWhere must be a complete condition on VIR, such as
            ' an IDTRSVIR IN (...) test.
            strSQL.Append("SELECT DISTINCT IDREMISE FROM VIR WHERE IDREMISE in (SELECT DISTINCT IDREMISE FROM VIR WHERE ")
            strSQL.Append(p_strWhere)
            strSQL.Append(")")
            p_oCmd.CommandText = strSQL.ToString
            strSQL.Remove(0, strSQL.Length)
            ' All remise ids are fetched into an array first, so the command can be reused for the
            ' per-remise queries.
            oRs = p_oCmd.Execute
            If Not oRs.EOF Then
                vRems = oRs.GetRows()
                oRs.Close()
                oRs = Nothing

                ' For each remise, its rows of this entity at STATUS 19 are counted; only a remise
                ' with none left is restored.
                For j = 0 To vRems.GetLength(1) - 1
                    strSQL.Append("select count(*) AS CNT from VIR where STATUS=19 AND VPNAME='")
                    strSQL.Append(Entity_Name)
                    strSQL.Append("' and IDREMISE = ")
                    strSQL.Append(vRems.GetValue(0, j).ToString())
                    p_oCmd.CommandText = strSQL.ToString
                    strSQL.Remove(0, strSQL.Length)

                    oRs = p_oCmd.Execute
                    ' CNT is read from the first row of the count, which always returns one row.
                    i = CInt(oRs.Fields("CNT").Value)
                    oRs.Close()
                    oRs = Nothing

                    ' A remise that still has rows at 19 keeps its current status.
                    If i = 0 Then
                        ' The latest status is the STATUS of the STATUS_REMISE row whose date is
                        ' the maximum among that remise's rows other than 9. With several rows
                        ' sharing that date, the first one returned is used.
                        strSQL.Append("SELECT STATUS FROM STATUS_REMISE WHERE  STATUS_DATE IN (SELECT MAX(STATUS_DATE) FROM STATUS_REMISE WHERE IDREMISE = ")
                        strSQL.Append(vRems.GetValue(0, j).ToString())
                        strSQL.Append(" AND STATUS <> 9) AND IDREMISE = ")
                        strSQL.Append(vRems.GetValue(0, j).ToString())
                        strSQL.Append(" AND STATUS <> 9")
                        p_oCmd.CommandText = strSQL.ToString
                        strSQL.Remove(0, strSQL.Length)

                        oRs = p_oCmd.Execute
                        ' No history row gives iStatus 0, and the test below then skips the
                        ' update; a stored status of 0 behaves the same.
                        If Not oRs.EOF Then
                            iStatus = CInt(oRs.Fields("STATUS").Value)
                        Else
                            iStatus = 0
                        End If

                        oRs.Close()
                        oRs = Nothing

                        ' An Integer used as a condition is True when non-zero.
                        If iStatus Then
                            ' REMISE takes back that status, and a STATUS_REMISE row with the same
                            ' value, the current time and the user is appended, so that row
                            ' becomes the latest one for the next run.
                            strSQL.Append("UPDATE REMISE SET STATUS = ")
                            strSQL.Append(iStatus)
                            strSQL.Append(" WHERE VPNAME = '")
                            strSQL.Append(Entity_Name)
                            strSQL.Append("' AND IDREMISE = ")
                            strSQL.Append(vRems.GetValue(0, j).ToString())
                            p_oCmd.CommandText = strSQL.ToString
                            strSQL.Remove(0, strSQL.Length)

                            p_oCmd.Execute(Options:=ExecuteOptionEnum.adExecuteNoRecords)

                            ' The new history row gets the same status just written to REMISE, so
                            ' REMISE and its history stay in step.
                            strSQL.Append("INSERT INTO STATUS_REMISE (IDREMISE,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) VALUES (")
                            strSQL.Append(vRems.GetValue(0, j).ToString())
                            strSQL.Append(",")
                            strSQL.Append(iStatus)
                            strSQL.Append(",{fn now()}")
                            strSQL.Append(",'")
                            strSQL.Append(User_Name)
                            strSQL.Append("','")
                            strSQL.Append(FullUser_Name.Replace("'", "''"))
                            strSQL.Append("')")
                            p_oCmd.CommandText = strSQL.ToString
                            strSQL.Remove(0, strSQL.Length)

                            p_oCmd.Execute(Options:=ExecuteOptionEnum.adExecuteNoRecords)

                        End If

                    End If

                Next

            Else
                oRs = Nothing
            End If
        Catch objExcept As Exception
            ' Errors are not raised from here: FreeDbContext receives the recordset only, and
            ' control returns to the caller, which goes on with its own statements.
            Dim oCo As ADODB.Command = Nothing
            Dim oCn As ADODB.Connection = Nothing
            Me.FreeDbContext(oRs, oCo, oCn, 0)
        Finally
            strSQL = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' Applies one mass modification to the selected transactions of one type: a new operation
    ''' date, absolute or shifted by days, and/or a new debit account. Optional filters cover the
    ''' old date, the old account and a free SQL filter. The date change also turns STATUS 19 into
    ''' 6, then calls the cut-off recalculation and m_ReactiveRm for non-type-7 rows. Counts go to
    ''' p_lngNbTrnMdf and, when Gen_Rpt is set, into &lt;ndate&gt;, &lt;nacct&gt; and
    ''' &lt;idbatch&gt; after the &lt;mdf&gt; report blocks; an async hand-off changes nothing.
    ''' </summary>
    Public Function ImplMdfMasse(ByRef p_objValues As REQUESTDATA, ByVal p_strTypeTrans As String, ByRef p_blnGoAsyncMode As Boolean, ByRef p_lngNbTrnMdf As Long, ByVal p_blnAsyncMode As Boolean) As String

        Dim strModVirsIn As String, strModVirsOut As String, strModVirsAll As String, strModVirsRq As String
        Dim vModVirs() As String = Nothing
        Dim i As Integer, j As Integer
        Dim strDateWhere As New StringBuilder("", 1024)
        Dim vDate As String()
        Dim strDateModSQL As New StringBuilder("", 256)
        Dim strDateCpteMod As New StringBuilder("", 256)
        Dim strCpteSql As New StringBuilder("", 128)
        Dim strCpteModSQL As New StringBuilder("", 128)
        Dim strOldDate1 As String, strOldDate2 As String, strOldDate3 As String, strOldDate As String, strNewDate As String, strNewDate2 As String, strNewValueDate As String
        Dim strOldCpte As String, strOldCpte1 As String, strOldCpte2 As String
        Dim strSql As New StringBuilder("", 3072)
        Dim strNewCpte As String
        Dim oRs As ADODB.Recordset = Nothing
        Dim strCompReq As New StringBuilder("", 512)
        Dim strReturnXml As New StringBuilder("", 4096)
        Dim lngNbTrnFateDate As Long, lngNbTrnFateCpte As Long
        Dim strProfilBankEmet As String
        Dim strTable As String
        Dim iTrans As Integer = 0
        Dim strAcctFlag As String = ""
        Dim p As Object = Nothing
        Dim strFieldAcct As String = ""
        Dim strFilter As String = ""
        Dim blnFirstrecord As Boolean = False
        Dim oConn As New ADODB.Connection
        Dim oCmd As New ADODB.Command
        ' objCutOff receives the entity, the user names and Dsn_Fi before any call. Its
        ' recalculation is later given oConn and a WHERE condition on VIR.
        Dim objCutOff As New CutOffTime
        Dim strTmp As New StringBuilder("", 512)
        ' Random source for the tag that marks this run's rows in VT_TEMP.
        Dim oRandom As New Random
        Dim strBatch As String = ""
        Dim strSqlTemp As String

        ImplMdfMasse = ""

        Try
            p_lngNbTrnMdf = 0
            p_blnGoAsyncMode = False
            strOldDate1 = ""
            strOldDate2 = ""
            strNewDate = ""
            strNewDate2 = ""
            strOldCpte1 = ""
            strOldCpte2 = ""
            strOldDate3 = ""

            ' Table and alias choice as in ImplAnnulTrn: for type 7, ORDERPAYDATA carries the VIR
            ' alias in its text only for Dsn_FiType 2.
            If String.Compare(p_strTypeTrans, "7") = 0 Then
                If Dsn_FiType = 2 Then
                    strTable = "ORDERPAYDATA VIR"
                Else
                    strTable = "ORDERPAYDATA"
                End If
            Else
                strTable = "VIR"
            End If

            ' The cut-off object needs these four values before its recalculation is called inside
            ' the transaction below.
            objCutOff.EntityName = Entity_Name
            objCutOff.UserName = User_Name
            objCutOff.FullUserName = FullUser_Name
            objCutOff.Dsn_Fi = Dsn_Fi

            ' These four request values go to goAsyncMode; NB_REF_ALL and NB_REF_RQ are read again
            ' to build the ALL-path statements.
            strModVirsIn = p_objValues.Item("NB_REF").ToString
            strModVirsOut = p_objValues.Item("NB_REF_RMV").ToString
            ' Unlike ImplAnnulTrn, NB_REF_ALL is trimmed here before the "ALL" comparison.
            strModVirsAll = p_objValues.Item("NB_REF_ALL").ToString.Trim
            strModVirsRq = p_objValues.Item("NB_REF_RQ").ToString

            ' InitCommand gets False here, where every other method in this class passes True.
            InitCommand(oCmd, False)
            oConn.CursorLocation = 3
            ' For Dsn_FiType 1 the isolation level is set to read uncommitted before Open, so it
            ' applies to the transaction started below.
            If Dsn_FiType = 1 Then
                oConn.IsolationLevel = IsolationLevelEnum.adXactReadUncommitted
            End If
            oConn.Open(Dsn_Fi)
            InitConnection(oConn)
            oCmd.ActiveConnection = oConn

            ' modmassfilter is appended as is to several WHERE clauses, so it must be empty or
            ' begin with its own connector such as " and ...".
            If p_objValues.Item("modmassfilter") IsNot Nothing Then
                strFilter = p_objValues.Item("modmassfilter").ToString()
            End If

            ' olddate selects the old-date filter. "1" means one day (od1); "2" means a window
            ' from od2 days before to od3 days after today; any other value applies no date
            ' filter.
            strOldDate = p_objValues.Item("olddate").ToString

            If String.Compare(strOldDate, "1") = 0 Then

                strOldDate1 = p_objValues.Item("od1").ToString.Trim

            ElseIf String.Compare(strOldDate, "2") = 0 Then

                strOldDate2 = p_objValues.Item("od2").ToString.Trim
                strOldDate3 = p_objValues.Item("od3").ToString.Trim

            End If

            ' newdate selects the change. "1" sets the absolute date nd1; "2" shifts OP_DATE by
            ' nd2 days; any other value leaves dates unchanged.
            strNewValueDate = p_objValues.Item("newdate").ToString

            If String.Compare(strNewValueDate, "1") = 0 Then

                strNewDate = p_objValues.Item("nd1").ToString.Trim

            ElseIf String.Compare(strNewValueDate, "2") = 0 Then

                strNewDate2 = p_objValues.Item("nd2").ToString.Trim

            End If

            ' oldcpte selects the account filter. "1" means the single account oc1, quoted; "2"
            ' means the list oc2, pasted inside IN (...) as given.
            strOldCpte = p_objValues.Item("oldcpte").ToString

            If String.Compare(strOldCpte, "1") = 0 Then

                strOldCpte1 = p_objValues.Item("oc1").ToString.Trim

            ElseIf String.Compare(strOldCpte, "2") = 0 Then

                strOldCpte2 = p_objValues.Item("oc2").ToString.Trim

            End If

            ' MODIFIABLE_FLAGS is a per-row character string. Type 1 needs position 6 = 'Y', types
            ' 2 to 6 need position 3 = 'Y', and a NULL string allows the change; type 7 gets no
            ' flag test. The test guards only the account update and the account part of the
            ' report.
            If String.Compare(p_strTypeTrans, "1") = 0 Then
                strAcctFlag = "and (MODIFIABLE_FLAGS IS NULL or {fn SUBSTRING(MODIFIABLE_FLAGS, 6, 1)} = 'Y')"
            ElseIf String.Compare(p_strTypeTrans, "2") = 0 Or _
                    String.Compare(p_strTypeTrans, "3") = 0 Or _
                    String.Compare(p_strTypeTrans, "4") = 0 Or _
                    String.Compare(p_strTypeTrans, "5") = 0 Then
                strAcctFlag = "and (MODIFIABLE_FLAGS IS NULL or {fn SUBSTRING(MODIFIABLE_FLAGS, 3, 1)} = 'Y')"
            ElseIf String.Compare(p_strTypeTrans, "6") = 0 Then
                strAcctFlag = "and (MODIFIABLE_FLAGS IS NULL or {fn SUBSTRING(MODIFIABLE_FLAGS, 3, 1)} = 'Y')"
            End If

            ' For non-admin users and types other than 1 and 7, the account change also needs the
            ' correlated RP_OPT_CPTE subquery to return 1. AND binds before OR in SQL, so the FLAG
            ' test inside it stands as an alternative to the type, entity, category and REPARTI
            ' conditions.
            If Not (String.Compare(p_strTypeTrans, "1") = 0) AndAlso Not Administrating_Privilege AndAlso Not (String.Compare(p_strTypeTrans, "7") = 0) Then
                strFieldAcct = " and (select 1 from RP_OPT_CPTE where RP_OPT_CPTE.VIR_TYPE=VIR.VIR_TYPE and RP_OPT_CPTE.VPNAME=VIR.VPNAME and RP_OPT_CPTE.IDCAT=VIR.IDCAT and (VIR.REPARTI is NULL or VIR.REPARTI<>1) Or (RP_OPT_CPTE.FLAG is NULL or RP_OPT_CPTE.FLAG<>1)) = 1 "
            End If

            ' The request key for the new account depends on the type: OBX_ACCOUNT_TO for type 6,
            ' OBX_ACCOUNT_ORDERPAY for type 7, and OBX_ACCOUNT otherwise.
            If String.Compare(p_strTypeTrans, "6") = 0 Then ' Virement de compte à compte
                strNewCpte = p_objValues.Item("OBX_ACCOUNT_TO").ToString.Trim
            ElseIf String.Compare(p_strTypeTrans, "7") = 0 Then
                strNewCpte = p_objValues.Item("OBX_ACCOUNT_ORDERPAY").ToString.Trim
            Else
                strNewCpte = p_objValues.Item("OBX_ACCOUNT").ToString.Trim
            End If

            ' bankemet = "YES" makes the account change also rewrite BANKEMET, and makes
            ' m_GenRptMdf skip its per-row bank check.
            strProfilBankEmet = p_objValues.Item("bankemet").ToString.Trim

            ' Single-day filter. The input is split on "/" with the year last; US English reads
            ' month/day, other locales day/month, and one-digit parts get a leading zero. For
            ' example, "3/7/YYYY" gives {ts 'YYYY-03-07 00:00:00'} in US English and {ts
            ' 'YYYY-07-03 00:00:00'} elsewhere.
            If String.Compare(strOldDate, "1") = 0 Then
                vDate = strOldDate1.Split("/"c)
                strDateModSQL.Append("{ts '")
                strDateModSQL.Append(vDate(2))
                strDateModSQL.Append("-")
                If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                    If vDate(0).Length = 1 Then
                        strDateModSQL.Append("0")
                    End If
                    strDateModSQL.Append(vDate(0))
                    strDateModSQL.Append("-")
                    If vDate(1).Length = 1 Then
                        strDateModSQL.Append("0")
                    End If
                    strDateModSQL.Append(vDate(1))
                Else
                    If vDate(1).Length = 1 Then
                        strDateModSQL.Append("0")
                    End If
                    strDateModSQL.Append(vDate(1))
                    strDateModSQL.Append("-")
                    If vDate(0).Length = 1 Then
                        strDateModSQL.Append("0")
                    End If
                    strDateModSQL.Append(vDate(0))
                End If
                strDateModSQL.Append(" 00:00:00'} ")
                ' The day is a half-open range from midnight to the next midnight, so rows with
                ' any time on that day match.
                strDateWhere.Append(" AND VIR.OP_DATE >= ")
                strDateWhere.Append(strDateModSQL)
                strDateWhere.Append(" AND VIR.OP_DATE < ")
                ' Adding one day is written per backend: "+ 1" for Dsn_FiType 2, TIMESTAMPADD for
                ' 3 and DATEADD for all the others.
                If Dsn_FiType = 2 Then
                    strDateWhere.Append(strDateModSQL.ToString)
                    strDateWhere.Append(" + 1 ")
                ElseIf Dsn_FiType = 3 Then
                    strDateWhere.Append("TIMESTAMPADD(day, 1, ")
                    strDateWhere.Append(strDateModSQL.ToString)
                    strDateWhere.Append(")")
                Else
                    strDateWhere.Append("DATEADD(day, 1, ")
                    strDateWhere.Append(strDateModSQL.ToString)
                    strDateWhere.Append(")")
                End If

                ' Cleared so the same builder can hold the new-date literal built below.
                strDateModSQL.Remove(0, strDateModSQL.Length)

            ElseIf String.Compare(strOldDate, "2") = 0 Then
                ' The window needs both bounds; with either one empty no date filter is added. For
                ' example, od2 = 5 and od3 = 10 keep rows from five days before to ten days after
                ' today. Dsn_FiType 2 counts from SYSDATE, the other backends from today's date at
                ' midnight.
                If Not String.IsNullOrEmpty(strOldDate2) And Not String.IsNullOrEmpty(strOldDate3) Then
                    If Dsn_FiType = 2 Then
                        ' This fragment has no leading space; it follows text that ends in ") "
                        ' when it is used, so the statement stays well formed.
                        strDateWhere.Append("AND OP_DATE <= SYSDATE + ")
                        strDateWhere.Append(strOldDate3)
                        strDateWhere.Append(" AND OP_DATE >= SYSDATE - ")
                        strDateWhere.Append(strOldDate2)
                    ElseIf Dsn_FiType = 3 Then
                        strDateWhere.Append(" AND OP_DATE <= TIMESTAMPADD(day, ")
                        strDateWhere.Append(strOldDate3)
                        strDateWhere.Append(", CURRENT_DATE)")
                        strDateWhere.Append(" AND OP_DATE >= TIMESTAMPADD(day, -")
                        strDateWhere.Append(strOldDate2)
                        strDateWhere.Append(", CURRENT_DATE)")
                    Else
                        strDateWhere.Append(" AND OP_DATE <= DATEADD(day, ")
                        strDateWhere.Append(strOldDate3)
                        strDateWhere.Append(", convert(datetime,{fn concat({fn CURDATE()},' 00:00:00')},121))")
                        strDateWhere.Append(" AND OP_DATE >= DATEADD(day, -")
                        strDateWhere.Append(strOldDate2)
                        strDateWhere.Append(", convert(datetime,{fn concat({fn CURDATE()},' 00:00:00')},121))")
                    End If
                End If
            End If

            ' A new date builds the SET fragment in strDateCpteMod and sets blnFirstrecord, which
            ' is passed to the cut-off recalculation. Without a new date, no date UPDATE runs at
            ' all.
            If Not String.IsNullOrEmpty(strNewDate) Or Not String.IsNullOrEmpty(strNewDate2) Then
                If String.Compare(strNewValueDate, "1") = 0 Then
                    ' Same parsing as the old-date filter, producing an absolute OP_DATE at
                    ' midnight.
                    vDate = strNewDate.Split("/"c)
                    strDateModSQL.Append("{ts '")
                    strDateModSQL.Append(vDate(2))
                    strDateModSQL.Append("-")
                    If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                        If vDate(0).Length = 1 Then
                            strDateModSQL.Append("0")
                        End If
                        strDateModSQL.Append(vDate(0))
                        strDateModSQL.Append("-")
                        If vDate(1).Length = 1 Then
                            strDateModSQL.Append("0")
                        End If
                        strDateModSQL.Append(vDate(1))
                    Else
                        If vDate(1).Length = 1 Then
                            strDateModSQL.Append("0")
                        End If
                        strDateModSQL.Append(vDate(1))
                        strDateModSQL.Append("-")
                        If vDate(0).Length = 1 Then
                            strDateModSQL.Append("0")
                        End If
                        strDateModSQL.Append(vDate(0))
                    End If
                    strDateModSQL.Append(" 00:00:00'} ")
                    strDateCpteMod.Append(" OP_DATE = ")
                    strDateCpteMod.Append(strDateModSQL.ToString)
                ElseIf strNewValueDate = "2" Then
                    If Dsn_FiType = 2 Then
                        strDateCpteMod.Append(" OP_DATE = OP_DATE + ")
                        strDateCpteMod.Append(strNewDate2)
                    ElseIf Dsn_FiType = 3 Then
                        strDateCpteMod.Append(" OP_DATE = TIMESTAMPADD(day, ")
                        strDateCpteMod.Append(strNewDate2)
                        strDateCpteMod.Append(", OP_DATE)")
                    Else
                        strDateCpteMod.Append(" OP_DATE = DATEADD(day, ")
                        strDateCpteMod.Append(strNewDate2)
                        strDateCpteMod.Append(", OP_DATE)")
                    End If
                End If

                ' blnFirstrecord stays False when no new date was given; the cut-off calls that
                ' receive it only run after a date update.
                blnFirstrecord = True
            End If

            ' Account filter. "1" quotes oc1 as a Unicode literal with doubled quotes; "2" uses
            ' oc2 verbatim, so it must already be a valid SQL list.
            If String.Compare(strOldCpte, "1") = 0 Then
                strCpteSql.Append(" AND ACCT_FROM = N'")
                strCpteSql.Append(strOldCpte1.Replace("'", "''"))
                strCpteSql.Append("'")
            ElseIf String.Compare(strOldCpte, "2") = 0 Then
                ' This filter is used only by the account UPDATE, not by the date UPDATE or the
                ' report.
                strCpteSql.Append(" AND ACCT_FROM in (")
                strCpteSql.Append(strOldCpte2)
                strCpteSql.Append(")")
            End If

            ' An empty new account leaves strCpteModSQL empty, and no account UPDATE runs.
            If Not String.IsNullOrEmpty(strNewCpte) Then
                If String.Compare(strProfilBankEmet, "YES") = 0 Then
                    ' With the "YES" profile the bank of the new account is looked up. When the
                    ' account is not in CPTE, strCpteModSQL stays empty and the account change is
                    ' dropped.
                    strCompReq.Append("select AGENCE.LIBBANK from CPTE,AGENCE WHERE CPTE.CODEAGENCE = AGENCE.CODEAGENCE ")
                    strCompReq.Append(" AND CPTE.COMPTE = N'")
                    strCompReq.Append(strNewCpte.Replace("'", "''"))
                    strCompReq.Append("'")

                    oCmd.CommandText = strCompReq.ToString

                    oRs = oCmd.Execute
                    strCompReq.Remove(0, strCompReq.Length)

                    ' Only a found account builds the SET fragment with both ACCT_FROM and the
                    ' LIBBANK value copied into BANKEMET.
                    If Not oRs.EOF Then
                        strCpteModSQL.Append(" ACCT_FROM = N'")
                        strCpteModSQL.Append(strNewCpte.Replace("'", "''"))
                        strCpteModSQL.Append("', BANKEMET = N'")
                        strCpteModSQL.Append(oRs.Fields("LIBBANK").Value.ToString)
                        strCpteModSQL.Append("'")
                    End If

                    oRs = Nothing
                Else
                    ' Without the profile only ACCT_FROM changes, and BANKEMET keeps its value;
                    ' m_GenRptMdf then runs its per-row bank check.
                    strCpteModSQL.Append(" ACCT_FROM = N'")
                    strCpteModSQL.Append(strNewCpte.Replace("'", "''"))
                    strCpteModSQL.Append("'")
                End If
            End If

            ' Same async hand-off as ImplAnnulTrn. Every filter and SET fragment is already built,
            ' but nothing is executed when the work goes async.
            If goAsyncMode(strModVirsAll, strModVirsRq, strModVirsOut, strModVirsIn, strSql, vModVirs, oCmd, "VIR", "VIR.IDTRSVIR", "", False) Then
                If Not (p_blnAsyncMode) Then
                    p_blnGoAsyncMode = True

                End If
            End If

            If Not (p_blnGoAsyncMode) Then

                ' The transaction is opened only for synchronous work; iTrans is passed to
                ' FreeDbContext on failure.
                iTrans = oConn.BeginTrans

                lngNbTrnFateDate = 0
                lngNbTrnFateCpte = 0

                ' ALL path. The selection is NB_REF_RQ minus the ids left in strSql; both changes
                ' and the report use it. An empty NB_REF_RQ changes nothing.
                If String.Compare(strModVirsAll, "ALL") = 0 Then


                    ' An empty NB_REF_RQ skips both updates and the report, so all counts stay 0.
                    If Not String.IsNullOrEmpty(strModVirsRq) Then

                        ' strTmp collects the WHERE condition of the date UPDATE, so the same text
                        ' feeds the VT_TEMP insert and the UPDATE itself. Its status filter
                        ' includes 19.
                        If Not (strDateCpteMod.Length = 0) Then
                            strTmp.Append(" VIR.VIR_TYPE = ")
                            strTmp.Append(p_strTypeTrans)
                            strTmp.Append("  and VIR.VPNAME = '")
                            strTmp.Append(Entity_Name)
                            strTmp.Append("' and VIR.IDTRSVIR in (")
                            strTmp.Append(strModVirsRq)
                            strTmp.Append(") ")
                            strTmp.Append(strDateWhere.ToString)
                            strTmp.Append(" and (VIR.STATUS <2 or VIR.STATUS = 3 or VIR.STATUS = 5 or VIR.STATUS = 7 or VIR.STATUS = 19) ")
                            strTmp.Append(strFilter)
                            If Not (strSql.Length = 0) Then
                                strTmp.Append(" and VIR.IDTRSVIR not in (")
                                strTmp.Append(strSql.ToString)
                                strTmp.Append(")")
                            End If
                            ' Non-type-7 ids are first copied into VT_TEMP. This must come before
                            ' the UPDATE: the condition filters on OP_DATE and on STATUS 19, both
                            ' of which the UPDATE can change, so evaluated afterwards it could
                            ' miss the rows just changed.
                            If Not (String.Compare(p_strTypeTrans, "7") = 0) Then
                                If Dsn_FiType = 1 Then
                                    ' Any error while reading the collation, creating the table or
                                    ' creating its indexes is caught and ignored, and the run goes
                                    ' on to the insert.
                                    Try
                                        Dim db_name As String = ""
                                        Dim db_collate As String = ""
                                        ' The database's collation is read so the character
                                        ' columns of #VT_TEMP use the same collation as the
                                        ' database.
                                        db_name = oConn.DefaultDatabase

                                        oCmd.CommandText = "SELECT convert(varchar(100),DATABASEPROPERTYEX('" + db_name + "','collation' )) AS COLLATION"
                                        db_collate = oCmd.Execute.Fields(0).Value.ToString
                                        ' Only IDTRSVIR and IDBATCH are filled by this method; the
                                        ' other columns exist in the table definition but stay
                                        ' null here.
                                        strSqlTemp = "CREATE TABLE " & VT_TEMP() & " ( IDTRSVIR numeric(16) not null" & _
                                            ", IDBATCH numeric(16) null" & _
                                            ", VPNAME char(8) COLLATE " & db_collate & " null  " & _
                                            ", STATUS smallint null" & _
                                            ", REPARTI smallint null" & _
                                            ", OP_DATE datetime null" & _
                                            ", VIR_TYPE smallint null" & _
                                            ", AMOUNT numeric(19,5) null" & _
                                            ", CURRENCY_AMOUNT char(3) COLLATE " & db_collate & " null" & _
                                            ", IDCAT NUMERIC(16) null" & _
                                            ", BANKEMET VARCHAR(8) COLLATE " & db_collate & " null" & _
                                            ", PAYEUR CHAR(8) COLLATE " & db_collate & " null" & _
                                            ", ACCT_FROM VARCHAR(50) COLLATE " & db_collate & " null" & _
                                            ", PAYE VARCHAR(35) COLLATE " & db_collate & " null" & _
                                            ", BENEF_NAME VARCHAR(35) COLLATE " & db_collate & " null" & _
                                            " )"

                                        oCmd.CommandText = strSqlTemp
                                        oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)

                                        ' Four indexes are created on the new table; the one on
                                        ' IDBATCH and IDTRSVIR matches the tag lookups made by the
                                        ' later subqueries.
                                        strSqlTemp = "create index FT_VTT_PAYEUR_ACCT on " & VT_TEMP() & " (PAYEUR,ACCT_FROM)"
                                        oCmd.CommandText = strSqlTemp
                                        oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)

                                        strSqlTemp = "create index FT_VTT_PAYE_ACCT on " & VT_TEMP() & " (PAYE,ACCT_FROM)"
                                        oCmd.CommandText = strSqlTemp
                                        oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)

                                        strSqlTemp = "create index FT_VTT_CURRENCY on " & VT_TEMP() & " (VPNAME,CURRENCY_AMOUNT)"
                                        oCmd.CommandText = strSqlTemp
                                        oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)

                                        strSqlTemp = "create index FT_VTT_IDTRSVIR_STATUS on " & VT_TEMP() & " (IDTRSVIR,STATUS)"
                                        oCmd.CommandText = strSqlTemp
                                        oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)

                                        strSqlTemp = "create index FT_VTT_IDBATCH_IDTRSVIR on " & VT_TEMP() & " (IDBATCH,IDTRSVIR)"
                                        oCmd.CommandText = strSqlTemp
                                        oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                                    Catch exp As Exception
                                    End Try
                                ElseIf Dsn_FiType = 3 Then
                                    ' Dsn_FiType 3 creates VT_TEMP as a TEMPORARY table only if it
                                    ' is absent. Dsn_FiType 2 creates nothing here and inserts
                                    ' into VT_TEMP as it stands.
                                    strSqlTemp = "CREATE TEMPORARY TABLE IF NOT EXISTS VT_TEMP (IDTRSVIR BIGINT UNSIGNED not null,IDBATCH BIGINT UNSIGNED null,VPNAME char(8) null,STATUS Smallint null,REPARTI Smallint null,OP_DATE TIMESTAMP null,VIR_TYPE Smallint null,AMOUNT Decimal(19,5) null,CURRENCY_AMOUNT char(3) null,IDCAT BIGINT UNSIGNED null,BANKEMET VARCHAR(8) null,PAYEUR CHAR(8) null,ACCT_FROM VARCHAR(50) null,PAYE VARCHAR(35) null,BENEF_NAME VARCHAR(35) null)"
                                    oCmd.CommandText = strSqlTemp
                                    oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                                End If
                                ' The tag is a random non-negative Integer below the generator's
                                ' own hash code masked to 31 bits; Next returns 0 when that bound
                                ' is 0. The later subqueries read back only rows carrying this
                                ' tag.
                                Dim vTmp As Integer = oRandom.Next(oRandom.GetHashCode And Integer.MaxValue)
                                strBatch = vTmp.ToString
                                strCompReq.Append("insert into ")
                                strCompReq.Append(VT_TEMP())
                                ' Copies the ids matched by strTmp, each tagged with strBatch,
                                ' before any of them is modified.
                                strCompReq.Append(" (IDTRSVIR, IDBATCH) SELECT VIR.IDTRSVIR," & strBatch & " FROM VIR WHERE ")
                                strCompReq.Append(strTmp)
                                oCmd.CommandText = strCompReq.ToString
                                oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                                strCompReq.Remove(0, strCompReq.Length)
                            End If

                            ' The date UPDATE uses exactly the strTmp condition that filled
                            ' VT_TEMP, so both see the same rows.
                            strCompReq.Append("UPDATE ")
                            strCompReq.Append(strTable)
                            strCompReq.Append(" SET ")
                            strCompReq.Append(strDateCpteMod.ToString())
                            ' The date change also moves STATUS 19 to 6 and leaves every other
                            ' status as it is.
                            strCompReq.Append(" , STATUS = CASE WHEN STATUS = 19 THEN 6 ELSE STATUS END ")
                            If Dsn_FiType <> 2 AndAlso String.Compare(p_strTypeTrans, "7") = 0 Then
                                strCompReq.Append(" FROM ORDERPAYDATA VIR ")
                            End If
                            strCompReq.Append(" WHERE ")
                            strCompReq.Append(strTmp)
                            oCmd.CommandText = strCompReq.ToString
                            oCmd.Execute(p, , ExecuteOptionEnum.adExecuteNoRecords)
                            strCompReq.Remove(0, strCompReq.Length)
                            ' lngNbTrnFateDate is the affected count of this single UPDATE.
                            lngNbTrnFateDate = CLng(p)

                            ' For changed non-type-7 rows, the cut-off recalculation and
                            ' m_ReactiveRm both get the VT_TEMP subquery for this tag, that is,
                            ' the rows as selected before the UPDATE.
                            If lngNbTrnFateDate <> 0 AndAlso String.Compare(p_strTypeTrans, "7") <> 0 Then
                                objCutOff._CalculDateExecutionEtValeurVirByWhere(oConn, " VIR.IDTRSVIR in (SELECT IDTRSVIR FROM " + VT_TEMP() + " where IDBATCH=" + strBatch + ") ", blnFirstrecord)

                                ' m_ReactiveRm runs after 19 became 6, so remises that no longer
                                ' hold a row at 19 get their last status back.
                                m_ReactiveRm(oCmd, " VIR.IDTRSVIR in (SELECT IDTRSVIR FROM " + VT_TEMP() + " where IDBATCH=" + strBatch + ") ")
                            End If
                            ' Cleared so strTmp is empty again before any later use.
                            strTmp.Remove(0, strTmp.Length)
                        End If

                        ' Account UPDATE. Its status list omits 19, it adds the old-account
                        ' filter, the MODIFIABLE_FLAGS and RP_OPT_CPTE conditions, and it does not
                        ' use the old-date filter.
                        If Not (strCpteModSQL.Length = 0) Then
                            strCompReq.Append("UPDATE ")
                            strCompReq.Append(strTable)
                            strCompReq.Append(" SET ")
                            strCompReq.Append(strCpteModSQL.ToString())
                            If Dsn_FiType <> 2 AndAlso String.Compare(p_strTypeTrans, "7") = 0 Then
                                strCompReq.Append(" FROM ORDERPAYDATA VIR ")
                            End If
                            strCompReq.Append(" WHERE VIR.VIR_TYPE = ")
                            strCompReq.Append(p_strTypeTrans)
                            strCompReq.Append("  and VIR.VPNAME = '")
                            strCompReq.Append(Entity_Name)
                            strCompReq.Append("' and VIR.IDTRSVIR in (")
                            strCompReq.Append(strModVirsRq)
                            strCompReq.Append(") ")
                            strCompReq.Append(strCpteSql.ToString)
                            ' Because the date UPDATE already ran, rows it moved from 19 to 6 are
                            ' outside this list and are not counted here.
                            strCompReq.Append(" and (VIR.STATUS <2 or VIR.STATUS = 3 or VIR.STATUS = 5 or VIR.STATUS = 7) ")
                            strCompReq.Append(strAcctFlag)
                            strCompReq.Append(strFieldAcct)
                            strCompReq.Append(strFilter)
                            If Not (strSql.Length = 0) Then
                                strCompReq.Append(" and VIR.IDTRSVIR not in (")
                                strCompReq.Append(strSql.ToString)
                                strCompReq.Append(")")
                            End If
                            oCmd.CommandText = strCompReq.ToString
                            oCmd.Execute(p, , ExecuteOptionEnum.adExecuteNoRecords)
                            strCompReq.Remove(0, strCompReq.Length)
                            lngNbTrnFateCpte = CLng(p)
                        End If

                        ' The report runs only when Gen_Rpt is set and something changed. Its
                        ' SELECT has no status or date filter and adds the flag conditions only
                        ' when the account UPDATE changed rows.
                        If (lngNbTrnFateCpte <> 0 Or lngNbTrnFateDate <> 0) AndAlso Gen_Rpt Then
                            ' The type-7 query returns seven columns from ORDERPAYDATA. The other
                            ' types join PROFIL_PAY to add PROFORMNAME and BANKEMET, which
                            ' m_GenRptMdf needs for m_UpdateStatus.
                            If String.Compare(p_strTypeTrans, "7") = 0 Then
                                strCompReq.Append(" SELECT IDTRSVIR,REFERENCE,AMOUNT,OP_DATE,ACCT_FROM,CURRENCY_AMOUNT,STATUS FROM ")
                                strCompReq.Append(strTable)
                                If Dsn_FiType <> 2 Then
                                    strCompReq.Append(" VIR ")
                                End If
                                strCompReq.Append(" WHERE VIR_TYPE = ")
                                strCompReq.Append(p_strTypeTrans)
                                strCompReq.Append("  and VIR.VPNAME = '")
                                strCompReq.Append(Entity_Name)
                                strCompReq.Append("' and VIR.IDTRSVIR in (")
                                strCompReq.Append(strModVirsRq)
                                strCompReq.Append(") ")
                                ' A non-zero Long counts as True, so the account conditions narrow
                                ' the report only when accounts were changed.
                                If lngNbTrnFateCpte Then
                                    strCompReq.Append(strAcctFlag)
                                    strCompReq.Append(strFieldAcct)
                                End If
                                strCompReq.Append(strFilter)
                                If Not (strSql.Length = 0) Then
                                    strCompReq.Append(" and VIR.IDTRSVIR not in (")
                                    strCompReq.Append(strSql.ToString)
                                    strCompReq.Append(")")
                                End If
                            Else
                                ' The join on IDPROFIL keeps only rows that have a PROFIL_PAY
                                ' entry, so only those rows are reported and get the bank check.
                                strCompReq.Append(" SELECT IDTRSVIR,REFERENCE,AMOUNT,OP_DATE,ACCT_FROM,CURRENCY_AMOUNT,STATUS,PROFORMNAME,BANKEMET FROM VIR,PROFIL_PAY ")
                                strCompReq.Append(" WHERE VIR.IDPROFIL = PROFIL_PAY.IDPROFIL AND VIR_TYPE = ")
                                strCompReq.Append(p_strTypeTrans)
                                strCompReq.Append("  and VIR.VPNAME = '")
                                strCompReq.Append(Entity_Name)
                                strCompReq.Append("' and VIR.IDTRSVIR in (")
                                strCompReq.Append(strModVirsRq)
                                strCompReq.Append(") ")
                                If lngNbTrnFateCpte Then
                                    strCompReq.Append(strAcctFlag)
                                    strCompReq.Append(strFieldAcct)
                                End If
                                strCompReq.Append(strFilter)
                                If Not (strSql.Length = 0) Then
                                    strCompReq.Append(" and VIR.IDTRSVIR not in (")
                                    strCompReq.Append(strSql.ToString)
                                    strCompReq.Append(")")
                                End If
                            End If
                            ' The report and any status resets made by m_UpdateStatus run on oCmd
                            ' inside the open transaction.
                            m_GenRptMdf(strCompReq.ToString, oCmd, strReturnXml, strProfilBankEmet, p_strTypeTrans)
                        End If
                    End If

                Else

                    ' Id-list path, chunked as in ImplAnnulTrn: each flush runs the date UPDATE,
                    ' the account UPDATE and the report for the ids of that chunk.
                    For i = 1 To vModVirs.GetLength(0) - 1
                        j = vModVirs(i).IndexOf("="c)
                        If strSql.Length = 0 Then

                            strSql.Append(vModVirs(i).Substring(j + 1, vModVirs(i).Length - 1 - j))

                        Else

                            strSql.Append(",")
                            strSql.Append(vModVirs(i).Substring(j + 1, vModVirs(i).Length - 1 - j))

                        End If

                        ' A chunk is flushed when the list passes 2500 characters or at the last
                        ' entry.
                        If strSql.Length > 2500 Or i = vModVirs.GetLength(0) - 1 Then

                            ' The date UPDATE runs only when a new date was given; its status
                            ' filter includes 19 as in the ALL path.
                            If Not (strDateCpteMod.Length = 0) Then

                                strCompReq.Append("UPDATE ")
                                strCompReq.Append(strTable)
                                strCompReq.Append(" SET ")
                                strCompReq.Append(strDateCpteMod.ToString())
                                strCompReq.Append(" , STATUS = CASE WHEN STATUS = 19 THEN 6 ELSE STATUS END ")

                                ' The condition is built in strTmp so the cut-off call can reuse
                                ' it; this path uses no temporary table and no NOT IN list.
                                strTmp.Append(" VIR.VIR_TYPE = ")
                                strTmp.Append(p_strTypeTrans)
                                strTmp.Append("  and VIR.VPNAME = '")
                                strTmp.Append(Entity_Name)
                                strTmp.Append("' and VIR.IDTRSVIR in (")
                                strTmp.Append(strSql.ToString)
                                strTmp.Append(") ")
                                strTmp.Append(strDateWhere.ToString)
                                strTmp.Append(" and (VIR.STATUS <2 or VIR.STATUS = 3 or VIR.STATUS = 5 or VIR.STATUS = 7 or VIR.STATUS = 19) ")
                                strTmp.Append(strFilter)

                                ' FROM ORDERPAYDATA VIR is added only for type 7 on backends other
                                ' than 2, as in ImplAnnulTrn.
                                If Dsn_FiType <> 2 AndAlso String.Compare(p_strTypeTrans, "7") = 0 Then
                                    strCompReq.Append(" FROM ORDERPAYDATA VIR ")
                                End If

                                strCompReq.Append(" WHERE ")
                                strCompReq.Append(strTmp)

                                oCmd.CommandText = strCompReq.ToString
                                oCmd.Execute(p, , ExecuteOptionEnum.adExecuteNoRecords)
                                strCompReq.Remove(0, strCompReq.Length)
                                ' Counts accumulate over chunks, so the test below uses the
                                ' running total: once a chunk has changed rows, later chunks also
                                ' run the cut-off call and m_ReactiveRm.
                                lngNbTrnFateDate += CLng(p)

                                If lngNbTrnFateDate <> 0 AndAlso String.Compare(p_strTypeTrans, "7") <> 0 Then
                                    ' The cut-off call gets the strTmp condition text, and
                                    ' m_ReactiveRm gets the chunk's id list.
                                    objCutOff._CalculDateExecutionEtValeurVirByWhere(oConn, strTmp.ToString(), blnFirstrecord)
                                    m_ReactiveRm(oCmd, " VIR.IDTRSVIR in (" & strSql.ToString & ")")
                                End If

                                ' strTmp is cleared per chunk, so each chunk's condition is built
                                ' from scratch.
                                strTmp.Remove(0, strTmp.Length)

                            End If

                            ' Same account UPDATE as the ALL path, limited to this chunk's ids and
                            ' without a NOT IN list.
                            If Not (strCpteModSQL.Length = 0) Then
                                strCompReq.Append("UPDATE ")
                                strCompReq.Append(strTable)
                                strCompReq.Append(" SET ")
                                strCompReq.Append(strCpteModSQL.ToString())
                                If Dsn_FiType <> 2 AndAlso String.Compare(p_strTypeTrans, "7") = 0 Then
                                    strCompReq.Append(" FROM ORDERPAYDATA VIR ")
                                End If
                                strCompReq.Append(" WHERE VIR.VIR_TYPE = ")
                                strCompReq.Append(p_strTypeTrans)
                                strCompReq.Append("  and VIR.VPNAME = '")
                                strCompReq.Append(Entity_Name)
                                strCompReq.Append("' and VIR.IDTRSVIR in (")
                                strCompReq.Append(strSql.ToString)
                                strCompReq.Append(") ")
                                strCompReq.Append(strCpteSql.ToString)
                                ' As in the ALL path, rows at 19 are not eligible for an account
                                ' change.
                                strCompReq.Append(" and (VIR.STATUS <2 or VIR.STATUS = 3 or VIR.STATUS = 5 or VIR.STATUS = 7) ")
                                strCompReq.Append(strAcctFlag)
                                strCompReq.Append(strFieldAcct)

                                strCompReq.Append(strFilter)

                                oCmd.CommandText = strCompReq.ToString
                                oCmd.Execute(p, , ExecuteOptionEnum.adExecuteNoRecords)
                                strCompReq.Remove(0, strCompReq.Length)

                                lngNbTrnFateCpte += CLng(p)
                            End If

                            ' The report also uses the running totals and selects this chunk's
                            ' ids, so each reported chunk adds its own <mdf> block.
                            If (lngNbTrnFateCpte <> 0 Or lngNbTrnFateDate <> 0) AndAlso Gen_Rpt Then
                                If String.Compare(p_strTypeTrans, "7") = 0 Then
                                    strCompReq.Append(" SELECT IDTRSVIR,REFERENCE,AMOUNT,OP_DATE,ACCT_FROM,CURRENCY_AMOUNT,STATUS FROM ")
                                    strCompReq.Append(strTable)
                                    If Dsn_FiType <> 2 Then
                                        strCompReq.Append(" VIR ")
                                    End If
                                    strCompReq.Append(" WHERE VIR.VIR_TYPE = ")
                                    strCompReq.Append(p_strTypeTrans)
                                    strCompReq.Append("  and VIR.VPNAME = '")
                                    strCompReq.Append(Entity_Name)
                                    strCompReq.Append("' and VIR.IDTRSVIR in (")
                                    strCompReq.Append(strSql.ToString)
                                    strCompReq.Append(") ")
                                    If lngNbTrnFateCpte Then
                                        strCompReq.Append(strAcctFlag)
                                        strCompReq.Append(strFieldAcct)
                                    End If
                                    strCompReq.Append(strFilter)
                                Else
                                    strCompReq.Append(" SELECT IDTRSVIR,REFERENCE,AMOUNT,OP_DATE,ACCT_FROM,CURRENCY_AMOUNT,STATUS,PROFORMNAME,BANKEMET FROM VIR,PROFIL_PAY ")
                                    strCompReq.Append(" WHERE VIR.IDPROFIL = PROFIL_PAY.IDPROFIL AND VIR.VIR_TYPE = ")
                                    strCompReq.Append(p_strTypeTrans)
                                    strCompReq.Append("  and VIR.VPNAME = '")
                                    strCompReq.Append(Entity_Name)
                                    strCompReq.Append("' and VIR.IDTRSVIR in (")
                                    strCompReq.Append(strSql.ToString)
                                    strCompReq.Append(") ")
                                    If lngNbTrnFateCpte Then
                                        strCompReq.Append(strAcctFlag)
                                        strCompReq.Append(strFieldAcct)
                                    End If
                                    strCompReq.Append(strFilter)
                                End If
                                ' m_GenRptMdf may reset statuses for non-type-7 rows when bankemet
                                ' is not "YES", within the same transaction.
                                m_GenRptMdf(strCompReq.ToString, oCmd, strReturnXml, strProfilBankEmet, p_strTypeTrans)
                            End If

                            ' Both builders are cleared so the next chunk starts with an empty
                            ' statement and an empty id list.
                            strCompReq.Remove(0, strCompReq.Length)
                            strSql.Remove(0, strSql.Length)

                        End If
                    Next

                End If

                ' Gen_Rpt decides whether counters are returned. Without it the result string is
                ' empty even after changes, and the counts reach the caller only through
                ' p_lngNbTrnMdf.
                If Gen_Rpt Then
                    strReturnXml.Append("<ndate>")
                    strReturnXml.Append(lngNbTrnFateDate.ToString)
                    strReturnXml.Append("</ndate>")
                    strReturnXml.Append("<nacct>")
                    strReturnXml.Append(lngNbTrnFateCpte.ToString)
                    strReturnXml.Append("</nacct>")

                    strReturnXml.Append("<idbatch>")
                    ' IDBATCH is echoed from the request as given.
                    strReturnXml.Append(p_objValues.Item("IDBATCH").ToString)
                    strReturnXml.Append("</idbatch>")

                End If

                ' The single commit covers the temporary-table fill, both updates, the cut-off
                ' calls, m_ReactiveRm and the report's status resets.
                oConn.CommitTrans()
                ' The total is account changes plus date changes, so a row changed by both counts
                ' twice.
                p_lngNbTrnMdf = lngNbTrnFateCpte + lngNbTrnFateDate
            End If
            oCmd = Nothing
            oConn.Close()
            oConn = Nothing
            strDateModSQL = Nothing
            strDateCpteMod = Nothing
            strCpteSql = Nothing
            strCpteModSQL = Nothing
            strSql = Nothing
            strCompReq = Nothing

            ImplMdfMasse = strReturnXml.ToString

        Catch ex As Exception

            strDateModSQL = Nothing
            strDateCpteMod = Nothing
            strCpteSql = Nothing
            strCpteModSQL = Nothing
            strSql = Nothing
            strCompReq = Nothing
            ' FreeDbContext gets the recordset, the command, the connection and iTrans; [15003] is
            ' raised after it with the usual WriteStackTrace rule.
            FreeDbContext(oRs, oCmd, oConn, iTrans)
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[15003]" + ex.Message + "<!--" + ex.StackTrace + "-->") ' version sans log fichier
            Else
                RaiseComException("[15003]" + ex.Message) ' version sans log fichier
            End If
        End Try

    End Function


    'Modification des remises en masse
    Public Function ImplMdfMasseRm(ByRef p_objValues As REQUESTDATA, ByVal p_lngIdBatch As Long, ByRef p_lngNbTrnMdf As Long) As String
        ' Mass modification of the VIR rows of batch p_lngIdBatch that are at STATUS 6: a new or
        ' shifted OP_DATE filtered by the old date, and/or a new MOTIF filtered by the old MOTIF,
        ' both narrowed by modmassfilterrm. It runs synchronously in one transaction, with no
        ' async hand-off and no id list. When Gen_Rpt is set, the per-IDREMISE <mdf> report is
        ' produced before any update, followed by <ndate>, <nmotif> and <idbatch>.
        Dim strDateWhere As New StringBuilder("", 1024)
        Dim vDate As String()
        Dim strDateModSQL As New StringBuilder("", 256)
        Dim strDateCpteMod As New StringBuilder("", 256)
        Dim strCpteSql As New StringBuilder("", 128)
        Dim strStatutSql As New StringBuilder("", 128)
        Dim strOldDate1 As String, strOldDate2 As String, strOldDate3 As String, strOldDate As String, strNewDate As String, strNewDate2 As String, strNewValueDate As String
        Dim strActiveMotif As String, strOldMotif As String, strNewStatus As String
        Dim oRs As ADODB.Recordset = Nothing
        Dim iTrans As Integer = 0

        Dim strCompReq As New StringBuilder("", 512)
        Dim strReturnXml As New StringBuilder("", 4096)
        Dim lngNbTrnFateDate As Long, lngNbTrnFateStat As Long
        Dim p As Object = Nothing
        Dim strFilter As String = ""
        Dim oConn As New ADODB.Connection
        Dim oCmd As New ADODB.Command
        Dim blnFirstrecord As Boolean = False
        ' The cut-off object is set up as in ImplMdfMasse and used only after a date update.
        Dim objCutOff As New CutOffTime
        Dim strTmp As New StringBuilder("", 512)
        ' Empty until the end; a failure raises instead of returning partial XML.
        ImplMdfMasseRm = ""

        Try
            objCutOff.EntityName = Entity_Name
            objCutOff.UserName = User_Name
            objCutOff.FullUserName = FullUser_Name
            objCutOff.Dsn_Fi = Dsn_Fi

            p_lngNbTrnMdf = 0

            strOldDate1 = ""
            strOldDate2 = ""
            strOldDate3 = ""
            strNewDate = ""
            strNewDate2 = ""

            strOldMotif = ""
            strNewStatus = ""

            ' InitCommand gets True here, unlike in ImplMdfMasse.
            InitCommand(oCmd, True)
            oConn.CursorLocation = 3
            ' Read uncommitted for Dsn_FiType 1, set before Open as in ImplMdfMasse.
            If Dsn_FiType = 1 Then
                oConn.IsolationLevel = IsolationLevelEnum.adXactReadUncommitted
            End If
            oConn.Open(Dsn_Fi)
            InitConnection(oConn)
            oCmd.ActiveConnection = oConn

            ' Request keys carry an "rm" suffix here but follow the same rules as in ImplMdfMasse;
            ' modmassfilterrm is pasted raw and must begin with its own connector.
            If p_objValues.Item("modmassfilterrm") IsNot Nothing Then
                strFilter = p_objValues.Item("modmassfilterrm").ToString()
            End If

            ' "1" gives a single day from od1rm; "2" gives a window from od2rm days back to od3rm
            ' days ahead.
            strOldDate = p_objValues.Item("olddaterm").ToString

            If String.Compare(strOldDate, "1") = 0 Then

                strOldDate1 = p_objValues.Item("od1rm").ToString.Trim

            ElseIf String.Compare(strOldDate, "2") = 0 Then

                strOldDate2 = p_objValues.Item("od2rm").ToString.Trim
                strOldDate3 = p_objValues.Item("od3rm").ToString.Trim

            End If

            strNewValueDate = p_objValues.Item("newdaterm").ToString

            If String.Compare(strNewValueDate, "1") = 0 Then

                strNewDate = p_objValues.Item("nd1rm").ToString.Trim

            ElseIf String.Compare(strNewValueDate, "2") = 0 Then

                strNewDate2 = p_objValues.Item("nd2rm").ToString.Trim

            End If

            ' activemotifrm = "1" enables the old-motif filter; newmotifrm, when non-empty, is the
            ' MOTIF to write.
            strActiveMotif = p_objValues.Item("activemotifrm").ToString
            If String.Compare(strActiveMotif, "1") = 0 Then
                strOldMotif = p_objValues.Item("oldmotifrm").ToString.Trim
            End If
            ' The new motif is read whatever activemotifrm says, so a MOTIF change can run without
            ' any old-motif filter.
            strNewStatus = p_objValues.Item("newmotifrm").ToString.Trim

            ' Same parsing and one-day half-open range as ImplMdfMasse, with the year last and the
            ' locale deciding month/day order.
            If String.Compare(strOldDate, "1") = 0 Then
                vDate = strOldDate1.Split("/"c)
                strDateModSQL.Append("{ts '")
                strDateModSQL.Append(vDate(2))
                strDateModSQL.Append("-")
                If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                    If vDate(0).Length = 1 Then
                        strDateModSQL.Append("0")
                    End If
                    strDateModSQL.Append(vDate(0))
                    strDateModSQL.Append("-")
                    If vDate(1).Length = 1 Then
                        strDateModSQL.Append("0")
                    End If
                    strDateModSQL.Append(vDate(1))
                Else
                    If vDate(1).Length = 1 Then
                        strDateModSQL.Append("0")
                    End If
                    strDateModSQL.Append(vDate(1))
                    strDateModSQL.Append("-")
                    If vDate(0).Length = 1 Then
                        strDateModSQL.Append("0")
                    End If
                    strDateModSQL.Append(vDate(0))
                End If
                strDateModSQL.Append(" 00:00:00'} ")
                strDateWhere.Append(" AND VIR.OP_DATE >= ")
                strDateWhere.Append(strDateModSQL)
                strDateWhere.Append(" AND VIR.OP_DATE < ")
                If Dsn_FiType = 2 Then
                    strDateWhere.Append(strDateModSQL.ToString)
                    strDateWhere.Append(" + 1 ")
                ElseIf Dsn_FiType = 3 Then
                    strDateWhere.Append("TIMESTAMPADD(day, 1, ")
                    strDateWhere.Append(strDateModSQL.ToString)
                    strDateWhere.Append(")")
                Else
                    strDateWhere.Append("DATEADD(day, 1, ")
                    strDateWhere.Append(strDateModSQL.ToString)
                    strDateWhere.Append(")")
                End If

                strDateModSQL.Remove(0, strDateModSQL.Length)

            ElseIf String.Compare(strOldDate, "2") = 0 Then

                ' Same relative window as ImplMdfMasse; both bounds are required, and Dsn_FiType 2
                ' counts from SYSDATE.
                If Not String.IsNullOrEmpty(strOldDate2) And Not String.IsNullOrEmpty(strOldDate3) Then
                    If Dsn_FiType = 2 Then

                        strDateWhere.Append("AND OP_DATE <= SYSDATE + ")
                        strDateWhere.Append(strOldDate3)
                        strDateWhere.Append(" AND OP_DATE >= SYSDATE - ")
                        strDateWhere.Append(strOldDate2)

                    ElseIf Dsn_FiType = 3 Then
                        strDateWhere.Append(" AND OP_DATE <= TIMESTAMPADD(day, ")
                        strDateWhere.Append(strOldDate3)
                        strDateWhere.Append(", CURRENT_DATE)")
                        strDateWhere.Append(" AND OP_DATE >= TIMESTAMPADD(day, -")
                        strDateWhere.Append(strOldDate2)
                        strDateWhere.Append(", CURRENT_DATE)")
                    Else

                        strDateWhere.Append(" AND OP_DATE <= DATEADD(day, ")
                        strDateWhere.Append(strOldDate3)
                        strDateWhere.Append(", convert(datetime,{fn concat({fn CURDATE()},' 00:00:00')},121))")
                        strDateWhere.Append(" AND OP_DATE >= DATEADD(day, -")
                        strDateWhere.Append(strOldDate2)
                        strDateWhere.Append(", convert(datetime,{fn concat({fn CURDATE()},' 00:00:00')},121))")

                    End If

                End If
            End If

            ' A new date sets both the SET fragment and blnFirstrecord for the cut-off call,
            ' exactly as in ImplMdfMasse.
            If Not String.IsNullOrEmpty(strNewDate) Or Not String.IsNullOrEmpty(strNewDate2) Then
                If String.Compare(strNewValueDate, "1") = 0 Then
                    vDate = strNewDate.Split("/"c)
                    strDateModSQL.Append("{ts '")
                    strDateModSQL.Append(vDate(2))
                    strDateModSQL.Append("-")
                    If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                        If vDate(0).Length = 1 Then
                            strDateModSQL.Append("0")
                        End If
                        strDateModSQL.Append(vDate(0))
                        strDateModSQL.Append("-")
                        If vDate(1).Length = 1 Then
                            strDateModSQL.Append("0")
                        End If
                        strDateModSQL.Append(vDate(1))
                    Else
                        If vDate(1).Length = 1 Then
                            strDateModSQL.Append("0")
                        End If
                        strDateModSQL.Append(vDate(1))
                        strDateModSQL.Append("-")
                        If vDate(0).Length = 1 Then
                            strDateModSQL.Append("0")
                        End If
                        strDateModSQL.Append(vDate(0))
                    End If
                    strDateModSQL.Append(" 00:00:00'} ")
                    strDateCpteMod.Append(" OP_DATE = ")
                    strDateCpteMod.Append(strDateModSQL.ToString)
                ElseIf strNewValueDate = "2" Then
                    If Dsn_FiType = 2 Then
                        strDateCpteMod.Append(" OP_DATE = OP_DATE + ")
                        strDateCpteMod.Append(strNewDate2)
                    ElseIf Dsn_FiType = 3 Then
                        strDateCpteMod.Append(" OP_DATE = TIMESTAMPADD(day, ")
                        strDateCpteMod.Append(strNewDate2)
                        strDateCpteMod.Append(", OP_DATE)")
                    Else
                        strDateCpteMod.Append(" OP_DATE = DATEADD(day, ")
                        strDateCpteMod.Append(strNewDate2)
                        strDateCpteMod.Append(", OP_DATE)")
                    End If
                End If

                ' blnFirstrecord is passed to the cut-off recalculation after the date UPDATE.
                blnFirstrecord = True
            End If


            ' The old-motif filter goes into strCpteSql, which here holds a MOTIF test, not an
            ' account test.
            If String.Compare(strActiveMotif, "1") = 0 Then
                strCpteSql.Append(" AND MOTIF = N'")
                strCpteSql.Append(strOldMotif.Replace("'", "''"))
                strCpteSql.Append("'")
            End If

            ' Quotes are doubled. An empty newmotifrm leaves strStatutSql empty, and no MOTIF
            ' update runs.
            If Not String.IsNullOrEmpty(strNewStatus) Then
                strStatutSql.Append(" MOTIF = N'")
                strStatutSql.Append(strNewStatus.Replace("'", "''"))
                strStatutSql.Append("'")
            End If

            ' The transaction covers the report query and both updates.
            iTrans = oConn.BeginTrans

            lngNbTrnFateDate = 0
            lngNbTrnFateStat = 0

            ' The report runs before the updates because its two halves filter on the old date and
            ' the old MOTIF, which the updates change. The first half groups the rows matching the
            ' date filter by remise, the second those matching the motif filter, and UNION removes
            ' identical (IDREMISE, LIB_REMISE, CN) rows. With no date filter, the first half
            ' counts every STATUS 6 row of the batch.
            If Gen_Rpt Then
                strCompReq.Append(" SELECT VIR.IDREMISE,REMISE.LIB_REMISE,COUNT(*) AS CN FROM VIR,REMISE ")
                strCompReq.Append(" WHERE VIR.IDREMISE = REMISE.IDREMISE AND VIR.VPNAME = '")
                strCompReq.Append(Entity_Name)
                strCompReq.Append("' ")
                strCompReq.Append(strDateWhere.ToString)
                strCompReq.Append(" and VIR.STATUS = 6 ")
                strCompReq.Append(strFilter)
                strCompReq.Append(" and VIR.IDBATCH = ")
                strCompReq.Append(p_lngIdBatch.ToString)
                ' Both halves group by remise id and label, so m_GenRptMdfRm gets one row per
                ' remise per distinct count.
                strCompReq.Append(" GROUP BY VIR.IDREMISE,REMISE.LIB_REMISE UNION ")
                strCompReq.Append(" SELECT VIR.IDREMISE,REMISE.LIB_REMISE,COUNT(*) AS CN FROM VIR,REMISE ")
                strCompReq.Append(" WHERE VIR.IDREMISE = REMISE.IDREMISE AND VIR.VPNAME = '")
                strCompReq.Append(Entity_Name)
                strCompReq.Append("' ")
                strCompReq.Append(strCpteSql.ToString)
                strCompReq.Append(" and VIR.STATUS = 6 ")
                strCompReq.Append(strFilter)
                strCompReq.Append(" and VIR.IDBATCH = ")
                strCompReq.Append(p_lngIdBatch.ToString)
                strCompReq.Append(" GROUP BY VIR.IDREMISE,REMISE.LIB_REMISE")

                ' The report query runs on oCmd inside the open transaction and appends one <mdf>
                ' block.
                m_GenRptMdfRm(strCompReq.ToString, oCmd, strReturnXml)
                strCompReq.Remove(0, strCompReq.Length)
            End If

            ' Date UPDATE on the STATUS 6 rows of the batch; unlike ImplMdfMasse, STATUS itself is
            ' not changed.
            If Not (strDateCpteMod.Length = 0) Then
                strCompReq.Append("UPDATE VIR SET ")
                strCompReq.Append(strDateCpteMod.ToString())

                strTmp.Append(" VIR.VPNAME = '")
                strTmp.Append(Entity_Name)
                strTmp.Append("' ")
                strTmp.Append(strDateWhere.ToString)
                ' Only STATUS 6 rows are eligible, so rows in any other status keep their date.
                strTmp.Append(" and VIR.STATUS = 6 ")
                strTmp.Append(strFilter)
                strTmp.Append(" and VIR.IDBATCH = ")
                strTmp.Append(p_lngIdBatch.ToString)

                strCompReq.Append(" WHERE ")
                strCompReq.Append(strTmp)

                oCmd.CommandText = strCompReq.ToString
                oCmd.Execute(p, , ExecuteOptionEnum.adExecuteNoRecords)
                strCompReq.Remove(0, strCompReq.Length)
                lngNbTrnFateDate = CLng(p)

                ' The cut-off recalculation runs on the strTmp condition after the UPDATE, when at
                ' least one row changed.
                If lngNbTrnFateDate Then
                    objCutOff._CalculDateExecutionEtValeurVirByWhere(oConn, strTmp.ToString(), blnFirstrecord)
                End If
                strTmp.Remove(0, strTmp.Length)
            End If

            ' The MOTIF UPDATE is narrowed by the old-motif filter, if any. It runs after the date
            ' update, so a row can be changed by both.
            If Not (strStatutSql.Length = 0) Then
                strCompReq.Append("UPDATE VIR SET ")
                strCompReq.Append(strStatutSql.ToString())
                strCompReq.Append(" WHERE VIR.VPNAME = '")
                strCompReq.Append(Entity_Name)
                strCompReq.Append("' ")
                strCompReq.Append(strCpteSql.ToString)
                strCompReq.Append(" and VIR.STATUS = 6 ")
                strCompReq.Append(strFilter)
                strCompReq.Append(" and VIR.IDBATCH = ")
                strCompReq.Append(p_lngIdBatch.ToString)

                oCmd.CommandText = strCompReq.ToString
                oCmd.Execute(p, , ExecuteOptionEnum.adExecuteNoRecords)
                strCompReq.Remove(0, strCompReq.Length)

                lngNbTrnFateStat = CLng(p)

            End If

            ' The counters are returned only with Gen_Rpt, as in ImplMdfMasse.
            If Gen_Rpt Then

                strReturnXml.Append("<ndate>")
                strReturnXml.Append(lngNbTrnFateDate.ToString)
                strReturnXml.Append("</ndate>")
                strReturnXml.Append("<nmotif>")
                strReturnXml.Append(lngNbTrnFateStat.ToString)
                strReturnXml.Append("</nmotif>")

                strReturnXml.Append("<idbatch>")
                strReturnXml.Append(p_lngIdBatch.ToString)
                strReturnXml.Append("</idbatch>")

            End If

            ' One commit for the report, the date update, the cut-off recalculation and the MOTIF
            ' update.
            oConn.CommitTrans()
            ' The sum of both counts; a row changed twice counts twice.
            p_lngNbTrnMdf = lngNbTrnFateStat + lngNbTrnFateDate
            oCmd = Nothing
            oConn.Close()
            oConn = Nothing
            strDateModSQL = Nothing
            strDateCpteMod = Nothing
            strCpteSql = Nothing
            strStatutSql = Nothing
            strCompReq = Nothing
            ImplMdfMasseRm = strReturnXml.ToString

        Catch ex As Exception
            strDateModSQL = Nothing
            strDateCpteMod = Nothing
            strCpteSql = Nothing
            strStatutSql = Nothing
            strCompReq = Nothing
            ' FreeDbContext receives iTrans, which is 0 if the failure came before BeginTrans;
            ' [15005] is raised afterwards.
            FreeDbContext(oRs, oCmd, oConn, iTrans)
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[15005]" + ex.Message + "<!--" + ex.StackTrace + "-->") ' version sans log fichier
            Else
                RaiseComException("[15005]" + ex.Message) ' version sans log fichier
            End If
        End Try
    End Function

    ''' <summary>
    ''' Updates one VIR row, identified by p_lngIdVir, from request keys of the form "COLUMN (s)"
    ''' for a Unicode string or "COLUMN (d)" for a date. If a row changed, it reads the row back and
    ''' writes a STATUS_VIR history row with IDCAUSE 2. With p_iTypeMod = 0, a MOTIF change requires
    ''' STATUS &lt;&gt; 8 and an OP_DATE change requires STATUS &lt; 6. Returns True on success;
    ''' failures raise [15008].
    ''' </summary>
    Public Function ImplMdfValTrn(ByRef p_objValues As REQUESTDATA, ByVal p_lngIdVir As Long, Optional ByVal p_iTypeMod As Short = 0) As Boolean
        Dim oConn As New ADODB.Connection
        Dim oCmd As New ADODB.Command
        Dim strSQL As New StringBuilder("", 512)
        Dim strWhereSQL As New StringBuilder("", 256)
        Dim en As IEnumerator
        Dim vKey As String()
        Dim vDate As String()
        Dim iTrans As Integer = 0
        Dim oRs As ADODB.Recordset = Nothing
        Dim oLngAffect As Object = Nothing

        ImplMdfValTrn = False

        Try
            ' Same connection setup as the bulk methods, but the transaction starts at once
            ' because there is no async test.
            InitCommand(oCmd, True)
            oConn.CursorLocation = 3
            oConn.Open(Dsn_Fi)
            InitConnection(oConn)
            oCmd.ActiveConnection = oConn

            ' The transaction covers the UPDATE and the history insert.
            iTrans = oConn.BeginTrans

            strSQL.Append("UPDATE VIR SET ")


            ' Every key is split on spaces and its second part decides the kind. Keys with other
            ' suffixes are skipped, but each key needs at least one space for vKey(1) to exist.
            en = p_objValues.Keys.GetEnumerator()
            While en.MoveNext()

                ' The first part of the key is used as the column name exactly as given.
                vKey = en.Current.ToString().Split(" "c)
                ' "(s)" columns are written as N'...' Unicode literals.
                If String.Compare(vKey(1), "(s)") = 0 Then
                    If Not strSQL.ToString.EndsWith("SET ") Then strSQL.Append(",")
                    strSQL.Append(vKey(0))
                    strSQL.Append("=")
                    strSQL.Append("N'")
                    ' A Nothing value writes N'', an empty string; quotes in other values are
                    ' doubled.
                    If Not p_objValues.Item(en.Current) Is Nothing Then
                        strSQL.Append(p_objValues.Item(en.Current).ToString.Replace("'", "''"))
                    End If
                    strSQL.Append("'")
                    ' The guards accumulate in strWhereSQL and are appended after the id test, so
                    ' an edit of a row outside the allowed statuses changes nothing and writes no
                    ' history.
                    If p_iTypeMod = 0 Then
                        If String.Compare(vKey(0), "MOTIF") = 0 Then
                            strWhereSQL.Append(" AND STATUS <> 8 ")
                        End If
                    End If
                ElseIf String.Compare(vKey(1), "(d)") = 0 Then
                    ' The first column follows "SET " directly and later ones get a leading comma.
                    ' For example, keys "MOTIF (s)" and "OP_DATE (d)" give SET
                    ' MOTIF=N'...',OP_DATE={ts '...'}.
                    If Not strSQL.ToString.EndsWith("SET ") Then strSQL.Append(",")
                    strSQL.Append(vKey(0))
                    strSQL.Append("=")
                    ' Date parts are parsed as in ImplMdfMasse: year last, with the thread locale
                    ' deciding the month/day order.
                    vDate = p_objValues.Item(en.Current).ToString.Split("/"c)
                    strSQL.Append("{ts '")
                    strSQL.Append(vDate(2))
                    strSQL.Append("-")
                    If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                        If vDate(0).Length = 1 Then
                            strSQL.Append("0")
                        End If
                        strSQL.Append(vDate(0))
                        strSQL.Append("-")
                        If vDate(1).Length = 1 Then
                            strSQL.Append("0")
                        End If
                        strSQL.Append(vDate(1))
                    Else
                        If vDate(1).Length = 1 Then
                            strSQL.Append("0")
                        End If
                        strSQL.Append(vDate(1))
                        strSQL.Append("-")
                        If vDate(0).Length = 1 Then
                            strSQL.Append("0")
                        End If
                        strSQL.Append(vDate(0))
                    End If
                    strSQL.Append(" 00:00:00'} ")
                    ' p_iTypeMod other than 0 drops both guards, so MOTIF and OP_DATE can be
                    ' changed in any status.
                    If p_iTypeMod = 0 Then
                        If String.Compare(vKey(0), "OP_DATE") = 0 Then
                            strWhereSQL.Append(" AND STATUS < 6 ")
                        End If
                    End If
                End If
            End While

            ' The row is addressed by entity and id, so the same id under another entity is never
            ' changed.
            strSQL.Append(" WHERE ")
            strSQL.Append("VPNAME = '")
            strSQL.Append(Entity_Name)
            strSQL.Append("' AND ")
            strSQL.Append(" IDTRSVIR = ")
            strSQL.Append(p_lngIdVir.ToString)
            strSQL.Append(strWhereSQL.ToString)
            oCmd.CommandText = strSQL.ToString
            ' oLngAffect receives the affected-row count used to decide whether to write history.
            oCmd.Execute(oLngAffect, , ExecuteOptionEnum.adExecuteNoRecords)
            strSQL.Remove(0, strSQL.Length)

            ' No row changed, because of a wrong id or a failed status guard, means no history
            ' insert; the method still commits and returns True.
            If CLng(oLngAffect) > 0 Then
                ' The row is read after the UPDATE, so the history row records the new values.
                strSQL.Append("select OP_DATE,STATUS,ACCT_FROM,AMOUNT,CURRENCY_AMOUNT FROM VIR ")
                strSQL.Append(" WHERE ")
                strSQL.Append("VPNAME = '")
                strSQL.Append(Entity_Name)
                strSQL.Append("' AND ")
                strSQL.Append(" IDTRSVIR = ")
                strSQL.Append(p_lngIdVir.ToString)

                oCmd.CommandText = strSQL.ToString
                oRs = oCmd.Execute
                strSQL.Remove(0, strSQL.Length)
                ' The history insert is built only when the row is found.
                If Not oRs.EOF Then
                    ' IDCAUSE 2 is fixed for every history row written by this method.
                    strSQL.Append("INSERT INTO STATUS_VIR (IDCAUSE,IDTRSVIR,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME,ACCT_FROM,AMOUNT,CURRENCY_AMOUNT,OP_DATE) ")
                    strSQL.Append("values (2,")
                    strSQL.Append(p_lngIdVir.ToString)
                    strSQL.Append(",")
                    strSQL.Append(oRs.Fields("STATUS").Value.ToString)
                    strSQL.Append(",")
                    strSQL.Append("{fn now()}")
                    strSQL.Append(",'")
                    strSQL.Append(User_Name)
                    strSQL.Append("',N'")
                    strSQL.Append(FullUser_Name.Replace("'", "''"))
                    strSQL.Append("',N'")
                    strSQL.Append(oRs.Fields("ACCT_FROM").Value.ToString)
                    strSQL.Append("',")
                    ' AmountToSql converts the amount text into its SQL form.
                    strSQL.Append(AmountToSql(oRs.Fields("AMOUNT").Value.ToString))
                    strSQL.Append(",N'")
                    strSQL.Append(oRs.Fields("CURRENCY_AMOUNT").Value.ToString)
                    strSQL.Append("',")
                    ' The date is formatted with the invariant culture as an ODBC literal such as
                    ' {ts 'YYYY-MM-DD hh:mm:ss'}; \t, \s and \' escape those characters in the
                    ' format string.
                    strSQL.Append(CDate(oRs.Fields("OP_DATE").Value).ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo))

                    strSQL.Append(")")
                End If
                oRs = Nothing
                oCmd.CommandText = strSQL.ToString

                oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
            End If
            ' The commit covers the UPDATE and the history insert together.
            oConn.CommitTrans()
            oCmd = Nothing
            oConn.Close()
            oConn = Nothing
            strSQL = Nothing
            strWhereSQL = Nothing
            ImplMdfValTrn = True

        Catch ex As Exception
            strSQL = Nothing
            strWhereSQL = Nothing
            ' FreeDbContext gets the recordset, the command, the connection and iTrans before
            ' [15008] is raised.
            FreeDbContext(oRs, oCmd, oConn, iTrans)
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[15008]" + ex.Message + "<!--" + ex.StackTrace + "-->") ' version sans log fichier
            Else
                RaiseComException("[15008]" + ex.Message) ' version sans log fichier
            End If
        End Try

    End Function

    ''' <summary>
    ''' Lists, one page at a time, the type-7 rows of ORDERPAYDATA that may still be modified
    ''' (STATUS below 2 or 3, 5, 7). The returned XML holds a &lt;values&gt; block echoing the
    ''' selection inputs, with the id query base64-encoded in &lt;nb_ref_rq&gt;, then the output of
    ''' GetPagination, then a &lt;lstmdf&gt; block with one &lt;row&gt; per transaction. Any other
    ''' type returns an empty string without touching the database.
    ''' </summary>
    Public Function ImplListPayToBeMdf(ByVal p_strVirType As String, ByRef p_objValues As REQUESTDATA) As String
        Dim strDepartVirs As New StringBuilder("", 2048)
        Dim strSqlNbElmnt As New StringBuilder("", 1024)
        Dim strSqlModReq As New StringBuilder("", 1024)
        Dim strSqlVirs As New StringBuilder("", 1024)
        Dim strSqlVirsNew As New StringBuilder("", 1024)
        Dim oConn As New ADODB.Connection
        Dim oCmd As New ADODB.Command
        Dim oRs As ADODB.Recordset = Nothing
        Dim vVirs As System.Array
        Dim i As Integer, iVal As Integer, strFilter As String = ""

        ImplListPayToBeMdf = ""

        Try
            ' Only type "7" is handled; other types fall through to the empty result.
            If String.Compare(p_strVirType, "7") = 0 Then

                InitCommand(oCmd, True)
                oConn.CursorLocation = 3
                oConn.Open(Dsn_Fi)
                InitConnection(oConn)
                oCmd.ActiveConnection = oConn

                ' GESTION_REGLE.MODSUP for the entity decides visibility: 0 restricts the list to
                ' rows whose VUNAME is the current user, and a missing row counts as 1, meaning no
                ' restriction.
                strSqlModReq.Append("select MODSUP from GESTION_REGLE where VPNAME='")
                strSqlModReq.Append(Entity_Name)
                strSqlModReq.Append("'")

                oCmd.CommandText = strSqlModReq.ToString

                oRs = oCmd.Execute

                ' Only the first GESTION_REGLE row for the entity is read.
                If Not oRs.EOF Then
                    iVal = CInt(oRs.Fields("MODSUP").Value)
                Else
                    iVal = 1
                End If

                ' The user filter is appended to the count, the listing and the id query alike, so
                ' all three agree.
                If iVal = 0 Then
                    strFilter = " AND VIR.VUNAME = '" & User_Name & "'"
                End If

                oRs.Close()
                oRs = Nothing

                ' The request's WHERE value is pasted right after the FROM list, so it must start
                ' with WHERE and carry the join conditions. IDBATCH is pasted between " and " and
                ' " VIR.VIR_TYPE", so it must be empty or end with its own connector.
                strSqlNbElmnt.Append("select count(*) as NUMELMNT from CAT_TRANS_PAY,CPTE,ORDERPAYDATA VIR ")
                strSqlNbElmnt.Append(p_objValues.Item("WHERE").ToString)
                strSqlNbElmnt.Append(" and ")
                strSqlNbElmnt.Append(p_objValues.Item("IDBATCH").ToString)
                strSqlNbElmnt.Append(" VIR.VIR_TYPE= ")
                strSqlNbElmnt.Append(p_strVirType)
                strSqlNbElmnt.Append(" and (VIR.STATUS <2 or VIR.STATUS = 3 or VIR.STATUS = 5 or VIR.STATUS = 7) and VIR.VPNAME='")
                strSqlNbElmnt.Append(Entity_Name)
                strSqlNbElmnt.Append("'")
                strSqlNbElmnt.Append(strFilter)

                ' The twelve fixed columns are read by position below: 0 id, 1 reference, 2
                ' status, 3 source, 4 full user name, 5 account, 6 payee, 7 amount, 8 currency, 9
                ' operation date, 10 cause, 11 record date.
                strSqlVirs.Append("select VIR.IDTRSVIR,VIR.REFERENCE,VIR.STATUS,VIR.SOURCE,VIR.FULLVUNAME,VIR.ACCT_FROM,VIR.PAYE,VIR.AMOUNT,VIR.CURRENCY_AMOUNT,VIR.OP_DATE,VIR.CAUSE,VIR.REC_DATE,")
                strSqlVirs.Append(GetFieldBenefInfo("PAYE"))
                strSqlVirs.Append(" from CAT_TRANS_PAY,CPTE,ORDERPAYDATA VIR")
                ' GetFieldBenefInfo and GetLeftOuterJoinBenefInfo add the extra columns and the
                ' join after the fixed columns; GetXmlBenefInfo later gets the row array and
                ' index.
                strSqlVirs.Append(GetLeftOuterJoinBenefInfo("PAYE", CP_Type))
                strSqlVirs.Append(p_objValues.Item("WHERE").ToString)
                strSqlVirs.Append(" and ")
                strSqlVirs.Append(p_objValues.Item("IDBATCH").ToString)
                strSqlVirs.Append(" VIR.VIR_TYPE = ")
                strSqlVirs.Append(p_strVirType)
                strSqlVirs.Append(" and (VIR.STATUS <2 or VIR.STATUS = 3 or VIR.STATUS = 5 or VIR.STATUS = 7) and VIR.VPNAME='")
                strSqlVirs.Append(Entity_Name)
                strSqlVirs.Append("'")
                strSqlVirs.Append(strFilter)
                ' The ordering fixes page contents, because paging below skips rows of this
                ' ordered result.
                strSqlVirs.Append(" order by VIR.OP_DATE ASC,VIR.ACCT_FROM ASC,VIR.CURRENCY_AMOUNT ASC,VIR.AMOUNT ASC,VIR.PAYE ASC")

                ' NB_REF, NB_REF_RMV and NB_REF_ALL are echoed in CDATA under lowercase tags;
                ' their uppercase names are the request keys read by the bulk action methods.
                strDepartVirs.Append("<values>")
                strDepartVirs.Append("<nb_ref><![CDATA[")
                strDepartVirs.Append(p_objValues.Item("NB_REF"))
                strDepartVirs.Append("]]></nb_ref>")
                strDepartVirs.Append("<nb_ref_rmv><![CDATA[")
                strDepartVirs.Append(p_objValues.Item("NB_REF_RMV"))
                strDepartVirs.Append("]]></nb_ref_rmv>")
                strDepartVirs.Append("<nb_ref_all><![CDATA[")
                strDepartVirs.Append(p_objValues.Item("NB_REF_ALL"))
                strDepartVirs.Append("]]></nb_ref_all>")

                ' The idbatch and filter values are echoed as received.
                strDepartVirs.Append("<idbatch>")
                strDepartVirs.Append(p_objValues.Item("idbatch"))
                strDepartVirs.Append("</idbatch>")
                strDepartVirs.Append("<filter><![CDATA[")
                strDepartVirs.Append(p_objValues.Item("filter"))
                strDepartVirs.Append("]]></filter>")

                ' The id query is the only part of <values> built here rather than echoed.
                strDepartVirs.Append("<nb_ref_rq><![CDATA[")
                ' The id-only query repeats the listing filter without paging or ordering, so it
                ' selects every listed row, not just the current page.
                strSqlVirsNew.Append("select VIR.IDTRSVIR ")
                strSqlVirsNew.Append(" from CAT_TRANS_PAY,CPTE,ORDERPAYDATA VIR")
                strSqlVirsNew.Append(p_objValues.Item("WHERE").ToString)
                strSqlVirsNew.Append(" and ")
                strSqlVirsNew.Append(p_objValues.Item("IDBATCH").ToString)
                strSqlVirsNew.Append(" VIR.VIR_TYPE = ")
                strSqlVirsNew.Append(p_strVirType)

                strSqlVirsNew.Append(" and (VIR.STATUS <2 or VIR.STATUS = 3 or VIR.STATUS = 5 or VIR.STATUS = 7) and VIR.VPNAME='")
                strSqlVirsNew.Append(Entity_Name)
                strSqlVirsNew.Append("'")
                strSqlVirsNew.Append(strFilter)

                ' The query goes out base64-encoded through TxtToBase64, so its quotes and
                ' brackets survive inside CDATA.
                strDepartVirs.Append(TxtToBase64(strSqlVirsNew.ToString))
                strDepartVirs.Append("]]></nb_ref_rq>")
                strDepartVirs.Append("</values>")

                ' GetPagination receives the page, the page size and the count query, which it
                ' runs through oCmd.
                strDepartVirs.Append(GetPagination(p_objValues.Item("CURRENTPAGE").ToString, p_objValues.Item("PAGESIZE").ToString, strSqlNbElmnt.ToString, oCmd, ""))

                oCmd.CommandText = strSqlVirs.ToString
                strSqlVirs.Remove(0, strSqlVirs.Length)
                oRs = oCmd.Execute
                ' The list element carries the type as its i attribute.
                strDepartVirs.Append("<lstmdf i=""")
                strDepartVirs.Append(p_strVirType)
                strDepartVirs.Append(""">")
                If Not oRs.EOF Then
                    ' An empty CURRENTPAGE means the first page.
                    If Not String.IsNullOrEmpty(p_objValues.Item("CURRENTPAGE").ToString) Then
                        ' Move skips (page - 1) × size rows from the first one; for example, page
                        ' 3 with size 20 skips 40 rows, and GetRows then reads up to 20. A page
                        ' past the end gives an empty 0 × 0 array and no rows.
                        oRs.Move((CInt(p_objValues.Item("CURRENTPAGE").ToString) - 1) * CInt(p_objValues.Item("PAGESIZE").ToString))
                        If Not oRs.EOF Then
                            ' GetRows(n) reads at most n rows, fewer on the last page.
                            vVirs = oRs.GetRows(CInt(p_objValues.Item("PAGESIZE").ToString))
                        Else
                            ' The empty array keeps the loop below valid: GetLength(1) is 0, so no
                            ' <row> is written.
                            vVirs = Array.CreateInstance(GetType(String), 0, 0)
                        End If
                    Else
                        ' Without a page number the first PAGESIZE rows are read.
                        vVirs = oRs.GetRows(CInt(p_objValues.Item("PAGESIZE").ToString))
                    End If
                    oRs.Close()
                    oRs = Nothing
                    For i = 0 To vVirs.GetLength(1) - 1
                        strDepartVirs.Append("<row>")
                        strDepartVirs.Append("<idtrsvir>")
                        strDepartVirs.Append(vVirs.GetValue(0, i).ToString)
                        strDepartVirs.Append("</idtrsvir>")
                        strDepartVirs.Append("<reference><![CDATA[")
                        strDepartVirs.Append(vVirs.GetValue(1, i).ToString)
                        strDepartVirs.Append("]]></reference>")
                        strDepartVirs.Append("<status>")
                        strDepartVirs.Append(vVirs.GetValue(2, i).ToString)
                        strDepartVirs.Append("</status>")
                        strDepartVirs.Append("<source>")
                        strDepartVirs.Append(vVirs.GetValue(3, i).ToString)
                        strDepartVirs.Append("</source>")
                        strDepartVirs.Append("<fullvuname><![CDATA[")
                        strDepartVirs.Append(vVirs.GetValue(4, i).ToString)
                        strDepartVirs.Append("]]></fullvuname>")
                        strDepartVirs.Append("<acct_from>")
                        strDepartVirs.Append(vVirs.GetValue(5, i).ToString)
                        strDepartVirs.Append("</acct_from>")
                        strDepartVirs.Append("<paye><![CDATA[")
                        strDepartVirs.Append(vVirs.GetValue(6, i).ToString)
                        strDepartVirs.Append("]]></paye>")
                        strDepartVirs.Append("<amount>")
                        ' The amount goes through AmountToDbl, is rounded to 3 decimals, and is
                        ' then formatted by FormatISOAmount for the currency in column 8.
                        strDepartVirs.Append(FormatISOAmount(vVirs.GetValue(8, i).ToString, Math.Round(AmountToDbl(vVirs.GetValue(7, i).ToString), 3)))
                        strDepartVirs.Append("</amount>")
                        strDepartVirs.Append("<currency_amount>")
                        strDepartVirs.Append(vVirs.GetValue(8, i).ToString)
                        strDepartVirs.Append("</currency_amount>")
                        strDepartVirs.Append("<op_date>")
                        ' Month-first order for the US English thread locale, day-first otherwise.
                        If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                            strDepartVirs.Append(CDate(vVirs.GetValue(9, i)).ToString("MM/dd/yyyy"))
                        Else
                            strDepartVirs.Append(CDate(vVirs.GetValue(9, i)).ToString("dd/MM/yyyy"))
                        End If
                        strDepartVirs.Append("</op_date>")
                        strDepartVirs.Append("<cause><![CDATA[")
                        strDepartVirs.Append(vVirs.GetValue(10, i).ToString)
                        strDepartVirs.Append("]]></cause>")
                        strDepartVirs.Append("<recdate>")
                        strDepartVirs.Append(vVirs.GetValue(11, i).ToString)
                        strDepartVirs.Append("</recdate>")
                        ' The extra beneficiary columns of this row are rendered by
                        ' GetXmlBenefInfo after the fixed ones.
                        strDepartVirs.Append(Me.GetXmlBenefInfo(vVirs, i))
                        strDepartVirs.Append("</row>")
                    Next
                Else
                    ' With no rows, an empty <lstmdf> element is still returned after the
                    ' pagination block.
                    oRs.Close()
                    oRs = Nothing
                End If
                strDepartVirs.Append("</lstmdf>")
                oCmd = Nothing
                oConn.Close()
                oConn = Nothing

                strSqlNbElmnt = Nothing
                strSqlVirs = Nothing

                ImplListPayToBeMdf = strDepartVirs.ToString
            End If

        Catch ex As Exception
            ' On error the objects are released without FreeDbContext, since this method opens no
            ' transaction, and [15009] is raised.
            strSqlNbElmnt = Nothing
            strSqlVirs = Nothing
            If Not oRs Is Nothing Then
                oRs = Nothing
            End If
            If Not oCmd Is Nothing Then
                oCmd = Nothing
            End If
            If Not oConn Is Nothing Then
                oConn = Nothing
            End If
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[15009]" + ex.Message + "<!--" + ex.StackTrace + "-->") ' version sans log fichier
            Else
                RaiseComException("[15009]" + ex.Message) ' version sans log fichier
            End If
        End Try
    End Function


    ''' <summary>
    ''' The same paged listing as ImplListPayToBeMdf, for type-7 rows at STATUS 1, in a
    ''' &lt;lstval&gt; block. The request's WHERE value is placed inside IDTRSVIR IN (...), so here
    ''' it must be an id list or a subquery rather than a WHERE clause.
    ''' </summary>
    Public Function ImplListPayToBeVal(ByVal p_strVirType As String, ByRef p_objValues As REQUESTDATA) As String
        Dim strDepartVirs As New StringBuilder("", 2048)
        Dim strSqlNbElmnt As New StringBuilder("", 1024)
        Dim strSqlModReq As New StringBuilder("", 1024)
        Dim strSqlVirs As New StringBuilder("", 1024)
        Dim strSqlVirsNew As New StringBuilder("", 1024)
        Dim oConn As New ADODB.Connection
        Dim oCmd As New ADODB.Command
        Dim oRs As ADODB.Recordset = Nothing
        Dim vVirs As System.Array
        Dim i As Integer, iVal As Integer, strFilter As String = ""

        ImplListPayToBeVal = ""

        Try
            ' Only type "7" is handled; other types return an empty string without opening a
            ' connection.
            If String.Compare(p_strVirType, "7") = 0 Then

                InitCommand(oCmd, True)
                oConn.CursorLocation = 3
                oConn.Open(Dsn_Fi)
                InitConnection(oConn)
                oCmd.ActiveConnection = oConn

                ' GESTION_REGLE.VALID for the entity: 0 hides rows whose VUNAME is the current
                ' user, and a missing row counts as 1, meaning no restriction.
                strSqlModReq.Append("select VALID from GESTION_REGLE where VPNAME='")
                strSqlModReq.Append(Entity_Name)
                strSqlModReq.Append("'")

                oCmd.CommandText = strSqlModReq.ToString

                oRs = oCmd.Execute

                If Not oRs.EOF Then
                    iVal = CInt(oRs.Fields("VALID").Value)
                Else
                    iVal = 1
                End If

                ' The filter excludes the creator's own rows from the count, the listing and the
                ' id query alike.
                If iVal = 0 Then
                    strFilter = " AND VIR.VUNAME <> '" & User_Name & "'"
                End If

                oRs.Close()
                oRs = Nothing

                ' The count query has the same filters as the listing, so GetPagination pages over
                ' the same row set.
                strSqlNbElmnt.Append("select count(*) as NUMELMNT from ORDERPAYDATA VIR ")
                ' STATUS=1 matches the rows ImplValTrn acts on, so what is listed here is what a
                ' later decision can change.
                strSqlNbElmnt.Append(" WHERE VIR.STATUS=1 and VIR.IDTRSVIR IN ( ")
                strSqlNbElmnt.Append(p_objValues.Item("WHERE").ToString)
                strSqlNbElmnt.Append(")")
                strSqlNbElmnt.Append(" and ")
                strSqlNbElmnt.Append(p_objValues.Item("IDBATCH").ToString)
                strSqlNbElmnt.Append(" VIR.VIR_TYPE= ")
                strSqlNbElmnt.Append(p_strVirType)
                strSqlNbElmnt.Append(" and VIR.VPNAME='")
                strSqlNbElmnt.Append(Entity_Name)
                strSqlNbElmnt.Append("'")
                strSqlNbElmnt.Append(strFilter)

                strSqlVirs.Append("select VIR.IDTRSVIR,VIR.REFERENCE,VIR.STATUS,VIR.SOURCE,VIR.FULLVUNAME,VIR.ACCT_FROM,VIR.PAYE,VIR.AMOUNT,VIR.CURRENCY_AMOUNT,VIR.OP_DATE,VIR.CAUSE,VIR.REC_DATE,")
                strSqlVirs.Append(GetFieldBenefInfo("PAYE"))
                strSqlVirs.Append(" from ORDERPAYDATA VIR")
                strSqlVirs.Append(GetLeftOuterJoinBenefInfo("PAYE", CP_Type))
                ' IDBATCH is pasted between " and " and " VIR.VIR_TYPE", as in ImplListPayToBeMdf,
                ' and must be empty or end with its own connector.
                strSqlVirs.Append(" WHERE VIR.STATUS=1 and VIR.IDTRSVIR IN ( ")
                strSqlVirs.Append(p_objValues.Item("WHERE").ToString)
                strSqlVirs.Append(")")
                strSqlVirs.Append(" and ")
                strSqlVirs.Append(p_objValues.Item("IDBATCH").ToString)
                strSqlVirs.Append(" VIR.VIR_TYPE = ")
                strSqlVirs.Append(p_strVirType)
                strSqlVirs.Append(" and VIR.VPNAME='")
                strSqlVirs.Append(Entity_Name)
                strSqlVirs.Append("'")
                strSqlVirs.Append(strFilter)
                strSqlVirs.Append(" order by VIR.OP_DATE ASC,VIR.ACCT_FROM ASC,VIR.CURRENCY_AMOUNT ASC,VIR.AMOUNT ASC,VIR.PAYE ASC")

                strDepartVirs.Append("<values>")
                strDepartVirs.Append("<nb_ref><![CDATA[")
                strDepartVirs.Append(p_objValues.Item("NB_REF"))
                strDepartVirs.Append("]]></nb_ref>")
                strDepartVirs.Append("<nb_ref_rmv><![CDATA[")
                strDepartVirs.Append(p_objValues.Item("NB_REF_RMV"))
                strDepartVirs.Append("]]></nb_ref_rmv>")
                strDepartVirs.Append("<nb_ref_all><![CDATA[")
                strDepartVirs.Append(p_objValues.Item("NB_REF_ALL"))
                strDepartVirs.Append("]]></nb_ref_all>")
                strDepartVirs.Append("<idbatch>")
                strDepartVirs.Append(p_objValues.Item("idbatch"))
                strDepartVirs.Append("</idbatch>")
                strDepartVirs.Append("<filter><![CDATA[")
                strDepartVirs.Append(p_objValues.Item("filter"))
                strDepartVirs.Append("]]></filter>")
                strDepartVirs.Append("<nb_ref_rq><![CDATA[")
                ' The id query repeats the STATUS=1 and user filters without ordering or paging.
                strSqlVirsNew.Append("select VIR.IDTRSVIR from ORDERPAYDATA VIR WHERE VIR.STATUS=1 and VIR.IDTRSVIR IN ( ")
                strSqlVirsNew.Append(p_objValues.Item("WHERE").ToString)
                strSqlVirsNew.Append(")")
                strSqlVirsNew.Append(" and ")
                strSqlVirsNew.Append(p_objValues.Item("IDBATCH").ToString)
                strSqlVirsNew.Append(" VIR.VIR_TYPE = ")
                strSqlVirsNew.Append(p_strVirType)
                strSqlVirsNew.Append(" and VIR.VPNAME='")
                strSqlVirsNew.Append(Entity_Name)
                strSqlVirsNew.Append("'")
                strSqlVirsNew.Append(strFilter)

                ' Sent back base64-encoded in <nb_ref_rq>.
                strDepartVirs.Append(TxtToBase64(strSqlVirsNew.ToString))
                strDepartVirs.Append("]]></nb_ref_rq>")
                strDepartVirs.Append("</values>")

                ' Pagination uses the count query, run through oCmd.
                strDepartVirs.Append(GetPagination(p_objValues.Item("CURRENTPAGE").ToString, p_objValues.Item("PAGESIZE").ToString, strSqlNbElmnt.ToString, oCmd, ""))

                oCmd.CommandText = strSqlVirs.ToString
                strSqlVirs.Remove(0, strSqlVirs.Length)
                oRs = oCmd.Execute
                strDepartVirs.Append("<lstval i=""")
                strDepartVirs.Append(p_strVirType)
                strDepartVirs.Append(""">")
                If Not oRs.EOF Then
                    If Not String.IsNullOrEmpty(p_objValues.Item("CURRENTPAGE").ToString) Then
                        ' Paging works as in ImplListPayToBeMdf: (page - 1) × size rows are
                        ' skipped, and a page past the end gives no rows.
                        oRs.Move((CInt(p_objValues.Item("CURRENTPAGE").ToString) - 1) * CInt(p_objValues.Item("PAGESIZE").ToString))
                        If Not oRs.EOF Then
                            vVirs = oRs.GetRows(CInt(p_objValues.Item("PAGESIZE").ToString))
                        Else
                            vVirs = Array.CreateInstance(GetType(String), 0, 0)
                        End If
                    Else
                        vVirs = oRs.GetRows(CInt(p_objValues.Item("PAGESIZE").ToString))
                    End If
                    oRs.Close()
                    oRs = Nothing
                    For i = 0 To vVirs.GetLength(1) - 1
                        strDepartVirs.Append("<row>")
                        strDepartVirs.Append("<idtrsvir>")
                        strDepartVirs.Append(vVirs.GetValue(0, i).ToString)
                        strDepartVirs.Append("</idtrsvir>")
                        strDepartVirs.Append("<reference><![CDATA[")
                        strDepartVirs.Append(vVirs.GetValue(1, i).ToString)
                        strDepartVirs.Append("]]></reference>")
                        strDepartVirs.Append("<status>")
                        strDepartVirs.Append(vVirs.GetValue(2, i).ToString)
                        strDepartVirs.Append("</status>")
                        strDepartVirs.Append("<source>")
                        strDepartVirs.Append(vVirs.GetValue(3, i).ToString)
                        strDepartVirs.Append("</source>")
                        strDepartVirs.Append("<fullvuname><![CDATA[")
                        strDepartVirs.Append(vVirs.GetValue(4, i).ToString)
                        strDepartVirs.Append("]]></fullvuname>")
                        strDepartVirs.Append("<acct_from>")
                        strDepartVirs.Append(vVirs.GetValue(5, i).ToString)
                        strDepartVirs.Append("</acct_from>")
                        strDepartVirs.Append("<paye><![CDATA[")
                        strDepartVirs.Append(vVirs.GetValue(6, i).ToString)
                        strDepartVirs.Append("]]></paye>")
                        strDepartVirs.Append("<amount>")
                        ' The amount is rounded to 3 decimals and formatted for the currency in
                        ' column 8.
                        strDepartVirs.Append(FormatISOAmount(vVirs.GetValue(8, i).ToString, Math.Round(AmountToDbl(vVirs.GetValue(7, i).ToString), 3)))
                        strDepartVirs.Append("</amount>")
                        strDepartVirs.Append("<currency_amount>")
                        strDepartVirs.Append(vVirs.GetValue(8, i).ToString)
                        strDepartVirs.Append("</currency_amount>")
                        strDepartVirs.Append("<op_date>")
                        If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                            strDepartVirs.Append(CDate(vVirs.GetValue(9, i)).ToString("MM/dd/yyyy"))
                        Else
                            strDepartVirs.Append(CDate(vVirs.GetValue(9, i)).ToString("dd/MM/yyyy"))
                        End If
                        strDepartVirs.Append("</op_date>")
                        strDepartVirs.Append("<cause><![CDATA[")
                        strDepartVirs.Append(vVirs.GetValue(10, i).ToString)
                        strDepartVirs.Append("]]></cause>")
                        strDepartVirs.Append("<recdate>")
                        strDepartVirs.Append(vVirs.GetValue(11, i).ToString)
                        strDepartVirs.Append("</recdate>")
                        strDepartVirs.Append(Me.GetXmlBenefInfo(vVirs, i))
                        strDepartVirs.Append("</row>")
                    Next
                Else
                    oRs.Close()
                    oRs = Nothing
                End If
                strDepartVirs.Append("</lstval>")
                oCmd = Nothing
                oConn.Close()
                oConn = Nothing

                strSqlNbElmnt = Nothing
                strSqlVirs = Nothing
                strSqlVirsNew = Nothing
                ImplListPayToBeVal = strDepartVirs.ToString
            End If

        Catch ex As Exception
            ' Same cleanup as ImplListPayToBeMdf, with the code [15010].
            strSqlNbElmnt = Nothing
            strSqlVirs = Nothing
            strSqlVirsNew = Nothing
            If Not oRs Is Nothing Then
                oRs = Nothing
            End If
            If Not oCmd Is Nothing Then
                oCmd = Nothing
            End If
            If Not oConn Is Nothing Then
                oConn = Nothing
            End If
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[15010]" + ex.Message + "<!--" + ex.StackTrace + "-->") ' version sans log fichier
            Else
                RaiseComException("[15010]" + ex.Message) ' version sans log fichier
            End If
        End Try
    End Function


    ''' <summary>
    ''' Applies a validation decision to rows at STATUS 1: ACTION "VALREFUS" writes STATUS 3
    ''' together with CAUSE, and "VALID" writes STATUS 2. For each affected row, UpdateTableStatus
    ''' records the status in ORDERPAYSTATUS and a &lt;row&gt; goes into &lt;val&gt;; &lt;ntrn&gt;,
    ''' &lt;idbatch&gt; and the current time follow. The async hand-off and the two selection forms
    ''' work as in ImplAnnulTrn.
    ''' </summary>
    Public Function ImplValTrn(ByRef p_objValues As REQUESTDATA, ByVal p_strTypeTrans As String, ByRef p_blnGoAsyncMode As Boolean, ByRef p_lngNbTrn As Long, ByVal p_blnAsyncMode As Boolean) As String

        Dim strModVirsIn As String, strModVirsOut As String, strModVirsAll As String, strModVirsRq As String
        Dim strCause As String, strStatus As String
        Dim vModVirs() As String = Nothing
        Dim i As Integer, j As Integer
        Dim strSql As New StringBuilder("", 3072)
        Dim strCompReq As New StringBuilder("", 4096)
        Dim strReturnXml As New StringBuilder("", 4096)
        Dim p As Object = Nothing
        Dim strIdBatch As String, strBatchSql As String, strTable As String
        Dim oConn As New ADODB.Connection
        Dim oCmd As New ADODB.Command
        Dim iTrans As Integer = 0
        Dim oRs As ADODB.Recordset = Nothing

        ImplValTrn = ""

        Try

            strStatus = ""
            strCause = ""

            ' Only these two ACTION values set a status, and CAUSE is kept only for the refusal.
            If String.Compare(p_objValues.Item("ACTION").ToString(), "VALREFUS") = 0 Then
                strStatus = "3" 'valider non
                ' The cause is stored as typed, and its quotes are doubled when the UPDATE is
                ' built.
                strCause = p_objValues.Item("CAUSE").ToString()
            ElseIf String.Compare(p_objValues.Item("ACTION").ToString(), "VALID") = 0 Then
                strStatus = "2" 'valider oui
            End If

            ' Table and alias choice as in ImplAnnulTrn.
            If String.Compare(p_strTypeTrans, "7") = 0 Then
                If (Dsn_FiType = 2) Then
                    strTable = "ORDERPAYDATA VIR"
                Else
                    strTable = "ORDERPAYDATA"
                End If
            Else
                strTable = "VIR"
            End If

            p_blnGoAsyncMode = False
            strModVirsIn = p_objValues.Item("NB_REF").ToString
            strModVirsOut = p_objValues.Item("NB_REF_RMV").ToString
            strModVirsAll = p_objValues.Item("NB_REF_ALL").ToString
            strModVirsRq = p_objValues.Item("NB_REF_RQ").ToString
            ' "0" means rows without a batch, as in ImplAnnulTrn.
            strIdBatch = p_objValues.Item("IDBATCH").ToString

            InitCommand(oCmd, True)
            oConn.CursorLocation = 3
            oConn.Open(Dsn_Fi)
            InitConnection(oConn)
            oCmd.ActiveConnection = oConn

            ' Same async test as ImplAnnulTrn; with a hand-off, nothing is read or changed.
            If goAsyncMode(strModVirsAll, strModVirsRq, strModVirsOut, strModVirsIn, strSql, vModVirs, oCmd, "VIR", "VIR.IDTRSVIR", "", False) Then
                If Not p_blnAsyncMode Then
                    p_blnGoAsyncMode = True
                End If
            End If

            ' All reads and writes below run only for synchronous work.
            If Not (p_blnGoAsyncMode) Then
                p_lngNbTrn = 0

                iTrans = oConn.BeginTrans()

                ' IDBATCH "0" means rows without a batch; any other value is compared as a number.
                If String.Compare(strIdBatch, "0") = 0 Then
                    strBatchSql = " AND VIR.IDBATCH is null "
                Else
                    strBatchSql = " AND VIR.IDBATCH = " & strIdBatch
                End If

                ' <val> is opened before any row is read and closed after the last chunk, so it
                ' wraps the rows of every chunk.
                strReturnXml.Append("<val>")

                If String.Compare(strModVirsAll, "ALL") = 0 Then

                    ' ALL path. Rows are read and recorded before the UPDATE, because both the
                    ' SELECT and the UPDATE filter on STATUS = 1, which the UPDATE removes.
                    If Not (strModVirsRq = "") Then

                        ' The seven columns read here by name are the ones written into each
                        ' <row>.
                        strCompReq.Append(" SELECT IDTRSVIR,REFERENCE,OP_DATE,AMOUNT,CURRENCY_AMOUNT,ACCT_FROM,PAYE FROM ")
                        strCompReq.Append(strTable)
                        If Dsn_FiType <> 2 Then
                            strCompReq.Append(" VIR ")
                        End If

                        strCompReq.Append(" WHERE VIR.VIR_TYPE = ")
                        strCompReq.Append(p_strTypeTrans)
                        strCompReq.Append("  and VIR.VPNAME = '")
                        strCompReq.Append(Entity_Name)
                        strCompReq.Append("' and VIR.IDTRSVIR in (")
                        strCompReq.Append(strModVirsRq)
                        strCompReq.Append(") ")
                        ' Only rows still at STATUS 1 are reported, matching the UPDATE below.
                        strCompReq.Append(" and VIR.STATUS = 1 ")
                        strCompReq.Append(strBatchSql)
                        If Not (strSql.Length = 0) Then
                            strCompReq.Append(" and VIR.IDTRSVIR not in (")
                            strCompReq.Append(strSql.ToString)
                            strCompReq.Append(")")
                        End If

                        oCmd.CommandText = strCompReq.ToString

                        ' The recordset is walked with MoveNext, not GetRows, so it stays open
                        ' while UpdateTableStatus runs.
                        oRs = oCmd.Execute

                        ' Each row gets its ORDERPAYSTATUS entry through UpdateTableStatus on the
                        ' same command while the recordset is still open.
                        While Not (oRs.EOF)

                            ' The history status is the decision's new status, written before the
                            ' UPDATE inside the same transaction.
                            Me.UpdateTableStatus(oCmd, oRs.Fields("IDTRSVIR").Value.ToString, strStatus, User_Name, FullUser_Name, "", "", "", "", "", "ORDERPAYSTATUS", "")

                            strReturnXml.Append("<row>")
                            strReturnXml.Append("<id>")
                            strReturnXml.Append(oRs.Fields("IDTRSVIR").Value.ToString)
                            strReturnXml.Append("</id>")
                            strReturnXml.Append("<ref><![CDATA[")
                            strReturnXml.Append(oRs.Fields("REFERENCE").Value.ToString)
                            strReturnXml.Append("]]></ref>")
                            strReturnXml.Append("<d>")
                            If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                                strReturnXml.Append(CDate(oRs.Fields("OP_DATE").Value).ToString("MM/dd/yyyy"))
                            Else
                                strReturnXml.Append(CDate(oRs.Fields("OP_DATE").Value).ToString("dd/MM/yyyy"))
                            End If
                            strReturnXml.Append("</d>")
                            strReturnXml.Append("<m>")
                            ' The amount is rounded to 3 decimals before FormatISOAmount, as in
                            ' the listings.
                            strReturnXml.Append(FormatISOAmount(oRs.Fields("CURRENCY_AMOUNT").Value.ToString, Math.Round(AmountToDbl(oRs.Fields("AMOUNT").Value.ToString), 3)))
                            strReturnXml.Append("</m>")

                            strReturnXml.Append("<cur>")
                            strReturnXml.Append(oRs.Fields("CURRENCY_AMOUNT").Value.ToString)
                            strReturnXml.Append("</cur>")

                            strReturnXml.Append("<cpte>")
                            strReturnXml.Append(oRs.Fields("ACCT_FROM").Value.ToString)
                            strReturnXml.Append("</cpte>")

                            strReturnXml.Append("<paye><![CDATA[")
                            strReturnXml.Append(oRs.Fields("PAYE").Value.ToString)
                            strReturnXml.Append("]]></paye>")
                            strReturnXml.Append("</row>")

                            oRs.MoveNext()

                        End While

                        ' Released before the command is reused for the UPDATE.
                        oRs = Nothing

                        strCompReq.Remove(0, strCompReq.Length)

                        ' The UPDATE repeats the SELECT's WHERE, so it changes the rows just
                        ' reported.
                        strCompReq.Append("UPDATE ")
                        strCompReq.Append(strTable)
                        strCompReq.Append(" SET STATUS = ")
                        strCompReq.Append(strStatus)
                        ' CAUSE is written only for a refusal, with quotes doubled.
                        If Not String.IsNullOrEmpty(strCause) Then
                            strCompReq.Append(", CAUSE = N'")
                            strCompReq.Append(strCause.Replace("'", "''"))
                            strCompReq.Append("'")
                        End If
                        ' The FROM ORDERPAYDATA VIR clause is added for every Dsn_FiType other
                        ' than 2, whatever p_strTypeTrans is.
                        If Dsn_FiType <> 2 Then
                            strCompReq.Append(" FROM ORDERPAYDATA VIR ")
                        End If

                        strCompReq.Append(" WHERE VIR.VIR_TYPE = ")
                        strCompReq.Append(p_strTypeTrans)
                        strCompReq.Append("  and VIR.VPNAME = '")
                        strCompReq.Append(Entity_Name)
                        strCompReq.Append("' and VIR.IDTRSVIR in (")
                        strCompReq.Append(strModVirsRq)
                        strCompReq.Append(") ")
                        strCompReq.Append(" and VIR.STATUS = 1 ")
                        strCompReq.Append(strBatchSql)
                        If Not (strSql.Length = 0) Then
                            strCompReq.Append(" and VIR.IDTRSVIR not in (")
                            strCompReq.Append(strSql.ToString)
                            strCompReq.Append(")")
                        End If

                        oCmd.CommandText = strCompReq.ToString
                        strCompReq.Remove(0, strCompReq.Length)

                        ' p receives the number of rows changed, which becomes p_lngNbTrn.
                        oCmd.Execute(p, , ExecuteOptionEnum.adExecuteNoRecords)

                        p_lngNbTrn = CLng(p)
                    End If

                Else

                    ' Id-list path, chunked at 2500 characters as in ImplAnnulTrn: each chunk is
                    ' updated first, then its rows are read back by the new status value.
                    For i = 1 To vModVirs.GetLength(0) - 1

                        j = vModVirs(i).IndexOf("="c)

                        If strSql.Length = 0 Then
                            strSql.Append(vModVirs(i).Substring(j + 1, vModVirs(i).Length - 1 - j))
                        Else
                            strSql.Append(",")
                            strSql.Append(vModVirs(i).Substring(j + 1, vModVirs(i).Length - 1 - j))
                        End If

                        ' Flush at 2500 characters or at the last entry.
                        If strSql.Length > 2500 Or i = vModVirs.GetLength(0) - 1 Then

                            ' The UPDATE keeps the STATUS = 1 condition, so rows already decided
                            ' are not changed again.
                            strCompReq.Append("UPDATE ")
                            strCompReq.Append(strTable)
                            strCompReq.Append(" SET STATUS = ")
                            strCompReq.Append(strStatus)
                            If Not String.IsNullOrEmpty(strCause) Then
                                strCompReq.Append(", CAUSE = N'")
                                strCompReq.Append(strCause.Replace("'", "''"))
                                strCompReq.Append("'")
                            End If
                            If Dsn_FiType <> 2 Then
                                strCompReq.Append(" FROM ORDERPAYDATA VIR ")
                            End If

                            strCompReq.Append(" WHERE VIR.VIR_TYPE = ")
                            strCompReq.Append(p_strTypeTrans)
                            strCompReq.Append("  and VIR.VPNAME = '")
                            strCompReq.Append(Entity_Name)
                            strCompReq.Append("' and VIR.IDTRSVIR in (")
                            strCompReq.Append(strSql.ToString)
                            strCompReq.Append(") ")
                            strCompReq.Append(" and VIR.STATUS = 1 ")
                            strCompReq.Append(strBatchSql)

                            oCmd.CommandText = strCompReq.ToString
                            strCompReq.Remove(0, strCompReq.Length)

                            ' p holds this chunk's affected count, which is added to the running
                            ' total.
                            oCmd.Execute(p, , ExecuteOptionEnum.adExecuteNoRecords)

                            p_lngNbTrn += CLng(p)

                            ' The read-back and history run only when this chunk changed at least
                            ' one row.
                            If CLng(p) Then
                                strCompReq.Append(" SELECT IDTRSVIR,REFERENCE,OP_DATE,AMOUNT,CURRENCY_AMOUNT,ACCT_FROM,PAYE FROM ")
                                strCompReq.Append(strTable)
                                If Dsn_FiType <> 2 Then
                                    strCompReq.Append(" VIR ")
                                End If

                                strCompReq.Append(" WHERE VIR.VIR_TYPE = ")
                                strCompReq.Append(p_strTypeTrans)
                                strCompReq.Append("  and VIR.VPNAME = '")
                                strCompReq.Append(Entity_Name)
                                strCompReq.Append("' and VIR.IDTRSVIR in (")
                                strCompReq.Append(strSql.ToString)
                                strCompReq.Append(") ")
                                ' Rows are read back by STATUS = strStatus, so chunk rows that
                                ' already held that status are reported and recorded too.
                                strCompReq.Append(" and VIR.STATUS = ")
                                strCompReq.Append(strStatus)
                                strCompReq.Append(strBatchSql)

                                oCmd.CommandText = strCompReq.ToString
                                oRs = oCmd.Execute

                                While Not (oRs.EOF)

                                    ' Same per-row history call as in the ALL path.
                                    Me.UpdateTableStatus(oCmd, oRs.Fields("IDTRSVIR").Value.ToString, strStatus, User_Name, FullUser_Name, "", "", "", "", "", "ORDERPAYSTATUS", "")

                                    strReturnXml.Append("<row>")
                                    strReturnXml.Append("<id>")
                                    strReturnXml.Append(oRs.Fields("IDTRSVIR").Value.ToString)
                                    strReturnXml.Append("</id>")
                                    strReturnXml.Append("<ref><![CDATA[")
                                    strReturnXml.Append(oRs.Fields("REFERENCE").Value.ToString)
                                    strReturnXml.Append("]]></ref>")
                                    strReturnXml.Append("<d>")
                                    If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                                        strReturnXml.Append(CDate(oRs.Fields("OP_DATE").Value).ToString("MM/dd/yyyy"))
                                    Else
                                        strReturnXml.Append(CDate(oRs.Fields("OP_DATE").Value).ToString("dd/MM/yyyy"))
                                    End If
                                    strReturnXml.Append("</d>")
                                    strReturnXml.Append("<m>")
                                    strReturnXml.Append(FormatISOAmount(oRs.Fields("CURRENCY_AMOUNT").Value.ToString, Math.Round(AmountToDbl(oRs.Fields("AMOUNT").Value.ToString), 3)))
                                    strReturnXml.Append("</m>")

                                    strReturnXml.Append("<cur>")
                                    strReturnXml.Append(oRs.Fields("CURRENCY_AMOUNT").Value.ToString)
                                    strReturnXml.Append("</cur>")

                                    strReturnXml.Append("<cpte>")
                                    strReturnXml.Append(oRs.Fields("ACCT_FROM").Value.ToString)
                                    strReturnXml.Append("</cpte>")

                                    strReturnXml.Append("<paye><![CDATA[")
                                    strReturnXml.Append(oRs.Fields("PAYE").Value.ToString)
                                    strReturnXml.Append("]]></paye>")
                                    strReturnXml.Append("</row>")

                                    oRs.MoveNext()

                                End While

                                ' Released before the next chunk reuses the command.
                                oRs = Nothing
                            End If

                            strCompReq.Remove(0, strCompReq.Length)
                            strSql.Remove(0, strSql.Length)
                        End If
                    Next
                End If

                ' Closes the block opened before the selection, after all chunks.
                strReturnXml.Append("</val>")

                ' The commit comes before the counters and the date are appended.
                oConn.CommitTrans()

                strReturnXml.Append("<ntrn>")
                strReturnXml.Append(p_lngNbTrn.ToString)
                strReturnXml.Append("</ntrn>")
                strReturnXml.Append("<idbatch>")
                strReturnXml.Append(strIdBatch)
                strReturnXml.Append("</idbatch>")
                ' <date> is the application server's current time in locale order: month-first for
                ' US English, day-first otherwise.
                strReturnXml.Append("<date>")
                If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                    strReturnXml.Append(Date.Now.ToString("MM/dd/yyyy HH:mm:ss"))
                Else
                    strReturnXml.Append(Date.Now.ToString("dd/MM/yyyy HH:mm:ss"))
                End If
                strReturnXml.Append("</date>")
            End If

            oCmd = Nothing
            oConn.Close()
            oConn = Nothing
            strCompReq = Nothing
            strSql = Nothing
            ImplValTrn = strReturnXml.ToString

        Catch ex As Exception
            strCompReq = Nothing
            strSql = Nothing
            ' FreeDbContext gets the recordset, the command, the connection and iTrans; [15012]
            ' follows.
            FreeDbContext(oRs, oCmd, oConn, iTrans)
            If Not oRs Is Nothing Then
                oRs = Nothing
            End If
            If Not oCmd Is Nothing Then
                oCmd = Nothing
            End If
            If Not oConn Is Nothing Then
                oConn = Nothing
            End If

            ' Same WriteStackTrace rule as the other methods, with the code [15012].
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[15012]" + ex.Message + "<!--" + ex.StackTrace + "-->") ' version sans log fichier
            Else
                RaiseComException("[15012]" + ex.Message) ' version sans log fichier
            End If
        End Try
    End Function


    ''' <summary>
    ''' The same paged listing for type-7 rows at STATUS 2, in a &lt;lstaut&gt; block; the request's
    ''' WHERE value goes inside IDTRSVIR IN (...), as in ImplListPayToBeVal.
    ''' </summary>
    Public Function ImplListPayToBeAut(ByVal p_strVirType As String, ByRef p_objValues As REQUESTDATA) As String
        Dim strDepartVirs As New StringBuilder("", 2048)
        Dim strSqlNbElmnt As New StringBuilder("", 1024)
        Dim strSqlModReq As New StringBuilder("", 1024)
        Dim strSqlVirs As New StringBuilder("", 1024)
        Dim strSqlVirsNew As New StringBuilder("", 1024)
        Dim oConn As New ADODB.Connection
        Dim oCmd As New ADODB.Command
        Dim oRs As ADODB.Recordset = Nothing
        Dim vVirs As System.Array
        Dim i As Integer, iVal As Integer, strFilter As String = ""

        ImplListPayToBeAut = ""

        Try

            ' Only type "7" is handled; other types return an empty string.
            If String.Compare(p_strVirType, "7") = 0 Then

                InitCommand(oCmd, True)
                oConn.CursorLocation = 3
                oConn.Open(Dsn_Fi)
                InitConnection(oConn)
                oCmd.ActiveConnection = oConn

                ' GESTION_REGLE.REQ decides the filter. Unlike the other listings, a missing row
                ' counts as 1 and so turns the filter on.
                strSqlModReq.Append("select REQ from GESTION_REGLE where VPNAME='")
                strSqlModReq.Append(Entity_Name)
                strSqlModReq.Append("'")

                oCmd.CommandText = strSqlModReq.ToString

                oRs = oCmd.Execute

                ' Only the first GESTION_REGLE row for the entity is read.
                If Not oRs.EOF Then
                    iVal = CInt(oRs.Fields("REQ").Value)
                Else
                    iVal = 1
                End If

                ' With REQ = 1, rows created by the current user and rows for which
                ' IsVuNameValVir(7, id, user) returns 1 are hidden.
                If iVal = 1 Then
                    ' Dsn_FiType 1 calls the function with the dbo. schema prefix; other backends
                    ' call it without one.
                    If Dsn_FiType = 1 Then
                        strFilter = " AND dbo.IsVuNameValVir(7, VIR.IDTRSVIR, '" & User_Name & "') <> 1 AND VIR.VUNAME <> '" & User_Name & "'"
                    Else
                        strFilter = " AND IsVuNameValVir(7, VIR.IDTRSVIR, '" & User_Name & "') <> 1 AND VIR.VUNAME <> '" & User_Name & "'"
                    End If
                End If

                oRs.Close()
                oRs = Nothing

                ' The count has the same filters as the listing, so the pages line up.
                strSqlNbElmnt.Append("select count(*) as NUMELMNT from ORDERPAYDATA VIR ")
                ' STATUS=2 matches the rows ImplAutTrn acts on, which are the rows ImplValTrn set
                ' to 2.
                strSqlNbElmnt.Append(" WHERE VIR.STATUS=2 and VIR.IDTRSVIR IN ( ")
                strSqlNbElmnt.Append(p_objValues.Item("WHERE").ToString)
                strSqlNbElmnt.Append(")")
                strSqlNbElmnt.Append(" and ")
                strSqlNbElmnt.Append(p_objValues.Item("IDBATCH").ToString)
                strSqlNbElmnt.Append(" VIR.VIR_TYPE= ")
                strSqlNbElmnt.Append(p_strVirType)
                strSqlNbElmnt.Append(" and VIR.VPNAME='")
                strSqlNbElmnt.Append(Entity_Name)
                strSqlNbElmnt.Append("'")
                strSqlNbElmnt.Append(strFilter)

                strSqlVirs.Append("select VIR.IDTRSVIR,VIR.REFERENCE,VIR.STATUS,VIR.SOURCE,VIR.FULLVUNAME,VIR.ACCT_FROM,VIR.PAYE,VIR.AMOUNT,VIR.CURRENCY_AMOUNT,VIR.OP_DATE,VIR.CAUSE,VIR.REC_DATE,")
                strSqlVirs.Append(GetFieldBenefInfo("PAYE"))
                strSqlVirs.Append(" from ORDERPAYDATA VIR")
                strSqlVirs.Append(GetLeftOuterJoinBenefInfo("PAYE", CP_Type))
                strSqlVirs.Append(" WHERE VIR.STATUS=2 and VIR.IDTRSVIR IN ( ")
                strSqlVirs.Append(p_objValues.Item("WHERE").ToString)
                strSqlVirs.Append(")")
                strSqlVirs.Append(" and ")
                strSqlVirs.Append(p_objValues.Item("IDBATCH").ToString)
                strSqlVirs.Append(" VIR.VIR_TYPE = ")
                strSqlVirs.Append(p_strVirType)
                strSqlVirs.Append(" and VIR.VPNAME='")
                strSqlVirs.Append(Entity_Name)
                strSqlVirs.Append("'")
                strSqlVirs.Append(strFilter)
                strSqlVirs.Append(" order by VIR.OP_DATE ASC,VIR.ACCT_FROM ASC,VIR.CURRENCY_AMOUNT ASC,VIR.AMOUNT ASC,VIR.PAYE ASC")

                strDepartVirs.Append("<values>")
                strDepartVirs.Append("<nb_ref><![CDATA[")
                strDepartVirs.Append(p_objValues.Item("NB_REF"))
                strDepartVirs.Append("]]></nb_ref>")
                strDepartVirs.Append("<nb_ref_rmv><![CDATA[")
                strDepartVirs.Append(p_objValues.Item("NB_REF_RMV"))
                strDepartVirs.Append("]]></nb_ref_rmv>")
                strDepartVirs.Append("<nb_ref_all><![CDATA[")
                strDepartVirs.Append(p_objValues.Item("NB_REF_ALL"))
                strDepartVirs.Append("]]></nb_ref_all>")
                strDepartVirs.Append("<idbatch>")
                strDepartVirs.Append(p_objValues.Item("idbatch"))
                strDepartVirs.Append("</idbatch>")
                strDepartVirs.Append("<filter><![CDATA[")
                strDepartVirs.Append(p_objValues.Item("filter"))
                strDepartVirs.Append("]]></filter>")
                strDepartVirs.Append("<nb_ref_rq><![CDATA[")
                ' The id query repeats the STATUS=2 and user filters without ordering or paging.
                strSqlVirsNew.Append("select VIR.IDTRSVIR from ORDERPAYDATA VIR WHERE VIR.STATUS=2 and VIR.IDTRSVIR IN ( ")
                strSqlVirsNew.Append(p_objValues.Item("WHERE").ToString)
                strSqlVirsNew.Append(")")
                strSqlVirsNew.Append(" and ")
                strSqlVirsNew.Append(p_objValues.Item("IDBATCH").ToString)
                strSqlVirsNew.Append(" VIR.VIR_TYPE = ")
                strSqlVirsNew.Append(p_strVirType)
                strSqlVirsNew.Append(" and VIR.VPNAME='")
                strSqlVirsNew.Append(Entity_Name)
                strSqlVirsNew.Append("'")
                strSqlVirsNew.Append(strFilter)

                strDepartVirs.Append(TxtToBase64(strSqlVirsNew.ToString))
                strDepartVirs.Append("]]></nb_ref_rq>")
                strDepartVirs.Append("</values>")

                ' Pagination is built from the count query, run through oCmd.
                strDepartVirs.Append(GetPagination(p_objValues.Item("CURRENTPAGE").ToString, p_objValues.Item("PAGESIZE").ToString, strSqlNbElmnt.ToString, oCmd, ""))

                oCmd.CommandText = strSqlVirs.ToString
                strSqlVirs.Remove(0, strSqlVirs.Length)
                oRs = oCmd.Execute
                strDepartVirs.Append("<lstaut i=""")
                strDepartVirs.Append(p_strVirType)
                strDepartVirs.Append(""">")
                If Not oRs.EOF Then
                    If Not String.IsNullOrEmpty(p_objValues.Item("CURRENTPAGE").ToString) Then
                        ' Paging works as in ImplListPayToBeMdf.
                        oRs.Move((CInt(p_objValues.Item("CURRENTPAGE").ToString) - 1) * CInt(p_objValues.Item("PAGESIZE").ToString))
                        If Not oRs.EOF Then
                            vVirs = oRs.GetRows(CInt(p_objValues.Item("PAGESIZE").ToString))
                        Else
                            vVirs = Array.CreateInstance(GetType(String), 0, 0)
                        End If
                    Else
                        vVirs = oRs.GetRows(CInt(p_objValues.Item("PAGESIZE").ToString))
                    End If
                    oRs.Close()
                    oRs = Nothing
                    For i = 0 To vVirs.GetLength(1) - 1
                        strDepartVirs.Append("<row>")
                        strDepartVirs.Append("<idtrsvir>")
                        strDepartVirs.Append(vVirs.GetValue(0, i).ToString)
                        strDepartVirs.Append("</idtrsvir>")
                        strDepartVirs.Append("<reference><![CDATA[")
                        strDepartVirs.Append(vVirs.GetValue(1, i).ToString)
                        strDepartVirs.Append("]]></reference>")
                        strDepartVirs.Append("<status>")
                        strDepartVirs.Append(vVirs.GetValue(2, i).ToString)
                        strDepartVirs.Append("</status>")
                        strDepartVirs.Append("<source>")
                        strDepartVirs.Append(vVirs.GetValue(3, i).ToString)
                        strDepartVirs.Append("</source>")
                        strDepartVirs.Append("<fullvuname><![CDATA[")
                        strDepartVirs.Append(vVirs.GetValue(4, i).ToString)
                        strDepartVirs.Append("]]></fullvuname>")
                        strDepartVirs.Append("<acct_from>")
                        strDepartVirs.Append(vVirs.GetValue(5, i).ToString)
                        strDepartVirs.Append("</acct_from>")
                        strDepartVirs.Append("<paye><![CDATA[")
                        strDepartVirs.Append(vVirs.GetValue(6, i).ToString)
                        strDepartVirs.Append("]]></paye>")
                        strDepartVirs.Append("<amount>")
                        strDepartVirs.Append(FormatISOAmount(vVirs.GetValue(8, i).ToString, Math.Round(AmountToDbl(vVirs.GetValue(7, i).ToString), 3)))
                        strDepartVirs.Append("</amount>")
                        strDepartVirs.Append("<currency_amount>")
                        strDepartVirs.Append(vVirs.GetValue(8, i).ToString)
                        strDepartVirs.Append("</currency_amount>")
                        strDepartVirs.Append("<op_date>")
                        If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                            strDepartVirs.Append(CDate(vVirs.GetValue(9, i)).ToString("MM/dd/yyyy"))
                        Else
                            strDepartVirs.Append(CDate(vVirs.GetValue(9, i)).ToString("dd/MM/yyyy"))
                        End If
                        strDepartVirs.Append("</op_date>")
                        strDepartVirs.Append("<cause><![CDATA[")
                        strDepartVirs.Append(vVirs.GetValue(10, i).ToString)
                        strDepartVirs.Append("]]></cause>")
                        strDepartVirs.Append("<recdate>")
                        strDepartVirs.Append(vVirs.GetValue(11, i).ToString)
                        strDepartVirs.Append("</recdate>")
                        strDepartVirs.Append(Me.GetXmlBenefInfo(vVirs, i))
                        strDepartVirs.Append("</row>")
                    Next
                Else
                    ' With no rows, an empty <lstaut> is still returned.
                    oRs.Close()
                    oRs = Nothing
                End If
                strDepartVirs.Append("</lstaut>")
                oCmd = Nothing
                oConn.Close()
                oConn = Nothing


                strSqlNbElmnt = Nothing
                strSqlVirs = Nothing
                strSqlVirsNew = Nothing

                ImplListPayToBeAut = strDepartVirs.ToString
            End If

        Catch ex As Exception

            strSqlNbElmnt = Nothing
            strSqlVirs = Nothing
            strSqlVirsNew = Nothing

            If Not oRs Is Nothing Then
                oRs = Nothing
            End If
            If Not oCmd Is Nothing Then
                oCmd = Nothing
            End If
            If Not oConn Is Nothing Then
                oConn = Nothing
            End If
            ' Same cleanup as the other listings, with the code [15011].
            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[15011]" + ex.Message + "<!--" + ex.StackTrace + "-->") ' version sans log fichier
            Else
                RaiseComException("[15011]" + ex.Message) ' version sans log fichier
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same structure as ImplValTrn, working on rows at STATUS 2: ACTION "AUTREFUS" writes STATUS 5
    ''' together with CAUSE, and "AUTORIS" writes 4. Each affected row is recorded in ORDERPAYSTATUS
    ''' through UpdateTableStatus and reported in &lt;aut&gt;, followed by &lt;ntrn&gt;,
    ''' &lt;idbatch&gt; and the current time. Failures raise [15013].
    ''' </summary>
    Public Function ImplAutTrn(ByRef p_objValues As REQUESTDATA, ByVal p_strTypeTrans As String, ByRef p_blnGoAsyncMode As Boolean, ByRef p_lngNbTrn As Long, ByVal p_blnAsyncMode As Boolean) As String

        Dim strModVirsIn As String, strModVirsOut As String, strModVirsAll As String, strModVirsRq As String
        Dim strCause As String, strStatus As String
        Dim vModVirs() As String = Nothing
        Dim i As Integer, j As Integer
        Dim strSql As New StringBuilder("", 3072)
        Dim strCompReq As New StringBuilder("", 4096)
        Dim strReturnXml As New StringBuilder("", 4096)
        Dim p As Object = Nothing
        Dim strIdBatch As String, strBatchSql As String, strTable As String
        Dim oConn As New ADODB.Connection
        Dim oCmd As New ADODB.Command
        Dim iTrans As Integer = 0
        Dim oRs As ADODB.Recordset = Nothing

        ImplAutTrn = ""

        Try

            strStatus = ""
            strCause = ""

            ' Only these two ACTION values set a status, and CAUSE is kept only for the refusal.
            If String.Compare(p_objValues.Item("ACTION").ToString(), "AUTREFUS") = 0 Then
                strStatus = "5" 'autoriser non
                strCause = p_objValues.Item("CAUSE").ToString()
            ElseIf String.Compare(p_objValues.Item("ACTION").ToString(), "AUTORIS") = 0 Then
                strStatus = "4" 'autoriser oui
            End If

            ' Table and alias choice as in ImplAnnulTrn.
            If String.Compare(p_strTypeTrans, "7") = 0 Then
                If (Dsn_FiType = 2) Then
                    strTable = "ORDERPAYDATA VIR"
                Else
                    strTable = "ORDERPAYDATA"
                End If
            Else
                strTable = "VIR"
            End If

            p_blnGoAsyncMode = False
            strModVirsIn = p_objValues.Item("NB_REF").ToString
            strModVirsOut = p_objValues.Item("NB_REF_RMV").ToString
            strModVirsAll = p_objValues.Item("NB_REF_ALL").ToString
            strModVirsRq = p_objValues.Item("NB_REF_RQ").ToString
            strIdBatch = p_objValues.Item("IDBATCH").ToString

            InitCommand(oCmd, True)
            oConn.CursorLocation = 3
            oConn.Open(Dsn_Fi)
            InitConnection(oConn)
            oCmd.ActiveConnection = oConn

            ' Same async test as ImplAnnulTrn.
            If goAsyncMode(strModVirsAll, strModVirsRq, strModVirsOut, strModVirsIn, strSql, vModVirs, oCmd, "VIR", "VIR.IDTRSVIR", "", False) Then
                If Not p_blnAsyncMode Then
                    p_blnGoAsyncMode = True
                End If
            End If

            ' Everything below runs only when the work stays synchronous.
            If Not (p_blnGoAsyncMode) Then
                p_lngNbTrn = 0

                iTrans = oConn.BeginTrans()

                ' IDBATCH "0" means rows without a batch.
                If String.Compare(strIdBatch, "0") = 0 Then
                    strBatchSql = " AND VIR.IDBATCH is null "
                Else
                    strBatchSql = " AND VIR.IDBATCH = " & strIdBatch
                End If

                ' <aut> wraps the rows of every chunk.
                strReturnXml.Append("<aut>")

                ' ALL path: rows are read before the UPDATE, because both filter on STATUS = 2,
                ' which the UPDATE removes.
                If String.Compare(strModVirsAll, "ALL") = 0 Then

                    If Not (strModVirsRq = "") Then

                        ' The same seven columns as in ImplValTrn are read by name and written
                        ' into each <row>.
                        strCompReq.Append(" SELECT IDTRSVIR,REFERENCE,OP_DATE,AMOUNT,CURRENCY_AMOUNT,ACCT_FROM,PAYE FROM ")
                        strCompReq.Append(strTable)
                        If Dsn_FiType <> 2 Then
                            strCompReq.Append(" VIR ")
                        End If

                        strCompReq.Append(" WHERE VIR.VIR_TYPE = ")
                        strCompReq.Append(p_strTypeTrans)
                        strCompReq.Append("  and VIR.VPNAME = '")
                        strCompReq.Append(Entity_Name)
                        strCompReq.Append("' and VIR.IDTRSVIR in (")
                        strCompReq.Append(strModVirsRq)
                        strCompReq.Append(") ")
                        ' Only rows still at STATUS 2 are reported and changed.
                        strCompReq.Append(" and VIR.STATUS = 2 ")
                        strCompReq.Append(strBatchSql)
                        If Not (strSql.Length = 0) Then
                            strCompReq.Append(" and VIR.IDTRSVIR not in (")
                            strCompReq.Append(strSql.ToString)
                            strCompReq.Append(")")
                        End If

                        oCmd.CommandText = strCompReq.ToString

                        oRs = oCmd.Execute

                        ' The recordset is walked row by row while UpdateTableStatus reuses oCmd.
                        While Not (oRs.EOF)

                            ' The history gets the new status before the UPDATE, inside the same
                            ' transaction.
                            Me.UpdateTableStatus(oCmd, oRs.Fields("IDTRSVIR").Value.ToString, strStatus, User_Name, FullUser_Name, "", "", "", "", "", "ORDERPAYSTATUS", "")

                            strReturnXml.Append("<row>")
                            strReturnXml.Append("<id>")
                            strReturnXml.Append(oRs.Fields("IDTRSVIR").Value.ToString)
                            strReturnXml.Append("</id>")
                            strReturnXml.Append("<ref><![CDATA[")
                            strReturnXml.Append(oRs.Fields("REFERENCE").Value.ToString)
                            strReturnXml.Append("]]></ref>")
                            strReturnXml.Append("<d>")
                            If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                                strReturnXml.Append(CDate(oRs.Fields("OP_DATE").Value).ToString("MM/dd/yyyy"))
                            Else
                                strReturnXml.Append(CDate(oRs.Fields("OP_DATE").Value).ToString("dd/MM/yyyy"))
                            End If
                            strReturnXml.Append("</d>")
                            strReturnXml.Append("<m>")
                            strReturnXml.Append(FormatISOAmount(oRs.Fields("CURRENCY_AMOUNT").Value.ToString, Math.Round(AmountToDbl(oRs.Fields("AMOUNT").Value.ToString), 3)))
                            strReturnXml.Append("</m>")

                            strReturnXml.Append("<cur>")
                            strReturnXml.Append(oRs.Fields("CURRENCY_AMOUNT").Value.ToString)
                            strReturnXml.Append("</cur>")

                            strReturnXml.Append("<cpte>")
                            strReturnXml.Append(oRs.Fields("ACCT_FROM").Value.ToString)
                            strReturnXml.Append("</cpte>")

                            strReturnXml.Append("<paye><![CDATA[")
                            strReturnXml.Append(oRs.Fields("PAYE").Value.ToString)
                            strReturnXml.Append("]]></paye>")
                            strReturnXml.Append("</row>")

                            oRs.MoveNext()

                        End While

                        oRs = Nothing

                        strCompReq.Remove(0, strCompReq.Length)

                        ' The UPDATE repeats the SELECT's WHERE, so it changes the rows just
                        ' reported.
                        strCompReq.Append("UPDATE ")
                        strCompReq.Append(strTable)
                        strCompReq.Append(" SET STATUS = ")
                        strCompReq.Append(strStatus)
                        If Not String.IsNullOrEmpty(strCause) Then
                            strCompReq.Append(", CAUSE = N'")
                            strCompReq.Append(strCause.Replace("'", "''"))
                            strCompReq.Append("'")
                        End If
                        ' As in ImplValTrn, FROM ORDERPAYDATA VIR is added for every backend other
                        ' than 2.
                        If Dsn_FiType <> 2 Then
                            strCompReq.Append(" FROM ORDERPAYDATA VIR ")
                        End If

                        strCompReq.Append(" WHERE VIR.VIR_TYPE = ")
                        strCompReq.Append(p_strTypeTrans)
                        strCompReq.Append("  and VIR.VPNAME = '")
                        strCompReq.Append(Entity_Name)
                        strCompReq.Append("' and VIR.IDTRSVIR in (")
                        strCompReq.Append(strModVirsRq)
                        strCompReq.Append(") ")
                        strCompReq.Append(" and VIR.STATUS = 2 ")
                        strCompReq.Append(strBatchSql)
                        If Not (strSql.Length = 0) Then
                            strCompReq.Append(" and VIR.IDTRSVIR not in (")
                            strCompReq.Append(strSql.ToString)
                            strCompReq.Append(")")
                        End If

                        oCmd.CommandText = strCompReq.ToString
                        strCompReq.Remove(0, strCompReq.Length)

                        ' p receives the count of changed rows for p_lngNbTrn.
                        oCmd.Execute(p, , ExecuteOptionEnum.adExecuteNoRecords)

                        p_lngNbTrn = CLng(p)

                    End If

                Else

                    ' Id-list path, chunked as in ImplAnnulTrn.
                    For i = 1 To vModVirs.GetLength(0) - 1
                        j = vModVirs(i).IndexOf("="c)

                        If strSql.Length = 0 Then
                            strSql.Append(vModVirs(i).Substring(j + 1, vModVirs(i).Length - 1 - j))
                        Else

                            strSql.Append(",")
                            strSql.Append(vModVirs(i).Substring(j + 1, vModVirs(i).Length - 1 - j))

                        End If

                        ' Flush at 2500 characters or at the last entry.
                        If strSql.Length > 2500 Or i = vModVirs.GetLength(0) - 1 Then

                            strCompReq.Append("UPDATE ")
                            strCompReq.Append(strTable)
                            strCompReq.Append(" SET STATUS = ")
                            strCompReq.Append(strStatus)
                            If Not String.IsNullOrEmpty(strCause) Then
                                strCompReq.Append(", CAUSE = N'")
                                strCompReq.Append(strCause.Replace("'", "''"))
                                strCompReq.Append("'")
                            End If
                            If Dsn_FiType <> 2 Then
                                strCompReq.Append(" FROM ORDERPAYDATA VIR ")
                            End If

                            strCompReq.Append(" WHERE VIR.VIR_TYPE = ")
                            strCompReq.Append(p_strTypeTrans)
                            strCompReq.Append("  and VIR.VPNAME = '")
                            strCompReq.Append(Entity_Name)
                            strCompReq.Append("' and VIR.IDTRSVIR in (")
                            strCompReq.Append(strSql.ToString)
                            strCompReq.Append(") ")
                            strCompReq.Append(" and VIR.STATUS = 2 ")
                            strCompReq.Append(strBatchSql)

                            oCmd.CommandText = strCompReq.ToString
                            strCompReq.Remove(0, strCompReq.Length)

                            oCmd.Execute(p, , ExecuteOptionEnum.adExecuteNoRecords)

                            ' The chunk's count is added to the running total.
                            p_lngNbTrn += CLng(p)

                            ' The read-back runs only when the chunk changed rows.
                            If CLng(p) Then

                                strCompReq.Append(" SELECT IDTRSVIR,REFERENCE,OP_DATE,AMOUNT,CURRENCY_AMOUNT,ACCT_FROM,PAYE FROM ")
                                strCompReq.Append(strTable)
                                If Dsn_FiType <> 2 Then
                                    strCompReq.Append(" VIR ")
                                End If

                                strCompReq.Append(" WHERE VIR.VIR_TYPE = ")
                                strCompReq.Append(p_strTypeTrans)
                                strCompReq.Append("  and VIR.VPNAME = '")
                                strCompReq.Append(Entity_Name)
                                strCompReq.Append("' and VIR.IDTRSVIR in (")
                                strCompReq.Append(strSql.ToString)
                                strCompReq.Append(") ")
                                ' Rows are read back by the new status, so chunk rows already at
                                ' that status are included.
                                strCompReq.Append(" and VIR.STATUS = ")
                                strCompReq.Append(strStatus)
                                strCompReq.Append(strBatchSql)

                                oCmd.CommandText = strCompReq.ToString
                                oRs = oCmd.Execute

                                While Not (oRs.EOF)

                                    ' Same per-row history call as in the ALL path.
                                    Me.UpdateTableStatus(oCmd, oRs.Fields("IDTRSVIR").Value.ToString, strStatus, User_Name, FullUser_Name, "", "", "", "", "", "ORDERPAYSTATUS", "")

                                    strReturnXml.Append("<row>")
                                    strReturnXml.Append("<id>")
                                    strReturnXml.Append(oRs.Fields("IDTRSVIR").Value.ToString)
                                    strReturnXml.Append("</id>")
                                    strReturnXml.Append("<ref><![CDATA[")
                                    strReturnXml.Append(oRs.Fields("REFERENCE").Value.ToString)
                                    strReturnXml.Append("]]></ref>")
                                    strReturnXml.Append("<d>")
                                    If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                                        strReturnXml.Append(CDate(oRs.Fields("OP_DATE").Value).ToString("MM/dd/yyyy"))
                                    Else
                                        strReturnXml.Append(CDate(oRs.Fields("OP_DATE").Value).ToString("dd/MM/yyyy"))
                                    End If
                                    strReturnXml.Append("</d>")
                                    strReturnXml.Append("<m>")
                                    strReturnXml.Append(FormatISOAmount(oRs.Fields("CURRENCY_AMOUNT").Value.ToString, Math.Round(AmountToDbl(oRs.Fields("AMOUNT").Value.ToString), 3)))
                                    strReturnXml.Append("</m>")

                                    strReturnXml.Append("<cur>")
                                    strReturnXml.Append(oRs.Fields("CURRENCY_AMOUNT").Value.ToString)
                                    strReturnXml.Append("</cur>")

                                    strReturnXml.Append("<cpte>")
                                    strReturnXml.Append(oRs.Fields("ACCT_FROM").Value.ToString)
                                    strReturnXml.Append("</cpte>")

                                    strReturnXml.Append("<paye><![CDATA[")
                                    strReturnXml.Append(oRs.Fields("PAYE").Value.ToString)
                                    strReturnXml.Append("]]></paye>")
                                    strReturnXml.Append("</row>")

                                    oRs.MoveNext()

                                End While

                                oRs = Nothing

                            End If

                            strCompReq.Remove(0, strCompReq.Length)
                            strSql.Remove(0, strSql.Length)
                        End If
                    Next
                End If

                ' Closes the block after the last chunk.
                strReturnXml.Append("</aut>")

                ' One commit for all chunks and their history rows.
                oConn.CommitTrans()

                strReturnXml.Append("<ntrn>")
                strReturnXml.Append(p_lngNbTrn.ToString)
                strReturnXml.Append("</ntrn>")
                strReturnXml.Append("<idbatch>")
                strReturnXml.Append(strIdBatch)
                strReturnXml.Append("</idbatch>")
                ' The current time, in locale order, as in ImplValTrn.
                strReturnXml.Append("<date>")
                If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                    strReturnXml.Append(Date.Now.ToString("MM/dd/yyyy HH:mm:ss"))
                Else
                    strReturnXml.Append(Date.Now.ToString("dd/MM/yyyy HH:mm:ss"))
                End If
                strReturnXml.Append("</date>")
            End If

            oCmd = Nothing
            oConn.Close()
            oConn = Nothing
            strCompReq = Nothing
            strSql = Nothing
            ImplAutTrn = strReturnXml.ToString

        Catch ex As Exception
            strCompReq = Nothing
            strSql = Nothing
            ' FreeDbContext gets the recordset, the command, the connection and iTrans before
            ' [15013] is raised.
            FreeDbContext(oRs, oCmd, oConn, iTrans)
            If Not oRs Is Nothing Then
                oRs = Nothing
            End If
            If Not oCmd Is Nothing Then
                oCmd = Nothing
            End If
            If Not oConn Is Nothing Then
                oConn = Nothing
            End If

            If (Not WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[15013]" + ex.Message + "<!--" + ex.StackTrace + "-->") ' version sans log fichier
            Else
                RaiseComException("[15013]" + ex.Message) ' version sans log fichier
            End If
        End Try
    End Function

End Class
