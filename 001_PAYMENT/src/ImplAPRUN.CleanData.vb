' Drops, for one product, the per-table triggers or stored procedures whose names are built from
' table aliases, each routine inside one ADO transaction. Each public routine opens a
' client-cursor connection on Dsn_Fi and begins a transaction. It reads the product's aliases
' first from UP_TCO_UNI_TAB, then from UP_TCO_SYS_TAB, and for each alias runs an
' existence-checked drop of UP_<alias>_INSERT, _UPDATE and _DELETE triggers, UP_<alias>_MIGR
' procedures, or UP_<alias>_UPGRADE procedures. The sync and migration routines first call
' m_CleanUnipayModel on the same command, so that work joins the transaction. Failures go through
' FreeDbContext and RaiseComException with a routine-specific code.
Option Strict Off
Option Explicit On

Imports System
Imports ADODB
Imports System.collections
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class ImplAPRUN
    Inherits BASE


    '------------------------------------------------------------------------------
    ' ImplRunCleanSync
    '------------------------------------------------------------------------------
    Public Sub ImplRunCleanSync(ByVal p_strProductName As String, _
                               ByVal p_strSysSchema As String, _
                               ByVal p_strUniSchema As String)



        ' One connection carries every statement of this routine, so the trigger drops and the
        ' m_CleanUnipayModel work commit or fail together.
        Dim l_cnxProgRun As New ADODB.Connection

        Dim l_cmmdData As New Command
        ' Stays 0 until BeginTrans runs, so FreeDbContext receives 0 when the failure happened
        ' during connecting or setup.
        Dim l_lngTransaction As Integer = 0
        ' One buffer is reused for every statement; each use copies it into CommandText and then
        ' clears it.
        Dim l_SQLString As New System.Text.StringBuilder("", 512)
        Dim l_rstGeneric As ADODB.Recordset = Nothing

        Try

            'Open connexions

            InitCommand(l_cmmdData, True)
            ' Client-side cursors on this connection make the recordsets returned by Execute
            ' readable with GetRows after the server work is done.
            l_cnxProgRun.CursorLocation = CursorLocationEnum.adUseClient
            l_cnxProgRun.Open(Dsn_Fi, , , ConnectOptionEnum.adConnectUnspecified)
            InitConnection(l_cnxProgRun)
            l_cmmdData.ActiveConnection = l_cnxProgRun
            'begin transaction 
            l_lngTransaction = l_cnxProgRun.BeginTrans

            ' Runs before any drop and on the same command, so its changes roll back with the
            ' trigger drops if a later step throws.
            m_CleanUnipayModel(l_cmmdData, p_strSysSchema, p_strUniSchema)

            ' Three nested IN lookups resolve the product name to IDPARAM, then to IDNAT, then to
            ' the UNI table aliases. Doubling each apostrophe keeps a product name containing one
            ' inside a single SQL literal.
            l_SQLString.Append("SELECT ALIAS FROM UP_TCO_UNI_TAB WHERE IDNAT IN (SELECT IDNAT FROM UP_TCO_NAT WHERE IDPARAM IN (SELECT IDPARAM FROM UP_TCO_PARAM WHERE NAME = '" & Replace(p_strProductName, "'", "''") & "'))")
            l_cmmdData.CommandText = l_SQLString.ToString()

            ' Clearing right after the copy to CommandText is what keeps each later statement from
            ' carrying the previous SQL text with it.
            l_SQLString.Remove(0, l_SQLString.Length)

            Dim l_arrTables As System.Array
            l_rstGeneric = l_cmmdData.Execute

            ' With no alias rows nothing is dropped and the routine goes straight to the SYS
            ' aliases; EOF on a fresh recordset means it is empty.
            If Not l_rstGeneric.EOF Then

                ' GetRows returns a two-dimensional array indexed (field, row), so dimension 1
                ' counts rows and GetValue(0, i) is the ALIAS of row i; for three aliases the loop
                ' runs i = 0 to 2.
                l_arrTables = CType(l_rstGeneric.GetRows(-1), System.Array)
                l_rstGeneric.Close()
                l_rstGeneric = Nothing

                ' A Dsn_FiType of 2 skips the USE switch here and also every UNI trigger drop in
                ' the loop below, which then iterates without issuing SQL.
                If CInt(Dsn_FiType) <> 2 Then
                    ' Takes the text before the first dot as the database name, so "db.owner"
                    ' gives "USE db". A schema with no dot makes IndexOf return -1, Substring
                    ' throws, and the catch block handles it. The database context persists on the
                    ' connection for the drops that follow.
                    l_SQLString.Append("USE " & p_strUniSchema.Substring(0, p_strUniSchema.IndexOf(".")))
                    l_cmmdData.CommandText = l_SQLString.ToString()

                    l_SQLString.Remove(0, l_SQLString.Length)

                    l_cmmdData.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                End If

                ' The loop runs once per alias row for every Dsn_FiType, but its body only issues
                ' SQL when the type is not 2.
                For l_intLoopCounter As Integer = 0 To l_arrTables.GetLength(1) - 1

                    If CInt(Dsn_FiType) <> 2 Then

                        ' The sysobjects check with type 'TR' turns each drop into a no-op when
                        ' the trigger is absent, so a repeated clean does not fail. For alias X
                        ' the name is UP_X_INSERT.
                        l_SQLString.AppendLine("if exists (select 1 from sysobjects where id = object_id('UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_INSERT') and type = 'TR')")
                        l_SQLString.AppendLine("BEGIN")
                        l_SQLString.AppendLine(" drop trigger UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_INSERT")
                        l_SQLString.AppendLine("END")

                        ' Each of the three trigger drops is sent as its own batch.
                        l_cmmdData.CommandText = l_SQLString.ToString()
                        l_SQLString.Remove(0, l_SQLString.Length)
                        l_cmmdData.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                        l_SQLString.AppendLine("if exists (select 1 from sysobjects where id = object_id('UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_UPDATE') and type = 'TR')")
                        l_SQLString.AppendLine("BEGIN")
                        l_SQLString.AppendLine(" drop trigger UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_UPDATE")
                        l_SQLString.AppendLine("END")

                        l_cmmdData.CommandText = l_SQLString.ToString()
                        l_SQLString.Remove(0, l_SQLString.Length)
                        l_cmmdData.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                        l_SQLString.AppendLine("if exists (select 1 from sysobjects where id = object_id('UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_DELETE') and type = 'TR')")
                        l_SQLString.AppendLine("BEGIN")
                        l_SQLString.AppendLine(" drop trigger UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_DELETE")
                        l_SQLString.AppendLine("END")

                        l_cmmdData.CommandText = l_SQLString.ToString()
                        l_SQLString.Remove(0, l_SQLString.Length)
                        l_cmmdData.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                    End If

                Next
            End If

            ' Same lookup as the UNI query but against UP_TCO_SYS_TAB. l_arrTables is then
            ' reassigned, so UNI aliases are not reused here.
            l_SQLString.Append("SELECT ALIAS FROM UP_TCO_SYS_TAB WHERE IDNAT IN (SELECT IDNAT FROM UP_TCO_NAT WHERE IDPARAM IN (SELECT IDPARAM FROM UP_TCO_PARAM WHERE NAME = '" & Replace(p_strProductName, "'", "''") & "'))")
            l_cmmdData.CommandText = l_SQLString.ToString()

            l_SQLString.Remove(0, l_SQLString.Length)

            l_rstGeneric = l_cmmdData.Execute

            If Not l_rstGeneric.EOF Then

                l_arrTables = CType(l_rstGeneric.GetRows(-1), System.Array)
                l_rstGeneric.Close()
                l_rstGeneric = Nothing

                ' Switches the connection to the SYS database, replacing the UNI context set
                ' earlier. The same no-dot rule as the UNI switch applies.
                If CInt(Dsn_FiType) <> 2 Then
                    l_SQLString.Append("USE " & p_strSysSchema.Substring(0, p_strSysSchema.IndexOf(".")))
                    l_cmmdData.CommandText = l_SQLString.ToString()

                    l_SQLString.Remove(0, l_SQLString.Length)

                    l_cmmdData.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                End If

                ' Unlike the UNI loop, these drops run for every Dsn_FiType, including 2.
                For l_intLoopCounter As Integer = 0 To l_arrTables.GetLength(1) - 1

                    ' Same INSERT, UPDATE and DELETE sequence as the UNI loop, but resolved in
                    ' whatever database is current after the switch above.
                    l_SQLString.AppendLine("if exists (select 1 from sysobjects where id = object_id('UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_INSERT') and type = 'TR')")
                    l_SQLString.AppendLine("BEGIN")
                    l_SQLString.AppendLine(" drop trigger UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_INSERT")
                    l_SQLString.AppendLine("END")

                    l_cmmdData.CommandText = l_SQLString.ToString()
                    l_SQLString.Remove(0, l_SQLString.Length)
                    l_cmmdData.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                    l_SQLString.AppendLine("if exists (select 1 from sysobjects where id = object_id('UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_UPDATE') and type = 'TR')")
                    l_SQLString.AppendLine("BEGIN")
                    l_SQLString.AppendLine(" drop trigger UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_UPDATE")
                    l_SQLString.AppendLine("END")

                    l_cmmdData.CommandText = l_SQLString.ToString()
                    l_SQLString.Remove(0, l_SQLString.Length)
                    l_cmmdData.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                    l_SQLString.AppendLine("if exists (select 1 from sysobjects where id = object_id('UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_DELETE') and type = 'TR')")
                    l_SQLString.AppendLine(" BEGIN")
                    l_SQLString.AppendLine(" drop trigger UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_DELETE")
                    l_SQLString.AppendLine(" END")

                    l_cmmdData.CommandText = l_SQLString.ToString()
                    l_SQLString.Remove(0, l_SQLString.Length)
                    l_cmmdData.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                Next
            End If

            'commit transaction
            l_cnxProgRun.CommitTrans()
            ' Reached only on success; on failure the connection is left to FreeDbContext.
            l_cnxProgRun.Close()

        Catch e As Exception

            ' Receives the open recordset, if any, plus the command, connection and transaction
            ' level, so partial work is not left pending on the connection.
            FreeDbContext(l_rstGeneric, l_cmmdData, l_cnxProgRun, l_lngTransaction)

            ' WriteStackTrace is a member flag that this code only ever sets to True. Only the
            ' first raised error carries the stack trace, wrapped in an HTML comment marker; later
            ' ones carry just the message.
            If Not WriteStackTrace Then

                WriteStackTrace = True

                ' The prefix 12020 identifies failures of this sync clean; the other routines use
                ' 12021 and 12022.
                RaiseComException("[12020]" & e.Message & "<!--" & e.StackTrace & "-->")

            Else

                RaiseComException("[12020]" & e.Message)

            End If

        Finally

            ' Runs on both paths and only drops the builder reference.
            l_SQLString = Nothing

        End Try


    End Sub

    '------------------------------------------------------------------------------
    ' ImplRunCleanMigr
    '------------------------------------------------------------------------------
    Public Sub ImplRunCleanMigr(ByVal p_strProductName As String, _
                                ByVal p_strSysSchema As String, _
                                ByVal p_strUniSchema As String)


        ' Same structure as the sync clean, but drops UP_<alias>_MIGR stored procedures instead of
        ' triggers.
        Dim l_SQLString As New System.Text.StringBuilder("", 512)

        Dim l_cnxProgRun As New ADODB.Connection

        Dim l_cmmdData As New Command
        Dim l_lngTransaction As Integer = 0

        Dim l_rstGeneric As ADODB.Recordset = Nothing

        Try

            InitCommand(l_cmmdData, True)

            l_cnxProgRun.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_cnxProgRun.Open(Dsn_Fi)
            InitConnection(l_cnxProgRun)
            l_cmmdData.ActiveConnection = l_cnxProgRun
            'begin transaction 
            l_lngTransaction = l_cnxProgRun.BeginTrans

            ' Called inside the transaction before the procedure drops, as in the sync clean.
            m_CleanUnipayModel(l_cmmdData, p_strSysSchema, p_strUniSchema)

            ' Same UNI alias lookup, with apostrophes in the product name doubled.
            l_SQLString.Append("SELECT ALIAS FROM UP_TCO_UNI_TAB WHERE IDNAT IN (SELECT IDNAT FROM UP_TCO_NAT WHERE IDPARAM IN (SELECT IDPARAM FROM UP_TCO_PARAM WHERE NAME = '" & Replace(p_strProductName, "'", "''") & "'))")
            l_cmmdData.CommandText = l_SQLString.ToString()

            l_SQLString.Remove(0, l_SQLString.Length)

            Dim l_arrTables As System.Array
            l_rstGeneric = l_cmmdData.Execute

            If Not l_rstGeneric.EOF Then

                l_arrTables = CType(l_rstGeneric.GetRows(-1), System.Array)
                l_rstGeneric.Close()
                l_rstGeneric = Nothing

                ' No USE is issued before this loop, so the drops resolve in the connection's
                ' current database whatever Dsn_FiType is.
                For l_intLoopCounter As Integer = 0 To l_arrTables.GetLength(1) - 1

                    ' Matches by exact name with type 'P', so only a stored procedure named
                    ' UP_<alias>_MIGR is dropped, and a missing one is skipped.
                    l_SQLString.AppendLine("IF EXISTS (SELECT name FROM sysobjects WHERE  name = N'UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_MIGR' AND type = 'P')")
                    l_SQLString.AppendLine("BEGIN")
                    l_SQLString.AppendLine(" DROP PROCEDURE UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_MIGR")
                    l_SQLString.AppendLine("END")

                    l_cmmdData.CommandText = l_SQLString.ToString()
                    l_SQLString.Remove(0, l_SQLString.Length)

                    l_cmmdData.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                Next

            End If

            ' SYS aliases are read after the UNI drops, and l_arrTables is reassigned for the
            ' second pass.
            l_SQLString.Append("SELECT ALIAS FROM UP_TCO_SYS_TAB WHERE IDNAT IN (SELECT IDNAT FROM UP_TCO_NAT WHERE IDPARAM IN (SELECT IDPARAM FROM UP_TCO_PARAM WHERE NAME = '" & Replace(p_strProductName, "'", "''") & "'))")
            l_cmmdData.CommandText = l_SQLString.ToString()

            l_SQLString.Remove(0, l_SQLString.Length)

            l_rstGeneric = l_cmmdData.Execute

            If Not l_rstGeneric.EOF Then

                l_arrTables = CType(l_rstGeneric.GetRows(-1), System.Array)
                l_rstGeneric.Close()
                l_rstGeneric = Nothing

                ' When Dsn_FiType is not 2, the SYS database named before the first dot of
                ' p_strSysSchema becomes current for the SYS drops.
                If CInt(Dsn_FiType) <> 2 Then
                    l_SQLString.Append("USE " & p_strSysSchema.Substring(0, p_strSysSchema.IndexOf(".")))
                    l_cmmdData.CommandText = l_SQLString.ToString()

                    l_SQLString.Remove(0, l_SQLString.Length)

                    l_cmmdData.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                End If

                ' One existence-checked DROP PROCEDURE batch per SYS alias.
                For l_intLoopCounter As Integer = 0 To l_arrTables.GetLength(1) - 1

                    l_SQLString.AppendLine("IF EXISTS (SELECT name FROM sysobjects WHERE  name = N'UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_MIGR' AND type = 'P')")
                    l_SQLString.AppendLine("BEGIN")
                    l_SQLString.AppendLine(" DROP PROCEDURE UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_MIGR")
                    l_SQLString.AppendLine("END")

                    l_cmmdData.CommandText = l_SQLString.ToString()
                    l_SQLString.Remove(0, l_SQLString.Length)

                    l_cmmdData.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                Next
            End If

            'commit transaction
            l_cnxProgRun.CommitTrans()
            l_cnxProgRun.Close()

        Catch e As Exception

            ' Same cleanup and error path as the sync clean, with code 12021.
            FreeDbContext(l_rstGeneric, l_cmmdData, l_cnxProgRun, l_lngTransaction)

            If Not WriteStackTrace Then

                WriteStackTrace = True

                RaiseComException("[12021]" & e.Message & "<!--" & e.StackTrace & "-->")

            Else

                RaiseComException("[12021]" & e.Message)

            End If

        Finally

            l_SQLString = Nothing

        End Try

    End Sub

    '------------------------------------------------------------------------------
    ' ImplRunCleanUpgrade
    '------------------------------------------------------------------------------
    Public Sub ImplRunCleanUpgrade(ByVal p_strProductName As String, _
                                ByVal p_strSysSchema As String, _
                                ByVal p_strUniSchema As String)


        ' Drops UP_<alias>_UPGRADE stored procedures. Unlike the other two routines, it does not
        ' call m_CleanUnipayModel, so only the procedure drops are in its transaction.
        Dim l_SQLString As New System.Text.StringBuilder("", 512)

        Dim l_cnxProgRun As New ADODB.Connection

        Dim l_cmmdData As New Command
        Dim l_lngTransaction As Integer = 0

        Dim l_rstGeneric As ADODB.Recordset = Nothing

        Try

            InitCommand(l_cmmdData, True)

            l_cnxProgRun.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_cnxProgRun.Open(Dsn_Fi)
            InitConnection(l_cnxProgRun)
            l_cmmdData.ActiveConnection = l_cnxProgRun
            'begin transaction 
            l_lngTransaction = l_cnxProgRun.BeginTrans


            ' Same UNI alias lookup; an empty result skips straight to the SYS pass.
            l_SQLString.Append("SELECT ALIAS FROM UP_TCO_UNI_TAB WHERE IDNAT IN (SELECT IDNAT FROM UP_TCO_NAT WHERE IDPARAM IN (SELECT IDPARAM FROM UP_TCO_PARAM WHERE NAME = '" & Replace(p_strProductName, "'", "''") & "'))")
            l_cmmdData.CommandText = l_SQLString.ToString()

            l_SQLString.Remove(0, l_SQLString.Length)

            Dim l_arrTables As System.Array
            l_rstGeneric = l_cmmdData.Execute

            If Not l_rstGeneric.EOF Then

                l_arrTables = CType(l_rstGeneric.GetRows(-1), System.Array)
                l_rstGeneric.Close()
                l_rstGeneric = Nothing

                For l_intLoopCounter As Integer = 0 To l_arrTables.GetLength(1) - 1

                    ' Existence check by name and type 'P', run in the connection's current
                    ' database, since no USE precedes this loop.
                    l_SQLString.AppendLine("IF EXISTS (SELECT name FROM sysobjects WHERE  name = N'UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_UPGRADE' AND type = 'P')")
                    l_SQLString.AppendLine("BEGIN")
                    l_SQLString.AppendLine(" DROP PROCEDURE UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_UPGRADE")
                    l_SQLString.AppendLine("END")

                    l_cmmdData.CommandText = l_SQLString.ToString()
                    l_SQLString.Remove(0, l_SQLString.Length)


                    l_cmmdData.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                Next

            End If

            l_SQLString.Append("SELECT ALIAS FROM UP_TCO_SYS_TAB WHERE IDNAT IN (SELECT IDNAT FROM UP_TCO_NAT WHERE IDPARAM IN (SELECT IDPARAM FROM UP_TCO_PARAM WHERE NAME = '" & Replace(p_strProductName, "'", "''") & "'))")
            l_cmmdData.CommandText = l_SQLString.ToString()

            l_SQLString.Remove(0, l_SQLString.Length)

            l_rstGeneric = l_cmmdData.Execute

            If Not l_rstGeneric.EOF Then

                l_arrTables = CType(l_rstGeneric.GetRows(-1), System.Array)
                l_rstGeneric.Close()
                l_rstGeneric = Nothing

                ' Only the SYS pass switches database, and only when Dsn_FiType is not 2.
                If CInt(Dsn_FiType) <> 2 Then
                    l_SQLString.Append("USE " & p_strSysSchema.Substring(0, p_strSysSchema.IndexOf(".")))
                    l_cmmdData.CommandText = l_SQLString.ToString()

                    l_SQLString.Remove(0, l_SQLString.Length)

                    l_cmmdData.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                End If

                For l_intLoopCounter As Integer = 0 To l_arrTables.GetLength(1) - 1

                    ' Same existence-checked drop as the UNI pass, now resolved in the SYS
                    ' database when the switch ran.
                    l_SQLString.AppendLine("IF EXISTS (SELECT name FROM sysobjects WHERE  name = N'UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_UPGRADE' AND type = 'P')")
                    l_SQLString.AppendLine("BEGIN")
                    l_SQLString.AppendLine(" DROP PROCEDURE UP_" & l_arrTables.GetValue(0, l_intLoopCounter).ToString & "_UPGRADE")
                    l_SQLString.AppendLine("END")

                    l_cmmdData.CommandText = l_SQLString.ToString()
                    l_SQLString.Remove(0, l_SQLString.Length)

                    l_cmmdData.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                Next

            End If

            'commit transaction
            l_cnxProgRun.CommitTrans()
            ' Commits all UPGRADE procedure drops from both passes together.
            l_cnxProgRun.Close()

        Catch e As Exception

            ' On any failure the context and transaction level go to FreeDbContext, then the error
            ' is raised with code 12022.
            FreeDbContext(l_rstGeneric, l_cmmdData, l_cnxProgRun, l_lngTransaction)

            If Not WriteStackTrace Then

                WriteStackTrace = True

                RaiseComException("[12022]" & e.Message & "<!--" & e.StackTrace & "-->")

            Else

                RaiseComException("[12022]" & e.Message)

            End If

        Finally

            l_SQLString = Nothing

        End Try

    End Sub

End Class
