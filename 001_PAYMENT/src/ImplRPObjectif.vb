' Computes results for pool and quota objectives from transfer records. Each run is stored as a
' job row in RP_OBJECTIF_JOB, with one detail row per account of the objective. The Impl entry
' points open a connection and a transaction and read the objective's DATE_INIT. They then call a
' Calculate worker with that date as start and the run time as end, commit when it returns True
' and roll back otherwise. CalculatePool and CalculateQuota build a job from scratch. The
' Intermedaire workers start from the latest job dated before today and add what came after it.
' Workers share only the caller's connection and open transaction; each one builds its own
' ADODB.Command on it.
Imports COMMONPAY.DAL
Imports COMMONPAY.BIZ
Imports COMMONPAY.PARSER
Imports COMMONPAY.ExcelReader
Imports System.xml
Imports System.Globalization


''' <summary>
''' The class holds no fields of its own, so calls share nothing except the database. Each Impl
''' method opens and closes its own connection, and each Calculate method works only on the
''' connection it is given.
''' </summary>
Public Class ImplRPObjectif
    Inherits BASE

    Private Declare Auto Function GetThreadLocale Lib "kernel32.dll" () As Integer

    ''' <summary>
    ''' Runs every objective that the database function RunRpObjectif marks as due, all in one
    ''' transaction. Objectives with OBJ_TYPE 1 go to CalculatePoolIntermedaire and those with
    ''' OBJ_TYPE 2 go to CalculateQuotaIntermedaire, both with p_bDelete True. The return value is
    ''' the last worker result, so it is True when no objective was due or the table is empty.
    ''' </summary>
    Public Function ImplRunObjectifTask() As Boolean

        Dim l_bRes As Boolean
        Dim l_objDateTimeStartCalc As DateTime = New DateTime
        Dim l_objDateTimeConfig As DateTime = New DateTime
        Dim l_objConn As New ADODB.Connection
        ' Holds the nesting level returned by BeginTrans. It stays 0 if the failure happens before
        ' the transaction starts, and that 0 is then what FreeDbContext receives in the catch
        ' block.
        Dim l_iTrans As Integer = 0
        Dim l_objComm As New ADODB.Command
        Dim l_objRSLocal As ADODB.Recordset = Nothing
        Dim l_objRSInter As ADODB.Recordset = Nothing
        Dim l_iIDOBJ As Integer
        Dim l_iIDOBJType As Integer
        Dim l_sSQLQuery As String
        Dim l_iVal As Integer

        l_bRes = True

        ' Taken once before the loop, so every objective handled in this run uses the same end
        ' time for its window.
        l_objDateTimeStartCalc = DateTime.Now

        Try

            'ouverture base transaction
            InitCommand(l_objComm, True)
            ' Set before Open, so recordsets returned by Execute on this connection use a
            ' client-side cursor.
            l_objConn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' Dsn_FiType sets two things here: the isolation level, and the SQL form of the
            ' RunRpObjectif call inside the loop. Only type 1 switches to read-uncommitted.
            If Dsn_FiType = 1 Then
                l_objConn.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_objConn.Open(Dsn_Fi)
            'init connection
            InitConnection(l_objConn)
            ' Every statement below runs inside this transaction, including those the workers run
            ' on the same connection, so one commit or rollback at the end covers all objectives.
            l_iTrans = l_objConn.BeginTrans()
            l_objComm.ActiveConnection = l_objConn

            ' Returns one row per objective. The left join with max yields the date of its newest
            ' job, or NULL when it has none. The loop reads only IDOBJ, OBJ_TYPE and DATE_INIT.
            l_sSQLQuery = "select RP_OBJECTIF.IDOBJ,RP_OBJECTIF.OBJ_TYPE,RP_OBJECTIF.DATE_INIT,max(RP_OBJECTIF_JOB.DATE_JOB) as DATE_JOB from RP_OBJECTIF left outer join RP_OBJECTIF_JOB on RP_OBJECTIF.IDOBJ=RP_OBJECTIF_JOB.IDOBJ group by RP_OBJECTIF.OBJ_TYPE,RP_OBJECTIF.IDOBJ,RP_OBJECTIF.DATE_INIT"
            l_objComm.CommandText = l_sSQLQuery
            l_objRSLocal = l_objComm.Execute()
            If Not l_objRSLocal.EOF Then
                While Not l_objRSLocal.EOF

                    l_iIDOBJ = CInt(l_objRSLocal.Fields("IDOBJ").Value)
                    ' OBJ_TYPE 1 is routed to the pool worker and 2 to the quota worker. Any other
                    ' value runs nothing, even when RES is 1, and the loop moves to the next row.
                    l_iIDOBJType = CInt(l_objRSLocal.Fields("OBJ_TYPE").Value)
                    'read laste date int process and calculate
                    l_objDateTimeConfig = CDate(l_objRSLocal.Fields("DATE_INIT").Value)
                    'get object date last run task

                    If Dsn_FiType = 2 Then
                        ' The same function call is written in three SQL forms, chosen by
                        ' Dsn_FiType: with FROM DUAL for type 2, as a bare SELECT for type 3, and
                        ' with a dbo-qualified name otherwise. IDOBJ is an Integer, so only digits
                        ' are concatenated.
                        l_sSQLQuery = "SELECT RunRpObjectif(" & l_iIDOBJ & ") AS RES FROM DUAL"
                    ElseIf Dsn_FiType = 3 Then
                        l_sSQLQuery = "SELECT RunRpObjectif(" & l_iIDOBJ & ") AS RES "
                    Else
                        l_sSQLQuery = "SELECT dbo.RunRpObjectif(" & l_iIDOBJ & ") AS RES"
                    End If
                    l_objComm.CommandText = l_sSQLQuery
                    ' Whether an objective is due is decided inside the database function; this
                    ' code only tests whether the RES column equals 1.
                    l_objRSInter = l_objComm.Execute()

                    ' An empty result ends the whole run, not just this objective. The connection
                    ' is closed and the function returns its default False without calling
                    ' CommitTrans, so earlier objectives of this run are not committed here.
                    If l_objRSInter.EOF Then
                        'END object treatment
                        l_objConn.Close()
                        l_objConn = Nothing
                        Exit Function
                    Else
                        ' A NULL RES makes CInt throw, and the catch block passes the error on
                        ' with code 20003.
                        l_iVal = CInt(l_objRSInter.Fields("RES").Value)
                        l_objRSInter.Close()
                        l_objRSInter = Nothing
                    End If

                    ' Only RES = 1 triggers a calculation. Any other value leaves l_bRes as it was
                    ' and goes on to the next objective.
                    If l_iVal = 1 Then
                        ' l_objDateTimeConfig is passed ByRef, and the incremental workers may
                        ' overwrite it with their base job date. It is reloaded from DATE_INIT on
                        ' every row, so no date carries over to the next objective.
                        If l_iIDOBJType = 1 Then
                            'pool calulation
                            l_bRes = CalculatePoolIntermedaire(l_objConn, l_iIDOBJ, l_objDateTimeConfig, l_objDateTimeStartCalc, True)
                        ElseIf l_iIDOBJType = 2 Then
                            'quota calculation
                            l_bRes = CalculateQuotaIntermedaire(l_objConn, l_iIDOBJ, l_objDateTimeConfig, l_objDateTimeStartCalc, True)
                        End If

                        ' The first failed objective stops the loop. The RollbackTrans below then
                        ' also discards every objective already calculated in this run.
                        If Not l_bRes Then
                            Exit While
                        End If
                    End If
                    l_objRSLocal.MoveNext()
                End While
            End If

            l_objRSLocal.Close()
            l_objRSLocal = Nothing


            ' All objectives are stored together or none is. With l_bRes True every new job of the
            ' run becomes visible at once.
            If l_bRes Then
                l_objConn.CommitTrans()
            Else
                l_objConn.RollbackTrans()
            End If

            l_objConn.Close()

            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRSLocal Is Nothing Then
                l_objRSLocal = Nothing
            End If
            If Not l_objConn Is Nothing Then
                l_objConn = Nothing
            End If

            l_sSQLQuery = Nothing

            ' True when no worker reported failure.
            Return l_bRes
        Catch ex As Exception
            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRSLocal Is Nothing Then
                l_objRSLocal = Nothing
            End If
            ' FreeDbContext receives the connection and the nesting level from BeginTrans; its
            ' first two optional arguments are left out.
            FreeDbContext(, , l_objConn, l_iTrans)
            If Not l_objConn Is Nothing Then
                l_objConn = Nothing
            End If

            l_sSQLQuery = Nothing

            ' The exception message is passed on with code 20003 in front. The Return False after
            ' the Try is reached only if RaiseComException returns.
            RaiseComException(" [ 20003 ] " & ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Rebuilds one pool objective from scratch. It deletes every job stored for p_iIDOBJ, then has
    ''' CalculatePool compute a single new job from DATE_INIT up to now, all in one transaction. It
    ''' returns True only once that transaction has been committed.
    ''' </summary>
    Public Function ImplRunFirstPool(ByRef p_iIDOBJ As Integer) As Boolean

        Dim l_bRes As Boolean
        Dim l_bResTmp As Boolean
        Dim l_objDateTimeStartCalc As DateTime = New DateTime
        Dim l_objDateTimeConfig As DateTime = New DateTime
        Dim l_objConn As New ADODB.Connection
        Dim l_iTrans As Integer = 0
        Dim l_objComm As New ADODB.Command
        Dim l_objRS As ADODB.Recordset = Nothing
        Dim l_sSQLQuery As String

        l_bRes = True
        ' l_bResTmp turns True only after CommitTrans has run, so the return value tells whether
        ' the rebuild was stored.
        l_bResTmp = False

        Try
            'ouverture base transaction
            InitCommand(l_objComm, True)
            l_objConn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            If Dsn_FiType = 1 Then
                l_objConn.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_objConn.Open(Dsn_Fi)
            'init connection
            InitConnection(l_objConn)
            l_objComm.ActiveConnection = l_objConn
            ' The transaction starts before the purge below, so the purge is undone together with
            ' the rest when CalculatePool fails.
            l_iTrans = l_objConn.BeginTrans()

            ' End of the window. CalculatePool formats it as 23:59:59 of its day, so transfers
            ' recorded later today are counted as well.
            l_objDateTimeStartCalc = DateTime.Now

            l_sSQLQuery = "select DATE_INIT from RP_OBJECTIF where IDOBJ=" & p_iIDOBJ
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute
            ' An unknown objective closes the connection and returns False with nothing written.
            If l_objRS.EOF Then
                l_objConn.Close()
                l_objRS = Nothing
                Exit Function
            End If

            l_objDateTimeConfig = CDate(l_objRS.Fields("DATE_INIT").Value)

            l_objRS.Close()
            l_objRS = Nothing

            'purge all the object calulation
            l_sSQLQuery = "delete RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ
            ' Removes every earlier job of this objective, so the job CalculatePool creates is the
            ' only one left, and it becomes the base for later incremental runs.
            l_objComm.CommandText = l_sSQLQuery
            l_objComm.Execute()

            ' Passing p_bDelete True also makes the worker delete today's jobs, which the purge
            ' above has already removed.
            l_bRes = CalculatePool(l_objConn, p_iIDOBJ, l_objDateTimeConfig, l_objDateTimeStartCalc, True)
            If l_bRes Then
                l_objConn.CommitTrans()
                l_bResTmp = True
            Else
                l_objConn.RollbackTrans()
            End If
            l_objDateTimeConfig = Nothing
            l_objDateTimeStartCalc = Nothing
            l_objConn.Close()

            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            If Not l_objConn Is Nothing Then
                l_objConn = Nothing
            End If
            l_sSQLQuery = Nothing

            Return l_bResTmp
        Catch ex As Exception
            l_objDateTimeConfig = Nothing
            l_objDateTimeStartCalc = Nothing
            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            FreeDbContext(, , l_objConn, l_iTrans)
            If Not l_objConn Is Nothing Then
                l_objConn = Nothing
            End If
            l_sSQLQuery = Nothing
            ' Errors are passed on with code 20001.
            RaiseComException(" [ 20001 ] " & ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Runs one pool objective incrementally through CalculatePoolIntermedaire with p_bDelete True,
    ''' in its own transaction. When a FLAG 1 job already exists today, the worker returns True
    ''' without writing anything, and the empty transaction is committed.
    ''' </summary>
    Public Function ImplRunPool(ByRef p_iIDOBJ As Integer) As Boolean

        Dim l_bRes As Boolean
        Dim l_objDateTimeStartCalc As DateTime = New DateTime
        Dim l_objDateTimeConfig As DateTime = New DateTime
        Dim l_objConn As New ADODB.Connection
        Dim l_iTrans As Integer = 0
        Dim l_objComm As New ADODB.Command
        Dim l_objRS As ADODB.Recordset = Nothing
        Dim l_sSQLQuery As String

        l_bRes = True

        Try
            'ouverture base transaction
            InitCommand(l_objComm, True)
            l_objConn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            If Dsn_FiType = 1 Then
                l_objConn.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_objConn.Open(Dsn_Fi)
            'init connection
            InitConnection(l_objConn)
            l_objComm.ActiveConnection = l_objConn
            l_iTrans = l_objConn.BeginTrans()

            ' Taken after BeginTrans; it is the window end handed to the worker.
            l_objDateTimeStartCalc = DateTime.Now

            l_sSQLQuery = "select DATE_INIT from RP_OBJECTIF where IDOBJ=" & p_iIDOBJ
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute
            ' An unknown objective returns False without CommitTrans or RollbackTrans having been
            ' called.
            If l_objRS.EOF Then
                l_objConn.Close()
                l_objConn = Nothing
                Exit Function
            End If

            l_objDateTimeConfig = CDate(l_objRS.Fields("DATE_INIT").Value)

            l_objRS.Close()
            l_objRS = Nothing

            ' Because the worker takes the start date ByRef, l_objDateTimeConfig may come back
            ' holding the base job date. It is not used after this call.
            l_bRes = CalculatePoolIntermedaire(l_objConn, p_iIDOBJ, l_objDateTimeConfig, l_objDateTimeStartCalc, True)
            If l_bRes Then
                l_objConn.CommitTrans()
            Else
                l_objConn.RollbackTrans()
            End If

            l_objConn.Close()

            l_objDateTimeConfig = Nothing
            l_objDateTimeStartCalc = Nothing

            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            If Not l_objConn Is Nothing Then
                l_objConn = Nothing
            End If
            l_sSQLQuery = Nothing

            Return l_bRes
        Catch ex As Exception
            l_objDateTimeConfig = Nothing
            l_objDateTimeStartCalc = Nothing
            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            FreeDbContext(, , l_objConn, l_iTrans)
            If Not l_objConn Is Nothing Then
                l_objConn = Nothing
            End If
            l_sSQLQuery = Nothing
            ' Errors are passed on with code 20002.
            RaiseComException(" [ 20002 ] " & ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Incremental run over every pool objective (OBJ_TYPE 1) in one transaction, each through
    ''' CalculatePoolIntermedaire.
    ''' </summary>
    Public Function ImplRunAllPools() As Boolean

        Dim l_bRes As Boolean
        Dim l_bResTmp As Boolean
        Dim l_objDateTimeStartCalc As DateTime = New DateTime
        Dim l_objDateTimeConfig As DateTime = New DateTime
        Dim l_objConn As New ADODB.Connection
        Dim l_iTrans As Integer = 0
        Dim l_objComm As New ADODB.Command
        Dim l_objRS As ADODB.Recordset = Nothing
        Dim l_iIDOBJ As Integer
        Dim l_sSQLQuery As String

        l_bRes = True
        l_bResTmp = True

        ' A single end time is shared by every pool objective in the run.
        l_objDateTimeStartCalc = DateTime.Now

        Try
            'ouverture base transaction
            InitCommand(l_objComm, True)
            l_objConn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            If Dsn_FiType = 1 Then
                l_objConn.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_objConn.Open(Dsn_Fi)
            'init connection
            InitConnection(l_objConn)
            l_iTrans = l_objConn.BeginTrans()
            l_objComm.ActiveConnection = l_objConn

            ' Only pool objectives are selected. Each one's DATE_INIT is used as its start when it
            ' has no earlier job.
            l_sSQLQuery = "select IDOBJ,DATE_INIT from RP_OBJECTIF where OBJ_TYPE=1"
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute()
            If Not l_objRS.EOF Then
                While Not l_objRS.EOF

                    l_iIDOBJ = CInt(l_objRS.Fields("IDOBJ").Value)
                    'read laste date int process and calculate
                    l_objDateTimeConfig = CDate(l_objRS.Fields("DATE_INIT").Value)


                    ' With p_bDelete False, earlier FLAG 0 jobs from today are kept, so two runs
                    ' on the same day leave two jobs. The next day, the incremental worker uses
                    ' the newer of them as its base.
                    l_bResTmp = CalculatePoolIntermedaire(l_objConn, l_iIDOBJ, l_objDateTimeConfig, l_objDateTimeStartCalc, False)
                    ' One failing objective stops the loop, and the rollback below discards the
                    ' jobs of every pool objective handled in this run.
                    If Not l_bResTmp Then
                        l_bRes = False
                        Exit While
                    End If
                    l_objRS.MoveNext()
                End While
            End If

            l_objRS.Close()
            l_objRS = Nothing

            If l_bRes Then
                l_objConn.CommitTrans()
            Else
                l_objConn.RollbackTrans()
            End If

            l_objConn.Close()

            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            If Not l_objConn Is Nothing Then
                l_objConn = Nothing
            End If
            l_sSQLQuery = Nothing

            Return l_bRes
        Catch ex As Exception
            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            FreeDbContext(, , l_objConn, l_iTrans)
            If Not l_objConn Is Nothing Then
                l_objConn = Nothing
            End If
            l_sSQLQuery = Nothing
            ' Uses the same code, 20003, as ImplRunObjectifTask.
            RaiseComException(" [ 20003 ] " & ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Creates one job for a pool objective covering the whole days from p_objDateTimeDebut to
    ''' p_objDateTimeFin. It fills one RP_OBJECTIF_JOB_POOL row per pool account with totals, shares
    ''' and targets. With MANUAL_INIT 0 the totals come from transfers; otherwise they come from
    ''' INITIAL_VAL and the job gets FLAG 1. It never commits; the caller owns the transaction.
    ''' </summary>
    Public Function CalculatePool(ByRef p_objConn As ADODB.Connection, ByRef p_iIDOBJ As Integer, ByRef p_objDateTimeDebut As DateTime, ByRef p_objDateTimeFin As DateTime, ByVal p_bDelete As Boolean) As Boolean

        Dim l_objDateTimeNow As DateTime = New DateTime
        Dim l_objRS As ADODB.Recordset = Nothing
        Dim l_objComm As ADODB.Command = New ADODB.Command
        Dim r As System.Random = New Random
        Dim l_iRand As Integer
        Dim l_iJobId As Integer
        Dim l_sRand As String = Nothing
        Dim l_sSQLQuery As String
        Dim l_sDate As String
        Dim l_sDateFrom As String
        Dim l_sDateTo As String
        Dim l_sDateMin As String
        Dim l_sDateMax As String
        Dim l_sVPName As String
        Dim l_iManulInit As Integer
        Dim l_sCurrencyAmount As String
        Dim l_iConversionFlag As Integer

        Try

            ' Masking with Integer.MaxValue clears the sign bit, so the bound passed to Next is
            ' never negative, and Next(0) simply returns 0. The resulting value tags the new job
            ' row so that it can be found again after the insert.
            l_iRand = r.Next(r.GetHashCode() And Integer.MaxValue)
            l_sRand = l_iRand.ToString()
            l_objDateTimeNow = DateTime.Now

            ' Builds ODBC timestamp escapes with the invariant culture, giving text of the form
            ' {ts 'yyyy-MM-dd HH:mm:ss'} that is spliced into the SQL without quotes. l_sDate is
            ' the job time; l_sDateFrom and l_sDateTo bound the current day.
            l_sDate = l_objDateTimeNow.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
            l_sDateFrom = l_objDateTimeNow.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", DateTimeFormatInfo.InvariantInfo)
            l_sDateTo = l_objDateTimeNow.ToString("{\t\s \'yyyy-MM-dd 23:59:59\'}", DateTimeFormatInfo.InvariantInfo)
            ' The window always covers whole days, from 00:00:00 on the start day to 23:59:59 on
            ' the end day, whatever the times of day held by the two parameters.
            l_sDateMin = p_objDateTimeDebut.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", DateTimeFormatInfo.InvariantInfo)
            l_sDateMax = p_objDateTimeFin.ToString("{\t\s \'yyyy-MM-dd 23:59:59\'}", DateTimeFormatInfo.InvariantInfo)


            l_objComm.ActiveConnection = p_objConn

            ' VPNAME selects the reference currency and the rates used below. MANUAL_INIT chooses
            ' between computed and seeded totals.
            l_sSQLQuery = "select VPNAME,MANUAL_INIT from RP_OBJECTIF where IDOBJ=" & p_iIDOBJ
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute
            If l_objRS.EOF Then
                l_objRS.Close()
                l_objRS = Nothing
                RaiseComException(" [ 20001 ] No Objectif found ! ")
            End If
            ' Single quotes are doubled because VPNAME is placed inside quoted SQL literals in
            ' every query that follows.
            l_sVPName = CStr(l_objRS.Fields("VPNAME").Value).Replace("'", "''")
            l_iManulInit = CInt(l_objRS.Fields("MANUAL_INIT").Value)
            l_objRS.Close()
            l_objRS = Nothing


            'check vp deivise exist
            l_sSQLQuery = "select DEVISE from DEVISE_REF_WEB where VPNAME='" & l_sVPName & "'"
            l_objComm.CommandText = l_sSQLQuery
            ' Only existence is checked here. Without a DEVISE_REF_WEB row for VPNAME there is no
            ' reference currency, and the run is stopped with code 20001.
            l_objRS = l_objComm.Execute
            If l_objRS.EOF Then
                l_objRS.Close()
                l_objRS = Nothing
                RaiseComException(" [ 20001 ] No reference devise ! ")
            End If
            l_objRS.Close()
            l_objRS = Nothing

            ' With MANUAL_INIT 0, totals are computed from transfers. Any other value takes the
            ' Else branch, which seeds the totals from INITIAL_VAL and runs neither the transfer
            ' queries nor the currency check.
            If l_iManulInit = 0 Then

                'check all vir devise exist in current devise
                l_sSQLQuery = "select CURRENCY_AMOUNT," & _
                                "	(Case " & _
                                "		WHEN COURS_DEVISE_WEB.COURS IS NULL AND V2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN 2 " & _
                                "		WHEN COURS_DEVISE_WEB.COURS IS NULL AND V2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0      ELSE 1 " & _
                                "	END) as CONV " & _
                                " from ( " & _
                                "   select VIR.CURRENCY_AMOUNT  " & _
                                "   from VIR, RP_OBJECTIF_POOL  " & _
                                "   left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 1  " & _
                                "   where RP_OBJECTIF.IDOBJ = RP_OBJECTIF_POOL.IDOBJ And VIR.VIR_TYPE = RP_OBJECTIF.VIR_TYPE  " & _
                                "   and (VIR.STATUS<>13 and VIR.STATUS<>10002 and VIR.STATUS<>10005 and VIR.STATUS<>10006)  " & _
                                "   and VIR.BANKEMET=RP_OBJECTIF_POOL.BANQUE and ((VIR.VIR_TYPE<>6 and VIR.PAYEUR=RP_OBJECTIF_POOL.PAYEUR) or (VIR.VIR_TYPE=6 and VIR.PAYE=RP_OBJECTIF_POOL.PAYEUR)) and VIR.ACCT_FROM=RP_OBJECTIF_POOL.CPTE  " & _
                                "  and VIR.REC_DATE between " & l_sDateMin & " and " & l_sDateMax & "  and VIR.VPNAME = '" & l_sVPName & "'  " & _
                                "  group by VIR.CURRENCY_AMOUNT " & _
                                " ) V2 " & _
                                " LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = V2.CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = '" & l_sVPName & "' " & _
                                " left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "'"
                ' Returns each currency found among the matched transfers in the window. CONV is 1
                ' when COURS_DEVISE_WEB holds a rate for it, 2 when there is no rate but it is the
                ' reference currency, and 0 when there is no rate and it differs. Transfers with
                ' status 13, 10002, 10005 or 10006 are left out.
                l_objComm.CommandText = l_sSQLQuery
                ' A transfer matches a pool account when BANKEMET equals BANQUE and ACCT_FROM
                ' equals CPTE. Its PAYEUR must equal the account's PAYEUR, except for VIR_TYPE 6,
                ' where PAYE is compared instead. Its VIR_TYPE must also equal the objective's.
                ' Every transfer query in this class uses this same rule.
                l_objRS = l_objComm.Execute

                ' Collects every currency with CONV 0, comma-separated: two such currencies A and
                ' B give "A, B".
                l_sCurrencyAmount = ""
                While Not l_objRS.EOF
                    l_iConversionFlag = CInt(l_objRS.Fields("CONV").Value)
                    If l_iConversionFlag = 0 Then
                        If l_sCurrencyAmount <> "" Then
                            l_sCurrencyAmount = l_sCurrencyAmount & ", "
                        End If
                        l_sCurrencyAmount = l_sCurrencyAmount & CStr(l_objRS.Fields("CURRENCY_AMOUNT").Value)
                    End If
                    l_objRS.MoveNext()
                End While

                l_objRS.Close()
                l_objRS = Nothing

                ' Raises the error before anything is written. Otherwise those transfers would
                ' silently count as 0 in the totals below, because the conversion CASE maps a
                ' missing rate for a non-reference currency to 0.
                If l_sCurrencyAmount <> "" Then
                    RaiseComException(" [ 20001 ] Missing devise conversion for " & l_sCurrencyAmount & " !")
                End If

                ' With p_bDelete, the objective's jobs dated today are removed first, so a rerun
                ' on the same day replaces them instead of adding another job.
                If p_bDelete Then
                    l_sSQLQuery = "delete from RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ & " and DATE_JOB between " & l_sDateFrom & " and " & l_sDateTo

                    l_objComm.CommandText = l_sSQLQuery
                    l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                End If

                ' FLAG 0 marks a computed job. The random tag and the exact timestamp are stored
                ' so the lookup that follows can identify this row.
                l_sSQLQuery = "insert into RP_OBJECTIF_JOB (IDOBJ,DATE_JOB,FLAG,RANDOM) values (" & p_iIDOBJ & "," & l_sDate & ",0," & l_sRand & ")"
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute()

                ' The insert returns nothing, so the generated IDJOB is read back by objective,
                ' random tag and timestamp. Another row matches only if it has the same objective,
                ' the same second and the same random value.
                l_sSQLQuery = "select IDJOB from RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ & " and RANDOM=" & l_sRand & " and DATE_JOB=" & l_sDate & " order by DATE_JOB desc"
                l_objComm.CommandText = l_sSQLQuery
                l_objRS = l_objComm.Execute()
                ' A missing row is reported with code 20001.
                If l_objRS.EOF Then
                    RaiseComException(" [ 20001 ] No job create ?!")
                    Exit Function
                End If
                l_iJobId = CInt(l_objRS.Fields("IDJOB").Value)
                l_objRS.Close()
                l_objRS = Nothing

                ' Creates one row per pool account of the objective, with every amount and
                ' percentage at 0 and DEVISE set to the reference currency of VPNAME. The updates
                ' that follow only change existing rows, so an account gets results only if it has
                ' a row here.
                l_sSQLQuery = "insert into RP_OBJECTIF_JOB_POOL (IDJOB,IDCPTEPOOL,POURCENT,TOTAL_CIBLE,TOTAL_AFFECTE,POURCENT_PREV,TOTAL_CIBLE_PREV,TOTAL_AFFECTE_PREV,DEVISE)" & _
                                " select " & l_iJobId & " as IDJOB, RP_OBJECTIF_POOL.IDCPTEPOOL, 0 as pourcent, 0 as total_cible, 0 as total_affecte, 0 as pourcent_prev, 0 as total_cible_prev, 0 as total_affecte_prev, DEVISE_REF_WEB.DEVISE " & _
                                " from RP_OBJECTIF_POOL " & _
                                " left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                "	where RP_OBJECTIF_POOL.IDOBJ=" & p_iIDOBJ
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)


                ' Sets TOTAL_AFFECTE to the converted sum of the matched transfers whose STATUS
                ' equals FINAL_STATUS in the PROFIL_PAY row with the same TYPETRANS, VPNAME,
                ' CATEGORIE and CODEAGENCE. Amounts are summed per currency, converted, then
                ' summed per account; an account with no such transfer gets 0 instead of NULL.
                l_sSQLQuery = "update RP_OBJECTIF_JOB_POOL set TOTAL_AFFECTE = " & _
                                " (" & _
                                "    select case when sum(amount) IS NULL then 0 else sum(amount) end from " & _
                                "    ( " & _
                                "        select IDCPTEPOOL,     " & _
                                "	CASE  " & _
                                "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 = DEVISE_REF_WEB.DEVISE THEN AMOUNT_TOTAL_V1  " & _
                                "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 <> DEVISE_REF_WEB.DEVISE THEN 0  " & _
                                "			ELSE AMOUNT_TOTAL_V1 * COURS_DEVISE_V1.COURS  " & _
                                "		END as amount " & _
                                "		from ( " & _
                                "			select sum(V1.AMOUNT) as AMOUNT_TOTAL_V1, V1.CURRENCY_AMOUNT as CURRENCY_AMOUNT_V1,RP_OBJECTIF_POOL.IDCPTEPOOL from vir v1,RP_OBJECTIF_POOL,PROFIL_PAY " & _
                                " 			left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 1             where(RP_OBJECTIF.IDOBJ = RP_OBJECTIF_POOL.IDOBJ And V1.VIR_TYPE = RP_OBJECTIF.VIR_TYPE)              and V1.VIR_TYPE=PROFIL_PAY.TYPETRANS and V1.VPNAME=PROFIL_PAY.VPNAME and V1.IDCAT=PROFIL_PAY.CATEGORIE and V1.BANKEMET=PROFIL_PAY.CODEAGENCE  " & _
                                "			and V1.BANKEMET=RP_OBJECTIF_POOL.BANQUE and ((V1.VIR_TYPE<>6 and V1.PAYEUR=RP_OBJECTIF_POOL.PAYEUR) or (V1.VIR_TYPE=6 and V1.PAYE=RP_OBJECTIF_POOL.PAYEUR)) and V1.ACCT_FROM=RP_OBJECTIF_POOL.CPTE  " & _
                                "			and V1.REC_DATE between " & l_sDateMin & " and " & l_sDateMax & " " & _
                                "			and V1.VPNAME = '" & l_sVPName & "' and PROFIL_PAY.FINAL_STATUS=V1.STATUS " & _
                                "			group by RP_OBJECTIF_POOL.PAYEUR,RP_OBJECTIF_POOL.BANQUE,RP_OBJECTIF_POOL.CPTE,RP_OBJECTIF_POOL.IDCPTEPOOL,V1.CURRENCY_AMOUNT  " & _
                                "			) V1  " & _
                                "		LEFT OUTER JOIN COURS_DEVISE_WEB COURS_DEVISE_V1 ON COURS_DEVISE_V1.DEVISE = CURRENCY_AMOUNT_V1 AND COURS_DEVISE_V1.VPNAME = '" & l_sVPName & "' " & _
                                "		left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                "	) R1	     where R1.IDCPTEPOOL=RP_OBJECTIF_JOB_POOL.IDCPTEPOOL " & _
                                " ) where RP_OBJECTIF_JOB_POOL.IDJOB=" & l_iJobId
                ' Conversion rule for each per-currency sum: with a rate, the sum is multiplied by
                ' COURS; with no rate and the reference currency, it is kept as is; with no rate
                ' otherwise, it becomes 0. Example: 200 in a currency with COURS 1.5 adds 300, and
                ' 80 in the reference currency adds 80.
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                ' TOTAL_AFFECTE_PREV takes every matched transfer in the window except statuses
                ' 13, 10002, 10005 and 10006. No PROFIL_PAY condition applies, so the status does
                ' not have to equal FINAL_STATUS.
                l_sSQLQuery = "update RP_OBJECTIF_JOB_POOL set TOTAL_AFFECTE_PREV = " & _
                                " (" & _
                                "    select case when sum(amount) IS NULL then 0 else sum(amount) end from " & _
                                "    ( " & _
                                "        select IDCPTEPOOL,     " & _
                                "	CASE  " & _
                                "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 = DEVISE_REF_WEB.DEVISE THEN AMOUNT_TOTAL_V1  " & _
                                "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 <> DEVISE_REF_WEB.DEVISE THEN 0  " & _
                                "			ELSE AMOUNT_TOTAL_V1 * COURS_DEVISE_V1.COURS  " & _
                                "		END as amount " & _
                                "		from ( " & _
                                "			select sum(V1.AMOUNT) as AMOUNT_TOTAL_V1, V1.CURRENCY_AMOUNT as CURRENCY_AMOUNT_V1,RP_OBJECTIF_POOL.IDCPTEPOOL from vir v1,RP_OBJECTIF_POOL  " & _
                                " 			left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 1             where(RP_OBJECTIF.IDOBJ = RP_OBJECTIF_POOL.IDOBJ And V1.VIR_TYPE = RP_OBJECTIF.VIR_TYPE)  " & _
                                "			and V1.BANKEMET=RP_OBJECTIF_POOL.BANQUE and ((V1.VIR_TYPE<>6 and V1.PAYEUR=RP_OBJECTIF_POOL.PAYEUR) or (V1.VIR_TYPE=6 and V1.PAYE=RP_OBJECTIF_POOL.PAYEUR)) and V1.ACCT_FROM=RP_OBJECTIF_POOL.CPTE  " & _
                                "			and V1.REC_DATE between " & l_sDateMin & " and " & l_sDateMax & " " & _
                                "			and (V1.STATUS<>13 and V1.STATUS<>10002 and V1.STATUS<>10005 and V1.STATUS<>10006) and V1.VPNAME = '" & l_sVPName & "'  " & _
                                "			group by RP_OBJECTIF_POOL.PAYEUR,RP_OBJECTIF_POOL.BANQUE,RP_OBJECTIF_POOL.CPTE,RP_OBJECTIF_POOL.IDCPTEPOOL,V1.CURRENCY_AMOUNT  " & _
                                "			) V1  " & _
                                "		LEFT OUTER JOIN COURS_DEVISE_WEB COURS_DEVISE_V1 ON COURS_DEVISE_V1.DEVISE = CURRENCY_AMOUNT_V1 AND COURS_DEVISE_V1.VPNAME = '" & l_sVPName & "' " & _
                                "		left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                "	) R1	     where R1.IDCPTEPOOL=RP_OBJECTIF_JOB_POOL.IDCPTEPOOL " & _
                                " ) where RP_OBJECTIF_JOB_POOL.IDJOB=" & l_iJobId
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                ' Gives each account its share of its payer's total, times 100, for both the final
                ' and the _PREV totals. A payer total of 0 is replaced by 1, so the share comes
                ' out as 0 rather than failing on division by zero. Example: accounts with 300 and
                ' 100 under one payer get 75 and 25.
                l_sSQLQuery = "update RP_OBJECTIF_JOB_POOL " & _
                                " set POURCENT = (TOTAL_AFFECTE/ " & _
                                "		(select T.TA from (select  " & _
                                "			CASE  " & _
                                "				WHEN sum(JP2.TOTAL_AFFECTE) = 0 THEN 1  " & _
                                "				ELSE sum(JP2.TOTAL_AFFECTE)  " & _
                                "			END as TA, " & _
                                "			P2.PAYEUR from RP_OBJECTIF_JOB_POOL JP2,RP_OBJECTIF_POOL P2 where P2.IDCPTEPOOL=JP2.IDCPTEPOOL and JP2.IDJOB=" & l_iJobId & " group by P2.PAYEUR " & _
                                " 		) T, RP_OBJECTIF_POOL P where T.PAYEUR=P.PAYEUR and RP_OBJECTIF_JOB_POOL.IDCPTEPOOL=P.IDCPTEPOOL)) * 100, " & _
                                " 	POURCENT_PREV = (TOTAL_AFFECTE_PREV/ " & _
                                "		(select T.TA from (select  " & _
                                "				CASE  " & _
                                "					WHEN sum(JP2.TOTAL_AFFECTE_PREV) = 0 THEN 1  " & _
                                "					ELSE sum(JP2.TOTAL_AFFECTE_PREV)  " & _
                                "				END as TA, " & _
                                "			P2.PAYEUR from RP_OBJECTIF_JOB_POOL JP2,RP_OBJECTIF_POOL P2 where P2.IDCPTEPOOL=JP2.IDCPTEPOOL and JP2.IDJOB=" & l_iJobId & " group by P2.PAYEUR  " & _
                                "			) T, RP_OBJECTIF_POOL P where T.PAYEUR=P.PAYEUR and RP_OBJECTIF_JOB_POOL.IDCPTEPOOL=P.IDCPTEPOOL)) * 100 " & _
                                "            where RP_OBJECTIF_JOB_POOL.IDJOB = " & l_iJobId
                ' This update has to run after both total updates, because the shares are computed
                ' from totals already stored in this job.
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                ' Sets each target to the payer's total times POURCENT / 100, where POURCENT here
                ' is the column of the RP_OBJECTIF_POOL row, not the share just computed. Example:
                ' a payer total of 400 with a configured 30 gives a target of 120; the _PREV
                ' target uses the _PREV payer total the same way.
                l_sSQLQuery = "update RP_OBJECTIF_JOB_POOL " & _
                                " set TOTAL_CIBLE = " & _
                                " 	(select (T.TA*P.POURCENT)/100 from  RP_OBJECTIF_POOL P, " & _
                                " 			 (select  sum(JP2.TOTAL_AFFECTE) as TA, P2.PAYEUR " & _
                                "  		     from RP_OBJECTIF_JOB_POOL JP2,RP_OBJECTIF_POOL P2 where P2.IDCPTEPOOL=JP2.IDCPTEPOOL and JP2.IDJOB=" & l_iJobId & " group by P2.PAYEUR ) T " & _
                                " 			where RP_OBJECTIF_JOB_POOL.IDJOB=" & l_iJobId & " and T.PAYEUR=P.PAYEUR and RP_OBJECTIF_JOB_POOL.IDCPTEPOOL=P.IDCPTEPOOL), " & _
                                "	TOTAL_CIBLE_PREV = " & _
                                " 	(select (T.TA*P.POURCENT)/100 from  RP_OBJECTIF_POOL P, " & _
                                " 			 (select  sum(JP2.TOTAL_AFFECTE_PREV) as TA, P2.PAYEUR " & _
                                "  		     from RP_OBJECTIF_JOB_POOL JP2,RP_OBJECTIF_POOL P2 where P2.IDCPTEPOOL=JP2.IDCPTEPOOL and JP2.IDJOB=" & l_iJobId & " group by P2.PAYEUR ) T " & _
                                " 			where RP_OBJECTIF_JOB_POOL.IDJOB=" & l_iJobId & " and T.PAYEUR=P.PAYEUR and RP_OBJECTIF_JOB_POOL.IDCPTEPOOL=P.IDCPTEPOOL) " & _
                                "	where RP_OBJECTIF_JOB_POOL.IDJOB=" & l_iJobId
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            Else

                ' The seeded path applies the same same-day replacement of jobs.
                If p_bDelete Then
                    l_sSQLQuery = "delete from RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ & " and DATE_JOB between " & l_sDateFrom & " and " & l_sDateTo

                    l_objComm.CommandText = l_sSQLQuery
                    l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                End If

                ' FLAG 1 marks a seeded job. Because CalculatePoolIntermedaire returns early when
                ' a FLAG 1 job exists today, later incremental runs that day leave this job as it
                ' is.
                l_sSQLQuery = "insert into RP_OBJECTIF_JOB (IDOBJ,DATE_JOB,FLAG,RANDOM) values (" & p_iIDOBJ & "," & l_sDate & ",1," & l_sRand & ")"
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute()

                l_sSQLQuery = "select IDJOB from RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ & " and RANDOM=" & l_sRand & " and DATE_JOB=" & l_sDate & " order by DATE_JOB desc"
                l_objComm.CommandText = l_sSQLQuery
                l_objRS = l_objComm.Execute()
                If l_objRS.EOF Then
                    RaiseComException(" [ 20001 ] No job create ?!")
                    Exit Function
                End If
                l_iJobId = CInt(l_objRS.Fields("IDJOB").Value)
                l_objRS.Close()
                l_objRS = Nothing

                ' Both totals start at the INITIAL_VAL of each pool account; this branch reads no
                ' transfers.
                l_sSQLQuery = "insert into RP_OBJECTIF_JOB_POOL (IDJOB,IDCPTEPOOL,POURCENT,TOTAL_CIBLE,TOTAL_AFFECTE,POURCENT_PREV,TOTAL_CIBLE_PREV,TOTAL_AFFECTE_PREV,DEVISE)" & _
                                " select " & l_iJobId & " as IDJOB, RP_OBJECTIF_POOL.IDCPTEPOOL, 0 as pourcent, 0 as total_cible, RP_OBJECTIF_POOL.INITIAL_VAL as total_affecte, 0 as pourcent_prev, 0 as total_cible_prev, RP_OBJECTIF_POOL.INITIAL_VAL as total_affecte_prev, DEVISE_REF_WEB.DEVISE " & _
                                " from RP_OBJECTIF_POOL " & _
                                " left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                "	where RP_OBJECTIF_POOL.IDOBJ=" & p_iIDOBJ
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                ' Shares are computed from the seeded totals with the same zero guard. Example:
                ' INITIAL_VAL 60 and 40 under one payer give 60 and 40.
                l_sSQLQuery = "update RP_OBJECTIF_JOB_POOL  " & _
                                "	set POURCENT = (TOTAL_AFFECTE/  " & _
                                "		(select T.TA from (select   " & _
                                "			CASE  " & _
                                "				WHEN sum(JP2.TOTAL_AFFECTE) = 0 THEN 1  " & _
                                "				ELSE sum(JP2.TOTAL_AFFECTE)  " & _
                                "			END as TA,  " & _
                                "			P2.PAYEUR from RP_OBJECTIF_JOB_POOL JP2,RP_OBJECTIF_POOL P2 where P2.IDCPTEPOOL=JP2.IDCPTEPOOL and JP2.IDJOB=" & l_iJobId & " group by P2.PAYEUR  " & _
                                "		) T, RP_OBJECTIF_POOL P where T.PAYEUR=P.PAYEUR and RP_OBJECTIF_JOB_POOL.IDCPTEPOOL=P.IDCPTEPOOL)) * 100,  " & _
                                "	POURCENT_PREV = (TOTAL_AFFECTE_PREV/  " & _
                                "		(select T.TA from (select   " & _
                                "				CASE  " & _
                                "					WHEN sum(JP2.TOTAL_AFFECTE_PREV) = 0 THEN 1  " & _
                                "					ELSE sum(JP2.TOTAL_AFFECTE_PREV)  " & _
                                "				END as TA,  " & _
                                "			P2.PAYEUR from RP_OBJECTIF_JOB_POOL JP2,RP_OBJECTIF_POOL P2 where P2.IDCPTEPOOL=JP2.IDCPTEPOOL and JP2.IDJOB=" & l_iJobId & " group by P2.PAYEUR  " & _
                                "			) T, RP_OBJECTIF_POOL P where T.PAYEUR=P.PAYEUR and RP_OBJECTIF_JOB_POOL.IDCPTEPOOL=P.IDCPTEPOOL)) * 100 " & _
                                "            where RP_OBJECTIF_JOB_POOL.IDJOB = " & l_iJobId
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                ' Targets are the seeded payer totals times the configured POURCENT / 100.
                l_sSQLQuery = "update RP_OBJECTIF_JOB_POOL  " & _
                                "	set TOTAL_CIBLE =  " & _
                                "		(select (T.TA*P.POURCENT)/100 from  RP_OBJECTIF_POOL P,  " & _
                                " 			 (select  sum(JP2.TOTAL_AFFECTE) as TA, P2.PAYEUR " & _
                                "  		     from RP_OBJECTIF_JOB_POOL JP2,RP_OBJECTIF_POOL P2 where P2.IDCPTEPOOL=JP2.IDCPTEPOOL and JP2.IDJOB=" & l_iJobId & " group by P2.PAYEUR ) T  " & _
                                "			where RP_OBJECTIF_JOB_POOL.IDJOB=" & l_iJobId & " and T.PAYEUR=P.PAYEUR and RP_OBJECTIF_JOB_POOL.IDCPTEPOOL=P.IDCPTEPOOL),  " & _
                                "	TOTAL_CIBLE_PREV =  " & _
                                "		(select (T.TA*P.POURCENT)/100 from  RP_OBJECTIF_POOL P,  " & _
                                " 			 (select  sum(JP2.TOTAL_AFFECTE_PREV) as TA, P2.PAYEUR " & _
                                "  		     from RP_OBJECTIF_JOB_POOL JP2,RP_OBJECTIF_POOL P2 where P2.IDCPTEPOOL=JP2.IDCPTEPOOL and JP2.IDJOB=" & l_iJobId & " group by P2.PAYEUR ) T  " & _
                                "			where RP_OBJECTIF_JOB_POOL.IDJOB=" & l_iJobId & " and T.PAYEUR=P.PAYEUR and RP_OBJECTIF_JOB_POOL.IDCPTEPOOL=P.IDCPTEPOOL) " & _
                                "	where RP_OBJECTIF_JOB_POOL.IDJOB=" & l_iJobId
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            End If

            r = Nothing
            l_objDateTimeNow = Nothing
            l_sRand = Nothing

            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            l_sSQLQuery = Nothing

            ' Reached only when every statement above ran without an exception. Committing is left
            ' to the caller.
            Return True
        Catch ex As Exception
            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            l_sSQLQuery = Nothing

            r = Nothing
            l_objDateTimeNow = Nothing
            l_sRand = Nothing

            ' Any exception is passed on with code 20000 in front of its message.
            RaiseComException(" [ 20000 ] " & ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Incremental pool calculation. It takes the newest job dated before today as its base,
    ''' carries that job's rows into a new FLAG 0 job, adds the transfers recorded since the base,
    ''' then recomputes shares and targets. With no base job it starts from zero at DATE_INIT.
    ''' p_objDateTimeDebut is ByRef and receives the base job date.
    ''' </summary>
    Public Function CalculatePoolIntermedaire(ByRef p_objConn As ADODB.Connection, ByRef p_iIDOBJ As Integer, ByRef p_objDateTimeDebut As DateTime, ByRef p_objDateTimeFin As DateTime, ByVal p_bDelete As Boolean) As Boolean

        Dim l_objDateTimeNow As DateTime = New DateTime
        Dim l_objRS As ADODB.Recordset = Nothing
        Dim l_objComm As ADODB.Command = New ADODB.Command
        Dim r As System.Random = New Random
        Dim l_iRand As Integer
        Dim l_iJobId As Integer
        Dim l_iJobIdAnt As Integer
        Dim l_sRand As String = Nothing
        Dim l_sSQLQuery As String
        Dim l_sDate As String
        Dim l_sDateFrom As String
        Dim l_sDateTo As String
        Dim l_sDateMin As String
        Dim l_sDateMax As String
        Dim l_sVPName As String
        Dim l_iManulInit As Integer
        Dim l_sCurrencyAmount As String
        Dim l_iConversionFlag As Integer

        Try

            ' 0 means that no base job was found. It decides below whether the new rows start at
            ' zero or are copied from the base.
            l_iJobIdAnt = 0

            ' Uses the same random job tag as CalculatePool.
            l_iRand = r.Next(r.GetHashCode() And Integer.MaxValue)
            l_sRand = l_iRand.ToString()
            l_objDateTimeNow = DateTime.Now

            l_sDate = l_objDateTimeNow.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
            l_sDateFrom = l_objDateTimeNow.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", DateTimeFormatInfo.InvariantInfo)
            l_sDateTo = l_objDateTimeNow.ToString("{\t\s \'yyyy-MM-dd 23:59:59\'}", DateTimeFormatInfo.InvariantInfo)

            l_objComm.ActiveConnection = p_objConn

            l_sSQLQuery = "select VPNAME,MANUAL_INIT from RP_OBJECTIF where IDOBJ=" & p_iIDOBJ
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute
            If l_objRS.EOF Then
                l_objRS.Close()
                l_objRS = Nothing
                RaiseComException(" [ 20001 ] No Objectif found ! ")
            End If
            ' Single quotes are doubled for the SQL literals in the queries below. This path uses
            ' only VPNAME; MANUAL_INIT plays no part here.
            l_sVPName = CStr(l_objRS.Fields("VPNAME").Value).Replace("'", "''")
            l_iManulInit = CInt(l_objRS.Fields("MANUAL_INIT").Value)
            l_objRS.Close()
            l_objRS = Nothing

            'chek if job clacul finc of the day exist
            l_sSQLQuery = "select count(*) as cnt from RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ & " and FLAG=1 " & _
                            " and DATE_JOB >= " & l_sDateFrom & " and DATE_JOB <= " & l_sDateTo
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute
            ' A FLAG 1 job dated today makes the method return True at once, so an incremental run
            ' never overrides a seeded job from the same day.
            If Not l_objRS.EOF Then
                If CInt(l_objRS.Fields("cnt").Value) > 0 Then
                    CalculatePoolIntermedaire = True
                    Exit Function
                End If
            End If
            l_objRS.Close()
            l_objRS = Nothing

            ' The base is the newest job of the objective dated before today, whatever its FLAG,
            ' so a seeded job from an earlier day can serve as the base.
            l_sSQLQuery = "select IDJOB,DATE_JOB,FLAG from RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ & " and DATE_JOB < " & l_sDateFrom & " order by DATE_JOB desc"
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute()
            If Not l_objRS.EOF Then
                l_iJobIdAnt = CInt(l_objRS.Fields("IDJOB").Value)

                ' The base job date replaces DATE_INIT and keeps its time of day, so the window
                ' starts at the moment of the base run rather than at midnight.
                p_objDateTimeDebut = CDate(l_objRS.Fields("DATE_JOB").Value)
                l_sDateMin = p_objDateTimeDebut.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
            Else
                ' With no base job, the window starts at 00:00:00 on the DATE_INIT day.
                l_sDateMin = p_objDateTimeDebut.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", DateTimeFormatInfo.InvariantInfo)
            End If
            l_objRS.Close()
            l_objRS = Nothing

            ' The window ends at 23:59:59 on the day of p_objDateTimeFin.
            l_sDateMax = p_objDateTimeFin.ToString("{\t\s \'yyyy-MM-dd 23:59:59\'}", DateTimeFormatInfo.InvariantInfo)


            'check vp deivise exist
            l_sSQLQuery = "select DEVISE from DEVISE_REF_WEB where VPNAME='" & l_sVPName & "'"
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute
            ' A missing reference currency stops the run with code 20001.
            If l_objRS.EOF Then
                l_objRS.Close()
                l_objRS = Nothing
                RaiseComException(" [ 20001 ] No reference devise ! ")
            End If
            l_objRS.Close()
            l_objRS = Nothing

            'check all vir devise exist in current devise
            l_sSQLQuery = "select CURRENCY_AMOUNT," & _
                                    "	(Case " & _
                                    "		WHEN COURS_DEVISE_WEB.COURS IS NULL AND V2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN 2 " & _
                                    "		WHEN COURS_DEVISE_WEB.COURS IS NULL AND V2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0      ELSE 1 " & _
                                    "	END) as CONV " & _
                                    " from ( " & _
                                    "   select VIR.CURRENCY_AMOUNT  " & _
                                    "   from VIR, RP_OBJECTIF_POOL  " & _
                                    "   left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 1  " & _
                                    "   where RP_OBJECTIF.IDOBJ = RP_OBJECTIF_POOL.IDOBJ And VIR.VIR_TYPE = RP_OBJECTIF.VIR_TYPE  " & _
                                    "   and VIR.BANKEMET=RP_OBJECTIF_POOL.BANQUE and ((VIR.VIR_TYPE<>6 and VIR.PAYEUR=RP_OBJECTIF_POOL.PAYEUR) or (VIR.VIR_TYPE=6 and VIR.PAYE=RP_OBJECTIF_POOL.PAYEUR)) and VIR.ACCT_FROM=RP_OBJECTIF_POOL.CPTE  " & _
                                    "  and VIR.REC_DATE between " & l_sDateMin & " and " & l_sDateMax & "  and VIR.VPNAME = '" & l_sVPName & "'  " & _
                                    "  group by VIR.CURRENCY_AMOUNT " & _
                                    " ) V2 " & _
                                    " LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = V2.CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = '" & l_sVPName & "' " & _
                                    " left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "'"
            ' Same CONV classification as in CalculatePool, but across every status, and starting
            ' at the base job time when there is a base.
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute

            l_sCurrencyAmount = ""
            While Not l_objRS.EOF
                l_iConversionFlag = CInt(l_objRS.Fields("CONV").Value)
                If l_iConversionFlag = 0 Then
                    If l_sCurrencyAmount <> "" Then
                        l_sCurrencyAmount = l_sCurrencyAmount & ", "
                    End If
                    l_sCurrencyAmount = l_sCurrencyAmount & CStr(l_objRS.Fields("CURRENCY_AMOUNT").Value)
                End If
                l_objRS.MoveNext()
            End While

            l_objRS.Close()
            l_objRS = Nothing

            ' Any currency without a rate stops the run before the new job row is written.
            If l_sCurrencyAmount <> "" Then
                RaiseComException(" [ 20001 ] Missing devise conversion for " & l_sCurrencyAmount & " !")
            End If

            ' With p_bDelete, today's jobs are removed. A FLAG 1 job today would already have
            ' caused the early return, so only jobs with another FLAG can reach this delete.
            If p_bDelete Then
                l_sSQLQuery = "delete from RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ & " and DATE_JOB between " & l_sDateFrom & " and " & l_sDateTo

                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            End If

            ' The new incremental job is always FLAG 0, so a FLAG 1 job from an earlier day can be
            ' its base but is not created here.
            l_sSQLQuery = "insert into RP_OBJECTIF_JOB (IDOBJ,DATE_JOB,FLAG,RANDOM) values (" & p_iIDOBJ & "," & l_sDate & ",0," & l_sRand & ")"
            l_objComm.CommandText = l_sSQLQuery
            l_objComm.Execute()

            ' The generated IDJOB is read back by objective, random tag and timestamp.
            l_sSQLQuery = "select IDJOB from RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ & " and RANDOM=" & l_sRand & " and DATE_JOB=" & l_sDate & " order by DATE_JOB desc"
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute()
            If l_objRS.EOF Then
                RaiseComException(" [ 20001 ] No job create ?!")
                Exit Function
            End If
            l_iJobId = CInt(l_objRS.Fields("IDJOB").Value)
            l_objRS.Close()
            l_objRS = Nothing

            ' Without a base job every account starts at 0; with one, the base job's rows are
            ' carried over.
            If l_iJobIdAnt = 0 Then

                l_sSQLQuery = "insert into RP_OBJECTIF_JOB_POOL (IDJOB,IDCPTEPOOL,POURCENT,TOTAL_CIBLE,TOTAL_AFFECTE,POURCENT_PREV,TOTAL_CIBLE_PREV,TOTAL_AFFECTE_PREV,DEVISE)" & _
                                " select " & l_iJobId & " as IDJOB, RP_OBJECTIF_POOL.IDCPTEPOOL, 0 as pourcent, 0 as total_cible, 0 as total_affecte, 0 as pourcent_prev, 0 as total_cible_prev, 0 as total_affecte_prev, DEVISE_REF_WEB.DEVISE " & _
                                " from RP_OBJECTIF_POOL " & _
                                " left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                "	where RP_OBJECTIF_POOL.IDOBJ=" & p_iIDOBJ
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            Else
                ' Carries over each base row belonging to the objective's pool accounts. Both
                ' totals are divided by the COURS of the row's DEVISE when a rate exists, kept
                ' when there is no rate and DEVISE is the reference currency, and set to 0
                ' otherwise. Shares and targets restart at 0. Example: with COURS 2, a stored 300
                ' becomes 150.
                l_sSQLQuery = "insert into RP_OBJECTIF_JOB_POOL (IDJOB,IDCPTEPOOL,POURCENT,TOTAL_CIBLE,TOTAL_AFFECTE,POURCENT_PREV,TOTAL_CIBLE_PREV,TOTAL_AFFECTE_PREV,DEVISE)" & _
                                " select " & l_iJobId & " as IDJOB, RP_OBJECTIF_JOB_POOL.IDCPTEPOOL, 0 as pourcent, 0 as total_cible, " & _
                                " (Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND RP_OBJECTIF_JOB_POOL.DEVISE = DEVISE_REF_WEB.DEVISE THEN RP_OBJECTIF_JOB_POOL.TOTAL_AFFECTE               " & _
                                "				WHEN COURS_DEVISE_WEB.COURS IS NULL AND RP_OBJECTIF_JOB_POOL.DEVISE <> DEVISE_REF_WEB.DEVISE THEN 0              " & _
                                "				ELSE RP_OBJECTIF_JOB_POOL.TOTAL_AFFECTE / COURS_DEVISE_WEB.COURS              " & _
                                "			END) as total_affecte_conv, " & _
                                " 0 as pourcent_prev, 0 as total_cible_prev, " & _
                                " (Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND RP_OBJECTIF_JOB_POOL.DEVISE = DEVISE_REF_WEB.DEVISE THEN RP_OBJECTIF_JOB_POOL.TOTAL_AFFECTE_PREV               " & _
                                "				WHEN COURS_DEVISE_WEB.COURS IS NULL AND RP_OBJECTIF_JOB_POOL.DEVISE <> DEVISE_REF_WEB.DEVISE THEN 0              " & _
                                "				ELSE RP_OBJECTIF_JOB_POOL.TOTAL_AFFECTE_PREV / COURS_DEVISE_WEB.COURS              " & _
                                "			END) as total_affecte_prev_conv, " & _
                                " DEVISE_REF_WEB.DEVISE " & _
                                " from RP_OBJECTIF_JOB_POOL " & _
                                " left outer join COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = RP_OBJECTIF_JOB_POOL.DEVISE AND COURS_DEVISE_WEB.VPNAME = '" & l_sVPName & "' " & _
                                " left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                " left outer join RP_OBJECTIF_POOL on RP_OBJECTIF_JOB_POOL.IDCPTEPOOL=RP_OBJECTIF_POOL.IDCPTEPOOL  " & _
                                "	where  RP_OBJECTIF_POOL.IDOBJ=" & p_iIDOBJ & " and RP_OBJECTIF_JOB_POOL.IDJOB=" & l_iJobIdAnt
                ' Only accounts that have a row in the base job get a row in the new job, and the
                ' updates below change existing rows only.
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                ' Subtracts from TOTAL_AFFECTE_PREV the converted amounts of transfers recorded
                ' before the base job time whose status is now 13, 10002, 10005 or 10006, with
                ' STATUS_DATE inside the window. The _PREV additions below leave those statuses
                ' out. Example: a carried 500 and one such transfer of 50 in the reference
                ' currency give 450.
                l_sSQLQuery = "update RP_OBJECTIF_JOB_POOL set TOTAL_AFFECTE_PREV = RP_OBJECTIF_JOB_POOL.TOTAL_AFFECTE_PREV- " & _
                                " (" & _
                                "    select case when sum(amount) IS NULL then 0 else sum(amount) end from " & _
                                "    ( " & _
                                "        select IDCPTEPOOL,     " & _
                                "	CASE  " & _
                                "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 = DEVISE_REF_WEB.DEVISE THEN AMOUNT_TOTAL_V1  " & _
                                "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 <> DEVISE_REF_WEB.DEVISE THEN 0  " & _
                                "			ELSE AMOUNT_TOTAL_V1 * COURS_DEVISE_V1.COURS  " & _
                                "		END as amount " & _
                                "		from ( " & _
                                "			select sum(V1.AMOUNT) as AMOUNT_TOTAL_V1, V1.CURRENCY_AMOUNT as CURRENCY_AMOUNT_V1,RP_OBJECTIF_POOL.IDCPTEPOOL from vir v1,RP_OBJECTIF_POOL  " & _
                                " 			left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 1             where(RP_OBJECTIF.IDOBJ = RP_OBJECTIF_POOL.IDOBJ And V1.VIR_TYPE = RP_OBJECTIF.VIR_TYPE)  " & _
                                "			and V1.BANKEMET=RP_OBJECTIF_POOL.BANQUE and ((V1.VIR_TYPE<>6 and V1.PAYEUR=RP_OBJECTIF_POOL.PAYEUR) or (V1.VIR_TYPE=6 and V1.PAYE=RP_OBJECTIF_POOL.PAYEUR)) and V1.ACCT_FROM=RP_OBJECTIF_POOL.CPTE  " & _
                                "			and V1.REC_DATE < " & l_sDateMin & " " & _
                                "			and (V1.STATUS=13 or V1.STATUS=10002 or V1.STATUS=10005 or V1.STATUS=10006) and V1.STATUS_DATE between " & l_sDateMin & " and " & l_sDateMax & " " & _
                                "			and V1.VPNAME = '" & l_sVPName & "'  " & _
                                "			group by RP_OBJECTIF_POOL.PAYEUR,RP_OBJECTIF_POOL.BANQUE,RP_OBJECTIF_POOL.CPTE,RP_OBJECTIF_POOL.IDCPTEPOOL,V1.CURRENCY_AMOUNT  " & _
                                "			) V1  " & _
                                "		LEFT OUTER JOIN COURS_DEVISE_WEB COURS_DEVISE_V1 ON COURS_DEVISE_V1.DEVISE = CURRENCY_AMOUNT_V1 AND COURS_DEVISE_V1.VPNAME = '" & l_sVPName & "' " & _
                                "		left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                "	) R1	     where R1.IDCPTEPOOL=RP_OBJECTIF_JOB_POOL.IDCPTEPOOL " & _
                                " ) where RP_OBJECTIF_JOB_POOL.IDJOB=" & l_iJobId
                ' Runs before the additions, and both steps work on the carried-over value of the
                ' same row.
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            End If

            ' Adds to the carried TOTAL_AFFECTE the converted amounts of matched transfers
            ' recorded in the window whose STATUS equals the matching PROFIL_PAY.FINAL_STATUS.
            ' With a base job the window starts at the base's exact time. Example: a carried 500
            ' plus 120 of new transfers gives 620.
            l_sSQLQuery = "update RP_OBJECTIF_JOB_POOL set TOTAL_AFFECTE = RP_OBJECTIF_JOB_POOL.TOTAL_AFFECTE+ " & _
                                " (" & _
                                "    select case when sum(amount) IS NULL then 0 else sum(amount) end from " & _
                                "    ( " & _
                                "        select IDCPTEPOOL,     " & _
                                "	CASE  " & _
                                "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 = DEVISE_REF_WEB.DEVISE THEN AMOUNT_TOTAL_V1  " & _
                                "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 <> DEVISE_REF_WEB.DEVISE THEN 0  " & _
                                "			ELSE AMOUNT_TOTAL_V1 * COURS_DEVISE_V1.COURS  " & _
                                "		END as amount " & _
                                "		from ( " & _
                                "			select sum(V1.AMOUNT) as AMOUNT_TOTAL_V1, V1.CURRENCY_AMOUNT as CURRENCY_AMOUNT_V1,RP_OBJECTIF_POOL.IDCPTEPOOL from vir v1,RP_OBJECTIF_POOL,PROFIL_PAY " & _
                                " 			left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 1             where(RP_OBJECTIF.IDOBJ = RP_OBJECTIF_POOL.IDOBJ And V1.VIR_TYPE = RP_OBJECTIF.VIR_TYPE)              and V1.VIR_TYPE=PROFIL_PAY.TYPETRANS and V1.VPNAME=PROFIL_PAY.VPNAME and V1.IDCAT=PROFIL_PAY.CATEGORIE and V1.BANKEMET=PROFIL_PAY.CODEAGENCE  " & _
                                "			and V1.BANKEMET=RP_OBJECTIF_POOL.BANQUE and ((V1.VIR_TYPE<>6 and V1.PAYEUR=RP_OBJECTIF_POOL.PAYEUR) or (V1.VIR_TYPE=6 and V1.PAYE=RP_OBJECTIF_POOL.PAYEUR)) and V1.ACCT_FROM=RP_OBJECTIF_POOL.CPTE  " & _
                                "			and V1.REC_DATE between " & l_sDateMin & " and " & l_sDateMax & " " & _
                                "			and V1.VPNAME = '" & l_sVPName & "' and V1.STATUS=PROFIL_PAY.FINAL_STATUS " & _
                                "			group by RP_OBJECTIF_POOL.PAYEUR,RP_OBJECTIF_POOL.BANQUE,RP_OBJECTIF_POOL.CPTE,RP_OBJECTIF_POOL.IDCPTEPOOL,V1.CURRENCY_AMOUNT  " & _
                                "			) V1  " & _
                                "		LEFT OUTER JOIN COURS_DEVISE_WEB COURS_DEVISE_V1 ON COURS_DEVISE_V1.DEVISE = CURRENCY_AMOUNT_V1 AND COURS_DEVISE_V1.VPNAME = '" & l_sVPName & "' " & _
                                "		left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                "	) R1	     where R1.IDCPTEPOOL=RP_OBJECTIF_JOB_POOL.IDCPTEPOOL " & _
                                " ) where RP_OBJECTIF_JOB_POOL.IDJOB=" & l_iJobId
            l_objComm.CommandText = l_sSQLQuery
            l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            ' Adds to TOTAL_AFFECTE_PREV every matched transfer in the window except the four
            ' listed statuses, converted by the same rule.
            l_sSQLQuery = "update RP_OBJECTIF_JOB_POOL set TOTAL_AFFECTE_PREV = RP_OBJECTIF_JOB_POOL.TOTAL_AFFECTE_PREV+ " & _
                                " (" & _
                                "    select case when sum(amount) IS NULL then 0 else sum(amount) end from " & _
                                "    ( " & _
                                "        select IDCPTEPOOL,     " & _
                                "	CASE  " & _
                                "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 = DEVISE_REF_WEB.DEVISE THEN AMOUNT_TOTAL_V1  " & _
                                "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 <> DEVISE_REF_WEB.DEVISE THEN 0  " & _
                                "			ELSE AMOUNT_TOTAL_V1 * COURS_DEVISE_V1.COURS  " & _
                                "		END as amount " & _
                                "		from ( " & _
                                "			select sum(V1.AMOUNT) as AMOUNT_TOTAL_V1, V1.CURRENCY_AMOUNT as CURRENCY_AMOUNT_V1,RP_OBJECTIF_POOL.IDCPTEPOOL from vir v1,RP_OBJECTIF_POOL  " & _
                                " 			left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 1             where(RP_OBJECTIF.IDOBJ = RP_OBJECTIF_POOL.IDOBJ And V1.VIR_TYPE = RP_OBJECTIF.VIR_TYPE)  " & _
                                "			and V1.BANKEMET=RP_OBJECTIF_POOL.BANQUE and ((V1.VIR_TYPE<>6 and V1.PAYEUR=RP_OBJECTIF_POOL.PAYEUR) or (V1.VIR_TYPE=6 and V1.PAYE=RP_OBJECTIF_POOL.PAYEUR)) and V1.ACCT_FROM=RP_OBJECTIF_POOL.CPTE  " & _
                                "			and V1.REC_DATE between " & l_sDateMin & " and " & l_sDateMax & " " & _
                                "			and (V1.STATUS<>13 and V1.STATUS<>10002 and V1.STATUS<>10005 and V1.STATUS<>10006) and V1.VPNAME = '" & l_sVPName & "'  " & _
                                "			group by RP_OBJECTIF_POOL.PAYEUR,RP_OBJECTIF_POOL.BANQUE,RP_OBJECTIF_POOL.CPTE,RP_OBJECTIF_POOL.IDCPTEPOOL,V1.CURRENCY_AMOUNT  " & _
                                "			) V1  " & _
                                "		LEFT OUTER JOIN COURS_DEVISE_WEB COURS_DEVISE_V1 ON COURS_DEVISE_V1.DEVISE = CURRENCY_AMOUNT_V1 AND COURS_DEVISE_V1.VPNAME = '" & l_sVPName & "' " & _
                                "		left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                "	) R1	     where R1.IDCPTEPOOL=RP_OBJECTIF_JOB_POOL.IDCPTEPOOL " & _
                                " ) where RP_OBJECTIF_JOB_POOL.IDJOB=" & l_iJobId
            l_objComm.CommandText = l_sSQLQuery
            l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            ' Shares are recomputed from the updated totals, with the same divide-by-1 guard for
            ' payers whose total is 0.
            l_sSQLQuery = "update RP_OBJECTIF_JOB_POOL " & _
                                " set POURCENT = (TOTAL_AFFECTE/ " & _
                                "		(select T.TA from (select  " & _
                                "			CASE  " & _
                                "				WHEN sum(JP2.TOTAL_AFFECTE) = 0 THEN 1  " & _
                                "				ELSE sum(JP2.TOTAL_AFFECTE)  " & _
                                "			END as TA, " & _
                                "			P2.PAYEUR from RP_OBJECTIF_JOB_POOL JP2,RP_OBJECTIF_POOL P2 where P2.IDCPTEPOOL=JP2.IDCPTEPOOL and JP2.IDJOB=" & l_iJobId & " group by P2.PAYEUR " & _
                                " 		) T, RP_OBJECTIF_POOL P where T.PAYEUR=P.PAYEUR and RP_OBJECTIF_JOB_POOL.IDCPTEPOOL=P.IDCPTEPOOL)) * 100, " & _
                                " 	POURCENT_PREV = (TOTAL_AFFECTE_PREV/ " & _
                                "		(select T.TA from (select  " & _
                                "				CASE  " & _
                                "					WHEN sum(JP2.TOTAL_AFFECTE_PREV) = 0 THEN 1  " & _
                                "					ELSE sum(JP2.TOTAL_AFFECTE_PREV)  " & _
                                "				END as TA, " & _
                                "			P2.PAYEUR from RP_OBJECTIF_JOB_POOL JP2,RP_OBJECTIF_POOL P2 where P2.IDCPTEPOOL=JP2.IDCPTEPOOL and JP2.IDJOB=" & l_iJobId & " group by P2.PAYEUR  " & _
                                "			) T, RP_OBJECTIF_POOL P where T.PAYEUR=P.PAYEUR and RP_OBJECTIF_JOB_POOL.IDCPTEPOOL=P.IDCPTEPOOL)) * 100 " & _
                                "            where RP_OBJECTIF_JOB_POOL.IDJOB = " & l_iJobId
            l_objComm.CommandText = l_sSQLQuery
            l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            ' Targets are the updated payer totals times the configured RP_OBJECTIF_POOL.POURCENT
            ' / 100.
            l_sSQLQuery = "update RP_OBJECTIF_JOB_POOL " & _
                                " set TOTAL_CIBLE = " & _
                                " 	(select (T.TA*P.POURCENT)/100 from  RP_OBJECTIF_POOL P, " & _
                                " 			 (select  sum(JP2.TOTAL_AFFECTE) as TA, P2.PAYEUR " & _
                                "  		     from RP_OBJECTIF_JOB_POOL JP2,RP_OBJECTIF_POOL P2 where P2.IDCPTEPOOL=JP2.IDCPTEPOOL and JP2.IDJOB=" & l_iJobId & " group by P2.PAYEUR ) T " & _
                                " 			where RP_OBJECTIF_JOB_POOL.IDJOB=" & l_iJobId & " and T.PAYEUR=P.PAYEUR and RP_OBJECTIF_JOB_POOL.IDCPTEPOOL=P.IDCPTEPOOL), " & _
                                "	TOTAL_CIBLE_PREV = " & _
                                " 	(select (T.TA*P.POURCENT)/100 from  RP_OBJECTIF_POOL P, " & _
                                " 			 (select  sum(JP2.TOTAL_AFFECTE_PREV) as TA, P2.PAYEUR " & _
                                "  		     from RP_OBJECTIF_JOB_POOL JP2,RP_OBJECTIF_POOL P2 where P2.IDCPTEPOOL=JP2.IDCPTEPOOL and JP2.IDJOB=" & l_iJobId & " group by P2.PAYEUR ) T " & _
                                " 			where RP_OBJECTIF_JOB_POOL.IDJOB=" & l_iJobId & " and T.PAYEUR=P.PAYEUR and RP_OBJECTIF_JOB_POOL.IDCPTEPOOL=P.IDCPTEPOOL) " & _
                                "	where RP_OBJECTIF_JOB_POOL.IDJOB=" & l_iJobId
            l_objComm.CommandText = l_sSQLQuery
            l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            r = Nothing
            l_objDateTimeNow = Nothing
            l_sRand = Nothing

            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            l_sSQLQuery = Nothing

            Return True
        Catch ex As Exception
            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            l_sSQLQuery = Nothing

            r = Nothing
            l_objDateTimeNow = Nothing
            l_sRand = Nothing

            ' Any exception is passed on with code 20000 in front of its message.
            RaiseComException(" [ 20000 ] " & ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Rebuilds one quota objective from scratch. It purges all its jobs, then runs CalculateQuota
    ''' from DATE_INIT to now, all in one transaction. It returns True only after the commit, and
    ''' False for an unknown objective or a failed worker.
    ''' </summary>
    Public Function ImplRunFirstQuota(ByRef p_iIDOBJ As Integer) As Boolean

        Dim l_bRes As Boolean
        Dim l_bResTmp As Boolean
        Dim l_objDateTimeStartCalc As DateTime = New DateTime
        Dim l_objDateTimeConfig As DateTime = New DateTime
        Dim l_objConn As New ADODB.Connection
        Dim l_iTrans As Integer = 0
        Dim l_objComm As New ADODB.Command
        Dim l_objRS As ADODB.Recordset = Nothing
        Dim l_sSQLQuery As String

        l_bRes = True
        l_bResTmp = False

        Try
            'ouverture base transaction
            InitCommand(l_objComm, True)
            l_objConn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            If Dsn_FiType = 1 Then
                l_objConn.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_objConn.Open(Dsn_Fi)
            'init connection
            InitConnection(l_objConn)
            l_objComm.ActiveConnection = l_objConn
            l_iTrans = l_objConn.BeginTrans()

            l_objDateTimeStartCalc = DateTime.Now

            l_sSQLQuery = "select DATE_INIT from RP_OBJECTIF where IDOBJ=" & p_iIDOBJ
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute
            ' An unknown objective closes the connection and returns False with nothing written.
            If l_objRS.EOF Then
                l_objConn.Close()
                l_objRS = Nothing
                Exit Function
            End If

            l_objDateTimeConfig = CDate(l_objRS.Fields("DATE_INIT").Value)

            l_objRS.Close()
            l_objRS = Nothing

            'purge all the object calulation
            l_sSQLQuery = "delete RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ
            ' The purge runs inside the transaction, so it is undone if CalculateQuota fails.
            ' Afterwards the new job is the objective's only one.
            l_objComm.CommandText = l_sSQLQuery
            l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            ' p_bDelete True repeats today's delete, which has no effect after the full purge.
            l_bRes = CalculateQuota(l_objConn, p_iIDOBJ, l_objDateTimeConfig, l_objDateTimeStartCalc, True)
            If l_bRes Then
                l_objConn.CommitTrans()
                l_bResTmp = True
            Else
                l_objConn.RollbackTrans()
            End If
            l_objDateTimeConfig = Nothing
            l_objDateTimeStartCalc = Nothing
            l_objConn.Close()

            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            If Not l_objConn Is Nothing Then
                l_objConn = Nothing
            End If
            l_sSQLQuery = Nothing

            Return l_bResTmp
        Catch ex As Exception
            l_objDateTimeConfig = Nothing
            l_objDateTimeStartCalc = Nothing
            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            FreeDbContext(, , l_objConn, l_iTrans)
            If Not l_objConn Is Nothing Then
                l_objConn = Nothing
            End If
            l_sSQLQuery = Nothing

            ' Errors are passed on with code 21001.
            RaiseComException(" [ 21001 ] " & ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Runs one quota objective incrementally through CalculateQuotaIntermedaire with p_bDelete
    ''' True. It commits when the worker returns True and rolls back otherwise.
    ''' </summary>
    Public Function ImplRunQuota(ByRef p_iIDOBJ As Integer) As Boolean

        Dim l_bRes As Boolean
        Dim l_objDateTimeStartCalc As DateTime = New DateTime
        Dim l_objDateTimeConfig As DateTime = New DateTime
        Dim l_objConn As New ADODB.Connection
        Dim l_iTrans As Integer = 0
        Dim l_objComm As New ADODB.Command
        Dim l_objRS As ADODB.Recordset = Nothing
        Dim l_sSQLQuery As String

        l_bRes = True

        Try

            'ouverture base transaction
            InitCommand(l_objComm, True)
            l_objConn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            If Dsn_FiType = 1 Then
                l_objConn.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_objConn.Open(Dsn_Fi)
            'init connection
            InitConnection(l_objConn)

            l_objComm.ActiveConnection = l_objConn
            l_iTrans = l_objConn.BeginTrans()

            ' End of the window, taken after BeginTrans; the worker also uses it to clamp each
            ' horizon's end.
            l_objDateTimeStartCalc = DateTime.Now

            l_sSQLQuery = "select DATE_INIT from RP_OBJECTIF where IDOBJ=" & p_iIDOBJ
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute
            ' An unknown objective returns False before either CommitTrans or RollbackTrans.
            If l_objRS.EOF Then
                l_objConn.Close()
                l_objConn = Nothing
                Exit Function
            End If

            l_objDateTimeConfig = CDate(l_objRS.Fields("DATE_INIT").Value)

            l_objRS.Close()
            l_objRS = Nothing

            ' The ByRef start date may come back holding the base job date; it is not used
            ' afterwards.
            l_bRes = CalculateQuotaIntermedaire(l_objConn, p_iIDOBJ, l_objDateTimeConfig, l_objDateTimeStartCalc, True)
            If l_bRes Then
                l_objConn.CommitTrans()
            Else
                l_objConn.RollbackTrans()
            End If

            l_objConn.Close()

            l_objDateTimeConfig = Nothing
            l_objDateTimeStartCalc = Nothing

            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            If Not l_objConn Is Nothing Then
                l_objConn = Nothing
            End If
            l_sSQLQuery = Nothing

            Return l_bRes
        Catch ex As Exception
            l_objDateTimeConfig = Nothing
            l_objDateTimeStartCalc = Nothing
            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            FreeDbContext(, , l_objConn, l_iTrans)
            If Not l_objConn Is Nothing Then
                l_objConn = Nothing
            End If
            l_sSQLQuery = Nothing

            ' Errors are passed on with code 21002.
            RaiseComException(" [ 21002 ] " & ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Incremental quota run over every quota objective (OBJ_TYPE 2) in one transaction, and a
    ''' single failure rolls back the whole run.
    ''' </summary>
    Public Function ImplRunAllQuotas() As Boolean

        Dim l_bRes As Boolean
        Dim l_bResTmp As Boolean
        Dim l_objDateTimeStartCalc As DateTime = New DateTime
        Dim l_objDateTimeConfig As DateTime = New DateTime
        Dim l_objConn As New ADODB.Connection
        Dim l_iTrans As Integer = 0
        Dim l_objComm As New ADODB.Command
        Dim l_objRS As ADODB.Recordset = Nothing
        Dim l_iIDOBJ As Integer
        Dim l_sSQLQuery As String

        l_bRes = True
        l_bResTmp = True

        ' Every quota objective in this run shares this end time.
        l_objDateTimeStartCalc = DateTime.Now

        Try

            'ouverture base transaction
            InitCommand(l_objComm, True)
            l_objConn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            If Dsn_FiType = 1 Then
                l_objConn.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_objConn.Open(Dsn_Fi)
            'init connection
            InitConnection(l_objConn)
            l_iTrans = l_objConn.BeginTrans()
            l_objComm.ActiveConnection = l_objConn

            ' Only quota objectives are selected; DATE_INIT is each one's start when it has no
            ' base job.
            l_sSQLQuery = "select IDOBJ,DATE_INIT from RP_OBJECTIF where OBJ_TYPE=2"
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute()
            If Not l_objRS.EOF Then
                While Not l_objRS.EOF

                    l_iIDOBJ = CInt(l_objRS.Fields("IDOBJ").Value)

                    'read laste date int process and calculate
                    l_objDateTimeConfig = CDate(l_objRS.Fields("DATE_INIT").Value)


                    ' With p_bDelete False, earlier jobs from today are kept, so repeated runs on
                    ' one day add jobs rather than replacing them.
                    l_bResTmp = CalculateQuotaIntermedaire(l_objConn, l_iIDOBJ, l_objDateTimeConfig, l_objDateTimeStartCalc, False)
                    If Not l_bResTmp Then
                        l_bRes = False
                        Exit While
                    End If
                    l_objRS.MoveNext()
                End While
            End If

            l_objRS.Close()
            l_objRS = Nothing

            If l_bRes Then
                l_objConn.CommitTrans()
            Else
                l_objConn.RollbackTrans()
            End If

            l_objConn.Close()

            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            If Not l_objConn Is Nothing Then
                l_objConn = Nothing
            End If
            l_sSQLQuery = Nothing

            Return l_bRes
        Catch ex As Exception
            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            FreeDbContext(, , l_objConn, l_iTrans)
            If Not l_objConn Is Nothing Then
                l_objConn = Nothing
            End If
            l_sSQLQuery = Nothing

            ' Errors are passed on with code 21003.
            RaiseComException(" [ 21003 ] " & ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Builds one quota job. With MANUAL_INIT 0, each quota row gets a value for its HORIZON period
    ''' around the run time, clamped to the given dates. Rows with EXPRESSION 0 get a transfer count
    ''' and rows with EXPRESSION 1 a converted amount sum, each in a final form and a _PREV form.
    ''' Otherwise the rows are seeded from INITIAL_QUOTA in a FLAG 1 job.
    ''' </summary>
    Public Function CalculateQuota(ByRef p_objConn As ADODB.Connection, ByRef p_iIDOBJ As Integer, ByRef p_objDateTimeDebut As DateTime, ByRef p_objDateTimeFin As DateTime, ByVal p_bDelete As Boolean) As Boolean

        Dim l_objDateTimeNow As DateTime = New DateTime
        Dim l_objRS As ADODB.Recordset = Nothing
        Dim l_objComm As ADODB.Command = New ADODB.Command
        Dim r As System.Random = New Random
        Dim l_iRand As Integer
        Dim l_iJobId As Integer
        Dim l_sRand As String = Nothing
        Dim l_sSQLQuery As String
        Dim l_sDate As String
        Dim l_sDateFrom As String
        Dim l_sDateTo As String
        Dim l_sDateMin As String
        Dim l_sDateMax As String
        Dim l_sVPName As String
        Dim l_iManulInit As Integer
        Dim l_sCurrencyAmount As String
        Dim l_iConversionFlag As Integer
        Dim l_objDateMIn As New DateTime
        Dim l_objDateMax As New DateTime
        Dim l_sDateMin2 As String
        Dim l_sDateMax2 As String
        Dim iImode As Integer

        Try

            ' Uses the same random job tag as the pool workers.
            l_iRand = r.Next(r.GetHashCode() And Integer.MaxValue)
            l_sRand = l_iRand.ToString()
            l_objDateTimeNow = DateTime.Now

            l_sDate = l_objDateTimeNow.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
            l_sDateFrom = l_objDateTimeNow.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", DateTimeFormatInfo.InvariantInfo)
            l_sDateTo = l_objDateTimeNow.ToString("{\t\s \'yyyy-MM-dd 23:59:59\'}", DateTimeFormatInfo.InvariantInfo)
            ' In this method, l_sDateMin and l_sDateMax bound only the currency check. The horizon
            ' updates use their own bounds, computed in the loop.
            l_sDateMin = p_objDateTimeDebut.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", DateTimeFormatInfo.InvariantInfo)
            l_sDateMax = p_objDateTimeFin.ToString("{\t\s \'yyyy-MM-dd 23:59:59\'}", DateTimeFormatInfo.InvariantInfo)


            l_objComm.ActiveConnection = p_objConn

            l_sSQLQuery = "select VPNAME,MANUAL_INIT from RP_OBJECTIF where IDOBJ=" & p_iIDOBJ
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute
            If l_objRS.EOF Then
                l_objRS.Close()
                l_objRS = Nothing
                RaiseComException(" [ 21001 ] No Objectif found ! ")
            End If
            ' Single quotes are doubled for the SQL literals below.
            l_sVPName = CStr(l_objRS.Fields("VPNAME").Value).Replace("'", "''")
            l_iManulInit = CInt(l_objRS.Fields("MANUAL_INIT").Value)
            l_objRS.Close()
            l_objRS = Nothing


            'check vp deivise exist
            l_sSQLQuery = "select DEVISE from DEVISE_REF_WEB where VPNAME='" & l_sVPName & "'"
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute
            ' A missing reference currency stops the run with code 21001.
            If l_objRS.EOF Then
                l_objRS.Close()
                l_objRS = Nothing
                RaiseComException(" [ 21001 ] No reference devise ! ")
            End If
            l_objRS.Close()
            l_objRS = Nothing

            ' With MANUAL_INIT 0, values are computed from transfers; any other value seeds them
            ' from INITIAL_QUOTA in the Else branch.
            If l_iManulInit = 0 Then

                'check all vir devise exist in current devise
                l_sSQLQuery = "select CURRENCY_AMOUNT," & _
                                "	(Case " & _
                                "		WHEN COURS_DEVISE_WEB.COURS IS NULL AND V2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN 2 " & _
                                "		WHEN COURS_DEVISE_WEB.COURS IS NULL AND V2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0      ELSE 1 " & _
                                "	END) as CONV " & _
                                " from ( " & _
                                "   select VIR.CURRENCY_AMOUNT  " & _
                                "   from VIR, RP_OBJECTIF_QUOTA  " & _
                                "   left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 2  " & _
                                "   where RP_OBJECTIF.IDOBJ = RP_OBJECTIF_QUOTA.IDOBJ And VIR.VIR_TYPE = RP_OBJECTIF.VIR_TYPE  " & _
                                "   and (VIR.STATUS<>13 and VIR.STATUS<>10002 and VIR.STATUS<>10005 and VIR.STATUS<>10006)  " & _
                                "   and VIR.BANKEMET=RP_OBJECTIF_QUOTA.BANQUE and ((VIR.VIR_TYPE<>6 and VIR.PAYEUR=RP_OBJECTIF_QUOTA.PAYEUR) or (VIR.VIR_TYPE=6 and VIR.PAYE=RP_OBJECTIF_QUOTA.PAYEUR)) and VIR.ACCT_FROM=RP_OBJECTIF_QUOTA.CPTE  " & _
                                "  and VIR.REC_DATE between " & l_sDateMin & " and " & l_sDateMax & "  and VIR.VPNAME = '" & l_sVPName & "'  " & _
                                "  group by VIR.CURRENCY_AMOUNT " & _
                                " ) V2 " & _
                                " LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = V2.CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = '" & l_sVPName & "' " & _
                                " left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "'"
                ' Same CONV classification as for pools, but over transfers matched to
                ' RP_OBJECTIF_QUOTA accounts, excluding the four listed statuses.
                l_objComm.CommandText = l_sSQLQuery
                l_objRS = l_objComm.Execute

                l_sCurrencyAmount = ""
                While Not l_objRS.EOF
                    l_iConversionFlag = CInt(l_objRS.Fields("CONV").Value)
                    If l_iConversionFlag = 0 Then
                        If l_sCurrencyAmount <> "" Then
                            l_sCurrencyAmount = l_sCurrencyAmount & ", "
                        End If
                        l_sCurrencyAmount = l_sCurrencyAmount & CStr(l_objRS.Fields("CURRENCY_AMOUNT").Value)
                    End If
                    l_objRS.MoveNext()
                End While

                l_objRS.Close()
                l_objRS = Nothing

                ' Any currency without a rate stops the run before the job is written.
                If l_sCurrencyAmount <> "" Then
                    RaiseComException(" [ 21001 ] Missing devise conversion for " & l_sCurrencyAmount & " !")
                End If

                ' With p_bDelete, today's jobs of the objective are removed so that a rerun
                ' replaces them.
                If p_bDelete Then
                    l_sSQLQuery = "delete from RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ & " and DATE_JOB between " & l_sDateFrom & " and " & l_sDateTo

                    l_objComm.CommandText = l_sSQLQuery
                    l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                End If

                l_sSQLQuery = "insert into RP_OBJECTIF_JOB (IDOBJ,DATE_JOB,FLAG,RANDOM) values (" & p_iIDOBJ & "," & l_sDate & ",0," & l_sRand & ")"
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute()

                ' The generated IDJOB is read back by objective, random tag and timestamp.
                l_sSQLQuery = "select IDJOB from RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ & " and RANDOM=" & l_sRand & " and DATE_JOB=" & l_sDate & " order by DATE_JOB desc"
                l_objComm.CommandText = l_sSQLQuery
                l_objRS = l_objComm.Execute()
                If l_objRS.EOF Then
                    RaiseComException(" [ 21001 ] No job create ?!")
                    Exit Function
                End If
                l_iJobId = CInt(l_objRS.Fields("IDJOB").Value)
                l_objRS.Close()
                l_objRS = Nothing

                ' Creates one row per quota account, with QUOTA and QUOTA_PREV at 0 and DEVISE set
                ' to the reference currency. A row whose HORIZON is not 1 to 5 is never updated by
                ' the loop and keeps 0.
                l_sSQLQuery = "insert into RP_OBJECTIF_JOB_QUOTA (IDJOB,IDCPTEQUOTA,QUOTA,QUOTA_PREV,DEVISE)" & _
                                " select " & l_iJobId & " as IDJOB, RP_OBJECTIF_QUOTA.IDCPTEQUOTA, 0 as quota, 0 as quota_prev, DEVISE_REF_WEB.DEVISE " & _
                                " from RP_OBJECTIF_QUOTA " & _
                                " left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                "	where RP_OBJECTIF_QUOTA.IDOBJ=" & p_iIDOBJ
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                ' Horizon codes 1 to 5 stand for the calendar year, half-year, quarter, month and
                ' day containing the run time. Each pass updates only the rows whose HORIZON
                ' equals the code.
                For iImode = 1 To 5

                    If iImode = 1 Then
                        l_objDateMIn = New DateTime(l_objDateTimeNow.Year, 1, 1)
                        l_objDateMax = New DateTime(l_objDateTimeNow.Year, 12, DateTime.DaysInMonth(l_objDateTimeNow.Year, 12))
                    ElseIf iImode = 2 Then
                        ' Example: a run in month 8 gives the half-year months 7 to 12.
                        If l_objDateTimeNow.Month <= 6 Then
                            l_objDateMIn = New DateTime(l_objDateTimeNow.Year, 1, 1)
                            l_objDateMax = New DateTime(l_objDateTimeNow.Year, 6, DateTime.DaysInMonth(l_objDateTimeNow.Year, 6))
                        Else
                            l_objDateMIn = New DateTime(l_objDateTimeNow.Year, 7, 1)
                            l_objDateMax = New DateTime(l_objDateTimeNow.Year, 12, DateTime.DaysInMonth(l_objDateTimeNow.Year, 12))
                        End If
                    ElseIf iImode = 3 Then
                        ' Example: a run in month 8 falls in the third branch, giving months 7 to
                        ' 9 as the quarter.
                        If l_objDateTimeNow.Month >= 1 And l_objDateTimeNow.Month <= 3 Then
                            l_objDateMIn = New DateTime(l_objDateTimeNow.Year, 1, 1)
                            l_objDateMax = New DateTime(l_objDateTimeNow.Year, 3, DateTime.DaysInMonth(l_objDateTimeNow.Year, 3))
                        ElseIf l_objDateTimeNow.Month >= 4 And l_objDateTimeNow.Month <= 6 Then
                            l_objDateMIn = New DateTime(l_objDateTimeNow.Year, 4, 1)
                            l_objDateMax = New DateTime(l_objDateTimeNow.Year, 6, DateTime.DaysInMonth(l_objDateTimeNow.Year, 6))
                        ElseIf l_objDateTimeNow.Month >= 7 And l_objDateTimeNow.Month <= 9 Then
                            l_objDateMIn = New DateTime(l_objDateTimeNow.Year, 7, 1)
                            l_objDateMax = New DateTime(l_objDateTimeNow.Year, 9, DateTime.DaysInMonth(l_objDateTimeNow.Year, 9))
                        Else
                            l_objDateMIn = New DateTime(l_objDateTimeNow.Year, 10, 1)
                            l_objDateMax = New DateTime(l_objDateTimeNow.Year, 12, DateTime.DaysInMonth(l_objDateTimeNow.Year, 12))
                        End If
                    ElseIf iImode = 4 Then
                        ' DaysInMonth gives the real last day of the month, 28 or 29 for February.
                        l_objDateMIn = New DateTime(l_objDateTimeNow.Year, l_objDateTimeNow.Month, 1)
                        l_objDateMax = New DateTime(l_objDateTimeNow.Year, l_objDateTimeNow.Month, DateTime.DaysInMonth(l_objDateTimeNow.Year, l_objDateTimeNow.Month))
                    Else
                        l_objDateMIn = New DateTime(l_objDateTimeNow.Year, l_objDateTimeNow.Month, l_objDateTimeNow.Day, 0, 0, 0)
                        l_objDateMax = New DateTime(l_objDateTimeNow.Year, l_objDateTimeNow.Month, l_objDateTimeNow.Day, 23, 59, 59)
                    End If

                    ' A horizon start earlier than p_objDateTimeDebut moves up to it, and an end
                    ' later than p_objDateTimeFin moves back to it. Example: with DATE_INIT in
                    ' month 8 and a run in month 9, the year horizon counts only from DATE_INIT
                    ' on.
                    If DateTime.Compare(l_objDateMIn, p_objDateTimeDebut) < 0 Then
                        l_objDateMIn = p_objDateTimeDebut
                    End If

                    If DateTime.Compare(l_objDateMax, p_objDateTimeFin) > 0 Then
                        l_objDateMax = p_objDateTimeFin
                    End If

                    ' Formatting keeps only the day: the window runs from 00:00:00 on the clamped
                    ' start day to 23:59:59 on the clamped end day. Clamping the end to a run time
                    ' earlier today therefore changes nothing.
                    l_sDateMin2 = l_objDateMIn.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", DateTimeFormatInfo.InvariantInfo)
                    l_sDateMax2 = l_objDateMax.ToString("{\t\s \'yyyy-MM-dd 23:59:59\'}", DateTimeFormatInfo.InvariantInfo)

                    ' For EXPRESSION 0, sets QUOTA to the number of matched transfers in the
                    ' horizon whose STATUS equals the matching PROFIL_PAY.FINAL_STATUS. The
                    ' subquery is correlated on IDCPTEQUOTA, so each row gets its own count, and 0
                    ' when nothing matches.
                    l_sSQLQuery = "update RP_OBJECTIF_JOB_QUOTA set QUOTA = " & _
                                        " (" & _
                                        "        select count(*) from vir v1,RP_OBJECTIF_QUOTA,PROFIL_PAY  " & _
                                        "			left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 2             where (RP_OBJECTIF.IDOBJ = RP_OBJECTIF_QUOTA.IDOBJ And V1.VIR_TYPE = RP_OBJECTIF.VIR_TYPE and RP_OBJECTIF_QUOTA.IDCPTEQUOTA=RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA)              and V1.VIR_TYPE=PROFIL_PAY.TYPETRANS and V1.VPNAME=PROFIL_PAY.VPNAME and V1.IDCAT=PROFIL_PAY.CATEGORIE and V1.BANKEMET=PROFIL_PAY.CODEAGENCE  " & _
                                        "			and V1.BANKEMET=RP_OBJECTIF_QUOTA.BANQUE and ((V1.VIR_TYPE<>6 and V1.PAYEUR=RP_OBJECTIF_QUOTA.PAYEUR) or (V1.VIR_TYPE=6 and V1.PAYE=RP_OBJECTIF_QUOTA.PAYEUR)) and V1.ACCT_FROM=RP_OBJECTIF_QUOTA.CPTE  " & _
                                        "			and V1.REC_DATE between " & l_sDateMin2 & " and " & l_sDateMax2 & " " & _
                                        "			and V1.VPNAME = '" & l_sVPName & "' and V1.STATUS=PROFIL_PAY.FINAL_STATUS " & _
                                        " ) where RP_OBJECTIF_JOB_QUOTA.IDJOB=" & l_iJobId & " and RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA in (select IDCPTEQUOTA from RP_OBJECTIF_QUOTA where EXPRESSION=0 and IDOBJ=" & p_iIDOBJ & " and HORIZON=" & iImode & ")"
                    l_objComm.CommandText = l_sSQLQuery
                    l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                    ' For EXPRESSION 0, sets QUOTA_PREV to the number of matched transfers in the
                    ' horizon, with no PROFIL_PAY condition and excluding statuses 13, 10002,
                    ' 10005 and 10006.
                    l_sSQLQuery = "update RP_OBJECTIF_JOB_QUOTA set QUOTA_PREV = " & _
                                        " (" & _
                                        "        select count(*) from vir v1,RP_OBJECTIF_QUOTA  " & _
                                        "			left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 2             where (RP_OBJECTIF.IDOBJ = RP_OBJECTIF_QUOTA.IDOBJ And V1.VIR_TYPE = RP_OBJECTIF.VIR_TYPE and RP_OBJECTIF_QUOTA.IDCPTEQUOTA=RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA)  " & _
                                        "			and V1.BANKEMET=RP_OBJECTIF_QUOTA.BANQUE and ((V1.VIR_TYPE<>6 and V1.PAYEUR=RP_OBJECTIF_QUOTA.PAYEUR) or (V1.VIR_TYPE=6 and V1.PAYE=RP_OBJECTIF_QUOTA.PAYEUR)) and V1.ACCT_FROM=RP_OBJECTIF_QUOTA.CPTE  " & _
                                        "			and V1.REC_DATE between " & l_sDateMin2 & " and " & l_sDateMax2 & " " & _
                                        "			and V1.VPNAME = '" & l_sVPName & "' and (V1.STATUS<>13 and V1.STATUS<>10002 and V1.STATUS<>10005 and V1.STATUS<>10006) " & _
                                        " ) where RP_OBJECTIF_JOB_QUOTA.IDJOB=" & l_iJobId & " and RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA in (select IDCPTEQUOTA from RP_OBJECTIF_QUOTA where EXPRESSION=0 and IDOBJ=" & p_iIDOBJ & " and HORIZON=" & iImode & ")"
                    l_objComm.CommandText = l_sSQLQuery
                    l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                    ' For EXPRESSION 1, sets QUOTA to the sum of final-status amounts, converted
                    ' per currency as in the pool totals, with NULL turned into 0.
                    l_sSQLQuery = "update RP_OBJECTIF_JOB_QUOTA set QUOTA = " & _
                                        " (" & _
                                        "    select case when sum(amount) IS NULL then 0 else sum(amount) end from " & _
                                        "    ( " & _
                                        "        select IDCPTEQUOTA,     " & _
                                        "	CASE  " & _
                                        "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 = DEVISE_REF_WEB.DEVISE THEN AMOUNT_TOTAL_V1  " & _
                                        "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 <> DEVISE_REF_WEB.DEVISE THEN 0  " & _
                                        "			ELSE AMOUNT_TOTAL_V1 * COURS_DEVISE_V1.COURS  " & _
                                        "		END as amount " & _
                                        "		from ( " & _
                                        "			select sum(V1.AMOUNT) as AMOUNT_TOTAL_V1, V1.CURRENCY_AMOUNT as CURRENCY_AMOUNT_V1,RP_OBJECTIF_QUOTA.IDCPTEQUOTA from vir v1,RP_OBJECTIF_QUOTA,PROFIL_PAY " & _
                                        " 			left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 2             where (RP_OBJECTIF.IDOBJ = RP_OBJECTIF_QUOTA.IDOBJ And V1.VIR_TYPE = RP_OBJECTIF.VIR_TYPE)              and V1.VIR_TYPE=PROFIL_PAY.TYPETRANS and V1.VPNAME=PROFIL_PAY.VPNAME and V1.IDCAT=PROFIL_PAY.CATEGORIE and V1.BANKEMET=PROFIL_PAY.CODEAGENCE  " & _
                                        "			and V1.BANKEMET=RP_OBJECTIF_QUOTA.BANQUE and ((V1.VIR_TYPE<>6 and V1.PAYEUR=RP_OBJECTIF_QUOTA.PAYEUR) or (V1.VIR_TYPE=6 and V1.PAYE=RP_OBJECTIF_QUOTA.PAYEUR)) and V1.ACCT_FROM=RP_OBJECTIF_QUOTA.CPTE  " & _
                                        "			and V1.REC_DATE between " & l_sDateMin2 & " and " & l_sDateMax2 & " " & _
                                        "			and V1.VPNAME = '" & l_sVPName & "' and V1.STATUS=PROFIL_PAY.FINAL_STATUS " & _
                                        "			group by RP_OBJECTIF_QUOTA.PAYEUR,RP_OBJECTIF_QUOTA.BANQUE,RP_OBJECTIF_QUOTA.CPTE,RP_OBJECTIF_QUOTA.IDCPTEQUOTA,V1.CURRENCY_AMOUNT  " & _
                                        "			) V1  " & _
                                        "		LEFT OUTER JOIN COURS_DEVISE_WEB COURS_DEVISE_V1 ON COURS_DEVISE_V1.DEVISE = CURRENCY_AMOUNT_V1 AND COURS_DEVISE_V1.VPNAME = '" & l_sVPName & "' " & _
                                        "		left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                        "	) R1	     where R1.IDCPTEQUOTA=RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA " & _
                                        " ) where RP_OBJECTIF_JOB_QUOTA.IDJOB=" & l_iJobId & " and RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA in (select IDCPTEQUOTA from RP_OBJECTIF_QUOTA where EXPRESSION=1 and IDOBJ=" & p_iIDOBJ & " and HORIZON=" & iImode & ")"
                    l_objComm.CommandText = l_sSQLQuery
                    l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                    ' For EXPRESSION 1, sets QUOTA_PREV to the converted sum of every matched
                    ' transfer except the four listed statuses.
                    l_sSQLQuery = "update RP_OBJECTIF_JOB_QUOTA set QUOTA_PREV = " & _
                                        " (" & _
                                        "    select case when sum(amount) IS NULL then 0 else sum(amount) end from " & _
                                        "    ( " & _
                                        "        select IDCPTEQUOTA,     " & _
                                        "	CASE  " & _
                                        "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 = DEVISE_REF_WEB.DEVISE THEN AMOUNT_TOTAL_V1  " & _
                                        "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 <> DEVISE_REF_WEB.DEVISE THEN 0  " & _
                                        "			ELSE AMOUNT_TOTAL_V1 * COURS_DEVISE_V1.COURS  " & _
                                        "		END as amount " & _
                                        "		from ( " & _
                                        "			select sum(V1.AMOUNT) as AMOUNT_TOTAL_V1, V1.CURRENCY_AMOUNT as CURRENCY_AMOUNT_V1,RP_OBJECTIF_QUOTA.IDCPTEQUOTA from vir v1,RP_OBJECTIF_QUOTA  " & _
                                        " 			left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 2             where (RP_OBJECTIF.IDOBJ = RP_OBJECTIF_QUOTA.IDOBJ And V1.VIR_TYPE = RP_OBJECTIF.VIR_TYPE)              and (V1.STATUS<>13 and V1.STATUS<>10002 and V1.STATUS<>10005 and V1.STATUS<>10006)  " & _
                                        "			and V1.BANKEMET=RP_OBJECTIF_QUOTA.BANQUE and ((V1.VIR_TYPE<>6 and V1.PAYEUR=RP_OBJECTIF_QUOTA.PAYEUR) or (V1.VIR_TYPE=6 and V1.PAYE=RP_OBJECTIF_QUOTA.PAYEUR)) and V1.ACCT_FROM=RP_OBJECTIF_QUOTA.CPTE  " & _
                                        "			and V1.REC_DATE between " & l_sDateMin2 & " and " & l_sDateMax2 & " " & _
                                        "			and V1.VPNAME = '" & l_sVPName & "'  " & _
                                        "			group by RP_OBJECTIF_QUOTA.PAYEUR,RP_OBJECTIF_QUOTA.BANQUE,RP_OBJECTIF_QUOTA.CPTE,RP_OBJECTIF_QUOTA.IDCPTEQUOTA,V1.CURRENCY_AMOUNT  " & _
                                        "			) V1  " & _
                                        "		LEFT OUTER JOIN COURS_DEVISE_WEB COURS_DEVISE_V1 ON COURS_DEVISE_V1.DEVISE = CURRENCY_AMOUNT_V1 AND COURS_DEVISE_V1.VPNAME = '" & l_sVPName & "' " & _
                                        "		left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                        "	) R1	     where R1.IDCPTEQUOTA=RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA " & _
                                        " ) where RP_OBJECTIF_JOB_QUOTA.IDJOB=" & l_iJobId & " and RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA in (select IDCPTEQUOTA from RP_OBJECTIF_QUOTA where EXPRESSION=1 and IDOBJ=" & p_iIDOBJ & " and HORIZON=" & iImode & ")"
                    l_objComm.CommandText = l_sSQLQuery
                    l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                Next

            Else

                ' The seeded path applies the same same-day replacement of jobs.
                If p_bDelete Then
                    l_sSQLQuery = "delete from RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ & " and DATE_JOB between " & l_sDateFrom & " and " & l_sDateTo

                    l_objComm.CommandText = l_sSQLQuery
                    l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                End If

                ' FLAG 1 marks a seeded job, which CalculateQuotaIntermedaire then leaves
                ' untouched for the rest of the day.
                l_sSQLQuery = "insert into RP_OBJECTIF_JOB (IDOBJ,DATE_JOB,FLAG,RANDOM) values (" & p_iIDOBJ & "," & l_sDate & ",1," & l_sRand & ")"
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute()

                l_sSQLQuery = "select IDJOB from RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ & " and RANDOM=" & l_sRand & " and DATE_JOB=" & l_sDate & " order by DATE_JOB desc"
                l_objComm.CommandText = l_sSQLQuery
                l_objRS = l_objComm.Execute()
                If l_objRS.EOF Then
                    RaiseComException(" [ 21001 ] No job create ?!")
                    Exit Function
                End If
                l_iJobId = CInt(l_objRS.Fields("IDJOB").Value)
                l_objRS.Close()
                l_objRS = Nothing

                ' Both values start at the INITIAL_QUOTA of each quota account; no transfer is
                ' read and no horizon is applied.
                l_sSQLQuery = "insert into RP_OBJECTIF_JOB_QUOTA (IDJOB,IDCPTEQUOTA,QUOTA,QUOTA_PREV,DEVISE)" & _
                                " select " & l_iJobId & " as IDJOB, RP_OBJECTIF_QUOTA.IDCPTEQUOTA, RP_OBJECTIF_QUOTA.INITIAL_QUOTA as quota, RP_OBJECTIF_QUOTA.INITIAL_QUOTA as quota_prev, DEVISE_REF_WEB.DEVISE " & _
                                " from RP_OBJECTIF_QUOTA " & _
                                " left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                "	where RP_OBJECTIF_QUOTA.IDOBJ=" & p_iIDOBJ
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)


            End If

            r = Nothing
            l_objDateTimeNow = Nothing
            l_sRand = Nothing

            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            l_sSQLQuery = Nothing

            Return True
        Catch ex As Exception
            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            l_sSQLQuery = Nothing

            r = Nothing
            l_objDateTimeNow = Nothing
            l_sRand = Nothing

            ' Any exception is passed on with code 21000 in front of its message.
            RaiseComException(" [ 21000 ] " & ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Incremental quota calculation. The latest job before today is the base: its counts are
    ''' copied unchanged and its amounts converted. Each horizon then adds transfers from the later
    ''' of the horizon start and the base job date. p_objDateTimeDebut is ByRef and receives the
    ''' base job date. A horizon whose period began after the base job starts again from 0.
    ''' </summary>
    Public Function CalculateQuotaIntermedaire(ByRef p_objConn As ADODB.Connection, ByRef p_iIDOBJ As Integer, ByRef p_objDateTimeDebut As DateTime, ByRef p_objDateTimeFin As DateTime, ByVal p_bDelete As Boolean) As Boolean

        Dim l_objDateTimeNow As DateTime = New DateTime
        Dim l_objRS As ADODB.Recordset = Nothing
        Dim l_objComm As ADODB.Command = New ADODB.Command
        Dim r As System.Random = New Random
        Dim l_iRand As Integer
        Dim l_iJobId As Integer
        Dim l_iJobIdAnt As Integer
        Dim l_sRand As String = Nothing
        Dim l_sSQLQuery As String
        Dim l_sDate As String
        Dim l_sDateFrom As String
        Dim l_sDateTo As String
        Dim l_sDateMin As String
        Dim l_sDateMax As String
        Dim l_sVPName As String
        Dim l_sCurrencyAmount As String
        Dim l_iConversionFlag As Integer
        Dim l_objDateMIn As New DateTime
        Dim l_objDateMax As New DateTime
        Dim l_sDateMin2 As String
        Dim l_sDateMax2 As String
        Dim iImode As Integer

        Try

            ' 0 means that no base job was found; it decides both how rows are created and whether
            ' the subtraction and reset steps run.
            l_iJobIdAnt = 0

            l_iRand = r.Next(r.GetHashCode() And Integer.MaxValue)
            l_sRand = l_iRand.ToString()
            ' The run time fixes the job timestamp, the bounds of today and every horizon period
            ' in the loop.
            l_objDateTimeNow = DateTime.Now

            l_sDate = l_objDateTimeNow.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
            l_sDateFrom = l_objDateTimeNow.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", DateTimeFormatInfo.InvariantInfo)
            l_sDateTo = l_objDateTimeNow.ToString("{\t\s \'yyyy-MM-dd 23:59:59\'}", DateTimeFormatInfo.InvariantInfo)

            l_objComm.ActiveConnection = p_objConn

            ' The incremental quota path has no MANUAL_INIT branch, so only VPNAME is read.
            l_sSQLQuery = "select VPNAME from RP_OBJECTIF where IDOBJ=" & p_iIDOBJ
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute
            If l_objRS.EOF Then
                l_objRS.Close()
                l_objRS = Nothing
                RaiseComException(" [ 21001 ] No Objectif found ! ")
            End If
            l_sVPName = CStr(l_objRS.Fields("VPNAME").Value).Replace("'", "''")
            l_objRS.Close()
            l_objRS = Nothing

            'chek if job clacul finc of the day exist
            l_sSQLQuery = "select count(*) as cnt from RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ & " and FLAG=1 " & _
                            " and DATE_JOB >= " & l_sDateFrom & " and DATE_JOB <= " & l_sDateTo
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute
            ' A FLAG 1 job dated today makes the method return True at once, leaving that seeded
            ' job as the latest result of the day.
            If Not l_objRS.EOF Then
                If CInt(l_objRS.Fields("cnt").Value) > 0 Then
                    CalculateQuotaIntermedaire = True
                    Exit Function
                End If
            End If
            l_objRS.Close()
            l_objRS = Nothing


            ' The base is the newest job of the objective dated before today, whatever its FLAG.
            l_sSQLQuery = "select IDJOB,DATE_JOB,FLAG from RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ & " and DATE_JOB < " & l_sDateFrom & " order by DATE_JOB desc"
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute()
            If Not l_objRS.EOF Then
                ' IDJOB of the base job; its rows are copied into the new job below.
                l_iJobIdAnt = CInt(l_objRS.Fields("IDJOB").Value)

                p_objDateTimeDebut = CDate(l_objRS.Fields("DATE_JOB").Value)
                ' The base job's exact time is kept here for the currency check and as the upper
                ' limit of the subtraction below. The subtraction's window starts on the day of
                ' l_sDateMin2; the added transfers start at its exact time.
                l_sDateMin = p_objDateTimeDebut.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
            Else
                ' With no base job, the start is 00:00:00 on the DATE_INIT day.
                l_sDateMin = p_objDateTimeDebut.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", DateTimeFormatInfo.InvariantInfo)
            End If
            l_objRS.Close()
            l_objRS = Nothing

            ' The end is 23:59:59 on the day of p_objDateTimeFin; the additions in the loop use
            ' this bound as their end.
            l_sDateMax = p_objDateTimeFin.ToString("{\t\s \'yyyy-MM-dd 23:59:59\'}", DateTimeFormatInfo.InvariantInfo)

            'check vp deivise exist
            l_sSQLQuery = "select DEVISE from DEVISE_REF_WEB where VPNAME='" & l_sVPName & "'"
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute
            If l_objRS.EOF Then
                l_objRS.Close()
                l_objRS = Nothing
                RaiseComException(" [ 21001 ] No reference devise ! ")
            End If
            l_objRS.Close()
            l_objRS = Nothing

            'check all vir devise exist in current devise
            l_sSQLQuery = "select CURRENCY_AMOUNT," & _
                            "	(Case " & _
                            "		WHEN COURS_DEVISE_WEB.COURS IS NULL AND V2.CURRENCY_AMOUNT = DEVISE_REF_WEB.DEVISE THEN 2 " & _
                            "		WHEN COURS_DEVISE_WEB.COURS IS NULL AND V2.CURRENCY_AMOUNT <> DEVISE_REF_WEB.DEVISE THEN 0      ELSE 1 " & _
                            "	END) as CONV " & _
                            " from ( " & _
                            "   select VIR.CURRENCY_AMOUNT  " & _
                            "   from VIR, RP_OBJECTIF_QUOTA  " & _
                            "   left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 2  " & _
                            "   where RP_OBJECTIF.IDOBJ = RP_OBJECTIF_QUOTA.IDOBJ And VIR.VIR_TYPE = RP_OBJECTIF.VIR_TYPE  " & _
                            "   and VIR.BANKEMET=RP_OBJECTIF_QUOTA.BANQUE and ((VIR.VIR_TYPE<>6 and VIR.PAYEUR=RP_OBJECTIF_QUOTA.PAYEUR) or (VIR.VIR_TYPE=6 and VIR.PAYE=RP_OBJECTIF_QUOTA.PAYEUR)) and VIR.ACCT_FROM=RP_OBJECTIF_QUOTA.CPTE  " & _
                            "  and VIR.REC_DATE between " & l_sDateMin & " and " & l_sDateMax & "  and VIR.VPNAME = '" & l_sVPName & "'  " & _
                            "  group by VIR.CURRENCY_AMOUNT " & _
                            " ) V2 " & _
                            " LEFT OUTER JOIN COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = V2.CURRENCY_AMOUNT AND COURS_DEVISE_WEB.VPNAME = '" & l_sVPName & "' " & _
                            " left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "'"
            ' Same CONV classification, over quota transfers of every status from the start time
            ' on.
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute

            l_sCurrencyAmount = ""
            While Not l_objRS.EOF
                l_iConversionFlag = CInt(l_objRS.Fields("CONV").Value)
                If l_iConversionFlag = 0 Then
                    If l_sCurrencyAmount <> "" Then
                        l_sCurrencyAmount = l_sCurrencyAmount & ", "
                    End If
                    l_sCurrencyAmount = l_sCurrencyAmount & CStr(l_objRS.Fields("CURRENCY_AMOUNT").Value)
                End If
                l_objRS.MoveNext()
            End While

            l_objRS.Close()
            l_objRS = Nothing

            ' Any currency without a rate stops the run before the new job row is written.
            If l_sCurrencyAmount <> "" Then
                RaiseComException(" [ 21001 ] Missing devise conversion for " & l_sCurrencyAmount & " !")
            End If

            ' A FLAG 1 job today would have returned above, so this delete can only remove jobs
            ' with another FLAG.
            If p_bDelete Then
                l_sSQLQuery = "delete from RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ & " and DATE_JOB between " & l_sDateFrom & " and " & l_sDateTo

                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            End If

            l_sSQLQuery = "insert into RP_OBJECTIF_JOB (IDOBJ,DATE_JOB,FLAG,RANDOM) values (" & p_iIDOBJ & "," & l_sDate & ",0," & l_sRand & ")"
            l_objComm.CommandText = l_sSQLQuery
            l_objComm.Execute()

            ' The generated IDJOB is read back by objective, random tag and timestamp.
            l_sSQLQuery = "select IDJOB from RP_OBJECTIF_JOB where IDOBJ=" & p_iIDOBJ & " and RANDOM=" & l_sRand & " and DATE_JOB=" & l_sDate & " order by DATE_JOB desc"
            l_objComm.CommandText = l_sSQLQuery
            l_objRS = l_objComm.Execute()
            If l_objRS.EOF Then
                RaiseComException(" [ 21001 ] No job create ?!")
                Exit Function
            End If
            l_iJobId = CInt(l_objRS.Fields("IDJOB").Value)
            l_objRS.Close()
            l_objRS = Nothing

            ' With no base job, every quota account starts at 0.
            If l_iJobIdAnt = 0 Then

                l_sSQLQuery = "insert into RP_OBJECTIF_JOB_QUOTA (IDJOB,IDCPTEQUOTA,QUOTA,QUOTA_PREV,DEVISE)" & _
                                " select " & l_iJobId & " as IDJOB, RP_OBJECTIF_QUOTA.IDCPTEQUOTA, 0 as quota, 0 as quota_prev, DEVISE_REF_WEB.DEVISE " & _
                                " from RP_OBJECTIF_QUOTA " & _
                                " left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                "	where RP_OBJECTIF_QUOTA.IDOBJ=" & p_iIDOBJ
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            Else

                ' Copies count rows with DEVISE set to the reference currency. Only accounts that
                ' have a row in the base job get one in the new job.
                l_sSQLQuery = "insert into RP_OBJECTIF_JOB_QUOTA (IDJOB,IDCPTEQUOTA,QUOTA,QUOTA_PREV,DEVISE)" & _
                                " select " & l_iJobId & " as IDJOB, RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA, RP_OBJECTIF_JOB_QUOTA.QUOTA, RP_OBJECTIF_JOB_QUOTA.QUOTA_PREV, DEVISE_REF_WEB.DEVISE " & _
                                " from RP_OBJECTIF_JOB_QUOTA " & _
                                " left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                " left outer join RP_OBJECTIF_QUOTA on RP_OBJECTIF_QUOTA.IDCPTEQUOTA = RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA " & _
                                "	where RP_OBJECTIF_QUOTA.IDOBJ=" & p_iIDOBJ & " and RP_OBJECTIF_JOB_QUOTA.IDJOB = " & l_iJobIdAnt & " and RP_OBJECTIF_QUOTA.EXPRESSION=0"
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                ' Amount rows (EXPRESSION 1) are divided by the COURS of their stored DEVISE when
                ' a rate exists, kept when there is no rate and DEVISE is the reference currency,
                ' and set to 0 otherwise. Example: with COURS 2, a stored 300 becomes 150.
                l_sSQLQuery = "insert into RP_OBJECTIF_JOB_QUOTA (IDJOB,IDCPTEQUOTA,QUOTA,QUOTA_PREV,DEVISE)" & _
                                " select " & l_iJobId & " as IDJOB, RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA," & _
                                "         (Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND RP_OBJECTIF_JOB_QUOTA.DEVISE = DEVISE_REF_WEB.DEVISE THEN RP_OBJECTIF_JOB_QUOTA.QUOTA               " & _
                                "				WHEN COURS_DEVISE_WEB.COURS IS NULL AND RP_OBJECTIF_JOB_QUOTA.DEVISE <> DEVISE_REF_WEB.DEVISE THEN 0              " & _
                                "				ELSE RP_OBJECTIF_JOB_QUOTA.quota / COURS_DEVISE_WEB.COURS              " & _
                                "			END) as quota_conv, " & _
                                "		(Case WHEN COURS_DEVISE_WEB.COURS IS NULL AND RP_OBJECTIF_JOB_QUOTA.DEVISE = DEVISE_REF_WEB.DEVISE THEN RP_OBJECTIF_JOB_QUOTA.QUOTA_PREV               " & _
                                "				WHEN COURS_DEVISE_WEB.COURS IS NULL AND RP_OBJECTIF_JOB_QUOTA.DEVISE <> DEVISE_REF_WEB.DEVISE THEN 0              " & _
                                "				ELSE RP_OBJECTIF_JOB_QUOTA.quota_prev / COURS_DEVISE_WEB.COURS              " & _
                                "			END) as quota_prev_conv, " & _
                                "        DEVISE_REF_WEB.DEVISE from RP_OBJECTIF_JOB_QUOTA " & _
                                "	left outer join COURS_DEVISE_WEB ON COURS_DEVISE_WEB.DEVISE = RP_OBJECTIF_JOB_QUOTA.DEVISE AND COURS_DEVISE_WEB.VPNAME = '" & l_sVPName & "' " & _
                                "	left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                "	left outer join RP_OBJECTIF_QUOTA on RP_OBJECTIF_QUOTA.IDCPTEQUOTA = RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA " & _
                                "        where RP_OBJECTIF_QUOTA.IDOBJ = " & p_iIDOBJ & " And RP_OBJECTIF_JOB_QUOTA.IDJOB = " & l_iJobIdAnt & " And RP_OBJECTIF_QUOTA.EXPRESSION=1"
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            End If

            ' Runs the same five horizon codes as CalculateQuota, but each update adds to the
            ' value already in the row instead of replacing it.
            For iImode = 1 To 5

                If iImode = 1 Then
                    l_objDateMIn = New DateTime(l_objDateTimeNow.Year, 1, 1)
                    l_objDateMax = New DateTime(l_objDateTimeNow.Year, 12, DateTime.DaysInMonth(l_objDateTimeNow.Year, 12))
                ElseIf iImode = 2 Then
                    If l_objDateTimeNow.Month <= 6 Then
                        l_objDateMIn = New DateTime(l_objDateTimeNow.Year, 1, 1)
                        l_objDateMax = New DateTime(l_objDateTimeNow.Year, 6, DateTime.DaysInMonth(l_objDateTimeNow.Year, 6))
                    Else
                        l_objDateMIn = New DateTime(l_objDateTimeNow.Year, 7, 1)
                        l_objDateMax = New DateTime(l_objDateTimeNow.Year, 12, DateTime.DaysInMonth(l_objDateTimeNow.Year, 12))
                    End If
                ElseIf iImode = 3 Then
                    If l_objDateTimeNow.Month >= 1 And l_objDateTimeNow.Month <= 3 Then
                        l_objDateMIn = New DateTime(l_objDateTimeNow.Year, 1, 1)
                        l_objDateMax = New DateTime(l_objDateTimeNow.Year, 3, DateTime.DaysInMonth(l_objDateTimeNow.Year, 3))
                    ElseIf l_objDateTimeNow.Month >= 4 And l_objDateTimeNow.Month <= 6 Then
                        l_objDateMIn = New DateTime(l_objDateTimeNow.Year, 4, 1)
                        l_objDateMax = New DateTime(l_objDateTimeNow.Year, 6, DateTime.DaysInMonth(l_objDateTimeNow.Year, 6))
                    ElseIf l_objDateTimeNow.Month >= 7 And l_objDateTimeNow.Month <= 9 Then
                        l_objDateMIn = New DateTime(l_objDateTimeNow.Year, 7, 1)
                        l_objDateMax = New DateTime(l_objDateTimeNow.Year, 9, DateTime.DaysInMonth(l_objDateTimeNow.Year, 9))
                    Else
                        l_objDateMIn = New DateTime(l_objDateTimeNow.Year, 10, 1)
                        l_objDateMax = New DateTime(l_objDateTimeNow.Year, 12, DateTime.DaysInMonth(l_objDateTimeNow.Year, 12))
                    End If
                ElseIf iImode = 4 Then
                    l_objDateMIn = New DateTime(l_objDateTimeNow.Year, l_objDateTimeNow.Month, 1)
                    l_objDateMax = New DateTime(l_objDateTimeNow.Year, l_objDateTimeNow.Month, DateTime.DaysInMonth(l_objDateTimeNow.Year, l_objDateTimeNow.Month))
                Else
                    l_objDateMIn = New DateTime(l_objDateTimeNow.Year, l_objDateTimeNow.Month, l_objDateTimeNow.Day, 0, 0, 0)
                    l_objDateMax = New DateTime(l_objDateTimeNow.Year, l_objDateTimeNow.Month, l_objDateTimeNow.Day, 23, 59, 59)
                End If

                ' After this clamp the start is the base job date or DATE_INIT when either is
                ' later than the horizon start. Formatting below keeps only the day; with a base
                ' job, the added counts and amounts then start at its exact time.
                If DateTime.Compare(l_objDateMIn, p_objDateTimeDebut) < 0 Then
                    ' With no base job, p_objDateTimeDebut still holds DATE_INIT, so this is the
                    ' same start clamp as in CalculateQuota.
                    l_objDateMIn = p_objDateTimeDebut
                ElseIf l_iJobIdAnt <> 0 And DateTime.Compare(l_objDateMIn, p_objDateTimeDebut) > 0 Then
                    ' The base job lies before this horizon's period: its values belong to an
                    ' earlier period, so the rows of this horizon start again from 0.
                    m_NewCmd(p_objConn, "update RP_OBJECTIF_JOB_QUOTA set QUOTA=0, QUOTA_PREV=0 where IDJOB=? and IDCPTEQUOTA in (select IDCPTEQUOTA from RP_OBJECTIF_QUOTA where IDOBJ=? and HORIZON=?)", CLng(l_iJobId), CLng(p_iIDOBJ), CLng(iImode)).Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                End If

                ' A horizon end later than the run time is moved back to it; day-only formatting
                ' makes this matter only when that end falls on an earlier day.
                If DateTime.Compare(l_objDateMax, p_objDateTimeFin) > 0 Then
                    l_objDateMax = p_objDateTimeFin
                End If

                ' Day-only bounds, used for the subtraction's horizon window. With a base job, the
                ' start string is then replaced by the exact time.
                l_sDateMin2 = l_objDateMIn.ToString("{\t\s \'yyyy-MM-dd 00:00:00\'}", DateTimeFormatInfo.InvariantInfo)
                l_sDateMax2 = l_objDateMax.ToString("{\t\s \'yyyy-MM-dd 23:59:59\'}", DateTimeFormatInfo.InvariantInfo)

                ' The subtraction runs only when a base job exists, and only for EXPRESSION 1 rows
                ' of this horizon.
                If l_iJobIdAnt <> 0 Then
                    ' Takes from QUOTA_PREV the converted amounts of transfers recorded in the
                    ' horizon before the base job time whose status is 13, 10002, 10005 or 10006,
                    ' with STATUS_DATE inside the horizon window. The _PREV additions below leave
                    ' those statuses out. Example: 500 minus one such transfer of 50 gives 450.
                    l_sSQLQuery = "update RP_OBJECTIF_JOB_QUOTA set QUOTA_PREV = RP_OBJECTIF_JOB_QUOTA.QUOTA_PREV- " & _
                                        " (" & _
                                        "    select case when sum(amount) IS NULL then 0 else sum(amount) end from " & _
                                        "    ( " & _
                                        "        select IDCPTEQUOTA,     " & _
                                        "	CASE  " & _
                                        "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 = DEVISE_REF_WEB.DEVISE THEN AMOUNT_TOTAL_V1  " & _
                                        "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 <> DEVISE_REF_WEB.DEVISE THEN 0  " & _
                                        "			ELSE AMOUNT_TOTAL_V1 * COURS_DEVISE_V1.COURS  " & _
                                        "		END as amount " & _
                                        "		from ( " & _
                                        "			select sum(V1.AMOUNT) as AMOUNT_TOTAL_V1, V1.CURRENCY_AMOUNT as CURRENCY_AMOUNT_V1,RP_OBJECTIF_QUOTA.IDCPTEQUOTA from vir v1,RP_OBJECTIF_QUOTA  " & _
                                        " 			left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 2             where (RP_OBJECTIF.IDOBJ = RP_OBJECTIF_QUOTA.IDOBJ And V1.VIR_TYPE = RP_OBJECTIF.VIR_TYPE)  " & _
                                        "			and V1.BANKEMET=RP_OBJECTIF_QUOTA.BANQUE and ((V1.VIR_TYPE<>6 and V1.PAYEUR=RP_OBJECTIF_QUOTA.PAYEUR) or (V1.VIR_TYPE=6 and V1.PAYE=RP_OBJECTIF_QUOTA.PAYEUR)) and V1.ACCT_FROM=RP_OBJECTIF_QUOTA.CPTE  " & _
                                        "			and V1.REC_DATE between " & l_sDateMin2 & " and " & l_sDateMax2 & " " & _
                                        "			and V1.REC_DATE < " & l_sDateMin & " " & _
                                        "			and (V1.STATUS=13 or V1.STATUS=10002 or V1.STATUS=10005 or V1.STATUS=10006) and V1.STATUS_DATE between " & l_sDateMin2 & " and " & l_sDateMax2 & " " & _
                                        "			and V1.VPNAME = '" & l_sVPName & "'  " & _
                                        "			group by RP_OBJECTIF_QUOTA.PAYEUR,RP_OBJECTIF_QUOTA.BANQUE,RP_OBJECTIF_QUOTA.CPTE,RP_OBJECTIF_QUOTA.IDCPTEQUOTA,V1.CURRENCY_AMOUNT  " & _
                                        "			) V1  " & _
                                        "		LEFT OUTER JOIN COURS_DEVISE_WEB COURS_DEVISE_V1 ON COURS_DEVISE_V1.DEVISE = CURRENCY_AMOUNT_V1 AND COURS_DEVISE_V1.VPNAME = '" & l_sVPName & "' " & _
                                        "		left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                        "	) R1	     where R1.IDCPTEQUOTA=RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA " & _
                                        " ) where RP_OBJECTIF_JOB_QUOTA.IDJOB=" & l_iJobId & " and RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA in (select IDCPTEQUOTA from RP_OBJECTIF_QUOTA where EXPRESSION=1 and IDOBJ=" & p_iIDOBJ & " and HORIZON=" & iImode & ")"
                    l_objComm.CommandText = l_sSQLQuery
                    l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    ' The additions below start at the exact time of the start, the base job's when
                    ' it clamps the period, so the transfers it already counted are not added again.
                    l_sDateMin2 = l_objDateMIn.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
                End If

                ' For EXPRESSION 0, adds to QUOTA the count of final-status transfers recorded
                ' from l_sDateMin2 up to l_sDateMax, the end day of p_objDateTimeFin. Example: a
                ' carried 12 plus 3 new transfers gives 15; after a reset it gives 3.
                l_sSQLQuery = "update RP_OBJECTIF_JOB_QUOTA set QUOTA = RP_OBJECTIF_JOB_QUOTA.QUOTA+ " & _
                                    " (" & _
                                    "        select count(*) from vir v1,RP_OBJECTIF_QUOTA,PROFIL_PAY  " & _
                                    "			left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 2             where (RP_OBJECTIF.IDOBJ = RP_OBJECTIF_QUOTA.IDOBJ And V1.VIR_TYPE = RP_OBJECTIF.VIR_TYPE and RP_OBJECTIF_QUOTA.IDCPTEQUOTA=RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA)              and V1.VIR_TYPE=PROFIL_PAY.TYPETRANS and V1.VPNAME=PROFIL_PAY.VPNAME and V1.IDCAT=PROFIL_PAY.CATEGORIE and V1.BANKEMET=PROFIL_PAY.CODEAGENCE  " & _
                                    "			and V1.BANKEMET=RP_OBJECTIF_QUOTA.BANQUE and ((V1.VIR_TYPE<>6 and V1.PAYEUR=RP_OBJECTIF_QUOTA.PAYEUR) or (V1.VIR_TYPE=6 and V1.PAYE=RP_OBJECTIF_QUOTA.PAYEUR)) and V1.ACCT_FROM=RP_OBJECTIF_QUOTA.CPTE  " & _
                                    "			and V1.REC_DATE between " & l_sDateMin2 & " and " & l_sDateMax & " " & _
                                    "			and V1.VPNAME = '" & l_sVPName & "' and V1.STATUS=PROFIL_PAY.FINAL_STATUS " & _
                                    " ) where RP_OBJECTIF_JOB_QUOTA.IDJOB=" & l_iJobId & " and RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA in (select IDCPTEQUOTA from RP_OBJECTIF_QUOTA where EXPRESSION=0 and IDOBJ=" & p_iIDOBJ & " and HORIZON=" & iImode & ")"
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                ' For EXPRESSION 0, adds to QUOTA_PREV the count of matched transfers in the same
                ' span, excluding the four listed statuses.
                l_sSQLQuery = "update RP_OBJECTIF_JOB_QUOTA set QUOTA_PREV = RP_OBJECTIF_JOB_QUOTA.QUOTA_PREV+ " & _
                                    " (" & _
                                    "        select count(*) from vir v1,RP_OBJECTIF_QUOTA  " & _
                                    "			left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 2             where (RP_OBJECTIF.IDOBJ = RP_OBJECTIF_QUOTA.IDOBJ And V1.VIR_TYPE = RP_OBJECTIF.VIR_TYPE and RP_OBJECTIF_QUOTA.IDCPTEQUOTA=RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA)  " & _
                                    "			and V1.BANKEMET=RP_OBJECTIF_QUOTA.BANQUE and ((V1.VIR_TYPE<>6 and V1.PAYEUR=RP_OBJECTIF_QUOTA.PAYEUR) or (V1.VIR_TYPE=6 and V1.PAYE=RP_OBJECTIF_QUOTA.PAYEUR)) and V1.ACCT_FROM=RP_OBJECTIF_QUOTA.CPTE  " & _
                                    "			and V1.REC_DATE between " & l_sDateMin2 & " and " & l_sDateMax & " " & _
                                    "			and V1.VPNAME = '" & l_sVPName & "' and (V1.STATUS<>13 and V1.STATUS<>10002 and V1.STATUS<>10005 and V1.STATUS<>10006) " & _
                                    " ) where RP_OBJECTIF_JOB_QUOTA.IDJOB=" & l_iJobId & " and RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA in (select IDCPTEQUOTA from RP_OBJECTIF_QUOTA where EXPRESSION=0 and IDOBJ=" & p_iIDOBJ & " and HORIZON=" & iImode & ")"
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                ' For EXPRESSION 1, adds to QUOTA the converted final-status amounts recorded in
                ' the same span.
                l_sSQLQuery = "update RP_OBJECTIF_JOB_QUOTA set QUOTA = RP_OBJECTIF_JOB_QUOTA.QUOTA+ " & _
                                    " (" & _
                                    "    select case when sum(amount) IS NULL then 0 else sum(amount) end from " & _
                                    "    ( " & _
                                    "        select IDCPTEQUOTA,     " & _
                                    "	CASE  " & _
                                    "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 = DEVISE_REF_WEB.DEVISE THEN AMOUNT_TOTAL_V1  " & _
                                    "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 <> DEVISE_REF_WEB.DEVISE THEN 0  " & _
                                    "			ELSE AMOUNT_TOTAL_V1 * COURS_DEVISE_V1.COURS  " & _
                                    "		END as amount " & _
                                    "		from ( " & _
                                    "			select sum(V1.AMOUNT) as AMOUNT_TOTAL_V1, V1.CURRENCY_AMOUNT as CURRENCY_AMOUNT_V1,RP_OBJECTIF_QUOTA.IDCPTEQUOTA from vir v1,RP_OBJECTIF_QUOTA,PROFIL_PAY " & _
                                    " 			left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 2             where (RP_OBJECTIF.IDOBJ = RP_OBJECTIF_QUOTA.IDOBJ And V1.VIR_TYPE = RP_OBJECTIF.VIR_TYPE)              and V1.VIR_TYPE=PROFIL_PAY.TYPETRANS and V1.VPNAME=PROFIL_PAY.VPNAME and V1.IDCAT=PROFIL_PAY.CATEGORIE and V1.BANKEMET=PROFIL_PAY.CODEAGENCE  " & _
                                    "			and V1.BANKEMET=RP_OBJECTIF_QUOTA.BANQUE and ((V1.VIR_TYPE<>6 and V1.PAYEUR=RP_OBJECTIF_QUOTA.PAYEUR) or (V1.VIR_TYPE=6 and V1.PAYE=RP_OBJECTIF_QUOTA.PAYEUR)) and V1.ACCT_FROM=RP_OBJECTIF_QUOTA.CPTE  " & _
                                    "			and V1.REC_DATE between " & l_sDateMin2 & " and " & l_sDateMax & " " & _
                                    "			and V1.VPNAME = '" & l_sVPName & "' and V1.STATUS=PROFIL_PAY.FINAL_STATUS " & _
                                    "			group by RP_OBJECTIF_QUOTA.PAYEUR,RP_OBJECTIF_QUOTA.BANQUE,RP_OBJECTIF_QUOTA.CPTE,RP_OBJECTIF_QUOTA.IDCPTEQUOTA,V1.CURRENCY_AMOUNT  " & _
                                    "			) V1  " & _
                                    "		LEFT OUTER JOIN COURS_DEVISE_WEB COURS_DEVISE_V1 ON COURS_DEVISE_V1.DEVISE = CURRENCY_AMOUNT_V1 AND COURS_DEVISE_V1.VPNAME = '" & l_sVPName & "' " & _
                                    "		left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                    "	) R1	     where R1.IDCPTEQUOTA=RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA " & _
                                    " ) where RP_OBJECTIF_JOB_QUOTA.IDJOB=" & l_iJobId & " and RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA in (select IDCPTEQUOTA from RP_OBJECTIF_QUOTA where EXPRESSION=1 and IDOBJ=" & p_iIDOBJ & " and HORIZON=" & iImode & ")"
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)


                ' For EXPRESSION 1, adds to QUOTA_PREV the converted amounts of every matched
                ' transfer in the span except the four listed statuses.
                l_sSQLQuery = "update RP_OBJECTIF_JOB_QUOTA set QUOTA_PREV = RP_OBJECTIF_JOB_QUOTA.QUOTA_PREV+ " & _
                                    " (" & _
                                    "    select case when sum(amount) IS NULL then 0 else sum(amount) end from " & _
                                    "    ( " & _
                                    "        select IDCPTEQUOTA,     " & _
                                    "	CASE  " & _
                                    "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 = DEVISE_REF_WEB.DEVISE THEN AMOUNT_TOTAL_V1  " & _
                                    "			WHEN COURS_DEVISE_V1.COURS IS NULL AND CURRENCY_AMOUNT_V1 <> DEVISE_REF_WEB.DEVISE THEN 0  " & _
                                    "			ELSE AMOUNT_TOTAL_V1 * COURS_DEVISE_V1.COURS  " & _
                                    "		END as amount " & _
                                    "		from ( " & _
                                    "			select sum(V1.AMOUNT) as AMOUNT_TOTAL_V1, V1.CURRENCY_AMOUNT as CURRENCY_AMOUNT_V1,RP_OBJECTIF_QUOTA.IDCPTEQUOTA from vir v1,RP_OBJECTIF_QUOTA  " & _
                                    " 			left outer join RP_OBJECTIF on RP_OBJECTIF.IDOBJ = " & p_iIDOBJ & " and RP_OBJECTIF.OBJ_TYPE = 2             where (RP_OBJECTIF.IDOBJ = RP_OBJECTIF_QUOTA.IDOBJ And V1.VIR_TYPE = RP_OBJECTIF.VIR_TYPE)              and (V1.STATUS<>13 and V1.STATUS<>10002 and V1.STATUS<>10005 and V1.STATUS<>10006)  " & _
                                    "			and V1.BANKEMET=RP_OBJECTIF_QUOTA.BANQUE and ((V1.VIR_TYPE<>6 and V1.PAYEUR=RP_OBJECTIF_QUOTA.PAYEUR) or (V1.VIR_TYPE=6 and V1.PAYE=RP_OBJECTIF_QUOTA.PAYEUR)) and V1.ACCT_FROM=RP_OBJECTIF_QUOTA.CPTE  " & _
                                    "			and V1.REC_DATE between " & l_sDateMin2 & " and " & l_sDateMax & " " & _
                                    "			and V1.VPNAME = '" & l_sVPName & "'  " & _
                                    "			group by RP_OBJECTIF_QUOTA.PAYEUR,RP_OBJECTIF_QUOTA.BANQUE,RP_OBJECTIF_QUOTA.CPTE,RP_OBJECTIF_QUOTA.IDCPTEQUOTA,V1.CURRENCY_AMOUNT  " & _
                                    "			) V1  " & _
                                    "		LEFT OUTER JOIN COURS_DEVISE_WEB COURS_DEVISE_V1 ON COURS_DEVISE_V1.DEVISE = CURRENCY_AMOUNT_V1 AND COURS_DEVISE_V1.VPNAME = '" & l_sVPName & "' " & _
                                    "		left outer join DEVISE_REF_WEB on DEVISE_REF_WEB.VPNAME = '" & l_sVPName & "' " & _
                                    "	) R1	     where R1.IDCPTEQUOTA=RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA " & _
                                    " ) where RP_OBJECTIF_JOB_QUOTA.IDJOB=" & l_iJobId & " and RP_OBJECTIF_JOB_QUOTA.IDCPTEQUOTA in (select IDCPTEQUOTA from RP_OBJECTIF_QUOTA where EXPRESSION=1 and IDOBJ=" & p_iIDOBJ & " and HORIZON=" & iImode & ")"
                l_objComm.CommandText = l_sSQLQuery
                l_objComm.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            Next

            r = Nothing
            l_objDateTimeNow = Nothing
            l_sRand = Nothing

            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            l_sSQLQuery = Nothing

            ' Reached only when every horizon update ran without an exception. Committing is left
            ' to the caller.
            Return True
        Catch ex As Exception
            If Not l_objComm Is Nothing Then
                l_objComm = Nothing
            End If
            If Not l_objRS Is Nothing Then
                l_objRS = Nothing
            End If
            l_sSQLQuery = Nothing

            r = Nothing
            l_objDateTimeNow = Nothing
            l_sRand = Nothing

            ' Any exception is passed on with code 21000 in front of its message.
            RaiseComException(" [ 21000 ] " & ex.Message)
        End Try

        Return False

    End Function

End Class
