' Deletes rows from BENEF for each task that the database reports as due, one DELETE per task,
' limited to that task's VPNAME. m_deleteBenef reads the tasks of APs with APTYPE 1, STATUS 1 and
' DATATYPE 0. For each task it calls the database function RunApLevelII and continues only when
' the result is 1. It then reads the task's settings from AP_TASK_DATA and its groups from AP_GRP,
' and turns them into extra conditions on the DELETE. Names still used as beneficiary or payee by
' a live VIR row are always kept. One connection, one command and one recordset variable are
' reused throughout, and Dsn_FiType chooses the SQL dialect of every statement.
Imports COMMONPAY
Imports System.Runtime.InteropServices
Imports System.Text
Imports ADODB
Imports SERVEROBRLib
Imports DateFormat = COMMONPAY.Params.DateFormat

#Region "Partial Public Class ImplAPRUN"
Partial Public Class ImplAPRUN
    Inherits BASE

#Region "Private functions"
    ''' <summary>
    ''' Takes no arguments and returns nothing; its only effects are the deletions. Any exception
    ''' hands the database objects to FreeDbContext and is re-raised through RaiseComException with
    ''' code 12006.
    ''' </summary>
    Private Sub m_deleteBenef()

        Dim cnd As ADODB.Connection = New ADODB.Connection
        Dim cmd As New ADODB.Command
        Dim cd As ADODB.Recordset = Nothing
        ' Filled by GetRows, so the first index is the column and the second is the row. The
        ' columns follow the SELECT order: 0 IDTASK, 1 DATATYPE, 2 VPNAME, 3 IDAP.
        Dim tbval As Array
        Dim i As Integer
        ' sb holds each short read query and is emptied after every use. sb1 builds one task's
        ' DELETE across several reads and is emptied only when that task is finished.
        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder("", 512)
        Dim sb1 As System.Text.StringBuilder = New System.Text.StringBuilder("", 512)

        Try

            InitCommand(cmd, True)
            ' Set before Open so that recordsets opened on this connection use a client-side
            ' cursor.
            cnd.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            cnd.Open(Dsn_Fi, "", "")
            InitConnection(cnd)
            cmd.ActiveConnection = cnd

            ' Returns one row per task. An AP with several tasks yields several rows, which share
            ' VPNAME and IDAP and are processed independently.
            sb.Append("select AP_TASK.IDTASK,AP.DATATYPE,AP.VPNAME,AP.IDAP from AP,AP_TASK WHERE AP.APTYPE = 1 AND AP.STATUS = 1 AND AP.DATATYPE = 0 AND AP.IDAP = AP_TASK.IDAP")

            cmd.CommandText = sb.ToString

            cd = cmd.Execute

            ' Emptied so that the loop builds each RunApLevelII call from scratch.
            sb.Remove(0, sb.Length)

            ' With no matching task, nothing inside runs and the method goes straight to cleanup.
            If cd.EOF = False Then

                ' Copies every row into memory, so the recordset can be closed and cd reused for
                ' the per-task queries inside the loop.
                tbval = cd.GetRows()

                cd.Close()
                cd = Nothing

                For i = 0 To tbval.GetLength(1) - 1

                    ' Dsn_FiType picks the dialect: 2 selects FROM DUAL, 3 calls the function
                    ' unqualified, and any other value calls it through the dbo schema. The same
                    ' three-way split returns below for date arithmetic.
                    If Dsn_FiType = 2 Then
                        sb.Append("SELECT RunApLevelII(")
                        sb.Append(CStr(tbval.GetValue(0, i)))
                        sb.Append(") AS RES FROM DUAL")
                    ElseIf Dsn_FiType = 3 Then
                        sb.Append("SELECT RunApLevelII(")
                        sb.Append(CStr(tbval.GetValue(0, i)))
                        sb.Append(") AS RES")
                    Else
                        sb.Append("SELECT dbo.RunApLevelII(")
                        sb.Append(CStr(tbval.GetValue(0, i)))
                        sb.Append(") AS RES")
                    End If
                    cmd.CommandText = sb.ToString
                    sb.Remove(0, sb.Length)
                    ' Closes the recordset left open by the previous task. On the first pass cd is
                    ' already Nothing, because it was cleared after GetRows.
                    If cd IsNot Nothing Then cd.Close() : cd = Nothing
                    cd = cmd.Execute

                    ' Only a RES of 1 lets the task delete anything, and any other number moves on
                    ' to the next task. A null or non-numeric RES makes CInt throw, which ends the
                    ' whole run in the Catch block.
                    If CInt(cd.Fields("RES").Value) = 1 Then

                        ' Pivots the four settings out of AP_TASK_DATA into one row. The outer
                        ' joins keep the row even when a setting is absent and leave that column
                        ' null.
                        sb.Append("select ")
                        sb.Append("D1.TSHORT AS beneftype, D2.TSHORT AS benefsrc, ")
                        sb.Append("D5.TSHORT AS benefinactnum, D6.TSHORT AS benefinactsel")
                        sb.Append(" from AP_TASK ")
                        sb.Append("LEFT OUTER JOIN AP_TASK_DATA D1 ON (D1.IDTASK = AP_TASK.IDTASK AND D1.DATANAME = 'beneftype')")
                        sb.Append("LEFT OUTER JOIN AP_TASK_DATA D2 ON (D2.IDTASK = AP_TASK.IDTASK AND D2.DATANAME = 'benefsrc')")
                        sb.Append("LEFT OUTER JOIN AP_TASK_DATA D5 ON (D5.IDTASK = AP_TASK.IDTASK AND D5.DATANAME = 'benefinactnum')")
                        sb.Append("LEFT OUTER JOIN AP_TASK_DATA D6 ON (D6.IDTASK = AP_TASK.IDTASK AND D6.DATANAME = 'benefinactsel')")
                        sb.Append("WHERE AP_TASK.IDTASK = ")
                        sb.Append(CStr(tbval.GetValue(0, i)))

                        cmd.CommandText = sb.ToString

                        ' Frees the RES recordset before cd is replaced by the settings query.
                        cd.Close()
                        cd = cmd.Execute

                        sb.Remove(0, sb.Length)

                        ' VPNAME is embedded as a quoted literal, so each single quote in it is
                        ' doubled. Every later VPNAME literal in this statement is escaped the
                        ' same way.
                        sb1.Append("DELETE FROM BENEF WHERE VPNAME = '")
                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                        sb1.Append("'")

                        ' Keeps any name used as beneficiary by a VIR row of this VPNAME whose
                        ' STATUS is not 8 and is below 2001. The next clause does the same for
                        ' payee names.
                        sb1.Append(" AND BENEF_NAME NOT IN (SELECT distinct VIR.BENEF_NAME FROM VIR WHERE VIR.STATUS <> 8 AND STATUS < 2001 AND VIR.VPNAME = '")
                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                        sb1.Append("' AND (VIR.BENEF_NAME IS NOT NULL OR VIR.BENEF_NAME <> ''))")

                        sb1.Append(" AND BENEF_NAME NOT IN (SELECT distinct VIR.PAYE FROM VIR WHERE VIR.STATUS <> 8 AND STATUS < 2001 AND VIR.VPNAME = '")
                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                        sb1.Append("' AND (VIR.PAYE IS NOT NULL OR VIR.PAYE <> ''))")

                        ' The DELETE runs only when the settings query returns a row, and only the
                        ' first row is read. Without a row, sb1 is discarded below and nothing is
                        ' executed.
                        If cd.EOF = False Then

                            ' Value.ToString turns a null field into an empty string, so a missing
                            ' setting adds no condition. Type and source are appended unquoted, as
                            ' numeric literals.
                            If String.IsNullOrEmpty(cd.Fields("beneftype").Value.ToString) = False Then
                                sb1.Append(" AND BENEF.TYPE =")
                                sb1.Append(cd.Fields("beneftype").Value.ToString)
                            End If

                            If String.IsNullOrEmpty(cd.Fields("benefsrc").Value.ToString) = False Then
                                sb1.Append(" AND BENEF.SOURCE =")
                                sb1.Append(cd.Fields("benefsrc").Value.ToString)
                            End If

                            ' The inactivity filter needs both the count and the unit: unit 0
                            ' means days, 1 months, 2 years, and any other unit adds nothing. A
                            ' name qualifies only if its latest STATUS_BENEF row for this VPNAME
                            ' has STATUS 0 and that date plus the period is not after the current
                            ' time. For example, unit 0 with count 30 on dialect 2 gives
                            ' STATUS_BENEF.STATUS_DATE + 30 <= SYSDATE.
                            If String.IsNullOrEmpty(cd.Fields("benefinactnum").Value.ToString) = False And String.IsNullOrEmpty(cd.Fields("benefinactsel").Value.ToString) = False Then
                                If CInt(cd.Fields("benefinactsel").Value) = 0 Then
                                    If Dsn_FiType = 2 Then
                                        sb1.Append(" AND BENEF.BENEF_NAME IN (SELECT STATUS_BENEF.BENEF_NAME FROM STATUS_BENEF WHERE STATUS_BENEF.STATUS = 0 AND STATUS_BENEF.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("' AND STATUS_BENEF.STATUS_DATE + ")
                                        sb1.Append(cd.Fields("benefinactnum").Value.ToString)
                                        sb1.Append(" <= SYSDATE AND (select max(S1.STATUS_DATE) from STATUS_BENEF S1 WHERE S1.BENEF_NAME = STATUS_BENEF.BENEF_NAME AND S1.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("') = STATUS_BENEF.STATUS_DATE)")
                                    ElseIf Dsn_FiType = 3 Then
                                        sb1.Append(" AND BENEF.BENEF_NAME IN (SELECT STATUS_BENEF.BENEF_NAME FROM STATUS_BENEF WHERE STATUS_BENEF.STATUS = 0 AND STATUS_BENEF.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        ' Dialect 3 adds the period with TIMESTAMPADD and compares
                                        ' against CURRENT_TIMESTAMP. The fallback dialect uses
                                        ' DATEADD and GETDATE.
                                        sb1.Append("' AND TIMESTAMPADD(day, ")
                                        sb1.Append(cd.Fields("benefinactnum").Value.ToString)
                                        sb1.Append(", STATUS_BENEF.STATUS_DATE) <= CURRENT_TIMESTAMP AND (select max(S1.STATUS_DATE) from STATUS_BENEF S1 WHERE S1.BENEF_NAME = STATUS_BENEF.BENEF_NAME AND S1.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("') = STATUS_BENEF.STATUS_DATE)")
                                    Else
                                        sb1.Append(" AND BENEF.BENEF_NAME IN (SELECT STATUS_BENEF.BENEF_NAME FROM STATUS_BENEF WHERE STATUS_BENEF.STATUS = 0 AND STATUS_BENEF.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("' AND DATEADD(day, ")
                                        sb1.Append(cd.Fields("benefinactnum").Value.ToString)
                                        sb1.Append(", STATUS_BENEF.STATUS_DATE) <= GETDATE() AND (select max(S1.STATUS_DATE) from STATUS_BENEF S1 WHERE S1.BENEF_NAME = STATUS_BENEF.BENEF_NAME AND S1.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("') = STATUS_BENEF.STATUS_DATE)")
                                    End If
                                ElseIf CInt(cd.Fields("benefinactsel").Value) = 1 Then
                                    If Dsn_FiType = 2 Then
                                        sb1.Append(" AND BENEF.BENEF_NAME IN (SELECT STATUS_BENEF.BENEF_NAME FROM STATUS_BENEF WHERE STATUS_BENEF.STATUS = 0 AND STATUS_BENEF.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("' AND add_months(STATUS_BENEF.STATUS_DATE, ")
                                        sb1.Append(cd.Fields("benefinactnum").Value.ToString)
                                        sb1.Append(") <= SYSDATE AND (select max(S1.STATUS_DATE) from STATUS_BENEF S1 WHERE S1.BENEF_NAME = STATUS_BENEF.BENEF_NAME AND S1.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("') = STATUS_BENEF.STATUS_DATE)")
                                    ElseIf Dsn_FiType = 3 Then
                                        sb1.Append(" AND BENEF.BENEF_NAME IN (SELECT STATUS_BENEF.BENEF_NAME FROM STATUS_BENEF WHERE STATUS_BENEF.STATUS = 0 AND STATUS_BENEF.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("' AND TIMESTAMPADD(Month, ")
                                        sb1.Append(cd.Fields("benefinactnum").Value.ToString)
                                        sb1.Append(", STATUS_BENEF.STATUS_DATE) <= CURRENT_TIMESTAMP AND (select max(S1.STATUS_DATE) from STATUS_BENEF S1 WHERE S1.BENEF_NAME = STATUS_BENEF.BENEF_NAME AND S1.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("') = STATUS_BENEF.STATUS_DATE)")
                                    Else
                                        sb1.Append(" AND BENEF.BENEF_NAME IN (SELECT STATUS_BENEF.BENEF_NAME FROM STATUS_BENEF WHERE STATUS_BENEF.STATUS = 0 AND STATUS_BENEF.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("' AND DATEADD(Month, ")
                                        sb1.Append(cd.Fields("benefinactnum").Value.ToString)
                                        sb1.Append(", STATUS_BENEF.STATUS_DATE) <= GETDATE() AND (select max(S1.STATUS_DATE) from STATUS_BENEF S1 WHERE S1.BENEF_NAME = STATUS_BENEF.BENEF_NAME AND S1.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("') = STATUS_BENEF.STATUS_DATE)")
                                    End If
                                ElseIf CInt(cd.Fields("benefinactsel").Value) = 2 Then
                                    ' Dialect 2 expresses years through add_months, so the count
                                    ' is multiplied by 12: a count of 3 becomes
                                    ' add_months(STATUS_BENEF.STATUS_DATE, 36). The other dialects
                                    ' pass the count with a Year unit.
                                    If Dsn_FiType = 2 Then
                                        sb1.Append(" AND BENEF.BENEF_NAME IN (SELECT STATUS_BENEF.BENEF_NAME FROM STATUS_BENEF WHERE STATUS_BENEF.STATUS = 0 AND STATUS_BENEF.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("' AND add_months(STATUS_BENEF.STATUS_DATE, ")
                                        sb1.Append((CInt(cd.Fields("benefinactnum").Value) * 12).ToString)
                                        sb1.Append(") <= SYSDATE AND (select max(S1.STATUS_DATE) from STATUS_BENEF S1 WHERE S1.BENEF_NAME = STATUS_BENEF.BENEF_NAME AND S1.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("') = STATUS_BENEF.STATUS_DATE)")
                                    ElseIf Dsn_FiType = 3 Then
                                        sb1.Append(" AND BENEF.BENEF_NAME IN (SELECT STATUS_BENEF.BENEF_NAME FROM STATUS_BENEF WHERE STATUS_BENEF.STATUS = 0 AND STATUS_BENEF.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("' AND TIMESTAMPADD(Year, ")
                                        sb1.Append(cd.Fields("benefinactnum").Value.ToString)
                                        sb1.Append(", STATUS_BENEF.STATUS_DATE) <= CURRENT_TIMESTAMP AND (select max(S1.STATUS_DATE) from STATUS_BENEF S1 WHERE S1.BENEF_NAME = STATUS_BENEF.BENEF_NAME AND S1.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("') = STATUS_BENEF.STATUS_DATE)")
                                    Else
                                        sb1.Append(" AND BENEF.BENEF_NAME IN (SELECT STATUS_BENEF.BENEF_NAME FROM STATUS_BENEF WHERE STATUS_BENEF.STATUS = 0 AND STATUS_BENEF.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("' AND DATEADD(Year, ")
                                        sb1.Append(cd.Fields("benefinactnum").Value.ToString)
                                        sb1.Append(", STATUS_BENEF.STATUS_DATE) <= GETDATE() AND (select max(S1.STATUS_DATE) from STATUS_BENEF S1 WHERE S1.BENEF_NAME = STATUS_BENEF.BENEF_NAME AND S1.VPNAME = '")
                                        sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                        sb1.Append("') = STATUS_BENEF.STATUS_DATE)")
                                    End If
                                End If
                            End If

                            ' Reads the groups attached to this task's AP through IDAP. The
                            ' settings recordset is closed only after all its fields have been
                            ' read above, because cd is reused here.
                            sb.Append("SELECT IDGRP FROM AP_GRP WHERE IDAP =")
                            sb.Append(tbval.GetValue(3, i).ToString)

                            cmd.CommandText = sb.ToString
                            sb.Remove(0, sb.Length)

                            cd.Close()
                            cd = cmd.Execute

                            Dim sL As String

                            sL = ""

                            ' Builds a comma list of group ids; for example, rows 4 and 7 give
                            ' "4,7".
                            While Not cd.EOF
                                If String.IsNullOrEmpty(sL) = True Then
                                    sL = cd.Fields("IDGRP").Value.ToString
                                Else
                                    sL = sL & "," & cd.Fields("IDGRP").Value.ToString
                                End If

                                cd.MoveNext()
                            End While

                            ' With no group rows, the deleted names are not limited by group.
                            ' Otherwise only names listed in one of those groups for this VPNAME
                            ' are deleted.
                            If String.IsNullOrEmpty(sL) = False Then
                                sb1.Append(" AND BENEF.BENEF_NAME in (SELECT DISTINCT BENEF_NAME FROM GRP_BENEF_LIST WHERE GRP_BENEF_LIST.VPNAME = '")
                                sb1.Append(CStr(tbval.GetValue(2, i)).Replace("'", "''"))
                                sb1.Append("' AND GRP_BENEF_LIST.IDGRP in (")
                                sb1.Append(sL)
                                sb1.Append("))")
                            End If

                            cmd.CommandText = sb1.ToString
                            ' adExecuteNoRecords runs the DELETE without returning a recordset, so
                            ' cd still holds the group query.
                            cmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)

                        End If
                        ' The buffer is cleared, run or not, so the next task starts a fresh
                        ' statement.
                        sb1.Remove(0, sb1.Length)
                    End If

                Next
            End If

            ' cd may still be open from the last task's RES, settings or group query.
            If cd IsNot Nothing Then cd.Close() : cd = Nothing
            cmd = Nothing
            cnd.Close()
            cnd = Nothing

            sb = Nothing
            sb1 = Nothing

        Catch ex As Exception
            sb = Nothing
            sb1 = Nothing
            ' Hands the recordset, command and connection, in whatever state the failure left
            ' them, to FreeDbContext before the error is raised.
            FreeDbContext(cd, cmd, cnd, 0)
            ' The stack trace is added, inside an HTML comment after the message, only while
            ' WriteStackTrace is False. The flag is then set to True, so later failures carry the
            ' message alone unless something resets it.
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[12006]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[12006]" & ex.Message)
            End If

        End Try

    End Sub

#End Region


End Class
#End Region
