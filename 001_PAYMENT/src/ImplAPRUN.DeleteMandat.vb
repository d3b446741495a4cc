' Runs the inactive-mandate purge for scheduled tasks. One query lists the active tasks of the
' targeted kind. For each task, a database function (RunApLevelII) decides whether the task runs
' now. When it does, the task's stored parameters are read and a DELETE on MANDAT is built and
' executed for that task's VPNAME. Dsn_FiType picks the SQL dialect for every statement: 2 and 3
' each have their own syntax, and any other value uses the dbo-qualified, DATEADD/GETDATE form.
' One connection, one command and a single reused recordset variable carry all the statements, so
' each recordset must be closed before the next query is assigned.
Imports System.Text
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports ADODB
Imports Microsoft.VisualBasic.FileIO
Imports TRANSCODAGELib
Partial Public Class ImplAPRUN
    Inherits BASE

#Region "Méthodes privées"

    ''' <summary>
    ''' Purges mandates for every due task. It takes no arguments and returns nothing; any failure
    ''' is reported through RaiseComException with code 12014.
    ''' </summary>
    Private Sub m_deleteMandat()
        Dim oCnx As Connection = New ConnectionClass
        Dim oCmd As Command = New CommandClass
        Dim oRs As Recordset = Nothing
        Dim oSrcArr As Array
        Dim oIdx As Integer
        Dim oSql As New Text.StringBuilder("", 512)
        Dim Oprepsql As New Text.StringBuilder("", 512)
        Try
            InitCommand(oCmd, True)
            oCnx.CursorLocation = CursorLocationEnum.adUseClient
            oCnx.Open(Dsn_Fi, "", "", ADODB.ConnectOptionEnum.adConnectUnspecified)
            InitConnection(oCnx)
            oCmd.ActiveConnection = oCnx
            ' Column order matters: the array indexes used below read IDTASK at 0 and VPNAME at 2.
            ' A task with several AP_TASK rows yields one row each.
            oSql.Append("select AP_TASK.IDTASK,AP.DATATYPE,AP.VPNAME,AP.IDAP from AP,AP_TASK WHERE AP.APTYPE = 1 AND AP.STATUS = 1 AND AP.DATATYPE = 20 AND AP.IDAP = AP_TASK.IDAP")
            oCmd.CommandText = oSql.ToString
            oRs = oCmd.Execute
            ' The builder is cleared after every use so the same instance can hold the next
            ' statement.
            oSql.Remove(0, oSql.Length)
            ' When no task matches, nothing is deleted and the connection is simply closed.
            If Not (oRs.EOF) Then
                ' GetRows returns a two-dimensional array indexed (field, row), so GetLength(1) is
                ' the task count. Copying the rows out lets the recordset be closed and the
                ' command reused inside the loop.
                oSrcArr = oRs.GetRows()
                oRs.Close()
                oRs = Nothing
                For oIdx = 0 To oSrcArr.GetLength(1) - 1
                    ' Only the spelling of the function call differs per dialect: FROM DUAL for
                    ' type 2, no FROM for type 3, and a dbo prefix otherwise. All three read the
                    ' result as column RES.
                    If (Dsn_FiType = 2) Then
                        oSql.Append("SELECT RunApLevelII(")
                        oSql.Append(CStr(oSrcArr.GetValue(0, oIdx)))
                        oSql.Append(") AS RES FROM DUAL")
                    ElseIf (Dsn_FiType = 3) Then
                        oSql.Append("SELECT RunApLevelII(")
                        oSql.Append(CStr(oSrcArr.GetValue(0, oIdx)))
                        oSql.Append(") AS RES")
                    Else
                        oSql.Append("SELECT dbo.RunApLevelII(")
                        oSql.Append(CStr(oSrcArr.GetValue(0, oIdx)))
                        oSql.Append(") AS RES")
                    End If
                    oCmd.CommandText = oSql.ToString
                    oSql.Remove(0, oSql.Length)
                    oRs = oCmd.Execute
                    ' Only a result of exactly 1 triggers the purge; any other value skips the
                    ' task. A null RES makes CInt throw, which ends the whole run in the Catch
                    ' block.
                    If CInt(oRs.Fields("RES").Value) = 1 Then
                        ' Left outer joins keep the single task row even when some parameters are
                        ' absent, so a missing parameter comes back as null instead of removing
                        ' the row.
                        oSql.Append("select ")
                        oSql.Append("D1.TSHORT AS mandattype, D2.TSHORT AS mandatsrc, ")
                        oSql.Append("D5.TSHORT AS mandatinactnum, D6.TSHORT AS mandatinactsel")
                        oSql.Append(" from AP_TASK ")
                        oSql.Append("LEFT OUTER JOIN AP_TASK_DATA D1 ON (D1.IDTASK = AP_TASK.IDTASK AND D1.DATANAME = 'mandattype')")
                        oSql.Append("LEFT OUTER JOIN AP_TASK_DATA D2 ON (D2.IDTASK = AP_TASK.IDTASK AND D2.DATANAME = 'mandatsrc')")
                        oSql.Append("LEFT OUTER JOIN AP_TASK_DATA D5 ON (D5.IDTASK = AP_TASK.IDTASK AND D5.DATANAME = 'mandatinactnum')")
                        oSql.Append("LEFT OUTER JOIN AP_TASK_DATA D6 ON (D6.IDTASK = AP_TASK.IDTASK AND D6.DATANAME = 'mandatinactsel')")
                        oSql.Append("WHERE AP_TASK.IDTASK = ")
                        oSql.Append(CStr(oSrcArr.GetValue(0, oIdx)))
                        oCmd.CommandText = oSql.ToString
                        ' The RunApLevelII recordset is closed before the variable is pointed at
                        ' the parameter query.
                        oRs.Close()
                        oRs = oCmd.Execute
                        oSql.Remove(0, oSql.Length)

                        ' The base condition deletes this VPNAME's mandates that are not
                        ' referenced by type-6 rows in VIR or VIR_RECCUR. Single quotes are
                        ' doubled so the name stays inside its SQL literal.
                        Oprepsql.Append("DELETE FROM MANDAT WHERE VPNAME = '")
                        Oprepsql.Append(Replace(CStr(oSrcArr.GetValue(2, oIdx)), "'", "''"))
                        Oprepsql.Append("'")
                        ' The IS NOT NULL filter is required: if the subquery list contained a
                        ' NULL, NOT IN would match no row and nothing would be deleted.
                        Oprepsql.Append(" AND IDMANDAT NOT IN (SELECT distinct VIR.IDMANDAT FROM VIR WHERE VIR.VIR_TYPE = 6 AND VIR.IDMANDAT IS NOT NULL AND VIR.VPNAME = '")
                        Oprepsql.Append(Replace(CStr(oSrcArr.GetValue(2, oIdx)), "'", "''"))
                        Oprepsql.Append("') ")
                        Oprepsql.Append(" AND IDMANDAT NOT IN (SELECT distinct VIR_RECCUR.IDMANDAT FROM VIR_RECCUR WHERE VIR_RECCUR.VIR_TYPE = 6 AND VIR_RECCUR.IDMANDAT IS NOT NULL AND VIR_RECCUR.VPNAME = '")
                        Oprepsql.Append(Replace(CStr(oSrcArr.GetValue(2, oIdx)), "'", "''"))
                        Oprepsql.Append("') ")
                        ' If the parameter query returns no row, the DELETE is never executed for
                        ' this task, even though its base condition was built.
                        If Not oRs.EOF Then
                            ' A null field converts to an empty string through ToString, so an
                            ' absent parameter simply adds no filter. CInt keeps only a number in
                            ' the SQL; non-numeric text raises an error.
                            If Not String.IsNullOrEmpty(oRs.Fields("mandattype").Value.ToString()) Then
                                Oprepsql.Append(" AND MANDAT.RECURRENCE =")
                                Oprepsql.Append(CInt(oRs.Fields("mandattype").Value).ToString())
                            End If
                            If Not String.IsNullOrEmpty(oRs.Fields("mandatsrc").Value.ToString()) Then
                                Oprepsql.Append(" AND MANDAT.SOURCE =")
                                Oprepsql.Append(CInt(oRs.Fields("mandatsrc").Value).ToString())
                            End If
                            ' The age filter needs both the count and the unit. If either one is
                            ' missing, all mandates passing the other conditions are deleted
                            ' regardless of age.
                            If Not String.IsNullOrEmpty(oRs.Fields("mandatinactnum").Value.ToString()) And
                                Not String.IsNullOrEmpty(oRs.Fields("mandatinactsel").Value.ToString()) Then
                                ' mandatinactsel selects the unit of mandatinactnum: 0 means days,
                                ' 1 months, 2 years, and any other value adds no age filter. A
                                ' mandate qualifies when a MANDATHST row with status 5 was created
                                ' at least N units ago. For example, a row created 40 days ago
                                ' matches N=30 days but not N=60.
                                If CInt(oRs.Fields("mandatinactsel").Value) = 0 Then
                                    ' Type 2 adds the day count directly to the date and compares
                                    ' with SYSDATE. Type 3 uses TIMESTAMPADD against
                                    ' CURRENT_TIMESTAMP, and the default uses DATEADD against
                                    ' GETDATE.
                                    If (Dsn_FiType = 2) Then
                                        Oprepsql.Append(" AND MANDAT.IDMANDAT IN (SELECT MANDATHST.IDMANDAT FROM MANDATHST WHERE MANDATHST.STATUS = 5 AND MANDATHST.VPNAME = '")
                                        Oprepsql.Append(Replace(CStr(oSrcArr.GetValue(2, oIdx)), "'", "''"))
                                        Oprepsql.Append("' AND MANDATHST.DATE_TIME_CREA + ")
                                        Oprepsql.Append(CInt(oRs.Fields("mandatinactnum").Value).ToString())
                                        Oprepsql.Append(" <= SYSDATE )")
                                    ElseIf (Dsn_FiType = 3) Then
                                        Oprepsql.Append(" AND MANDAT.IDMANDAT IN (SELECT MANDATHST.IDMANDAT FROM MANDATHST WHERE MANDATHST.STATUS = 5 AND MANDATHST.VPNAME = '")
                                        Oprepsql.Append(Replace(CStr(oSrcArr.GetValue(2, oIdx)), "'", "''"))
                                        Oprepsql.Append("' AND TIMESTAMPADD(day, ")
                                        Oprepsql.Append(CInt(oRs.Fields("mandatinactnum").Value).ToString())
                                        Oprepsql.Append(", MANDATHST.DATE_TIME_CREA) <= CURRENT_TIMESTAMP )")
                                    Else
                                        Oprepsql.Append(" AND MANDAT.IDMANDAT IN (SELECT MANDATHST.IDMANDAT FROM MANDATHST WHERE MANDATHST.STATUS = 5 AND MANDATHST.VPNAME = '")
                                        Oprepsql.Append(Replace(CStr(oSrcArr.GetValue(2, oIdx)), "'", "''"))
                                        Oprepsql.Append("' AND DATEADD(day, ")
                                        Oprepsql.Append(CInt(oRs.Fields("mandatinactnum").Value).ToString())
                                        Oprepsql.Append(", MANDATHST.DATE_TIME_CREA) <= GETDATE() )")
                                    End If
                                ElseIf CInt(oRs.Fields("mandatinactsel").Value) = 1 Then
                                    If (Dsn_FiType = 2) Then
                                        Oprepsql.Append(" AND MANDAT.IDMANDAT IN (SELECT MANDATHST.IDMANDAT FROM MANDATHST WHERE MANDATHST.STATUS = 5 AND MANDATHST.VPNAME = '")
                                        Oprepsql.Append(Replace(CStr(oSrcArr.GetValue(2, oIdx)), "'", "''"))
                                        Oprepsql.Append("' AND add_months(MANDATHST.DATE_TIME_CREA, ")
                                        Oprepsql.Append(CInt(oRs.Fields("mandatinactnum").Value).ToString())
                                        Oprepsql.Append(") <= SYSDATE )")
                                    ElseIf (Dsn_FiType = 3) Then
                                        Oprepsql.Append(" AND MANDAT.IDMANDAT IN (SELECT MANDATHST.IDMANDAT FROM MANDATHST WHERE MANDATHST.STATUS = 5 AND MANDATHST.VPNAME = '")
                                        Oprepsql.Append(Replace(CStr(oSrcArr.GetValue(2, oIdx)), "'", "''"))
                                        Oprepsql.Append("' AND TIMESTAMPADD(Month, ")
                                        Oprepsql.Append(CInt(oRs.Fields("mandatinactnum").Value).ToString())
                                        Oprepsql.Append(", MANDATHST.DATE_TIME_CREA) <= CURRENT_TIMESTAMP )")
                                    Else
                                        Oprepsql.Append(" AND MANDAT.IDMANDAT IN (SELECT MANDATHST.IDMANDAT FROM MANDATHST WHERE MANDATHST.STATUS = 5 AND MANDATHST.VPNAME = '")
                                        Oprepsql.Append(Replace(CStr(oSrcArr.GetValue(2, oIdx)), "'", "''"))
                                        Oprepsql.Append("' AND DATEADD(Month, ")
                                        Oprepsql.Append(CInt(oRs.Fields("mandatinactnum").Value).ToString())
                                        Oprepsql.Append(", MANDATHST.DATE_TIME_CREA) <= GETDATE() )")
                                    End If
                                ElseIf CInt(oRs.Fields("mandatinactsel").Value) = 2 Then
                                    ' This dialect has no year form here, so years are converted
                                    ' to months: N=2 becomes add_months(..., 24).
                                    If (Dsn_FiType = 2) Then
                                        Oprepsql.Append(" AND MANDAT.IDMANDAT IN (SELECT MANDATHST.IDMANDAT FROM MANDATHST WHERE MANDATHST.STATUS = 5 AND MANDATHST.VPNAME = '")
                                        Oprepsql.Append(Replace(CStr(oSrcArr.GetValue(2, oIdx)), "'", "''"))
                                        Oprepsql.Append("' AND add_months(MANDATHST.DATE_TIME_CREA, ")
                                        Oprepsql.Append((CInt(oRs.Fields("mandatinactnum").Value) * 12).ToString())
                                        Oprepsql.Append(") <= SYSDATE )")
                                    ElseIf (Dsn_FiType = 3) Then
                                        Oprepsql.Append(" AND MANDAT.IDMANDAT IN (SELECT MANDATHST.IDMANDAT FROM MANDATHST WHERE MANDATHST.STATUS = 5 AND MANDATHST.VPNAME = '")
                                        Oprepsql.Append(Replace(CStr(oSrcArr.GetValue(2, oIdx)), "'", "''"))
                                        Oprepsql.Append("' AND TIMESTAMPADD(Year, ")
                                        Oprepsql.Append(CInt(oRs.Fields("mandatinactnum").Value).ToString())
                                        Oprepsql.Append(", MANDATHST.DATE_TIME_CREA) <= CURRENT_TIMESTAMP )")
                                    Else
                                        Oprepsql.Append(" AND MANDAT.IDMANDAT IN (SELECT MANDATHST.IDMANDAT FROM MANDATHST WHERE MANDATHST.STATUS = 5 AND MANDATHST.VPNAME = '")
                                        Oprepsql.Append(Replace(CStr(oSrcArr.GetValue(2, oIdx)), "'", "''"))
                                        Oprepsql.Append("' AND DATEADD(Year, ")
                                        Oprepsql.Append(CInt(oRs.Fields("mandatinactnum").Value).ToString())
                                        Oprepsql.Append(", MANDATHST.DATE_TIME_CREA) <= GETDATE() )")
                                    End If
                                End If
                            End If
                            ' The DELETE returns no rows, so adExecuteNoRecords avoids building a
                            ' recordset.
                            oCmd.CommandText = Oprepsql.ToString
                            oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                        End If
                        ' Cleared whether or not the DELETE ran, so the next task starts from an
                        ' empty statement.
                        Oprepsql.Remove(0, Oprepsql.Length)
                    End If
                    ' This closes whichever recordset is current: the parameter query when the
                    ' task ran, or the RunApLevelII result when it was skipped.
                    oRs.Close()
                    oRs = Nothing
                Next
            End If
            ' Normal-path teardown. The recordset was already closed inside the loop, or never
            ' opened when no task matched.
            oCmd = Nothing
            oCnx.Close()
            oCnx = Nothing
        Catch ex As Exception
            ' Whatever database objects are still referenced, possibly partly opened, are handed
            ' to FreeDbContext before the error is raised.
            FreeDbContext(oRs, oCmd, oCnx, 0)
            ' WriteStackTrace is shared state: only the first error raised while it is False
            ' carries the stack trace, wrapped in <!-- -->. It is then set to True, so later
            ' errors carry only the message.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[12014]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[12014]" & ex.Message)
            End If
        Finally
            ' Runs on both paths and drops the two builders used to assemble the SQL.
            oSql = Nothing
            Oprepsql = Nothing
        End Try
    End Sub

#End Region

End Class
