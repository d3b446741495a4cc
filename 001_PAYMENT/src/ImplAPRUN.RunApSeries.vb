' Finds pending automated-process executions and, for each one, runs a database-side eligibility
' check and queues an asynchronous job for its batch. ImplRunApSeries reads the candidate rows in
' one short transaction, then handles each row in its own transaction on the same connection and
' command. Per row, it calls RunApLevelI through one of three dialects chosen by Dsn_FiType.
' Depending on the execution status it may also call RunApLevelII, then m_RunActionCplmnt, and
' finally m_StartTask, which inserts a JOBASYNC row unless an identical request is already
' pending. ImplRunApPurges separately dispatches one purge routine by level name.
Imports ADODB
Partial Public Class ImplAPRUN
    Inherits BASE

    Public Function ImplRunApSeries(ByVal p_strDomaineUrl As String, ByRef p_strWarning As String) As Boolean

        Dim strSQL As New System.Text.StringBuilder("", 512)
        Dim oCnx As ADODB.Connection = New ConnectionClass
        Dim oCmd As ADODB.Command = New CommandClass
        Dim oRs As Recordset = Nothing
        Dim oArr As Array
        Dim iForm As Integer
        Dim iParams As Integer
        Dim lTrans As Integer = 0
        Dim iError As Integer

        ImplRunApSeries = True

        Try

            Call InitCommand(oCmd, True)

            ' ADO timeouts are in seconds, so every command issued through oCmd, including those
            ' in the helper methods that receive it, waits at least five minutes.
            If oCmd.CommandTimeout <= 300 Then oCmd.CommandTimeout = 300

            oCnx.CursorLocation = CursorLocationEnum.adUseClient

            ' Only connection type 1 reads uncommitted data; the other types keep the provider's
            ' default isolation level.
            If Dsn_FiType = 1 Then

                oCnx.IsolationLevel = IsolationLevelEnum.adXactReadUncommitted

            End If

            oCnx.Open(Dsn_Fi)

            Call InitConnection(oCnx)

            ' This transaction covers only the candidate query; it is committed before any row is
            ' processed, or at the end when no row is found.
            lTrans = oCnx.BeginTrans
            oCmd.ActiveConnection = oCnx

            ' Without an entity name every entity's pending executions are read; otherwise the
            ' same query is limited to one VPNAME.
            If Entity_Name Is Nothing Then

                strSQL.Append(" SELECT AP_EXEC.IDAP,AP_EXEC.IDBATCH,AP_EXEC.STATUS" &
                    ",AP.DATATYPE,AP.VPNAME,AP_EXEC_HST.TASKTYPE" &
                    ",PAYBATCH.VUNAME,AP_EXEC_HST.IDTASK,AP.LABEL" &
                    ",AP_EXEC.ISLOCKBY,AP_EXEC_HST.TASKTYPE,AP_EXEC_HST.IDTASK" &
                    " FROM AP_EXEC,AP,AP_EXEC_HST,PAYBATCH" &
                    " WHERE PAYBATCH.IDBATCH = AP_EXEC.IDBATCH AND AP.APTYPE = 0" &
                    " AND AP_EXEC.IDAP = AP.IDAP AND AP_EXEC.IDAP = AP_EXEC_HST.IDAP" &
                    " AND AP_EXEC.IDBATCH = AP_EXEC_HST.IDBATCH" &
                    " AND AP_EXEC.STATUS in (0,3,6,8) AND AP_EXEC_HST.STATUS = 0")

            Else

                strSQL.Append(" SELECT AP_EXEC.IDAP,AP_EXEC.IDBATCH,AP_EXEC.STATUS" &
                    ",AP.DATATYPE,AP.VPNAME,AP_EXEC_HST.TASKTYPE" &
                    ",PAYBATCH.VUNAME,AP_EXEC_HST.IDTASK,AP.LABEL" &
                    ",AP_EXEC.ISLOCKBY,AP_EXEC_HST.TASKTYPE,AP_EXEC_HST.IDTASK" &
                    " FROM AP_EXEC,AP,AP_EXEC_HST,PAYBATCH" &
                    " WHERE PAYBATCH.IDBATCH = AP_EXEC.IDBATCH AND AP.APTYPE = 0" &
                    " AND AP_EXEC.IDAP = AP.IDAP AND AP_EXEC.IDAP = AP_EXEC_HST.IDAP" &
                    " AND AP_EXEC.IDBATCH = AP_EXEC_HST.IDBATCH" &
                    " AND AP_EXEC.STATUS in (0,3,6,8) AND AP_EXEC_HST.STATUS = 0" &
                    " AND AP.VPNAME = '")
                ' Doubling single quotes keeps a name such as O'Brien inside the SQL literal as
                ' O''Brien.
                strSQL.Append(Replace(Entity_Name, "'", "''"))
                strSQL.Append("'")

            End If

            oCmd.CommandText = strSQL.ToString
            oRs = oCmd.Execute

            ' The builder is emptied here and after each later statement, because every following
            ' command is built in the same StringBuilder.
            strSQL.Remove(0, strSQL.Length)

            If Not oRs.EOF Then

                ' GetRows returns a two-dimensional array indexed (column, row), so GetLength(1)
                ' is the row count. The column indexes used below are 0 IDAP, 1 IDBATCH, 2 STATUS,
                ' 3 DATATYPE, 4 VPNAME, 5 TASKTYPE, 6 VUNAME, 7 IDTASK, 8 LABEL, 9 ISLOCKBY, 10
                ' TASKTYPE and 11 IDTASK.
                oArr = oRs.GetRows
                oRs.Close()
                oRs = Nothing
                oCnx.CommitTrans()

                For iForm = 0 To oArr.GetLength(1) - 1

                    ' Each row gets its own transaction. Because the inner Catch absorbs row
                    ' errors, the commit below also runs after a failed row, and the loop moves on
                    ' to the next one.
                    lTrans = oCnx.BeginTrans

                    Try

                        ' All three branches pass the same seven values in the same order:
                        ' DATATYPE, VPNAME, an empty user name, IDBATCH, ISLOCKBY, TASKTYPE and
                        ' IDTASK. Each branch leaves the result code in iError.
                        If Dsn_FiType = 2 Then

                            strSQL.Append("SELECT RunApLevelI(")
                            strSQL.Append(CInt(oArr.GetValue(3, iForm)).ToString)
                            strSQL.Append(",'")
                            strSQL.Append(Replace(CStr(oArr.GetValue(4, iForm)), "'", "''"))
                            strSQL.Append("','',")
                            strSQL.Append(CLng(oArr.GetValue(1, iForm)).ToString)
                            strSQL.Append(",")
                            strSQL.Append(CInt(oArr.GetValue(9, iForm)).ToString)
                            strSQL.Append(",")
                            strSQL.Append(CInt(oArr.GetValue(10, iForm)).ToString)
                            strSQL.Append(",")
                            strSQL.Append(CInt(oArr.GetValue(11, iForm)).ToString)
                            strSQL.Append(") AS RES FROM DUAL")

                            oCmd.CommandText = strSQL.ToString
                            oRs = oCmd.Execute
                            strSQL.Remove(0, strSQL.Length)

                            iError = CInt(oRs.Fields("RES").Value)

                            oRs.Close()
                            oRs = Nothing

                        ElseIf Dsn_FiType = 3 Then

                            ' In this dialect the procedure writes its result to the session
                            ' variable @VarRes. The variable is reset to 0 first, and its value is
                            ' then read with a second command on the same connection.
                            strSQL.Append("SET @VarRes = 0;")
                            strSQL.Append("Call RunApLevelI(")
                            strSQL.Append(CInt(oArr.GetValue(3, iForm)).ToString)
                            strSQL.Append(",'")
                            strSQL.Append(Replace(CStr(oArr.GetValue(4, iForm)), "'", "''"))
                            strSQL.Append("','',")
                            strSQL.Append(CLng(oArr.GetValue(1, iForm)).ToString)
                            strSQL.Append(",")
                            strSQL.Append(CInt(oArr.GetValue(9, iForm)).ToString)
                            strSQL.Append(",")
                            strSQL.Append(CInt(oArr.GetValue(10, iForm)).ToString)
                            strSQL.Append(",")
                            strSQL.Append(CInt(oArr.GetValue(11, iForm)).ToString)
                            strSQL.Append(",@VarRes);")

                            oCmd.CommandText = strSQL.ToString
                            oCmd.Execute()
                            strSQL.Remove(0, strSQL.Length)

                            strSQL.Append("SELECT @VarRes AS RES;")

                            oCmd.CommandText = strSQL.ToString
                            oRs = oCmd.Execute()
                            strSQL.Remove(0, strSQL.Length)

                            iError = CInt(oRs.Fields("RES").Value)
                            oRs.Close()
                            oRs = Nothing

                        Else

                            ' Parameters are appended in the procedure's positional order. The
                            ' numeric values are passed as strings for ADO to convert, and @p_iRes
                            ' is read back after execution.
                            oCmd.CommandText = "RunApLevelI"
                            oCmd.CommandType = CommandTypeEnum.adCmdStoredProc
                            oCmd.Parameters.Append(oCmd.CreateParameter("@p_iTypeTrans", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, CInt(oArr.GetValue(3, iForm)).ToString))
                            oCmd.Parameters.Append(oCmd.CreateParameter("@p_strVpName", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 8, CStr(oArr.GetValue(4, iForm)).ToString))
                            oCmd.Parameters.Append(oCmd.CreateParameter("@p_strVuName", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 8, ""))
                            oCmd.Parameters.Append(oCmd.CreateParameter("@p_iBatch", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, CInt(oArr.GetValue(1, iForm)).ToString))
                            oCmd.Parameters.Append(oCmd.CreateParameter("@p_iIsLockBy", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, CInt(oArr.GetValue(9, iForm)).ToString))
                            oCmd.Parameters.Append(oCmd.CreateParameter("@p_iTaskType", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, CInt(oArr.GetValue(10, iForm)).ToString))
                            oCmd.Parameters.Append(oCmd.CreateParameter("@p_iIdTask", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 0, CInt(oArr.GetValue(11, iForm)).ToString))
                            oCmd.Parameters.Append(oCmd.CreateParameter("@p_iRes", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamOutput))
                            oCmd.Execute(, , CommandExecuteOptionEnum.adExecuteNoRecords)
                            iError = CInt(oCmd.Parameters("@p_iRes").Value)
                            ' The command is shared with every later statement, so its type is
                            ' reset and its parameters are deleted. Deleting from the last index
                            ' down avoids shifting the positions still to be visited.
                            oCmd.CommandType = CommandTypeEnum.adCmdUnknown

                            For iParams = oCmd.Parameters.Count - 1 To 0 Step -1
                                oCmd.Parameters.Delete(iParams)
                            Next iParams

                        End If

                        If iError = 0 Then

                            ' Status 0 or 8 also needs RunApLevelII, called with the task id, to
                            ' return exactly 1. Status 3 or 6 skips that check and goes straight
                            ' to the complementary action.
                            If CInt(oArr.GetValue(2, iForm)) = 0 Or CInt(oArr.GetValue(2, iForm)) = 8 Then

                                If Dsn_FiType = 2 Then

                                    strSQL.Append("SELECT RunApLevelII(")
                                    strSQL.Append(CStr(oArr.GetValue(7, iForm)))
                                    strSQL.Append(") AS RES FROM DUAL")

                                ElseIf Dsn_FiType = 3 Then

                                    strSQL.Append("SELECT RunApLevelII(")
                                    strSQL.Append(CStr(oArr.GetValue(7, iForm)))
                                    strSQL.Append(") AS RES")

                                Else

                                    strSQL.Append("SELECT dbo.RunApLevelII(")
                                    strSQL.Append(CStr(oArr.GetValue(7, iForm)))
                                    strSQL.Append(") AS RES")

                                End If


                                oCmd.CommandText = strSQL.ToString
                                strSQL.Remove(0, strSQL.Length)
                                oRs = oCmd.Execute

                                ' A missing row, a NULL result or any value other than 1 leaves
                                ' the job unqueued.
                                If Not oRs.EOF AndAlso oRs.Fields("RES").Value IsNot DBNull.Value AndAlso CInt(oRs.Fields("RES").Value) = 1 Then

                                    ' The job is queued only when m_RunActionCplmnt returns True.
                                    ' It returns False only when a pre-action was actually run for
                                    ' a task of type 6.
                                    If m_RunActionCplmnt(oCmd, CStr(oArr.GetValue(10, iForm)), CStr(oArr.GetValue(1, iForm)), CStr(oArr.GetValue(11, iForm)), CStr(oArr.GetValue(4, iForm)), CStr(oArr.GetValue(0, iForm))) = True Then

                                        Call m_StartTask(CInt(oArr.GetValue(1, iForm)), CStr(oArr.GetValue(6, iForm)), oCmd, CStr(oArr.GetValue(4, iForm)), CStr(oArr.GetValue(5, iForm)), CStr(oArr.GetValue(7, iForm)), CStr(oArr.GetValue(8, iForm)), p_strDomaineUrl)

                                    End If

                                End If

                                oRs.Close()
                                oRs = Nothing

                            ElseIf (CInt(oArr.GetValue(2, iForm)) = 3 Or CInt(oArr.GetValue(2, iForm)) = 6) AndAlso m_RunActionCplmnt(oCmd, CStr(oArr.GetValue(10, iForm)), CStr(oArr.GetValue(1, iForm)), CStr(oArr.GetValue(11, iForm)), CStr(oArr.GetValue(4, iForm)), CStr(oArr.GetValue(0, iForm))) = True Then

                                ' The arguments here are the same as in the status 0 and 8 path:
                                ' batch, user, entity, task type, task id and label.
                                Call m_StartTask(CInt(oArr.GetValue(1, iForm)), CStr(oArr.GetValue(6, iForm)), oCmd, CStr(oArr.GetValue(4, iForm)), CStr(oArr.GetValue(5, iForm)), CStr(oArr.GetValue(7, iForm)), CStr(oArr.GetValue(8, iForm)), p_strDomaineUrl)

                            End If

                        End If

                    Catch ex As Exception

                        ' New warnings are put in front of earlier ones, using $;$ as the
                        ' separator. For example, with an existing warning "A" and a failure "x"
                        ' on batch 42, the result is "[Batch:42] x$;$A".
                        p_strWarning = "[Batch:" & oArr.GetValue(1, iForm).ToString & "] " & ex.Message & "$;$" & p_strWarning

                        Try

                            ' If the failure happened inside the stored-procedure branch, its
                            ' parameters are still attached to the shared command and must be
                            ' removed before the next row. Errors raised during this cleanup are
                            ' ignored.
                            If Dsn_FiType <> 2 AndAlso oCmd.CommandType = CommandTypeEnum.adCmdStoredProc Then

                                For iParams = oCmd.Parameters.Count - 1 To 0 Step -1
                                    oCmd.Parameters.Delete(iParams)
                                Next iParams
                                oCmd.CommandType = CommandTypeEnum.adCmdUnknown

                            End If

                        Catch ex2 As Exception

                        End Try

                        ' A statement that failed halfway may still be in the builder, so it is
                        ' cleared here before the next row appends to it.
                        strSQL.Remove(0, strSQL.Length)

                    End Try

                    oCnx.CommitTrans()

                Next iForm

            Else

                oCnx.CommitTrans()

            End If

            oCmd = Nothing
            oCnx.Close()
            oCnx = Nothing
            strSQL = Nothing
            ' The function returns False after a normal run. It keeps its initial True only when
            ' the outer Catch runs.
            ImplRunApSeries = False

        Catch ex As Exception

            strSQL = Nothing
            ' The recordset, command, connection and current transaction value are handed to
            ' FreeDbContext.
            Call FreeDbContext(oRs, oCmd, oCnx, lTrans)

            ' Only the first error reported while WriteStackTrace is unset includes the stack
            ' trace, wrapped in HTML comment markers. Later errors send only the message.
            If WriteStackTrace = False Then

                WriteStackTrace = True
                Call RaiseComException("[12003]" & ex.Message & "<!--" & ex.StackTrace & "-->")

            Else

                Call RaiseComException("[12003]" & ex.Message)

            End If

        End Try

    End Function

    ''' <summary>
    ''' This method defaults to True. Only a task type of exactly "6", whose actioncplmntii value is
    ''' 0, can make it return False, and that happens only when the pre-action reports success. Its
    ''' queries run through the caller's command and therefore inside the caller's row transaction.
    ''' </summary>
    Private Function m_RunActionCplmnt(ByRef p_oCmd As ADODB.Command, ByVal p_strTaskType As String, ByVal p_strIdBatch As String, ByVal p_strIdTask As String, ByVal p_strVpName As String, ByVal p_strIdAp As String) As Boolean

        Dim oRs As Recordset = Nothing
        Dim strSQL As New System.Text.StringBuilder("", 512)
        ' The -1 default means that a task with no actioncplmntii row skips the pre-action.
        Dim lIsoVirm As Integer = -1
        Dim strImpType As String = ""
        Dim oAPI As CONSTITUTE
        Dim oData As REQUESTDATA

        m_RunActionCplmnt = True

        If String.Compare(p_strTaskType, "6") = 0 Then

            strSQL.Append("SELECT TSHORT FROM AP_TASK_DATA WHERE DATANAME = 'actioncplmntii' AND IDTASK = ")
            strSQL.Append(p_strIdTask)

            p_oCmd.CommandText = strSQL.ToString
            oRs = p_oCmd.Execute
            strSQL.Remove(0, strSQL.Length)

            If Not oRs.EOF Then

                lIsoVirm = CInt(oRs.Fields("TSHORT").Value)

            End If

            oRs.Close()
            oRs = Nothing

            If lIsoVirm = 0 Then

                strSQL.Append("SELECT IMPTYPE FROM PAYBATCH WHERE IDBATCH = ")
                strSQL.Append(p_strIdBatch)

                p_oCmd.CommandText = strSQL.ToString
                oRs = p_oCmd.Execute
                strSQL.Remove(0, strSQL.Length)

                If Not oRs.EOF Then

                    strImpType = oRs.Fields("IMPTYPE").Value.ToString

                    ' Known import types become the digit codes 1 to 6. Any other value, such as
                    ' an empty one, is passed on unchanged.
                    Select Case strImpType

                        Case "vts"

                            strImpType = "1"

                        Case "vdom"

                            strImpType = "2"

                        Case "vint"

                            strImpType = "3"

                        Case "vcom"

                            strImpType = "4"

                        Case "chq"

                            strImpType = "5"

                        Case "prelev"

                            strImpType = "6"

                    End Select

                End If

                oRs.Close()
                oRs = Nothing

                ' The pre-action runs under the PAYEFR service name, as the $SYSTEM$ user, for the
                ' row's entity. The map sent with the request contains only CORRECT_DATE_OF_REM
                ' set to "0".
                oAPI = New CONSTITUTE
                oData = New REQUESTDATA
                oData.Add("CORRECT_DATE_OF_REM", "0")

                oAPI.DsnFi = Dsn_Fi
                oAPI.Dsn = Dsn_App
                oAPI.DsnFiType = Dsn_FiType
                oAPI.ServiceName = "PAYEFR"
                oAPI.EntityName = p_strVpName
                oAPI.UserName = "$SYSTEM$"
                oAPI.FullUserName = "$SYSTEM$"

                If oAPI.RunPreActionCplmnt(p_strIdBatch, strImpType, oData) = True Then

                    m_RunActionCplmnt = False

                End If

                oData = Nothing

            End If

        End If

        strSQL = Nothing

    End Function

    ''' <summary>
    ''' Builds the job's request string from the domain URL and the batch and task ids. It inserts a
    ''' JOBASYNC row only when no row with an identical request already has status 0, 1 or 2, so the
    ''' same task is never queued twice while one is pending.
    ''' </summary>
    Private Sub m_StartTask(ByVal p_iIdBatch As Integer, ByVal p_strVuName As String, ByRef p_oCmd As ADODB.Command, ByVal p_strVpName As String, ByVal p_strTaskType As String, ByVal p_strIdTask As String, ByVal p_strLabelTask As String, ByVal p_strDomaineUrl As String)

        Dim strHttpReq As New System.Text.StringBuilder("", 512)
        Dim oTools As New COMMONPAY.TOOLS
        Dim strSQL As New System.Text.StringBuilder("", 512)
        Dim oRs As Recordset = Nothing
        Dim oUrl As Uri
        Dim bPrevTask As Boolean = True

        Try

            oUrl = New Uri(p_strDomaineUrl)
            strHttpReq.Append(":/" & "APTFRFRS?IDBATCH=")
            strHttpReq.Append(p_iIdBatch.ToString)
            strHttpReq.Append("&TASKTYPE=")
            strHttpReq.Append(p_strTaskType)
            strHttpReq.Append("&IDTASK=")
            strHttpReq.Append(p_strIdTask)
            strHttpReq.Append("&TRANSPORT_PROTOCOL=")
            strHttpReq.Append(oUrl.Scheme)
            strHttpReq.Append("&SERVER_PORT=")
            strHttpReq.Append(oUrl.Port.ToString)
            strHttpReq.Append("&SERVER_NAME=")
            strHttpReq.Append(oUrl.Host)

            ' LIKE is given the request text with no wildcards added, so this is effectively an
            ' equality test on HTTPREQUEST.
            strSQL.Append("SELECT count(*) AS CNT FROM JOBASYNC WHERE HTTPREQUEST like '")
            strSQL.Append(Replace(strHttpReq.ToString, "'", "''"))
            strSQL.Append("' AND (STATUS = 0 OR STATUS = 1 OR STATUS = 2)")

            p_oCmd.CommandText = strSQL.ToString
            oRs = p_oCmd.Execute
            strSQL.Remove(0, strSQL.Length)

            If CInt(oRs.Fields("CNT").Value) > 0 Then

                bPrevTask = False

            End If
            oRs.Close()
            oRs = Nothing

            If bPrevTask Then

                ' The new job is inserted with STATUS 0, PROTOCOL 1, PRIORITY 1 and VISIBLE 0.
                ' These values are listed last, after IDBATCH.
                strSQL.Append("INSERT INTO JOBASYNC (VPNAME,VUNAME,VXNAME,FNNAME,NUMLANG,HTTPREQUEST,IDBATCH,STATUS,PROTOCOL,PRIORITY,VISIBLE) VALUES ('")
                strSQL.Append(Replace(p_strVpName, "'", "''"))
                strSQL.Append("','")
                strSQL.Append(Replace(p_strVuName, "'", "''"))
                strSQL.Append("','PAYEFR','APTFR',")
                ' The language number comes from the user's settings, read through the same
                ' command, and is converted to an unsigned short before being written.
                strSQL.Append(CUShort(oTools.GetUsrLang(p_strVuName, p_oCmd)).ToString)
                strSQL.Append(",'")
                strSQL.Append(Replace(strHttpReq.ToString, "'", "''"))
                strSQL.Append("',")
                strSQL.Append(p_iIdBatch.ToString)
                strSQL.Append(", 0,1,1,0)")

                p_oCmd.CommandText = strSQL.ToString
                p_oCmd.Execute(, , CommandExecuteOptionEnum.adExecuteNoRecords)

            End If

        Catch ex As Exception

            ' Only the local recordset is passed to FreeDbContext; the command and connection
            ' belong to the caller.
            Call FreeDbContext(oRs, Nothing, Nothing, 0)

            If WriteStackTrace = False Then

                WriteStackTrace = True
                Call RaiseComException("[12004]" & ex.Message & "<!--" & ex.StackTrace & "-->")

            Else

                Call RaiseComException("[12004]" & ex.Message)

            End If

        Finally

            oTools = Nothing
            strHttpReq = Nothing
            strSQL = Nothing
            oUrl = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Level names are matched exactly and are case-sensitive. An unknown level runs nothing but
    ''' still returns False, just as a successful purge does.
    ''' </summary>
    Public Function ImplRunApPurges(ByVal p_strLevel As String) As Boolean

        ImplRunApPurges = True

        Try

            If String.Compare(p_strLevel, "BENEF") = 0 Then
                Call m_deleteBenef()
            ElseIf String.Compare(p_strLevel, "VIR") = 0 Then
                Call m_deleteVir()
            ElseIf String.Compare(p_strLevel, "MANDAT") = 0 Then
                Call m_deleteMandat()
            End If

            ImplRunApPurges = False

        Catch ex As Exception

            If WriteStackTrace = False Then

                WriteStackTrace = True
                Call RaiseComException("[12005]" & ex.Message & "<!--" & ex.StackTrace & "-->")

            Else

                Call RaiseComException("[12005]" & ex.Message)

            End If

        End Try

    End Function

End Class
