' Creates payment batches and closes expired mandates on the Dsn_Fi database through ADO, building
' every SQL statement as text in a StringBuilder that is emptied right after being copied into the
' command. ImplGenIdBatch and ImplRunCloseMandat each open their own client-cursor connection,
' begin a transaction, commit on success, and on failure pass the recordset, command, connection
' and transaction level to FreeDbContext. m_CreateBatchId runs only on a command the caller has
' already bound to an open connection, and it neither begins nor ends a transaction. Each failure
' is re-raised through RaiseComException with a numeric code in brackets. The WriteStackTrace flag
' decides whether the stack trace is appended inside an HTML comment.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Text
Imports TRANSCO = TranscodageLib
Imports COMMONOBJECTLib
Imports System.Collections.Generic
Imports System.Globalization
Imports Sage.Eb.Sync.Data

Partial Public Class ImplAPRUN
    Inherits BASE

    ''' <summary>
    ''' The batch row is inserted, its generated IDBATCH is read back, a status row is added, and
    ''' then unbatched VIR_TMP rows of p_strEntityName, p_strVuname and p_strIdCat are assigned to
    ''' the batch, all on the caller's command.
    ''' </summary>
    Private Sub m_CreateBatchId(ByRef p_oCmd As Command, ByVal p_strEntityName As String, ByVal p_strVuname As String,
                                ByVal p_strVirType As String, ByVal p_strIdCat As String)
        ' The timestamp, random number and batch id are kept as strings because each one is pasted
        ' straight into the SQL text of several statements below.
        Dim l_dtCurDateOb As DateTime = New DateTime
        Dim l_strCurDate As String
        Dim l_strRndNumber As String = Nothing
        Dim l_lngIdBatch As String = Nothing
        Dim l_oRandom As Random = New Random
        Dim l_oStr As New StringBuilder("", 512)

        Try

            l_dtCurDateOb = DateTime.Now
            ' The escaped format yields an ODBC timestamp literal of the form {ts 'yyyy-MM-dd
            ' HH:mm:ss'}. The same literal is reused in the insert, the lookup and the status row,
            ' so DATE_TIME_CREAT compares equal to exactly what was written, to the second.
            l_strCurDate = l_dtCurDateOb.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)

            ' Masking the hash code with Integer.MaxValue clears its sign bit so Next never
            ' receives a negative bound. For example, -5 And Integer.MaxValue gives 2147483643. A
            ' zero bound makes Next return 0.
            l_strRndNumber = l_oRandom.Next(l_oRandom.GetHashCode And Integer.MaxValue).ToString

            'Add the command to register the Ap
            l_oStr.Append("INSERT INTO PAYBATCH (FILENAME,APP_ORI,APP_DESC,STATUS,RANDOM,REC_DATE,DATE_TIME_CREAT,")
            ' FILENAME gets the fixed marker '$GENIDBATCHFORSYNC$'. The row starts with STATUS 0,
            ' IMPLEVEL 0, IMPSOURCE 1, the VIR type as IMPTYPE and a null IDFILE. REC_DATE comes
            ' from the ODBC now() function on the server, while DATE_TIME_CREAT takes the
            ' client-side literal.
            l_oStr.Append("VUNAME,IMPLEVEL,IMPSOURCE,IMPTYPE,IDFILE) VALUES ('$GENIDBATCHFORSYNC$','XBE','INTEGRATED SYSTEM',0,")
            l_oStr.Append(l_strRndNumber)
            l_oStr.Append(",{fn now()},")
            l_oStr.Append(l_strCurDate.ToString)
            l_oStr.Append(",'")
            ' Doubling single quotes keeps the value inside its SQL string literal, so a'b is
            ' written as 'a''b'.
            l_oStr.Append(Replace(p_strVuname, "'", "''"))
            l_oStr.Append("',0,1,'")
            l_oStr.Append(Replace(p_strVirType, "'", "''"))
            l_oStr.Append("',null)")

            p_oCmd.CommandText = l_oStr.ToString
            l_oStr.Remove(0, l_oStr.Length)
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            ' The generated IDBATCH is found again only through the RANDOM value and creation
            ' timestamp that were just inserted, so both must come from the same variables used in
            ' the insert.
            l_oStr.Append("select IDBATCH from PAYBATCH where RANDOM = ")
            l_oStr.Append(l_strRndNumber)
            l_oStr.Append(" AND DATE_TIME_CREAT = ")
            l_oStr.Append(l_strCurDate.ToString)

            p_oCmd.CommandText = l_oStr.ToString
            l_oStr.Remove(0, l_oStr.Length)
            'Retrieve the idbatch key
            l_lngIdBatch = p_oCmd.Execute.Fields(0).Value.ToString

            ' The first status row mirrors the batch: status 0, the same creation timestamp, and
            ' the '$SYSTEM$' marker as both user columns.
            l_oStr.Append("INSERT INTO STATUS_PAYBATCH (IDBATCH,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) values (")

            l_oStr.Append(l_lngIdBatch)
            l_oStr.Append(",0,")
            l_oStr.Append(l_strCurDate.ToString)
            l_oStr.Append(",'$SYSTEM$','$SYSTEM$')")

            p_oCmd.CommandText = l_oStr.ToString
            l_oStr.Remove(0, l_oStr.Length)
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            'Update the AP_TMP table
            l_oStr.Append("UPDATE VIR_TMP SET IDBATCH = ")
            l_oStr.Append(l_lngIdBatch)
            l_oStr.Append(" WHERE IDBATCH IS NULL AND IDCAT = ")
            ' Parsing p_strIdCat as a Long and writing it back with the invariant culture puts a
            ' plain integer into the SQL, so " 42 " becomes 42. A non-numeric value throws and is
            ' reported as code 12013.
            l_oStr.Append(Long.Parse(p_strIdCat, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture))
            l_oStr.Append(" AND VPNAME = '")
            l_oStr.Append(Replace(p_strEntityName, "'", "''"))
            l_oStr.Append("' AND VUNAME = '")
            l_oStr.Append(Replace(p_strVuname, "'", "''"))
            l_oStr.Append("'")

            p_oCmd.CommandText = l_oStr.ToString
            l_oStr.Remove(0, l_oStr.Length)
            ' Only VIR_TMP rows that still have a null IDBATCH are claimed, so rows already
            ' assigned to another batch keep their batch.
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            l_oRandom = Nothing
            l_dtCurDateOb = Nothing
            l_strRndNumber = Nothing
            l_oStr = Nothing
            Exit Sub

        Catch e As Exception

            l_oRandom = Nothing
            l_dtCurDateOb = Nothing
            l_strRndNumber = Nothing
            l_oStr = Nothing
            l_lngIdBatch = Nothing

            ' Only the first failure while WriteStackTrace is False carries the stack trace,
            ' wrapped in an HTML comment. Once the flag is set, later failures report only the
            ' message. No rollback happens here; the caller's transaction handling takes care of
            ' it.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[12013]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[12013]" & e.Message)
            End If
        End Try
    End Sub

    ' Permet de notifier l'application des ordres de paiements qu'il faut créer 
    Public Sub ImplGenIdBatch(ByVal p_strCpEntityName As String, ByVal p_strCpVuname As String, ByRef p_strIdBatch As String)

        ' The command is initialised before the connection exists and is bound to it only after
        ' BeginTrans. This way every query below, including those run by m_CreateOpBatchId, shares
        ' the one transaction. The value returned by BeginTrans is kept for FreeDbContext.
        Dim l_oADOConnection As Connection = New ConnectionClass
        Dim l_oCmd As Command = New CommandClass
        Dim l_lngIdTrans As Integer = 0
        Dim l_oStrBuilder As New StringBuilder("", 512)
        ' This builder is handed to m_CreateOpBatchId on each qualifying AP, and its text becomes
        ' p_strIdBatch. It stays empty when the entity is not a CP or no AP qualifies.
        Dim l_oStrIdBatch As New StringBuilder("", 512)
        Dim l_oRdSet As Recordset = Nothing
        Try

            InitCommand(l_oCmd, True)

            With l_oADOConnection
                .CursorLocation = CursorLocationEnum.adUseClient
                .Open(Dsn_Fi)
                InitConnection(l_oADOConnection)
                l_lngIdTrans = .BeginTrans
            End With

            l_oCmd.ActiveConnection = l_oADOConnection

            'Checks if the  entity is CP
            l_oStrBuilder.Append("SELECT IS_CP FROM ENTITE WHERE VPNAME = '")
            l_oStrBuilder.Append(Replace(p_strCpEntityName, "'", "''"))
            l_oStrBuilder.Append("'")

            l_oCmd.CommandText = l_oStrBuilder.ToString
            l_oStrBuilder.Remove(0, l_oStrBuilder.Length)

            l_oRdSet = l_oCmd.Execute

            ' An unknown entity (empty recordset) or an IS_CP value other than 1 skips all the
            ' work. The method still commits and returns an empty p_strIdBatch.
            If Not l_oRdSet.EOF AndAlso CInt(l_oRdSet.Fields("IS_CP").Value) = 1 Then
                l_oRdSet.Close() : l_oRdSet = Nothing
                'Retrieves all Ap concerning the CP
                l_oStrBuilder.Append("SELECT AP_CAT.IDAP FROM ORDERPAYDATA,AP_CAT WHERE ORDERPAYDATA.IDCAT = AP_CAT.IDCAT AND AP_CAT.IDAP IN ")
                l_oStrBuilder.Append("(SELECT IDAP FROM AP WHERE AP.APLEVEL = 0 AND AP.STATUS = 1 AND AP.APTYPE = 0 AND AP.VPNAME = '")
                l_oStrBuilder.Append(Replace(p_strCpEntityName, "'", "''"))
                l_oStrBuilder.Append("' AND AP.CP=0) AND ORDERPAYDATA.STATUS = 14 ")
                l_oStrBuilder.Append("AND ORDERPAYDATA.VPNAME in (SELECT VPNAME FROM ENTITE WHERE NAME_CP = '")
                l_oStrBuilder.Append(Replace(p_strCpEntityName, "'", "''"))
                l_oStrBuilder.Append("' AND IS_CP = 0) GROUP BY AP_CAT.IDAP ")

                l_oCmd.CommandText = l_oStrBuilder.ToString
                l_oStrBuilder.Remove(0, l_oStrBuilder.Length)

                l_oRdSet = l_oCmd.Execute

                If Not l_oRdSet.EOF Then
                    ' GetRows returns a two-dimensional array indexed as (field, row).
                    ' GetLength(1) is therefore the row count, and GetValue(0, i) is the IDAP of
                    ' row i.
                    Dim l_oAPArray As Array = l_oRdSet.GetRows

                    l_oRdSet.Close() : l_oRdSet = Nothing

                    Dim l_iAPIdx As Integer

                    For l_iAPIdx = 0 To l_oAPArray.GetLength(1) - 1

                        l_oStrBuilder.Append("SELECT count(*) AS CNT FROM AP_EXEC_HST,AP_EXEC ")
                        ' An AP is skipped when it has any AP_EXEC_HST row of TASKTYPE 10 with
                        ' status other than 2 whose AP_EXEC row has status other than 7. Only a
                        ' count of 0 lets a batch be created for it.
                        l_oStrBuilder.Append("WHERE AP_EXEC.IDAP = AP_EXEC_HST.IDAP AND AP_EXEC_HST.TASKTYPE=10 AND AP_EXEC.STATUS <> 7 AND AP_EXEC_HST.STATUS <> 2 AND AP_EXEC_HST.IDAP = ")
                        l_oStrBuilder.Append(l_oAPArray.GetValue(0, l_iAPIdx).ToString)

                        l_oCmd.CommandText = l_oStrBuilder.ToString
                        l_oStrBuilder.Remove(0, l_oStrBuilder.Length)

                        l_oRdSet = l_oCmd.Execute

                        If CLng(l_oRdSet.Fields("CNT").Value) = 0 Then
                            l_oRdSet.Close() : l_oRdSet = Nothing
                            m_CreateOpBatchId(l_oCmd, p_strCpEntityName, p_strCpVuname, l_oStrIdBatch, l_oAPArray.GetValue(0, l_iAPIdx).ToString)
                        Else
                            ' The recordset is closed in both branches, so each loop pass starts
                            ' with no open result on the shared command.
                            l_oRdSet.Close() : l_oRdSet = Nothing
                        End If
                    Next l_iAPIdx

                End If
            End If

            l_oRdSet = Nothing
            l_oStrBuilder = Nothing

            l_oADOConnection.CommitTrans()
            l_oCmd = Nothing
            l_oADOConnection.Close()
            l_oADOConnection = Nothing
            ' p_strIdBatch is set only after the commit succeeds. On failure the ByRef argument
            ' keeps the caller's value.
            p_strIdBatch = l_oStrIdBatch.ToString
            l_oStrIdBatch = Nothing

            Exit Sub

        Catch e As Exception
            l_oStrBuilder = Nothing
            l_oStrIdBatch = Nothing

            ' Both builders are dropped before FreeDbContext releases the database objects, and
            ' the error is raised as code 12012.
            FreeDbContext(l_oRdSet, l_oCmd, l_oADOConnection, l_lngIdTrans)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[12012]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[12012]" & e.Message)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Works in two steps inside one transaction. When p_iDaysBefore is 0 or more, it first adds to
    ''' p_oNotif the references of mandates that will expire within p_iDaysBefore days, grouped by
    ''' entity. It then closes every mandate that has already expired. A negative p_iDaysBefore
    ''' skips the notification step only.
    ''' </summary>
    Public Sub ImplRunCloseMandat(ByVal p_iNumMonth As Integer, ByVal p_iDaysBefore As Integer, ByRef p_oNotif As REQUESTDATA)

        'Connexion au SGBD
        Dim l_oADOConnection As New ConnectionClass
        Dim l_oCmd As New CommandClass
        Dim l_lngIdTrans As Integer = 0
        Dim l_oStrBuilder As New StringBuilder("", 512)
        Dim l_oRdSet As Recordset = Nothing
        Dim l_oArray As Array
        Dim l_lRow As Integer
        Dim l_strVpn As String = Nothing

        Try

            InitCommand(l_oCmd, True)

            With l_oADOConnection
                .CursorLocation = CursorLocationEnum.adUseClient
                .Open(Dsn_Fi)
                InitConnection(l_oADOConnection)
                l_lngIdTrans = .BeginTrans()
            End With

            l_oCmd.ActiveConnection = l_oADOConnection

            'Lock the Mandat
            If p_iDaysBefore >= 0 Then
                ' Recherche des Mandats en cours d'utilisation (au moins un virement dont la date d'échéance n'est pas inférieure à la date courante)
                l_oStrBuilder.Append("SELECT MANDAT.REFERENCE,MANDAT.VPNAME FROM MANDAT, VIR WHERE VIR_TYPE = 6 AND VIR.STATUS >= 8 ")
                l_oStrBuilder.Append("AND VIR.STATUS <> 13 AND VIR.STATUS <> 1008 AND MANDAT.STATUS <> 5 AND MANDAT.IDMANDAT = VIR.IDMANDAT ")
                l_oStrBuilder.Append("GROUP BY MANDAT.REFERENCE,MANDAT.VPNAME")
                ' Dsn_FiType picks the SQL dialect: 2 uses add_months and SYSDATE, 3 uses
                ' TIMESTAMPADD and CURRENT_TIMESTAMP, and any other value uses DATEADD and
                ' GETDATE. All three branches must express the same condition.
                If Dsn_FiType = 2 Then
                    l_oStrBuilder.Append(" HAVING MAX(add_months(VIR.OP_DATE, ")
                    l_oStrBuilder.Append(p_iNumMonth)
                    l_oStrBuilder.Append(")) <= SYSDATE + ")
                    l_oStrBuilder.Append(p_iDaysBefore)
                ElseIf Dsn_FiType = 3 Then
                    l_oStrBuilder.Append(" HAVING MAX(TIMESTAMPADD(Month, ")
                    l_oStrBuilder.Append(p_iNumMonth)
                    l_oStrBuilder.Append(", VIR.OP_DATE)) <= CURRENT_TIMESTAMP + ")
                    l_oStrBuilder.Append(p_iDaysBefore)
                Else
                    l_oStrBuilder.Append(" HAVING MAX(DATEADD(Month, ")
                    l_oStrBuilder.Append(p_iNumMonth)
                    l_oStrBuilder.Append(", VIR.OP_DATE)) <= GETDATE() + ")
                    l_oStrBuilder.Append(p_iDaysBefore)
                End If
                l_oStrBuilder.Append(" UNION ")
                ' The second branch covers mandates with no such VIR. It dates them from the later
                ' of DATE_MIGR and DATE_SIGN, from whichever one is present, or from
                ' DATE_TIME_CREA when both are null. UNION also drops duplicate reference and
                ' entity pairs.
                l_oStrBuilder.Append("SELECT MANDAT.REFERENCE,MANDAT.VPNAME FROM MANDAT WHERE MANDAT.STATUS <> 5 AND MANDAT.IDMANDAT NOT IN ")
                l_oStrBuilder.Append("(SELECT DISTINCT IDMANDAT FROM VIR WHERE IDMANDAT IS NOT NULL AND VIR_TYPE = 6 AND STATUS >= 8 ")
                l_oStrBuilder.Append("AND STATUS <> 13 AND STATUS <> 1008)")
                If Dsn_FiType = 2 Then
                    l_oStrBuilder.Append(" AND add_months(CASE WHEN MANDAT.DATE_MIGR IS NULL AND MANDAT.DATE_SIGN IS NULL THEN MANDAT.DATE_TIME_CREA WHEN MANDAT.DATE_MIGR IS NOT NULL AND MANDAT.DATE_SIGN IS NOT NULL THEN CASE WHEN MANDAT.DATE_MIGR >= MANDAT.DATE_SIGN THEN MANDAT.DATE_MIGR ELSE MANDAT.DATE_SIGN END WHEN MANDAT.DATE_MIGR IS NULL THEN MANDAT.DATE_SIGN ELSE MANDAT.DATE_MIGR END, ")
                    l_oStrBuilder.Append(p_iNumMonth)
                    l_oStrBuilder.Append(") <= SYSDATE + ")
                    l_oStrBuilder.Append(p_iDaysBefore)
                ElseIf Dsn_FiType = 3 Then
                    l_oStrBuilder.Append(" AND TIMESTAMPADD(Month, ")
                    l_oStrBuilder.Append(p_iNumMonth)
                    l_oStrBuilder.Append(", CASE WHEN MANDAT.DATE_MIGR IS NULL AND MANDAT.DATE_SIGN IS NULL THEN MANDAT.DATE_TIME_CREA WHEN MANDAT.DATE_MIGR IS NOT NULL AND MANDAT.DATE_SIGN IS NOT NULL THEN CASE WHEN MANDAT.DATE_MIGR >= MANDAT.DATE_SIGN THEN MANDAT.DATE_MIGR ELSE MANDAT.DATE_SIGN END WHEN MANDAT.DATE_MIGR IS NULL THEN MANDAT.DATE_SIGN ELSE MANDAT.DATE_MIGR END) <= CURRENT_TIMESTAMP + ")
                    l_oStrBuilder.Append(p_iDaysBefore)
                Else
                    l_oStrBuilder.Append(" AND DATEADD(Month, ")
                    l_oStrBuilder.Append(p_iNumMonth)
                    l_oStrBuilder.Append(", CASE WHEN MANDAT.DATE_MIGR IS NULL AND MANDAT.DATE_SIGN IS NULL THEN MANDAT.DATE_TIME_CREA WHEN MANDAT.DATE_MIGR IS NOT NULL AND MANDAT.DATE_SIGN IS NOT NULL THEN CASE WHEN MANDAT.DATE_MIGR >= MANDAT.DATE_SIGN THEN MANDAT.DATE_MIGR ELSE MANDAT.DATE_SIGN END WHEN MANDAT.DATE_MIGR IS NULL THEN MANDAT.DATE_SIGN ELSE MANDAT.DATE_MIGR END) <= GETDATE() + ")
                    l_oStrBuilder.Append(p_iDaysBefore)
                End If
                l_oCmd.CommandText = l_oStrBuilder.ToString
                l_oStrBuilder.Remove(0, l_oStrBuilder.Length)
                l_oRdSet = l_oCmd.Execute
                While Not l_oRdSet.EOF
                    ' VPNAME is trimmed before use as the key, so padded values from the database
                    ' land under one entry. Each entity's value accumulates references, one per
                    ' line.
                    l_strVpn = CType(l_oRdSet.Fields("VPNAME").Value, String).Trim()
                    If p_oNotif.ContainsKey(l_strVpn) Then
                        p_oNotif.Item(l_strVpn) = p_oNotif.Item(l_strVpn).ToString & CType(l_oRdSet.Fields("REFERENCE").Value, String) & System.Environment.NewLine
                    Else
                        p_oNotif.Add(l_strVpn, CType(l_oRdSet.Fields("REFERENCE").Value, String) & System.Environment.NewLine)
                    End If
                    l_oRdSet.MoveNext()
                End While
                l_oRdSet.Close() : l_oRdSet = Nothing
            End If

            ' Recherche des Mandats en cours d'utilisation (au moins un virement dont la date d'échéance n'est pas inférieure à la date courante)
            l_oStrBuilder.Append("SELECT MANDAT.IDMANDAT, MANDAT.IDMANDATORI FROM MANDAT, VIR WHERE VIR_TYPE = 6 AND VIR.STATUS >= 8 ")
            l_oStrBuilder.Append("AND VIR.STATUS <> 13 AND VIR.STATUS <> 1008 AND MANDAT.STATUS <> 5 AND MANDAT.IDMANDAT = VIR.IDMANDAT ")
            l_oStrBuilder.Append("GROUP BY MANDAT.IDMANDAT, MANDAT.IDMANDATORI")
            If Dsn_FiType = 2 Then
                l_oStrBuilder.Append(" HAVING MAX(add_months(VIR.OP_DATE, ")
                l_oStrBuilder.Append(p_iNumMonth)
                l_oStrBuilder.Append(")) <= SYSDATE ")
            ElseIf Dsn_FiType = 3 Then
                l_oStrBuilder.Append(" HAVING MAX(TIMESTAMPADD(Month, ")
                l_oStrBuilder.Append(p_iNumMonth)
                l_oStrBuilder.Append(", VIR.OP_DATE)) <= CURRENT_TIMESTAMP ")
            Else
                l_oStrBuilder.Append(" HAVING MAX(DATEADD(Month, ")
                l_oStrBuilder.Append(p_iNumMonth)
                l_oStrBuilder.Append(", VIR.OP_DATE)) <= GETDATE() ")
            End If
            l_oStrBuilder.Append(" UNION ")
            l_oStrBuilder.Append("SELECT MANDAT.IDMANDAT, MANDAT.IDMANDATORI FROM MANDAT WHERE MANDAT.STATUS <> 5 AND MANDAT.IDMANDAT NOT IN ")
            l_oStrBuilder.Append("(SELECT DISTINCT IDMANDAT FROM VIR WHERE IDMANDAT IS NOT NULL AND VIR_TYPE = 6 AND STATUS >= 8 ")
            l_oStrBuilder.Append("AND STATUS <> 13 AND STATUS <> 1008)")
            If Dsn_FiType = 2 Then
                l_oStrBuilder.Append(" AND add_months(CASE WHEN MANDAT.DATE_MIGR IS NULL AND MANDAT.DATE_SIGN IS NULL THEN MANDAT.DATE_TIME_CREA WHEN MANDAT.DATE_MIGR IS NOT NULL AND MANDAT.DATE_SIGN IS NOT NULL THEN CASE WHEN MANDAT.DATE_MIGR >= MANDAT.DATE_SIGN THEN MANDAT.DATE_MIGR ELSE MANDAT.DATE_SIGN END WHEN MANDAT.DATE_MIGR IS NULL THEN MANDAT.DATE_SIGN ELSE MANDAT.DATE_MIGR END, ")
                l_oStrBuilder.Append(p_iNumMonth)
                l_oStrBuilder.Append(") <= SYSDATE ")
            ElseIf Dsn_FiType = 3 Then
                l_oStrBuilder.Append(" AND TIMESTAMPADD(Month, ")
                l_oStrBuilder.Append(p_iNumMonth)
                l_oStrBuilder.Append(", CASE WHEN MANDAT.DATE_MIGR IS NULL AND MANDAT.DATE_SIGN IS NULL THEN MANDAT.DATE_TIME_CREA WHEN MANDAT.DATE_MIGR IS NOT NULL AND MANDAT.DATE_SIGN IS NOT NULL THEN CASE WHEN MANDAT.DATE_MIGR >= MANDAT.DATE_SIGN THEN MANDAT.DATE_MIGR ELSE MANDAT.DATE_SIGN END WHEN MANDAT.DATE_MIGR IS NULL THEN MANDAT.DATE_SIGN ELSE MANDAT.DATE_MIGR END) <= CURRENT_TIMESTAMP ")
            Else
                l_oStrBuilder.Append(" AND DATEADD(Month, ")
                l_oStrBuilder.Append(p_iNumMonth)
                l_oStrBuilder.Append(", CASE WHEN MANDAT.DATE_MIGR IS NULL AND MANDAT.DATE_SIGN IS NULL THEN MANDAT.DATE_TIME_CREA WHEN MANDAT.DATE_MIGR IS NOT NULL AND MANDAT.DATE_SIGN IS NOT NULL THEN CASE WHEN MANDAT.DATE_MIGR >= MANDAT.DATE_SIGN THEN MANDAT.DATE_MIGR ELSE MANDAT.DATE_SIGN END WHEN MANDAT.DATE_MIGR IS NULL THEN MANDAT.DATE_SIGN ELSE MANDAT.DATE_MIGR END) <= GETDATE() ")
            End If
            l_oCmd.CommandText = l_oStrBuilder.ToString
            l_oStrBuilder.Remove(0, l_oStrBuilder.Length)
            l_oRdSet = l_oCmd.Execute
            If Not l_oRdSet.EOF Then
                l_oArray = l_oRdSet.GetRows
                l_oRdSet.Close() : l_oRdSet = Nothing

                For l_lRow = 0 To l_oArray.GetLength(1) - 1
                    'Update the Mandat status
                    l_oStrBuilder.Append("UPDATE ")
                    ' When IDMANDATORI is null, the mandate's own MANDAT row is closed by
                    ' IDMANDAT. Otherwise MDTMASTER is updated using IDMANDATORI as the IDMANDAT
                    ' key. Both the table and the key follow the same null test.
                    l_oStrBuilder.Append(If(l_oArray.GetValue(1, l_lRow) Is DBNull.Value, " MANDAT ", " MDTMASTER "))
                    ' STATUS 5 is exactly the status both selections exclude, so a MANDAT row
                    ' closed here is not picked again on a later run.
                    l_oStrBuilder.Append(" SET ID_LAST_ACTION = 7, STATUS = 5")
                    l_oStrBuilder.Append(", MOTIF_LAST_MODIF = N'$5$'")
                    l_oStrBuilder.Append(", VUNAME_LAST_ACTION = '$SYSTEM$'")
                    l_oStrBuilder.Append(", FULLVUNAME_LAST_ACTION = N'$SYSTEM$'")
                    l_oStrBuilder.Append(" WHERE IDMANDAT = ")
                    l_oStrBuilder.Append(If(l_oArray.GetValue(1, l_lRow) Is DBNull.Value, l_oArray.GetValue(0, l_lRow).ToString, l_oArray.GetValue(1, l_lRow).ToString))
                    l_oCmd.CommandText = l_oStrBuilder.ToString
                    l_oStrBuilder.Remove(0, l_oStrBuilder.Length)
                    l_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                Next
            End If

            l_oADOConnection.CommitTrans()
            l_oCmd = Nothing
            l_oADOConnection.Close()
            l_oADOConnection = Nothing

            Exit Sub

        Catch e As Exception

            ' Failures release the database objects through FreeDbContext and are raised as code
            ' 12015. The Finally block then drops the builder and entity name whether or not an
            ' error occurred.
            FreeDbContext(l_oRdSet, l_oCmd, l_oADOConnection, l_lngIdTrans)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[12015]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[12015]" & e.Message)
            End If
        Finally
            l_oStrBuilder = Nothing
            l_strVpn = Nothing
        End Try

    End Sub

End Class
