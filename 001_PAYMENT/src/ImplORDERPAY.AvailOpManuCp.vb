' Batches the pending payment orders of a CP entity. It first checks that the entity has IS_CP =
' 1, then finds each distinct IDCAT/IDAP pair that still has unbatched orders in status 1, 2 or 4.
' For each pair it opens a transaction, gets a new id from m_CreateOpBatchId and writes that id
' into IDBATCH of the matching orders. Orders that still need validation or authorization are left
' out, and how they are found depends on Dsn_FiType. One connection and one command serve every
' statement, and any exception releases them through FreeDbContext before it is raised again as
' error 16027.
Imports System
Imports COMMONPAY
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class ImplORDERPAY
    Inherits BASE

#Region "Automatiser la saisie et l'autorisation des opérations déjà validées "
    
    ''' <summary>
    ''' p_strCpEntityName is the VPNAME checked in ENTITE and AP and is also passed to
    ''' m_CreateOpBatchId. p_strCpVuname is only passed to m_CreateOpBatchId. The method returns
    ''' nothing and reports failures only through RaiseComException.
    ''' </summary>
    Public Sub ImplAvailOpManuCp(ByVal p_strCpEntityName As String, ByVal p_strCpVuname As String)
        Dim cnx As New ADODB.Connection
        Dim m_aCommand As New ADODB.Command
        ' Holds the nesting level returned by BeginTrans and is handed to FreeDbContext on
        ' failure. It stays 0 when the failure happens before the first pair is processed.
        Dim m_iTrans As Integer = 0
        ' One builder is reused for every statement. After each statement is copied into
        ' CommandText the builder is cleared, otherwise the next query would be appended to the
        ' previous one.
        Dim m_sb As New System.Text.StringBuilder("", 512)

        Dim m_idBatch As Long
        Dim m_rs As ADODB.Recordset = Nothing
        Dim m_tabObj As System.Array
        Dim m_iLoop As Integer

        ' Declared as Object because ADO's Execute returns the records-affected count through this
        ' argument. The update reads it below to decide between commit and rollback.
        Dim m_lNumTrans As Object = Nothing
        Try
            Call InitCommand(m_aCommand, True)
            cnx.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            cnx.Open(Dsn_Fi)
            InitConnection(cnx)
            m_aCommand.ActiveConnection = cnx

            m_sb.Append("SELECT IS_CP FROM ENTITE WHERE VPNAME = '")
            ' Quotes are doubled so the name stays inside the SQL literal, e.g. O'Neil becomes
            ' O''Neil.
            m_sb.Append(Replace(p_strCpEntityName, "'", "''"))
            m_sb.Append("'")
            m_aCommand.CommandText = m_sb.ToString
            m_sb.Remove(0, m_sb.Length)

            m_rs = m_aCommand.Execute

            ' Nothing is batched unless the entity row exists and IS_CP is exactly 1. A missing
            ' entity or any other value goes straight to the normal cleanup.
            If (Not m_rs.EOF) AndAlso CInt(m_rs("IS_CP").Value) = 1 Then
                m_rs.Close()
                m_rs = Nothing

                ' Lists the IDCAT/IDAP pairs whose orders are candidates for batching. The AP row
                ' must be level 0, status 1, type 0, CP = 1 and owned by this entity. The order
                ' must be in status 1, 2 or 4, have no batch yet, belong to a CP entity, and not
                ' already appear in ORDERPAYVAL or ORDERPAYAUT.
                m_sb.Append("SELECT AP_CAT.IDCAT,AP_CAT.IDAP")
                m_sb.Append(" FROM ORDERPAYDATA,AP_CAT")
                m_sb.Append(" WHERE ORDERPAYDATA.IDCAT = AP_CAT.IDCAT")
                m_sb.Append(" AND AP_CAT.IDAP IN (SELECT IDAP FROM AP WHERE AP.APLEVEL = 0 AND AP.STATUS = 1 AND AP.APTYPE = 0 AND AP.VPNAME = '")
                m_sb.Append(Replace(p_strCpEntityName, "'", "''"))
                m_sb.Append("' AND AP.CP=1)")
                m_sb.Append(" AND (ORDERPAYDATA.STATUS = 1 OR ORDERPAYDATA.STATUS = 2 OR ORDERPAYDATA.STATUS = 4)")
                m_sb.Append(" AND ORDERPAYDATA.IDTRSVIR not in (select IDTRSVIR from ORDERPAYVAL UNION select IDTRSVIR from ORDERPAYAUT)")
                m_sb.Append(" AND ORDERPAYDATA.IDBATCH is null")
                m_sb.Append(" AND ORDERPAYDATA.VPNAME in (SELECT VPNAME FROM ENTITE WHERE IS_CP = 1)")
                ' Grouping yields each pair once, so a category with many orders still gets a
                ' single batch per IDAP.
                m_sb.Append(" GROUP BY AP_CAT.IDCAT,AP_CAT.IDAP ")
                m_aCommand.CommandText = m_sb.ToString
                m_sb.Remove(0, m_sb.Length)

                m_rs = m_aCommand.Execute

                If Not m_rs.EOF Then
                    ' GetRows returns a two-dimensional array indexed (column, row). Column 0 is
                    ' IDCAT and column 1 is IDAP, and GetLength(1) is the row count.
                    m_tabObj = m_rs.GetRows()
                    m_rs.Close()
                    m_rs = Nothing
                    For m_iLoop = 0 To m_tabObj.GetLength(1) - 1
                        ' Each pair gets its own transaction. If a later pair throws, the batches
                        ' already committed for earlier pairs stay in place.
                        m_iTrans = cnx.BeginTrans
                        ' The batch id is created from the IDAP of this row and shares m_aCommand,
                        ' so it runs on the same connection after BeginTrans.
                        m_idBatch = m_CreateOpBatchId(m_aCommand, p_strCpEntityName, p_strCpVuname, m_tabObj.GetValue(1, m_iLoop).ToString)
                        ' The update repeats the status and null-IDBATCH filters but limits them
                        ' to this row's IDCAT. The list of transfers to exclude is built next.
                        m_sb.Append("UPDATE ORDERPAYDATA SET IDBATCH = ")
                        m_sb.Append(m_idBatch)
                        m_sb.Append(" WHERE (ORDERPAYDATA.STATUS = 1 OR ORDERPAYDATA.STATUS = 2 OR ORDERPAYDATA.STATUS = 4)")
                        m_sb.Append(" AND ORDERPAYDATA.IDTRSVIR not in (")

                        ' With Dsn_FiType 3 the excluded transfers are worked out from VALIDTRANS
                        ' thresholds. Any other value reuses the ORDERPAYVAL/ORDERPAYAUT exclusion
                        ' from the candidate query.
                        If Dsn_FiType = 3 Then
                            m_sb.Append("select T2.IDTRSVIR ")
                            m_sb.Append("from   ")
                            m_sb.Append("	( ")
                            m_sb.Append("		select  ")
                            ' N is 1 when the VALIDTRANS rule names a specific account and 0 when
                            ' its ACCT is blank or null. It ranks rule specificity.
                            m_sb.Append("			CASE WHEN VAL.ACCT = ' ' OR VAL.ACCT IS NULL THEN 0 ELSE 1 END AS N,  ")
                            m_sb.Append("				CASE   ")
                            ' NUM is 1 when the amount reaches SEUIL_VALIDAT; a null or zero
                            ' threshold never triggers. With a rate, the amount is divided by
                            ' COURS first: 15000 at rate 1.5 gives 10000, which meets a threshold
                            ' of 10000.
                            m_sb.Append("				WHEN COURS_DEVISE_WEB.COURS IS NULL THEN   ")
                            m_sb.Append("					CASE  		 ")
                            m_sb.Append("						WHEN VAL.SEUIL_VALIDAT IS NULL Then 0 		 ")
                            m_sb.Append("						WHEN VAL.SEUIL_VALIDAT = 0 Then 0 		 ")
                            ' Without a rate row the amount is compared only when the order's
                            ' currency equals GETDEVREF of its entity. Any other currency without
                            ' a rate gives NUM 0.
                            m_sb.Append("						WHEN VIR.AMOUNT >= VAL.SEUIL_VALIDAT AND VIR.CURRENCY_AMOUNT = GETDEVREF(VIR.VPNAME) THEN 1 		 ")
                            m_sb.Append("						ELSE 0 ")
                            m_sb.Append("					END  ")
                            m_sb.Append("				ELSE  ")
                            m_sb.Append("					CASE 		 ")
                            m_sb.Append("						WHEN VAL.SEUIL_VALIDAT IS NULL Then 0 		 ")
                            m_sb.Append("						WHEN VAL.SEUIL_VALIDAT = 0 Then 0 		 ")
                            m_sb.Append("						WHEN (VIR.AMOUNT / COURS_DEVISE_WEB.COURS) >= VAL.SEUIL_VALIDAT THEN 1 		 ")
                            m_sb.Append("						ELSE 0 		 ")
                            m_sb.Append("					END  ")
                            m_sb.Append("				END   ")
                            m_sb.Append("			AS NUM, ")
                            m_sb.Append("			VIR.IDTRSVIR, ")
                            m_sb.Append("			VIR.ACCT_FROM, ")
                            m_sb.Append("			VIR.VPNAME, ")
                            m_sb.Append("			VIR.VIR_TYPE ")
                            m_sb.Append("		from  ")
                            ' A rule applies when the debit account is active, the rule has the
                            ' same category and entity, and the rule is either generic or names
                            ' ACCT_FROM itself.
                            m_sb.Append("			VALIDTRANS VAL,CPTE,ORDERPAYDATA VIR  ")
                            m_sb.Append("			LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = VIR.CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = VIR.VPNAME  ")
                            m_sb.Append("			WHERE  ")
                            m_sb.Append("				CPTE.COMPTE_ACTIF=1  ")
                            m_sb.Append("				AND CPTE.COMPTE = VIR.ACCT_FROM   ")
                            m_sb.Append("				AND VAL.IDCAT = VIR.IDCAT ")
                            m_sb.Append("				AND VAL.VPNAME = VIR.VPNAME  ")
                            m_sb.Append("				AND CASE ")
                            m_sb.Append("					WHEN VIR.ACCT_FROM=VAL.ACCT OR VAL.ACCT=' ' OR VAL.ACCT IS NULL THEN 1 ")
                            m_sb.Append("					ELSE 0 ")
                            m_sb.Append("					END <> 0 ")
                            ' This first half looks only at status 1 orders and validation
                            ' thresholds.
                            m_sb.Append("				AND VIR.STATUS=1  ")
                            'obtenir la dernière N
                            m_sb.Append(") T2,  ")
                            ' T1 keeps, per transfer, the highest N among its applicable rules. If
                            ' a transfer matches a generic rule (N 0) and an account rule (N 1),
                            ' only the account rule's NUM counts in the join below.
                            m_sb.Append("(select max(T.N) AS N,T.IDTRSVIR from   ")
                            m_sb.Append("( ")
                            m_sb.Append("		select  ")
                            m_sb.Append("			CASE WHEN VAL.ACCT = ' ' OR VAL.ACCT IS NULL THEN 0 ELSE 1 END AS N,  ")
                            m_sb.Append("			CASE   ")
                            m_sb.Append("			WHEN COURS_DEVISE_WEB.COURS IS NULL THEN   ")
                            m_sb.Append("				CASE  		 ")
                            m_sb.Append("				WHEN VAL.SEUIL_VALIDAT IS NULL Then 0 		 ")
                            m_sb.Append("				WHEN VAL.SEUIL_VALIDAT = 0 Then 0 		 ")
                            m_sb.Append("				WHEN VIR.AMOUNT >= VAL.SEUIL_VALIDAT AND VIR.CURRENCY_AMOUNT = GETDEVREF(VIR.VPNAME) THEN 1 		 ")
                            m_sb.Append("				ELSE 0  ")
                            m_sb.Append("				END  ")
                            m_sb.Append("			ELSE  ")
                            m_sb.Append("				CASE 		 ")
                            m_sb.Append("					WHEN VAL.SEUIL_VALIDAT IS NULL Then 0 		 ")
                            m_sb.Append("					WHEN VAL.SEUIL_VALIDAT = 0 Then 0 		 ")
                            m_sb.Append("					WHEN (VIR.AMOUNT / COURS_DEVISE_WEB.COURS) >= VAL.SEUIL_VALIDAT THEN 1 		 ")
                            m_sb.Append("					ELSE 0 		 ")
                            m_sb.Append("				END  ")
                            m_sb.Append("			END   ")
                            m_sb.Append("			AS NUM, ")
                            m_sb.Append("			VIR.IDTRSVIR ")
                            m_sb.Append("			from VALIDTRANS VAL,CPTE,ORDERPAYDATA VIR  ")
                            m_sb.Append("			LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = VIR.CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = VIR.VPNAME ")
                            m_sb.Append("			WHERE  ")
                            m_sb.Append("				CPTE.COMPTE_ACTIF=1  ")
                            m_sb.Append("				AND CPTE.COMPTE = VIR.ACCT_FROM   ")
                            m_sb.Append("				AND VAL.IDCAT = VIR.IDCAT ")
                            m_sb.Append("				AND VAL.VPNAME = VIR.VPNAME  ")
                            m_sb.Append("				AND CASE ")
                            m_sb.Append("					WHEN VIR.ACCT_FROM=VAL.ACCT OR VAL.ACCT=' ' OR VAL.ACCT IS NULL THEN 1 ")
                            m_sb.Append("					ELSE 0 ")
                            m_sb.Append("				END <> 0 ")
                            m_sb.Append("				and VIR.STATUS=1) T  GROUP BY T.IDTRSVIR ")
                            m_sb.Append(") T1   ")
                            ' A status 1 transfer is excluded from the batch when a rule of its
                            ' most specific level reports the validation threshold reached. If
                            ' several rules share that level, one with NUM 1 is enough.
                            m_sb.Append("WHERE T1.IDTRSVIR = T2.IDTRSVIR AND T1.N = T2.N AND T2.NUM <> 0 ")
                            m_sb.Append("UNION ")
                            'On termine par les valeurs rejetées (STATUS = 2)
                            m_sb.Append("select T2.IDTRSVIR ")
                            m_sb.Append("from   ")
                            m_sb.Append("	( ")
                            m_sb.Append("		select  ")
                            m_sb.Append("			CASE WHEN VAL.ACCT = ' ' OR VAL.ACCT IS NULL THEN 0 ELSE 1 END AS N,  ")
                            m_sb.Append("			CASE  ")
                            m_sb.Append("			WHEN COURS_DEVISE_WEB.COURS IS NULL THEN  ")
                            m_sb.Append("				CASE  ")
                            m_sb.Append("					WHEN VIR.AMOUNT >= VAL.SEUIL_AUTHORI AND VIR.CURRENCY_AMOUNT = GETDEVREF(VIR.VPNAME) THEN 1  ")
                            m_sb.Append("					ELSE 0  ")
                            m_sb.Append("				END  ")
                            m_sb.Append("			ELSE  ")
                            m_sb.Append("				CASE  ")
                            m_sb.Append("				WHEN (VIR.AMOUNT / COURS_DEVISE_WEB.COURS) >= VAL.SEUIL_AUTHORI THEN 1  ")
                            m_sb.Append("				ELSE 0  ")
                            m_sb.Append("				END  ")
                            m_sb.Append("			END AS NUM, ")
                            m_sb.Append("			VIR.IDTRSVIR, ")
                            m_sb.Append("			VIR.ACCT_FROM, ")
                            m_sb.Append("			VIR.VPNAME, ")
                            m_sb.Append("			VIR.VIR_TYPE ")
                            m_sb.Append("		from  ")
                            m_sb.Append("			VALIDTRANS VAL,CPTE,ORDERPAYDATA VIR  ")
                            m_sb.Append("			LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = VIR.CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = VIR.VPNAME  ")
                            m_sb.Append("			WHERE  ")
                            m_sb.Append("				CPTE.COMPTE_ACTIF=1  ")
                            m_sb.Append("				AND CPTE.COMPTE = VIR.ACCT_FROM   ")
                            m_sb.Append("				AND VAL.IDCAT = VIR.IDCAT  ")
                            m_sb.Append("				AND VAL.VPNAME = VIR.VPNAME  ")
                            m_sb.Append("				AND CASE ")
                            m_sb.Append("					WHEN VIR.ACCT_FROM=VAL.ACCT OR VAL.ACCT=' ' OR VAL.ACCT IS NULL THEN 1 ")
                            m_sb.Append("					ELSE 0 ")
                            m_sb.Append("				END <> 0 ")
                            m_sb.Append("				AND VIR.STATUS=2 				 ")
                            'obtenir la dernière N
                            m_sb.Append(") T2,  ")
                            m_sb.Append("(select max(T.N) AS N,T.IDTRSVIR from   ")
                            m_sb.Append("( ")
                            m_sb.Append("		select  ")
                            m_sb.Append("			CASE WHEN VAL.ACCT = ' ' OR VAL.ACCT IS NULL THEN 0 ELSE 1 END AS N,  ")
                            m_sb.Append("			CASE  ")
                            m_sb.Append("			WHEN COURS_DEVISE_WEB.COURS IS NULL THEN  ")
                            m_sb.Append("				CASE  ")
                            m_sb.Append("					WHEN VIR.AMOUNT >= VAL.SEUIL_AUTHORI AND VIR.CURRENCY_AMOUNT = GETDEVREF(VIR.VPNAME) THEN 1  ")
                            m_sb.Append("					ELSE 0  ")
                            m_sb.Append("				END  ")
                            m_sb.Append("			ELSE  ")
                            m_sb.Append("				CASE  ")
                            m_sb.Append("				WHEN (VIR.AMOUNT / COURS_DEVISE_WEB.COURS) >= VAL.SEUIL_AUTHORI THEN 1  ")
                            m_sb.Append("				ELSE 0  ")
                            m_sb.Append("				END  ")
                            m_sb.Append("			END AS NUM, ")
                            m_sb.Append("			VIR.IDTRSVIR ")
                            m_sb.Append("			from VALIDTRANS VAL,CPTE,ORDERPAYDATA VIR  ")
                            m_sb.Append("			LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = VIR.CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = VIR.VPNAME ")
                            m_sb.Append("			WHERE  ")
                            m_sb.Append("				CPTE.COMPTE_ACTIF=1  ")
                            m_sb.Append("				AND CPTE.COMPTE = VIR.ACCT_FROM   ")
                            m_sb.Append("				AND VAL.IDCAT = VIR.IDCAT  ")
                            m_sb.Append("				AND VAL.VPNAME = VIR.VPNAME  ")
                            m_sb.Append("				AND CASE ")
                            m_sb.Append("					WHEN VIR.ACCT_FROM=VAL.ACCT OR VAL.ACCT=' ' OR VAL.ACCT IS NULL THEN 1 ")
                            m_sb.Append("					ELSE 0 ")
                            m_sb.Append("				END <> 0 ")
                            m_sb.Append("				and VIR.STATUS=2) T  GROUP BY T.IDTRSVIR ")
                            m_sb.Append(") T1   ")
                            ' Status 4 orders never enter either half, so in this branch they are
                            ' never excluded and are batched with their category.
                            m_sb.Append("WHERE T1.IDTRSVIR = T2.IDTRSVIR AND T1.N = T2.N AND T2.NUM <> 0 ")
                        Else
                            m_sb.Append("select IDTRSVIR from ORDERPAYVAL UNION select IDTRSVIR from ORDERPAYAUT")
                        End If


                        m_sb.Append(") AND ORDERPAYDATA.IDBATCH is null")
                        m_sb.Append(" AND ORDERPAYDATA.IDCAT = ")
                        ' The IDCAT value is inserted as the recordset returns it, without quotes.
                        m_sb.Append(m_tabObj.GetValue(0, m_iLoop).ToString)
                        ' Keeps the update to orders of CP entities, the same rule as the
                        ' candidate query.
                        m_sb.Append(" AND ORDERPAYDATA.VPNAME in (SELECT VPNAME FROM ENTITE WHERE IS_CP = 1)")
                        m_aCommand.CommandText = m_sb.ToString

                        m_sb.Remove(0, m_sb.Length)

                        ' Execute puts the number of updated orders into m_lNumTrans.
                        m_aCommand.Execute(m_lNumTrans)
                        ' If every order of the category was excluded, no row changes and the
                        ' transaction is rolled back. The batch id from m_CreateOpBatchId is then
                        ' not kept for an empty batch; otherwise the batch and its orders are
                        ' committed together.
                        If CLng(m_lNumTrans) = 0 Then
                            cnx.RollbackTrans()
                        Else
                            cnx.CommitTrans()
                        End If
                    Next
                End If
            End If
            ' The normal path releases objects and closes the connection. A recordset from the
            ' entity check that found no CP entity is only dropped here.
            m_rs = Nothing
            m_sb = Nothing
            m_aCommand = Nothing
            cnx.Close()
            cnx = Nothing
        Catch e As Exception
            m_sb = Nothing
            ' FreeDbContext receives the recordset, command, connection and transaction level so
            ' the failed context is released before the error is raised.
            Call FreeDbContext(m_rs, m_aCommand, cnx, m_iTrans)
            ' WriteStackTrace is shared state. Only the first failure while it is False includes
            ' the stack trace inside <!-- --> markers; it is set to True and not reset here, so
            ' later failures carry only the message.
            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                Call RaiseComException("[16027]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                Call RaiseComException("[16027]" & e.Message)
            End If
        End Try
    End Sub

#End Region

End Class
