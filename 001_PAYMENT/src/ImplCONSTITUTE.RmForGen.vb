' Closes out remise generation for a payment batch and reports on it, all inside one ADODB
' transaction per public call. ImplAvailableRmForGen and ImplCreateRemise each open a connection,
' begin a transaction, optionally start an XML report, and then dispatch on a transfer-type
' keyword. The report is closed with its root tag and the transaction is committed only if every
' step succeeds. In m_ProcessRmForGen, a batch must pass a date window check and a check for
' pending remises before each remise gets a new status and a history row. A code-2 pre-send
' control result, together with the ANNULBATCH option, cancels the whole batch together with all
' its remises and transfers.
#Region "Imports"

Imports System.Text
Imports System.IO
Imports System.Collections.Generic
Imports ADODB
Imports System.Xml
#End Region

Partial Public Class ImplCONSTITUTE
    Inherits BASE

    ''' <summary>
    ''' Runs on the caller's command and open transaction and commits nothing itself. Entity_Name
    ''' and User_Name are escaped by doubling single quotes, and Nothing is treated as an empty
    ''' string. p_strVirType is the numeric type code ("1" to "6") and is inserted unquoted into
    ''' each query.
    ''' </summary>
    Private Sub m_ProcessRmForGen(ByRef p_oCmd As Command, ByVal p_lngIdbatch As Long, ByVal p_strVirType As String, ByRef p_oRptFile As StreamWriter, ByRef p_objOption As REQUESTDATA)
        Dim l_strSQL As New StringBuilder("", 512)
        Dim l_oRS As Recordset = Nothing
        Dim l_lngAdvanceDay As Integer
        Dim l_lngRmStatus As String = ""
        Dim l_strLASTCCTRL As String = ""
        Dim l_bCheckCancel As Boolean = False

        Try
            l_strSQL.Append("SELECT CAT_TRANS_PAY.DAYBEFOREEXECGEN ")
            l_strSQL.Append("FROM CAT_TRANS_PAY ")
            l_strSQL.Append("WHERE CAT_TRANS_PAY.IDCAT IN (SELECT DISTINCT IDCAT FROM VIR WHERE VIR.IDBATCH =")
            l_strSQL.Append(p_lngIdbatch.ToString)
            l_strSQL.Append(" AND VIR.VPNAME = '")
            l_strSQL.Append(If(Entity_Name, "").Replace("'", "''"))
            l_strSQL.Append("') AND CAT_TRANS_PAY.VPNAME = '")
            l_strSQL.Append(If(Entity_Name, "").Replace("'", "''"))
            l_strSQL.Append("' AND CAT_TRANS_PAY.TYPETRANS =")
            l_strSQL.Append(p_strVirType)
            p_oCmd.CommandText = l_strSQL.ToString
            l_strSQL.Remove(0, l_strSQL.Length)

            ' Only the first row's DAYBEFOREEXECGEN is used. A missing row gives 0, and so does a
            ' NULL value, because DBNull.ToString is empty. A value of 0 skips the date window
            ' check below.
            l_oRS = p_oCmd.Execute()
            If Not l_oRS.EOF Then
                If String.IsNullOrEmpty(l_oRS.Fields.Item("DAYBEFOREEXECGEN").Value.ToString) = True Then
                    l_lngAdvanceDay = 0
                Else
                    l_lngAdvanceDay = CInt(l_oRS.Fields.Item("DAYBEFOREEXECGEN").Value)
                End If
            Else
                l_lngAdvanceDay = 0
            End If
            Call FreeDbContext(l_oRS, Nothing, Nothing, 0)

            ' The VIR query differs only in its current-date function, chosen by Dsn_FiType:
            ' SYSDATE for 2, CURRENT_TIMESTAMP for 3 and GETDATE() otherwise. For example, with 2
            ' advance days and an OP_DATE on the 10th, a row counts from the 8th onward.
            If l_lngAdvanceDay > 0 Then
                If Dsn_FiType = 2 Then
                    l_strSQL.Append(" SELECT COUNT(*) As CN FROM VIR WHERE VIR_TYPE = ")
                    l_strSQL.Append(p_strVirType)
                    l_strSQL.Append(" AND VPNAME = '")
                    l_strSQL.Append(If(Entity_Name, "").Replace("'", "''"))
                    l_strSQL.Append("' AND IDBATCH = ")
                    l_strSQL.Append(p_lngIdbatch.ToString)
                    l_strSQL.Append(" AND SYSDATE >= OP_DATE - ")
                    l_strSQL.Append(l_lngAdvanceDay.ToString)
                ElseIf Dsn_FiType = 3 Then
                    l_strSQL.Append(" SELECT COUNT(*) As CN FROM VIR WHERE VIR_TYPE = ")
                    l_strSQL.Append(p_strVirType)
                    l_strSQL.Append(" AND VPNAME = '")
                    l_strSQL.Append(If(Entity_Name, "").Replace("'", "''"))
                    l_strSQL.Append("' AND IDBATCH = ")
                    l_strSQL.Append(p_lngIdbatch.ToString)
                    l_strSQL.Append(" AND CURRENT_TIMESTAMP >= OP_DATE - ")
                    l_strSQL.Append(l_lngAdvanceDay.ToString)
                Else
                    l_strSQL.Append(" SELECT COUNT(*) As CN FROM VIR WHERE VIR_TYPE = ")
                    l_strSQL.Append(p_strVirType)
                    l_strSQL.Append(" AND VPNAME = '")
                    l_strSQL.Append(If(Entity_Name, "").Replace("'", "''"))
                    l_strSQL.Append("' AND IDBATCH = ")
                    l_strSQL.Append(p_lngIdbatch.ToString)
                    l_strSQL.Append(" AND GETDATE() >= OP_DATE - ")
                    l_strSQL.Append(l_lngAdvanceDay.ToString)
                End If

                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)

                l_oRS = p_oCmd.Execute()
                ' COUNT(*) always returns one row, so no EOF test is needed. If no VIR of this
                ' batch and type has entered its window yet, the method raises ERROR1 before any
                ' status is changed.
                If CLng(l_oRS.Fields.Item("CN").Value) = 0 Then
                    Call RaiseComException(ERROR1)
                End If
                Call FreeDbContext(l_oRS, Nothing, Nothing, 0)
            End If

            ' If any remise linked to the batch through TRSWITHRMVAL is still in status 2, ERROR2
            ' is raised and the batch is blocked.
            l_strSQL.Append("SELECT TRSWITHRMVAL.IDREMISE FROM TRSWITHRMVAL,REMISE WHERE TRSWITHRMVAL.IDREMISE = REMISE.IDREMISE AND REMISE.STATUS = 2 AND TRSWITHRMVAL.IDBATCH = ")
            l_strSQL.Append(p_lngIdbatch.ToString)
            l_strSQL.Append(" AND TRSWITHRMVAL.VPNAME = '")
            l_strSQL.Append(If(Entity_Name, "").Replace("'", "''"))
            l_strSQL.Append("'")
            p_oCmd.CommandText = l_strSQL.ToString
            l_strSQL.Remove(0, l_strSQL.Length)

            l_oRS = p_oCmd.Execute()
            If Not l_oRS.EOF Then
                Call RaiseComException(ERROR2)
            End If
            Call FreeDbContext(l_oRS, Nothing, Nothing, 0)

            ' Collects the status-2 and status-3 remises that hold VIRs of this batch and type.
            ' NUM is the value written to the report's n element.
            l_strSQL.Append("SELECT REMISE.IDREMISE,REMISE.LIB_REMISE,COUNT(*) AS NUM FROM REMISE WHERE STATUS IN (2,3) AND IDREMISE in (SELECT DISTINCT IDREMISE FROM VIR WHERE IDBATCH = ")
            l_strSQL.Append(p_lngIdbatch.ToString)
            l_strSQL.Append(" AND VIR_TYPE = ")
            l_strSQL.Append(p_strVirType)
            l_strSQL.Append(" AND VPNAME = '")
            l_strSQL.Append(If(Entity_Name, "").Replace("'", "''"))
            l_strSQL.Append("') GROUP BY REMISE.IDREMISE,REMISE.LIB_REMISE")
            p_oCmd.CommandText = l_strSQL.ToString
            l_strSQL.Remove(0, l_strSQL.Length)

            l_oRS = p_oCmd.Execute()

            While Not l_oRS.EOF
                ' The pre-send control result sets the new status. Empty or "1" gives 7, "0" gives
                ' 9, and "2" gives 6 and also sets the cancel flag, which then stays set for the
                ' rest of the method.
                l_strLASTCCTRL = m_LastCtrlBeforeSend(l_oRS.Fields.Item("IDREMISE").Value.ToString(), p_strVirType, p_oCmd, p_objOption, p_oRptFile)
                If String.IsNullOrEmpty(l_strLASTCCTRL) = True OrElse String.Compare(l_strLASTCCTRL, "1") = 0 Then
                    l_lngRmStatus = "7"
                ElseIf String.Compare(l_strLASTCCTRL, "0") = 0 Then
                    l_lngRmStatus = "9"
                ElseIf String.Compare(l_strLASTCCTRL, "2") = 0 Then
                    l_lngRmStatus = "6"
                    l_bCheckCancel = True
                End If

                l_strSQL.Append(" UPDATE REMISE SET STATUS = ")
                l_strSQL.Append(l_lngRmStatus)
                l_strSQL.Append(" WHERE VPNAME = '")
                l_strSQL.Append(If(Entity_Name, "").Replace("'", "''"))
                l_strSQL.Append("' AND IDREMISE = ")
                l_strSQL.Append(l_oRS.Fields.Item("IDREMISE").Value.ToString())
                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)
                ' Option 128 is adExecuteNoRecords, so ADO builds no recordset for this statement
                ' or for the other non-query statements.
                p_oCmd.Execute(Options:=128)

                ' Every status change also writes a STATUS_REMISE history row. {fn now()} is the
                ' ODBC escape for the server time, and the N prefix makes the full user name a
                ' Unicode literal.
                l_strSQL.Append("INSERT INTO STATUS_REMISE (IDREMISE,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) VALUES (")
                l_strSQL.Append(l_oRS.Fields.Item("IDREMISE").Value.ToString())
                l_strSQL.Append(",")
                l_strSQL.Append(l_lngRmStatus)
                l_strSQL.Append(",{fn now()},'")
                l_strSQL.Append(If(User_Name, "").Replace("'", "''"))
                l_strSQL.Append("',N'")
                l_strSQL.Append(FullUser_Name.Replace("'", "''"))
                l_strSQL.Append("')")
                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)
                p_oCmd.Execute(Options:=128)

                ' When cancellation applies, the loop stops after this remise's update and history
                ' row. Its report row is not written, and the remaining rows are left for the
                ' batch-wide statements below.
                If l_bCheckCancel AndAlso String.Compare(p_objOption.Item("ANNULBATCH").ToString(), "1") = 0 Then
                    Exit While
                End If

                If Gen_Rpt Then
                    ' Remises that move to status 9 are left out of the report. A written row
                    ' looks like <row s="7"><id>42</id><ref><![CDATA[label]]></ref><n>3</n></row>,
                    ' with the label in CDATA so that markup characters pass through.
                    If String.Compare(l_lngRmStatus, "9") <> 0 Then
                        p_oRptFile.Write("<row s=""{3}""><id>{0}</id><ref><![CDATA[{1}]]></ref><n>{2}</n></row>", l_oRS.Fields.Item("IDREMISE").Value.ToString(), l_oRS.Fields.Item("LIB_REMISE").Value.ToString(), l_oRS.Fields.Item("NUM").Value.ToString(), l_lngRmStatus)
                    End If
                End If

                l_oRS.MoveNext()
            End While

            Call FreeDbContext(l_oRS, Nothing, Nothing, 0)

            ' Cancels the whole batch by moving PAYBATCH to status 7, with a history row. All
            ' remises holding VIRs of the batch, of any type, move to 6, and all VIRs of the batch
            ' move to 13.
            If l_bCheckCancel AndAlso String.Compare(p_objOption.Item("ANNULBATCH").ToString(), "1") = 0 Then
                l_strSQL.Append("UPDATE PAYBATCH SET STATUS = 7 WHERE IDBATCH = ")
                l_strSQL.Append(p_lngIdbatch.ToString)
                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)
                p_oCmd.Execute(Options:=128)

                l_strSQL.Append("INSERT INTO STATUS_PAYBATCH (IDBATCH,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) VALUES (")
                l_strSQL.Append(p_lngIdbatch.ToString)
                l_strSQL.Append(",7,{fn now()},'")
                l_strSQL.Append(If(User_Name, "").Replace("'", "''"))
                l_strSQL.Append("',N'")
                l_strSQL.Append(FullUser_Name.Replace("'", "''"))
                l_strSQL.Append("')")
                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)
                p_oCmd.Execute(Options:=128)

                ' Each history insert runs before its update because it selects on STATUS <> 6. If
                ' the update ran first, no rows would match and no history would be recorded. The
                ' same order holds for VIR status 13.
                l_strSQL.Append("INSERT INTO STATUS_REMISE (IDREMISE,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) SELECT IDREMISE,6,{fn now()},'")
                l_strSQL.Append(If(User_Name, "").Replace("'", "''"))
                l_strSQL.Append("',N'")
                l_strSQL.Append(FullUser_Name.Replace("'", "''"))
                l_strSQL.Append("' FROM REMISE WHERE STATUS <> 6 AND IDREMISE IN (SELECT IDREMISE FROM VIR WHERE VPNAME = '")
                l_strSQL.Append(If(Entity_Name, "").Replace("'", "''"))
                l_strSQL.Append("' AND IDBATCH = ")
                l_strSQL.Append(p_lngIdbatch.ToString)
                l_strSQL.Append(")")
                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)
                p_oCmd.Execute(Options:=128)

                l_strSQL.Append("UPDATE REMISE SET STATUS = 6 WHERE STATUS <> 6 AND IDREMISE IN (SELECT IDREMISE FROM VIR WHERE VPNAME = '")
                l_strSQL.Append(If(Entity_Name, "").Replace("'", "''"))
                l_strSQL.Append("' AND IDBATCH = ")
                l_strSQL.Append(p_lngIdbatch.ToString)
                l_strSQL.Append(")")
                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)
                p_oCmd.Execute(Options:=128)

                ' The cancelled transfers' history rows carry IDCAUSE 11. This step and the next
                ' filter only on IDBATCH, so every VIR of the batch is covered whatever its
                ' VPNAME.
                l_strSQL.Append("INSERT INTO STATUS_VIR (IDTRSVIR,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME,IDCAUSE) SELECT IDTRSVIR,13,{fn now()},'")
                l_strSQL.Append(If(User_Name, "").Replace("'", "''"))
                l_strSQL.Append("',N'")
                l_strSQL.Append(FullUser_Name.Replace("'", "''"))
                l_strSQL.Append("',11 FROM VIR WHERE STATUS <> 13 AND IDBATCH =")
                l_strSQL.Append(p_lngIdbatch.ToString)
                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)
                p_oCmd.Execute(Options:=128)

                l_strSQL.Append("UPDATE VIR SET STATUS = 13 WHERE STATUS <> 13 AND IDBATCH = ")
                l_strSQL.Append(p_lngIdbatch.ToString)
                p_oCmd.CommandText = l_strSQL.ToString
                l_strSQL.Remove(0, l_strSQL.Length)
                p_oCmd.Execute(Options:=128)

                If Gen_Rpt Then
                    p_oRptFile.Write("<alliscancelled/>")
                End If
            End If
        Catch ex As Exception
            ' Releases the recordset here only; the caller's catch handles the connection and
            ' transaction. WriteStackTrace makes only the first exception raised append its stack
            ' trace inside an XML comment, and later ones carry just the message, under prefix
            ' [11020] here.
            Call FreeDbContext(l_oRS, Nothing, Nothing, 0)
            If WriteStackTrace = False Then
                WriteStackTrace = True
                Call RaiseComException("[11020]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                Call RaiseComException("[11020]" & ex.Message)
            End If
        Finally
            l_strSQL = Nothing
            l_strLASTCCTRL = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only after the commit and the close. An exception is re-raised with prefix
    ''' [11000], and the result then stays False. The type keyword is compared case-sensitively, and
    ''' an unrecognised keyword calls no handler but still commits and returns True.
    ''' </summary>
    Public Function ImplCreateRemise(ByVal p_strTypeVir As String, ByVal p_lngIdbatch As Long, ByVal p_strRptFileName As String, ByRef p_iCompteurRemise As Integer) As Boolean
        Dim l_oFicDB As New Connection
        Dim l_oCmd As New Command
        Dim l_oRptFile As StreamWriter = Nothing
        Dim l_lngTransactionLevel As Integer = 0

        ImplCreateRemise = False
        Try
            ' The report is created and its root element opened before the database is touched. It
            ' is written only when both a file name is given and Gen_Rpt is on.
            If String.IsNullOrEmpty(p_strRptFileName) = False AndAlso Gen_Rpt = True Then
                l_oRptFile = File.CreateText(p_strRptFileName)
                l_oRptFile.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?><root>")
            End If

            Call InitCommand(l_oCmd, True)
            ' Makes the timeout at least 300, so a default of 30 becomes 300 while 600 stays 600.
            If l_oCmd.CommandTimeout <= 300 Then
                l_oCmd.CommandTimeout = 300
            End If
            l_oFicDB.CursorLocation = CursorLocationEnum.adUseClient

            ' Dsn_FiType 1 reads uncommitted data. The isolation level is set before Open, so it
            ' applies to this connection's transaction.
            If Dsn_FiType = 1 Then
                l_oFicDB.IsolationLevel = IsolationLevelEnum.adXactReadUncommitted
            End If

            l_oFicDB.Open(Dsn_Fi)
            Call InitConnection(l_oFicDB)

            l_oCmd.ActiveConnection = l_oFicDB

            ' The level returned by BeginTrans is kept for FreeDbContext in the catch block. It
            ' stays 0 if the failure happens before the transaction starts.
            l_lngTransactionLevel = l_oFicDB.BeginTrans()
            ' The counter is reset before dispatch and passed ByRef, so the caller sees the value
            ' the handler leaves in it.
            p_iCompteurRemise = 0

            If String.Compare(p_strTypeVir, "vts") = 0 Then
                Call m_ProcessRemiseVts(l_oCmd, p_iCompteurRemise, p_lngIdbatch, l_oRptFile)
            ElseIf String.Compare(p_strTypeVir, "vdom") = 0 Then
                Call m_ProcessRemiseVdom(l_oCmd, p_iCompteurRemise, p_lngIdbatch, l_oRptFile)
            ElseIf String.Compare(p_strTypeVir, "vint") = 0 Then
                Call m_ProcessRemiseVint(l_oCmd, p_iCompteurRemise, p_lngIdbatch, l_oRptFile)
            ElseIf String.Compare(p_strTypeVir, "vcom") = 0 Then
                Call m_ProcessRemiseVcom(l_oCmd, p_iCompteurRemise, p_lngIdbatch, l_oRptFile)
            ElseIf String.Compare(p_strTypeVir, "chq") = 0 Then
                Call m_ProcessRemiseChq(l_oCmd, p_iCompteurRemise, p_lngIdbatch, l_oRptFile)
            ElseIf String.Compare(p_strTypeVir, "prelev") = 0 Then
                Call m_ProcessRemisePrelev(l_oCmd, p_iCompteurRemise, p_lngIdbatch, l_oRptFile)
            End If

            ' The closing root tag is written only on this success path. On failure, the catch
            ' closes the file without it.
            If String.IsNullOrEmpty(p_strRptFileName) = False AndAlso Gen_Rpt = True Then
                l_oRptFile.WriteLine("</root>")
                l_oRptFile.Close()
                l_oRptFile.Dispose()
                l_oRptFile = Nothing
            End If

            ' The commit comes after the report is closed, so a report error rolls the whole call
            ' into the catch before anything is committed.
            l_oFicDB.CommitTrans()

            l_oCmd = Nothing
            l_oFicDB.Close()
            l_oFicDB = Nothing

            ImplCreateRemise = True

        Catch ex As Exception
            ' Closes the partial report before the database context is released and the error is
            ' re-raised.
            If Not l_oRptFile Is Nothing Then
                l_oRptFile.Close()
                l_oRptFile = Nothing
            End If
            Call FreeDbContext(Nothing, l_oCmd, l_oFicDB, l_lngTransactionLevel)

            If WriteStackTrace = False Then
                WriteStackTrace = True
                Call RaiseComException("[11000]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                Call RaiseComException("[11000]" & ex.Message)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Maps each transfer keyword to its type code: vts is 1, vdom 2, vint 3, vcom 4, chq 5 and
    ''' prelev 6. All work runs in one transaction that is committed only on success. Failures are
    ''' re-raised with prefix [11019].
    ''' </summary>
    Public Sub ImplAvailableRmForGen(ByVal p_strTypeVir As String, ByVal p_lngIdbatch As Long, ByVal p_strRptFileName As String, ByRef p_objOption As REQUESTDATA)
        Dim l_oFicDB As New Connection
        Dim l_oCmd As New Command
        Dim l_oRptFile As StreamWriter = Nothing
        Dim l_lngTransactionLevel As Integer = 0

        Try
            Call InitCommand(l_oCmd, True)
            ' Uses the same timeout floor of 300 as ImplCreateRemise.
            If l_oCmd.CommandTimeout <= 300 Then
                l_oCmd.CommandTimeout = 300
            End If
            l_oFicDB.CursorLocation = CursorLocationEnum.adUseClient

            If Dsn_FiType = 1 Then
                l_oFicDB.IsolationLevel = IsolationLevelEnum.adXactReadUncommitted
            End If

            l_oFicDB.Open(Dsn_Fi)
            Call InitConnection(l_oFicDB)

            l_oCmd.ActiveConnection = l_oFicDB

            l_lngTransactionLevel = l_oFicDB.BeginTrans()
            ' A batch id of 0 selects the overload that takes only the command, the type code and
            ' the options. No report file is opened for it.
            If p_lngIdbatch = 0 Then
                If String.Compare(p_strTypeVir, "vts") = 0 Then
                    Call m_ProcessRmForGen(l_oCmd, "1", p_objOption)
                ElseIf String.Compare(p_strTypeVir, "vdom") = 0 Then
                    Call m_ProcessRmForGen(l_oCmd, "2", p_objOption)
                ElseIf String.Compare(p_strTypeVir, "vint") = 0 Then
                    Call m_ProcessRmForGen(l_oCmd, "3", p_objOption)
                ElseIf String.Compare(p_strTypeVir, "vcom") = 0 Then
                    Call m_ProcessRmForGen(l_oCmd, "4", p_objOption)
                ElseIf String.Compare(p_strTypeVir, "chq") = 0 Then
                    Call m_ProcessRmForGen(l_oCmd, "5", p_objOption)
                ElseIf String.Compare(p_strTypeVir, "prelev") = 0 Then
                    Call m_ProcessRmForGen(l_oCmd, "6", p_objOption)
                End If
            Else
                ' For a real batch, the report opens before m_ProcessRmForGen runs because that
                ' method writes rows and may write the alliscancelled marker into it.
                If String.IsNullOrEmpty(p_strRptFileName) = False AndAlso Gen_Rpt = True Then
                    l_oRptFile = File.CreateText(p_strRptFileName)
                    l_oRptFile.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?><root>")
                End If

                If String.Compare(p_strTypeVir, "vts") = 0 Then
                    Call m_ProcessRmForGen(l_oCmd, p_lngIdbatch, "1", l_oRptFile, p_objOption)
                ElseIf String.Compare(p_strTypeVir, "vdom") = 0 Then
                    Call m_ProcessRmForGen(l_oCmd, p_lngIdbatch, "2", l_oRptFile, p_objOption)
                ElseIf String.Compare(p_strTypeVir, "vint") = 0 Then
                    Call m_ProcessRmForGen(l_oCmd, p_lngIdbatch, "3", l_oRptFile, p_objOption)
                ElseIf String.Compare(p_strTypeVir, "vcom") = 0 Then
                    Call m_ProcessRmForGen(l_oCmd, p_lngIdbatch, "4", l_oRptFile, p_objOption)
                ElseIf String.Compare(p_strTypeVir, "chq") = 0 Then
                    Call m_ProcessRmForGen(l_oCmd, p_lngIdbatch, "5", l_oRptFile, p_objOption)
                ElseIf String.Compare(p_strTypeVir, "prelev") = 0 Then
                    Call m_ProcessRmForGen(l_oCmd, p_lngIdbatch, "6", l_oRptFile, p_objOption)
                End If

                ' The root element is closed only when the report was opened under the same
                ' file-name and Gen_Rpt test.
                If String.IsNullOrEmpty(p_strRptFileName) = False AndAlso Gen_Rpt = True Then
                    l_oRptFile.WriteLine("</root>")
                    l_oRptFile.Close()
                    l_oRptFile.Dispose()
                    l_oRptFile = Nothing
                End If
            End If

            ' The commit covers every status update and history insert that m_ProcessRmForGen
            ' issued on the shared command, including a batch cancellation.
            l_oFicDB.CommitTrans()

            l_oCmd = Nothing
            l_oFicDB.Close()
            l_oFicDB = Nothing
        Catch ex As Exception
            ' Any exception from m_ProcessRmForGen lands here too. If its message already carries
            ' a stack trace, WriteStackTrace is set and only the message is appended.
            If l_oRptFile IsNot Nothing Then
                l_oRptFile.Close()
                l_oRptFile = Nothing
            End If
            ' Passes the command, the connection and the transaction level from BeginTrans to
            ' FreeDbContext, with no recordset.
            Call FreeDbContext(Nothing, l_oCmd, l_oFicDB, l_lngTransactionLevel)

            If WriteStackTrace = False Then
                WriteStackTrace = True
                Call RaiseComException("[11019]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                Call RaiseComException("[11019]" & ex.Message)
            End If
        End Try
    End Sub

End Class
