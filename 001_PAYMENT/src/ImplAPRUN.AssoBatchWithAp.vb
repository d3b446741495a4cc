' Links batch rows to AP rows using two ADO transactions on one client-side connection. The first
' transaction counts VIR_TMP rows that have no IDBATCH. If there are any, it groups the rows that
' match an active level-0 AP and calls m_CreateBatchId once per group. After that commit, a second
' transaction inserts AP_EXEC rows from a four-branch UNION query, optionally narrowed to
' Entity_Name through four bound parameters. When Dsn_FiType is 3 it also calls RunRequest, then
' commits. On failure, FreeDbContext releases the recordset, command, connection and any open
' transaction, and the error is reported through RaiseComException.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Partial Public Class ImplAPRUN
	Inherits BASE


    ''' <summary>
    ''' The result starts as True and becomes False after the second commit, or when the handled
    ''' 0x80040E31 error occurs. p_iNbOfBatchAsso receives the row count the insert reports.
    ''' </summary>
    Public Function ImplAssoBatchWithAp(ByRef p_iNbOfBatchAsso As Integer) As Boolean
        Dim objcmd As New ADODB.Command
        Dim objcnx As New ADODB.Connection
        Dim objRs As ADODB.Recordset
        Dim iTrans As Integer

        ' A cheap pre-check that decides whether the grouped query below runs at all.
        Const cSelSQL As String = "SELECT COUNT(*) AS CNT FROM VIR_TMP WHERE IDBATCH IS NULL"
        ' The CASE turns VIR_TYPE 1 to 6 into text labels, and any other value gives NULL.
        ' Grouping on VPNAME, IDCAT, label and VUNAME yields one row per batch to create. For
        ' example, five unbatched type-1 rows of one VPNAME, category and VUNAME produce a single
        ' 'vts' row.
        Const cSelSQL2 As String = "SELECT VIR_TMP.VPNAME, VIR_TMP.IDCAT, CASE WHEN VIR_TMP.VIR_TYPE = 1 THEN 'vts' WHEN VIR_TMP.VIR_TYPE = 2 THEN 'vdom' WHEN VIR_TMP.VIR_TYPE = 3 THEN 'vint' WHEN VIR_TMP.VIR_TYPE = 4 THEN 'vcom' WHEN VIR_TMP.VIR_TYPE = 5 THEN 'chq' WHEN VIR_TMP.VIR_TYPE = 6 THEN 'prelev' END AS VIRTYPE, VIR_TMP.VUNAME FROM VIR_TMP,AP_CAT WHERE VIR_TMP.IDBATCH IS NULL AND VIR_TMP.IDCAT = AP_CAT.IDCAT AND AP_CAT.IDAP IN (SELECT IDAP FROM AP WHERE AP.APLEVEL = 0 AND AP.STATUS = 1 AND AP.APTYPE = 0 AND AP.VPNAME = VIR_TMP.VPNAME) GROUP BY VIR_TMP.VPNAME, VIR_TMP.IDCAT, CASE WHEN VIR_TMP.VIR_TYPE = 1 THEN 'vts' WHEN VIR_TMP.VIR_TYPE = 2 THEN 'vdom' WHEN VIR_TMP.VIR_TYPE = 3 THEN 'vint' WHEN VIR_TMP.VIR_TYPE = 4 THEN 'vcom' WHEN VIR_TMP.VIR_TYPE = 5 THEN 'chq' WHEN VIR_TMP.VIR_TYPE = 6 THEN 'prelev' END, VIR_TMP.VUNAME"
        Const cInsSQL As String = "INSERT INTO AP_EXEC (IDAP,IDBATCH,STATUS,ISNOTIFSENT,ISLOCKBY)"

        Dim lCntAp As Long
        Dim iCnt As Integer
        Dim aData As Array
        Dim sbSql As New System.Text.StringBuilder("", 512)
        Dim oParam As Object = Nothing
        '
        ImplAssoBatchWithAp = True
        '
        Try
            ' Reset first, so a failure before the insert leaves the caller with 0.
            p_iNbOfBatchAsso = 0
            '
            '--- Initialisation de la commande
            '--- -----------------------------
            Call InitCommand(objcmd, True)

            ' Raises the timeout to at least 300 seconds, and leaves a longer one unchanged.
            If objcmd.CommandTimeout <= 300 Then
                objcmd.CommandTimeout = 300 '-- Passer le timeout a 300 seconde ( 5 minutes )
            End If

            '--- Ouverture de la connection
            '--- --------------------------
            objcnx.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' Read-committed isolation, so the queries see only committed rows from other
            ' sessions.
            objcnx.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadCommitted
            objcnx.Open(Dsn_Fi)
            '
            '--- Initialisation de la connection
            '
            Call InitConnection(objcnx)
            '--- Attachement de l'objet connection a la commande
            objcmd.ActiveConnection = objcnx
            '
            '-- Debut de la transaction
            iTrans = objcnx.BeginTrans     ' Begin transaction.
            '
            '--- Batch non traites
            '--- ------------------
            sbSql.Append(cSelSQL)
            objcmd.CommandText = sbSql.ToString
            sbSql.Remove(0, sbSql.Length)
            With objcmd
                objRs = .Execute()
            End With
            ' COUNT(*) always returns one row, so reading the first row without an EOF test is
            ' sound here.
            lCntAp = CType(objRs.Fields.Item("CNT").Value, Long)
            objRs.Close()
            objRs = Nothing
            '
            '--- Creation des identifiants de batch
            '--- ----------------------------------
            If lCntAp > 0 Then
                sbSql.Append(cSelSQL2)
                objcmd.CommandText = sbSql.ToString
                sbSql.Remove(0, sbSql.Length)
                With objcmd
                    objRs = .Execute()
                End With
                ' The count above includes rows whose category has no matching AP, so this query
                ' can still come back empty.
                If Not objRs.EOF Then
                    ' GetRows returns a fields-by-rows array, so dimension 1 is the row count. For
                    ' example, three groups give GetLength(1) = 3 and iCnt runs from 0 to 2.
                    aData = CType(objRs.GetRows(), System.Array)
                    objRs.Close()
                    objRs = Nothing
                    ' The arguments are passed as vpname, vuname, virtype, idcat, which is not the
                    ' column order, hence the index mapping comment.
                    For iCnt = 0 To aData.GetLength(1) - 1
                        '--- vpname 0, idcat 1, virtype 2, vuname 3
                        Call m_CreateBatchId(objcmd, aData.GetValue(0, iCnt).ToString, aData.GetValue(3, iCnt).ToString, aData.GetValue(2, iCnt).ToString, aData.GetValue(1, iCnt).ToString)
                    Next iCnt
                Else
                    ' The empty result still needs its recordset closed before the commit.
                    objRs.Close()
                    objRs = Nothing
                End If
            End If
            '
            '--- Validation de la creation des identifiants de batch
            objcnx.CommitTrans()

            ' Zero tells FreeDbContext in the handlers that no transaction is open between the two
            ' commits.
            iTrans = 0
            '
            '--- Associations batch/AP
            '--- ----------------------
            If Entity_Name Is Nothing Then
                '
                sbSql.Append(cInsSQL)
                ' First branch: active level-0 type-0 APs whose category and VPNAME match the
                ' batch row, for batches with status 0 and IMPLEVEL 0. Every branch skips batches
                ' that already appear in AP_EXEC, so a rerun does not insert them twice.
                sbSql.Append(" SELECT distinct AP.IDAP,VIR_TMP.IDBATCH,0,0,0 FROM AP,AP_CAT,VIR_TMP,PAYBATCH  WHERE ")
                sbSql.Append(" AP.APLEVEL = 0 AND AP.STATUS = 1 AND VIR_TMP.IDBATCH IS NOT NULL AND AP.APTYPE = 0 AND AP.IDAP = AP_CAT.IDAP AND VIR_TMP.IDCAT = AP_CAT.IDCAT AND AP.VPNAME = VIR_TMP.VPNAME AND VIR_TMP.VIR_TYPE = AP.DATATYPE AND VIR_TMP.IDBATCH NOT IN (SELECT AP_EXEC.IDBATCH FROM AP_EXEC)")
                sbSql.Append(" AND VIR_TMP.IDBATCH = PAYBATCH.IDBATCH AND PAYBATCH.STATUS = 0 AND PAYBATCH.IMPLEVEL = 0")
                sbSql.Append(" UNION ")
                ' Second branch: like the first, but only for APs that have an AP_TASK of TASKTYPE
                ' 7, and for batches with status 6.
                sbSql.Append(" SELECT distinct AP.IDAP,VIR_TMP.IDBATCH,0,0,0 FROM AP,AP_TASK,AP_CAT,VIR_TMP,PAYBATCH  WHERE ")
                sbSql.Append(" AP.IDAP = AP_TASK.IDAP AND AP_TASK.TASKTYPE = 7 AND AP.APLEVEL = 0 AND AP.STATUS = 1 AND VIR_TMP.IDBATCH IS NOT NULL AND AP.APTYPE = 0 AND AP.IDAP = AP_CAT.IDAP AND VIR_TMP.IDCAT = AP_CAT.IDCAT AND AP.VPNAME = VIR_TMP.VPNAME AND VIR_TMP.VIR_TYPE = AP.DATATYPE AND VIR_TMP.IDBATCH NOT IN (SELECT AP_EXEC.IDBATCH FROM AP_EXEC)")
                sbSql.Append(" AND VIR_TMP.IDBATCH = PAYBATCH.IDBATCH AND PAYBATCH.STATUS = 6 AND PAYBATCH.IMPLEVEL = 0")
                sbSql.Append(" UNION ")
                ' Third branch: reads ORDERPAYDATA under the alias VIR_TMP, so the shared
                ' conditions apply unchanged. It excludes batches still listed in
                ' ORDERPAYDATA_TMP.
                sbSql.Append(" SELECT distinct AP.IDAP,VIR_TMP.IDBATCH,0,0,0 FROM AP,AP_CAT,ORDERPAYDATA VIR_TMP,PAYBATCH  WHERE ")
                sbSql.Append(" AP.APLEVEL = 0 AND VIR_TMP.IDBATCH NOT IN (SELECT ORDERPAYDATA_TMP.IDBATCH FROM ORDERPAYDATA_TMP GROUP BY ORDERPAYDATA_TMP.IDBATCH) AND AP.STATUS = 1 AND VIR_TMP.IDBATCH IS NOT NULL AND AP.APTYPE = 0 AND AP.IDAP = AP_CAT.IDAP AND VIR_TMP.IDCAT = AP_CAT.IDCAT AND AP.VPNAME = VIR_TMP.VPNAME AND VIR_TMP.VIR_TYPE = AP.DATATYPE AND VIR_TMP.IDBATCH NOT IN (SELECT AP_EXEC.IDBATCH FROM AP_EXEC)")
                sbSql.Append(" AND VIR_TMP.IDBATCH = PAYBATCH.IDBATCH AND PAYBATCH.STATUS = 0 AND PAYBATCH.IMPLEVEL = 0")
                sbSql.Append(" UNION ")
                ' Fourth branch: level-1 APs match on VPNAME and data type only, without the
                ' AP_CAT join, for batches with IMPLEVEL 1.
                sbSql.Append("SELECT distinct AP.IDAP,VIR_TMP.IDBATCH,0,0,0 FROM AP,VIR_TMP,PAYBATCH  WHERE ")
                sbSql.Append(" AP.APLEVEL = 1 And AP.STATUS = 1 And VIR_TMP.IDBATCH Is Not NULL And AP.APTYPE = 0")
                sbSql.Append(" AND AP.VPNAME = VIR_TMP.VPNAME AND VIR_TMP.VIR_TYPE = AP.DATATYPE AND VIR_TMP.IDBATCH NOT IN (SELECT AP_EXEC.IDBATCH FROM AP_EXEC)")
                sbSql.Append(" AND VIR_TMP.IDBATCH = PAYBATCH.IDBATCH AND PAYBATCH.STATUS = 0 AND PAYBATCH.IMPLEVEL = 1 AND VIR_TMP.VIR_TYPE = AP.DATATYPE")
            Else
                ' Same four branches, each limited to AP.VPNAME = ?, which gives four placeholders
                ' in total.
                sbSql.Append(cInsSQL)
                sbSql.Append(" SELECT distinct AP.IDAP,VIR_TMP.IDBATCH,0,0,0 FROM AP,AP_CAT,VIR_TMP,PAYBATCH WHERE AP.VPNAME = ")
                sbSql.Append("?")
                sbSql.Append(" AND AP.APLEVEL = 0 AND AP.STATUS = 1 AND VIR_TMP.IDBATCH IS NOT NULL AND AP.APTYPE = 0 AND AP.IDAP = AP_CAT.IDAP AND VIR_TMP.IDCAT = AP_CAT.IDCAT AND AP.VPNAME = VIR_TMP.VPNAME AND VIR_TMP.VIR_TYPE = AP.DATATYPE AND VIR_TMP.IDBATCH NOT IN (SELECT AP_EXEC.IDBATCH FROM AP_EXEC)")
                sbSql.Append(" AND VIR_TMP.IDBATCH = PAYBATCH.IDBATCH AND PAYBATCH.STATUS = 0 AND PAYBATCH.IMPLEVEL = 0")
                sbSql.Append(" UNION ")
                sbSql.Append(" SELECT distinct AP.IDAP,VIR_TMP.IDBATCH,0,0,0 FROM AP,AP_TASK,AP_CAT,VIR_TMP,PAYBATCH WHERE AP.IDAP = AP_TASK.IDAP AND AP_TASK.TASKTYPE = 7 AND AP.VPNAME = ")
                sbSql.Append("?")
                sbSql.Append(" AND AP.APLEVEL = 0 AND AP.STATUS = 1 AND VIR_TMP.IDBATCH IS NOT NULL AND AP.APTYPE = 0 AND AP.IDAP = AP_CAT.IDAP AND VIR_TMP.IDCAT = AP_CAT.IDCAT AND AP.VPNAME = VIR_TMP.VPNAME AND VIR_TMP.VIR_TYPE = AP.DATATYPE AND VIR_TMP.IDBATCH NOT IN (SELECT AP_EXEC.IDBATCH FROM AP_EXEC)")
                sbSql.Append(" AND VIR_TMP.IDBATCH = PAYBATCH.IDBATCH AND PAYBATCH.STATUS = 6 AND PAYBATCH.IMPLEVEL = 0")
                sbSql.Append(" UNION ")
                sbSql.Append(" SELECT distinct AP.IDAP,VIR_TMP.IDBATCH,0,0,0 FROM AP,AP_CAT,ORDERPAYDATA VIR_TMP,PAYBATCH WHERE AP.VPNAME = ")
                sbSql.Append("?")
                sbSql.Append(" AND AP.APLEVEL = 0 AND VIR_TMP.IDBATCH NOT IN (SELECT ORDERPAYDATA_TMP.IDBATCH FROM ORDERPAYDATA_TMP GROUP BY ORDERPAYDATA_TMP.IDBATCH) AND AP.STATUS = 1 AND VIR_TMP.IDBATCH IS NOT NULL AND AP.APTYPE = 0 AND AP.IDAP = AP_CAT.IDAP AND VIR_TMP.IDCAT = AP_CAT.IDCAT AND AP.VPNAME = VIR_TMP.VPNAME AND VIR_TMP.VIR_TYPE = AP.DATATYPE AND VIR_TMP.IDBATCH NOT IN (SELECT AP_EXEC.IDBATCH FROM AP_EXEC)")
                sbSql.Append(" AND VIR_TMP.IDBATCH = PAYBATCH.IDBATCH AND PAYBATCH.STATUS = 0 AND PAYBATCH.IMPLEVEL = 0")
                sbSql.Append(" UNION ")
                sbSql.Append("SELECT distinct AP.IDAP,VIR_TMP.IDBATCH,0,0,0 FROM AP,VIR_TMP,PAYBATCH  WHERE AP.VPNAME = ")
                sbSql.Append("?")
                sbSql.Append(" AND AP.APLEVEL = 1 And AP.STATUS = 1 And VIR_TMP.IDBATCH Is Not NULL And AP.APTYPE = 0")
                sbSql.Append(" AND AP.VPNAME = VIR_TMP.VPNAME AND VIR_TMP.VIR_TYPE = AP.DATATYPE AND VIR_TMP.IDBATCH NOT IN (SELECT AP_EXEC.IDBATCH FROM AP_EXEC)")
                sbSql.Append(" AND VIR_TMP.IDBATCH = PAYBATCH.IDBATCH AND PAYBATCH.STATUS = 0 AND PAYBATCH.IMPLEVEL = 1 AND VIR_TMP.VIR_TYPE = AP.DATATYPE")
            End If
            '
            '-- Debut de la transaction
            iTrans = objcnx.BeginTrans     ' Begin transaction.
            '
            objcmd.CommandText = sbSql.ToString
            ' Four parameters fill the four placeholders in order. They all carry Entity_Name, so
            ' their order cannot change the result.
            If Entity_Name IsNot Nothing Then
                For iCnt = 1 To 4
                    ' Math.Max keeps the declared size at 1 or more when Entity_Name is empty.
                    objcmd.Parameters.Append(objcmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Entity_Name)), Entity_Name))
                Next iCnt
            End If
            ' oParam receives the records-affected count of the INSERT.
            objcmd.Execute(oParam, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            ' Clears the parameters so that the next CommandText, which has no placeholders, runs
            ' on a clean command.
            Do While objcmd.Parameters.Count > 0
                objcmd.Parameters.Delete(0)
            Loop
            ' With no count reported, the caller gets 0.
            If (oParam Is Nothing) Then
                p_iNbOfBatchAsso = 0
            Else
                p_iNbOfBatchAsso = CType(oParam, Integer)
            End If
            '
            '--- Declenchement de la demande de RunOrder (independamment des niveaux d'AP)
            If Dsn_FiType = 3 Then
                ' Runs inside the second transaction, so it commits or rolls back together with
                ' the AP_EXEC inserts.
                objcmd.CommandText = "Call RunRequest()"
                objcmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            End If
            ' Both the inserts and the optional RunRequest call become visible only at this
            ' commit.
            objcnx.CommitTrans()
            '
            '--- Liberation des ressources
            '
            objcmd = Nothing
            ' The connection is closed only on the success path. The handlers leave closing to
            ' FreeDbContext.
            objcnx.Close()
            objcnx = Nothing
            sbSql = Nothing
            '
            ImplAssoBatchWithAp = False
            '
        Catch Cex As COMException
            ' iTrans is nonzero here only if a transaction is still open, which lets the cleanup
            ' roll back just the pending work. Batch ids from a first commit stay in place.
            Call FreeDbContext(objRs, objcmd, objcnx, iTrans)
            sbSql = Nothing
            ' This code is handled as a deadlock: the function returns False without raising, and
            ' p_iNbOfBatchAsso keeps whatever value it held.
            If (Cex.ErrorCode = &H80040E31) Then '-- DeadLock
                ImplAssoBatchWithAp = False
                Exit Function
            End If
            ' WriteStackTrace is shared state. Only the first error reported while it is False
            ' carries the stack trace in the <!-- --> section, and the flag is not reset here.
            If Not (WriteStackTrace) Then
                WriteStackTrace = True
                Call RaiseComException("[12002]" & Cex.Message & "<!--" & Cex.StackTrace & "-->")
            Else
                Call RaiseComException("[12002]" & Cex.Message)
            End If
        Catch ex As Exception
            ' Non-COM errors get the same cleanup and the same [12002] prefix, with no deadlock
            ' exception.
            Call FreeDbContext(objRs, objcmd, objcnx, iTrans)
            sbSql = Nothing
            If Not (WriteStackTrace) Then
                WriteStackTrace = True
                Call RaiseComException("[12002]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                Call RaiseComException("[12002]" & ex.Message)
            End If
        End Try
        '
    End Function

End Class
