' Deletes transfer rows (VIR) picked by scheduled rules and creates batch records, all through SQL
' text built by hand and run over ADO. m_deleteVir reads active rules from AP and AP_TASK and lets
' the database function RunApLevelII decide which tasks are due. For each due task it turns the
' AP_TASK_DATA parameters and AP_CAT categories into one VIR query, then passes each selected row
' to m_RunSqlDelVir in its own transaction on the shared Command. m_CreateOpBatchId inserts a
' PAYBATCH row, reads its generated id back and adds status and AP_EXEC rows. Dsn_FiType chooses
' the SQL dialect for function calls and date arithmetic.
Imports System.Text
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Runtime.CompilerServices
Imports COMMONPAY.REMISE
Imports COMMONPAY.VIR
Imports COMMONPAY.PRLV
Imports COMMONPAY.TRSREMISE
Imports COMMONPAY.TRSVIR
Imports COMMONPAY.TRSPRLV
Imports PAYMENT.OutilsLocal
Imports COMMONPAY.ENUM_EBICS_DATA_TYPE_CODE

Partial Public Class ImplAPRUN
    Inherits BASE
    ''' <summary>
    ''' Runs every active transfer-deletion rule that RunApLevelII reports as due and deletes the
    ''' matching VIR rows. Each rule's VIR query is assembled in strSqlWhereBuild over several steps
    ''' and executed once the category filter is added. strSqlBuild carries the smaller queries and
    ''' is emptied after each use, so the next Append starts clean. Any exception hands the ADO
    ''' objects and nTrans to FreeDbContext and is reported with tag [12007].
    ''' </summary>
    Private Sub m_deleteVir()
        Dim oConnection As New ADODB.Connection
        Dim oCmd As New ADODB.Command
        Dim oRs As ADODB.Recordset = Nothing
        Dim aAPInfos As Array
        Dim nAP As Integer
        Dim strSqlBuild As New System.Text.StringBuilder("", 512)
        Dim strSqlWhereBuild As New System.Text.StringBuilder("", 512)
        Dim strBkLst As String
        Dim strCatLst As String
        Dim aCats As Array
        Dim nCat As Integer
        ' Holds the nesting level returned by BeginTrans so the catch block can pass it to
        ' FreeDbContext; it stays 0 until the first transaction is opened.
        Dim nTrans As Integer = 0
        Dim strIdBatch As String
        Dim strIdRemise As String
        Dim strIdTrsVir As String
        Try
            'Initialisation des commandes ADO
            InitCommand(oCmd, True)
            ' Set before Open because the connection's cursor location governs the recordsets it
            ' returns; client cursors hold the full result in memory for the GetRows calls below.
            oConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            oConnection.Open(Dsn_Fi)
            InitConnection(oConnection)
            oCmd.ActiveConnection = oConnection

            'Recuperer la liste des suppression virement
            strSqlBuild.Append("select AP_TASK.IDTASK,AP.DATATYPE,AP.VPNAME,AP.IDAP from AP,AP_TASK WHERE")
            ' Only rules with APTYPE 1 and STATUS 1 and a DATATYPE from 1 to 6 are read. The
            ' columns come back as IDTASK, DATATYPE, VPNAME, IDAP, and those positions 0 to 3 are
            ' what GetValue uses below.
            strSqlBuild.Append(" AP.APTYPE = 1 AND")
            strSqlBuild.Append(" AP.STATUS = 1 AND")
            strSqlBuild.Append(" AP.DATATYPE in (1,2,3,4,5,6) AND")
            strSqlBuild.Append(" AP.IDAP = AP_TASK.IDAP")
            oCmd.CommandText = strSqlBuild.ToString()
            oRs = oCmd.Execute()
            'Pour tous les virement à supprimer
            strSqlBuild.Remove(0, strSqlBuild.Length)
            If Not oRs.EOF Then
                ' GetRows returns a two-dimensional array indexed (column, row), so GetLength(1)
                ' is the row count and GetValue(0, nAP) is the task id of row nAP. The recordset
                ' is closed at once because the same Command is reused for every later query.
                aAPInfos = oRs.GetRows()
                oRs.Close()
                oRs = Nothing
                For nAP = 0 To aAPInfos.GetLength(1) - 1
                    ' Only the call syntax of RunApLevelII varies: dialect 2 needs FROM DUAL,
                    ' dialect 3 calls it unqualified, and any other value uses the dbo prefix.
                    ' Example: task 42 on dialect 2 gives SELECT RunApLevelII(42) AS RES FROM
                    ' DUAL.
                    If Dsn_FiType = 2 Then
                        strSqlBuild.Append("SELECT RunApLevelII(")
                        strSqlBuild.Append(CStr(aAPInfos.GetValue(0, nAP)))
                        strSqlBuild.Append(") AS RES FROM DUAL")
                    ElseIf Dsn_FiType = 3 Then
                        strSqlBuild.Append("SELECT RunApLevelII(")
                        strSqlBuild.Append(CStr(aAPInfos.GetValue(0, nAP)))
                        strSqlBuild.Append(") AS RES")
                    Else
                        strSqlBuild.Append("SELECT dbo.RunApLevelII(")
                        strSqlBuild.Append(CStr(aAPInfos.GetValue(0, nAP)))
                        strSqlBuild.Append(") AS RES")
                    End If
                    oCmd.CommandText = strSqlBuild.ToString()
                    strSqlBuild.Remove(0, strSqlBuild.Length)
                    oRs = oCmd.Execute()
                    'Le test de la règle de lancement
                    If CInt(oRs.Fields("RES").Value) = 1 Then
                        ' A due task's parameters are read as one row with one column each. Each
                        ' LEFT OUTER JOIN picks the AP_TASK_DATA entry with that DATANAME, so a
                        ' parameter that is not stored comes back NULL instead of dropping the
                        ' row. Only trnstatus falls back to 8 when absent.
                        strSqlBuild.Append("select ")
                        strSqlBuild.Append("D1.TVARCHAR AS IDBKLST, D2.TSHORT AS trnsrc, D3.TSHORT AS trncreanum,")
                        strSqlBuild.Append("D4.TSHORT AS trncreasel, D5.TSHORT AS trnstatusgennum, D6.TSHORT AS trnstatusgensel, CASE WHEN D7.TSHORT IS NULL THEN 8 ELSE D7.TSHORT END AS trnstatus")
                        strSqlBuild.Append(" from AP_TASK ")
                        strSqlBuild.Append("LEFT OUTER JOIN AP_TASK_DATA D1 ON (D1.IDTASK = AP_TASK.IDTASK AND D1.DATANAME = 'IDBKLST')")
                        strSqlBuild.Append("LEFT OUTER JOIN AP_TASK_DATA D2 ON (D2.IDTASK = AP_TASK.IDTASK AND D2.DATANAME = 'trnsrc')")
                        strSqlBuild.Append("LEFT OUTER JOIN AP_TASK_DATA D3 ON (D3.IDTASK = AP_TASK.IDTASK AND D3.DATANAME = 'trncreanum')")
                        strSqlBuild.Append("LEFT OUTER JOIN AP_TASK_DATA D4 ON (D4.IDTASK = AP_TASK.IDTASK AND D4.DATANAME = 'trncreasel')")
                        strSqlBuild.Append("LEFT OUTER JOIN AP_TASK_DATA D5 ON (D5.IDTASK = AP_TASK.IDTASK AND D5.DATANAME = 'trnstatusgennum')")
                        strSqlBuild.Append("LEFT OUTER JOIN AP_TASK_DATA D6 ON (D6.IDTASK = AP_TASK.IDTASK AND D6.DATANAME = 'trnstatusgensel')")
                        strSqlBuild.Append("LEFT OUTER JOIN AP_TASK_DATA D7 ON (D7.IDTASK = AP_TASK.IDTASK AND D7.DATANAME = 'trnstatus')")
                        strSqlBuild.Append("WHERE AP_TASK.IDTASK = ")
                        strSqlBuild.Append(CStr(aAPInfos.GetValue(0, nAP)))
                        oCmd.CommandText = strSqlBuild.ToString()
                        oRs = oCmd.Execute()
                        strSqlBuild.Remove(0, strSqlBuild.Length)
                        ' With no row for the task, nothing is selected or deleted for this rule.
                        ' A NULL parameter's Value is DBNull, whose ToString gives an empty
                        ' string, so the IsNullOrEmpty tests below treat a missing parameter as no
                        ' filter.
                        If Not oRs.EOF Then
                            ' VIR_TYPE must equal the rule's DATATYPE and VPNAME its VPNAME.
                            ' Single quotes are doubled so a name with an apostrophe stays inside
                            ' the SQL literal. The columns come back as IDREMISE, IDTRSVIR,
                            ' IDBATCH, in that order, which the deletion loop relies on.
                            strSqlWhereBuild.Append("SELECT VIR.IDREMISE,VIR.IDTRSVIR,VIR.IDBATCH FROM VIR WHERE VIR_TYPE = ")
                            strSqlWhereBuild.Append(CStr(aAPInfos.GetValue(1, nAP)))
                            strSqlWhereBuild.Append(" AND VIR.VPNAME = '")
                            strSqlWhereBuild.Append(CStr(aAPInfos.GetValue(2, nAP)).Replace("'", "''"))
                            strSqlWhereBuild.Append("'")
                            'Constitution de la condition de sélection sur la liste des banques émettrices
                            If Not String.IsNullOrEmpty(oRs.Fields("IDBKLST").Value.ToString()) Then
                                ' IDBKLST is a comma-separated list turned into a quoted IN list:
                                ' quotes are doubled first, then each comma becomes ','. Example:
                                ' BK1,BK2 becomes VIR.BANKEMET in ('BK1','BK2'). Spaces after
                                ' commas are kept, so BK1, BK2 yields the value ' BK2'.
                                strBkLst = oRs.Fields("IDBKLST").Value.ToString()
                                strBkLst = strBkLst.Replace("'", "''")
                                strBkLst = strBkLst.Replace(",", "','")
                                strSqlWhereBuild.Append(" AND VIR.BANKEMET in ('")
                                strSqlWhereBuild.Append(strBkLst)
                                strSqlWhereBuild.Append("')")
                            End If
                            'Constitution de la condition de sélection sur la liste des origines
                            If Not String.IsNullOrEmpty(oRs.Fields("trnsrc").Value.ToString()) Then
                                ' The source goes through CInt, so only an integer reaches the SQL
                                ' text; a non-numeric value throws and ends the run in the catch
                                ' block.
                                strSqlWhereBuild.Append(" AND VIR.SOURCE =")
                                strSqlWhereBuild.Append(CInt(oRs.Fields("trnsrc").Value).ToString())
                            End If

                            'Constitution de la condition de sélection sur la date de création de virement
                            If Not String.IsNullOrEmpty(oRs.Fields("trncreanum").Value.ToString()) And Not String.IsNullOrEmpty(oRs.Fields("trncreasel").Value.ToString()) Then
                                ' trncreasel sets the unit for trncreanum: 0 days, 1 months, 2
                                ' years; any other value adds no date filter. A row qualifies when
                                ' REC_DATE plus that age is not after now, that is, when it is at
                                ' least that old. Example: trncreanum 3 with trncreasel 1 keeps
                                ' transfers recorded three or more months ago.
                                If CInt(oRs.Fields("trncreasel").Value) = 0 Then
                                    ' Dialect 2 adds days straight to the date and compares with
                                    ' SYSDATE, dialect 3 uses TIMESTAMPADD with CURRENT_TIMESTAMP,
                                    ' and the rest use DATEADD with GETDATE; the month and year
                                    ' branches follow the same split.
                                    If Dsn_FiType = 2 Then
                                        strSqlWhereBuild.Append(" AND VIR.REC_DATE + ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trncreanum").Value).ToString())
                                        strSqlWhereBuild.Append(" <= SYSDATE")
                                    ElseIf Dsn_FiType = 3 Then
                                        strSqlWhereBuild.Append(" AND TIMESTAMPADD(day, ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trncreanum").Value).ToString())
                                        strSqlWhereBuild.Append(", VIR.REC_DATE) <= CURRENT_TIMESTAMP")
                                    Else
                                        strSqlWhereBuild.Append(" AND DATEADD(day, ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trncreanum").Value).ToString())
                                        strSqlWhereBuild.Append(", VIR.REC_DATE) <= GETDATE()")
                                    End If
                                ElseIf CInt(oRs.Fields("trncreasel").Value) = 1 Then
                                    If Dsn_FiType = 2 Then
                                        strSqlWhereBuild.Append(" AND add_months(VIR.REC_DATE, ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trncreanum").Value).ToString())
                                        strSqlWhereBuild.Append(") <= SYSDATE")
                                    ElseIf Dsn_FiType = 3 Then
                                        strSqlWhereBuild.Append(" AND TIMESTAMPADD(Month, ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trncreanum").Value).ToString())
                                        strSqlWhereBuild.Append(", VIR.REC_DATE) <= CURRENT_TIMESTAMP")
                                    Else
                                        strSqlWhereBuild.Append(" AND DATEADD(Month, ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trncreanum").Value).ToString())
                                        strSqlWhereBuild.Append(", VIR.REC_DATE) <= GETDATE()")
                                    End If
                                ElseIf CInt(oRs.Fields("trncreasel").Value) = 2 Then
                                    If Dsn_FiType = 2 Then
                                        strSqlWhereBuild.Append(" AND add_months(VIR.REC_DATE, ")
                                        ' Years are converted to months for add_months: trncreanum
                                        ' 2 gives add_months(VIR.REC_DATE, 24).
                                        strSqlWhereBuild.Append((CInt(oRs.Fields("trncreanum").Value) * 12).ToString())
                                        strSqlWhereBuild.Append(") <= SYSDATE")
                                    ElseIf Dsn_FiType = 3 Then
                                        strSqlWhereBuild.Append(" AND TIMESTAMPADD(Year, ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trncreanum").Value).ToString())
                                        strSqlWhereBuild.Append(", VIR.REC_DATE) <= CURRENT_TIMESTAMP")
                                    Else
                                        strSqlWhereBuild.Append(" AND DATEADD(Year, ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trncreanum").Value).ToString())
                                        strSqlWhereBuild.Append(", VIR.REC_DATE) <= GETDATE()")
                                    End If
                                End If
                            End If

                            'Constitution de la condition de sélection de la liste des status dans l'histo "status"
                            If Not String.IsNullOrEmpty(oRs.Fields("trnstatusgennum").Value.ToString()) AndAlso _
                               Not String.IsNullOrEmpty(oRs.Fields("trnstatusgensel").Value.ToString()) AndAlso _
                               Not String.IsNullOrEmpty(oRs.Fields("trnstatus").Value.ToString()) Then
                                'Le status initial
                                If CInt(oRs.Fields("trnstatusgensel").Value) = 0 Then
                                    ' The status filter needs all three parameters, and because
                                    ' the query substitutes 8 for a missing trnstatus, in practice
                                    ' it hinges on trnstatusgennum and trnstatusgensel. A transfer
                                    ' qualifies if STATUS_VIR holds any entry with that status
                                    ' whose STATUS_DATE is at least the given age old. The unit
                                    ' codes are those of the creation-date filter: 0 days, 1
                                    ' months, 2 years.
                                    If Dsn_FiType = 2 Then
                                        strSqlWhereBuild.Append(" AND VIR.IDTRSVIR IN")
                                        strSqlWhereBuild.Append(" (SELECT STATUS_VIR.IDTRSVIR FROM STATUS_VIR")
                                        strSqlWhereBuild.Append(" WHERE STATUS_VIR.STATUS = ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatus").Value).ToString())
                                        strSqlWhereBuild.Append(" AND STATUS_VIR.STATUS_DATE + ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatusgennum").Value).ToString())
                                        strSqlWhereBuild.Append(" <= SYSDATE )")
                                    ElseIf Dsn_FiType = 3 Then
                                        strSqlWhereBuild.Append(" AND VIR.IDTRSVIR IN")
                                        strSqlWhereBuild.Append(" (SELECT STATUS_VIR.IDTRSVIR FROM STATUS_VIR")
                                        strSqlWhereBuild.Append(" WHERE STATUS_VIR.STATUS = ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatus").Value).ToString())
                                        strSqlWhereBuild.Append(" AND TIMESTAMPADD(day, ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatusgennum").Value).ToString())
                                        strSqlWhereBuild.Append(", STATUS_VIR.STATUS_DATE) <= CURRENT_TIMESTAMP )")
                                    Else
                                        strSqlWhereBuild.Append(" AND VIR.IDTRSVIR IN")
                                        strSqlWhereBuild.Append(" (SELECT STATUS_VIR.IDTRSVIR FROM STATUS_VIR")
                                        strSqlWhereBuild.Append(" WHERE STATUS_VIR.STATUS = ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatus").Value).ToString())
                                        strSqlWhereBuild.Append(" AND DATEADD(day, ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatusgennum").Value).ToString())
                                        strSqlWhereBuild.Append(", STATUS_VIR.STATUS_DATE) <= GETDATE() )")
                                    End If
                                ElseIf CInt(oRs.Fields("trnstatusgensel").Value) = 1 Then
                                    If Dsn_FiType = 2 Then
                                        strSqlWhereBuild.Append(" AND VIR.IDTRSVIR IN")
                                        strSqlWhereBuild.Append(" (SELECT STATUS_VIR.IDTRSVIR FROM STATUS_VIR")
                                        strSqlWhereBuild.Append(" WHERE STATUS_VIR.STATUS = ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatus").Value).ToString())
                                        strSqlWhereBuild.Append(" AND add_months(STATUS_VIR.STATUS_DATE, ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatusgennum").Value).ToString())
                                        strSqlWhereBuild.Append(") <= SYSDATE )")
                                    ElseIf Dsn_FiType = 3 Then
                                        strSqlWhereBuild.Append(" AND VIR.IDTRSVIR IN")
                                        strSqlWhereBuild.Append(" (SELECT STATUS_VIR.IDTRSVIR FROM STATUS_VIR")
                                        strSqlWhereBuild.Append(" WHERE STATUS_VIR.STATUS = ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatus").Value).ToString())
                                        strSqlWhereBuild.Append(" AND TIMESTAMPADD(Month, ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatusgennum").Value).ToString())
                                        strSqlWhereBuild.Append(", STATUS_VIR.STATUS_DATE) <= CURRENT_TIMESTAMP )")
                                    Else
                                        strSqlWhereBuild.Append(" AND VIR.IDTRSVIR IN")
                                        strSqlWhereBuild.Append(" (SELECT STATUS_VIR.IDTRSVIR FROM STATUS_VIR")
                                        strSqlWhereBuild.Append(" WHERE STATUS_VIR.STATUS = ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatus").Value).ToString())
                                        strSqlWhereBuild.Append(" AND DATEADD(Month, ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatusgennum").Value).ToString())
                                        strSqlWhereBuild.Append(", STATUS_VIR.STATUS_DATE) <= GETDATE() )")
                                    End If
                                ElseIf CInt(oRs.Fields("trnstatusgensel").Value) = 2 Then
                                    If Dsn_FiType = 2 Then
                                        strSqlWhereBuild.Append(" AND VIR.IDTRSVIR IN")
                                        strSqlWhereBuild.Append(" (SELECT STATUS_VIR.IDTRSVIR FROM STATUS_VIR")
                                        strSqlWhereBuild.Append(" WHERE STATUS_VIR.STATUS = ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatus").Value).ToString())
                                        strSqlWhereBuild.Append(" AND add_months(STATUS_VIR.STATUS_DATE, ")
                                        ' Years again become months: trnstatusgennum 1 gives
                                        ' add_months(STATUS_VIR.STATUS_DATE, 12).
                                        strSqlWhereBuild.Append((CInt(oRs.Fields("trnstatusgennum").Value) * 12).ToString())
                                        strSqlWhereBuild.Append(") <= SYSDATE )")
                                    ElseIf Dsn_FiType = 3 Then
                                        strSqlWhereBuild.Append(" AND VIR.IDTRSVIR IN")
                                        strSqlWhereBuild.Append(" (SELECT STATUS_VIR.IDTRSVIR FROM STATUS_VIR")
                                        strSqlWhereBuild.Append(" WHERE STATUS_VIR.STATUS = ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatus").Value).ToString())
                                        strSqlWhereBuild.Append(" AND TIMESTAMPADD(Year, ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatusgennum").Value).ToString())
                                        strSqlWhereBuild.Append(", STATUS_VIR.STATUS_DATE) <= CURRENT_TIMESTAMP )")
                                    Else
                                        strSqlWhereBuild.Append(" AND VIR.IDTRSVIR IN")
                                        strSqlWhereBuild.Append(" (SELECT STATUS_VIR.IDTRSVIR FROM STATUS_VIR")
                                        strSqlWhereBuild.Append(" WHERE STATUS_VIR.STATUS = ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatus").Value).ToString())
                                        strSqlWhereBuild.Append(" AND DATEADD(Year, ")
                                        strSqlWhereBuild.Append(CInt(oRs.Fields("trnstatusgennum").Value).ToString())
                                        strSqlWhereBuild.Append(", STATUS_VIR.STATUS_DATE) <= GETDATE() )")
                                    End If
                                End If
                            End If
                            'Exclusion des virement traités par la règle d'échéance
                            strSqlWhereBuild.Append(" AND VIR.IDTRSVIR NOT IN (SELECT IDTRSVIR FROM ECHEANCE WHERE VPNAME = '")
                            ' Transfers whose IDTRSVIR appears in ECHEANCE for the same VPNAME are
                            ' left alone. The IS NOT NULL guard matters because a single NULL in a
                            ' NOT IN list makes the test unknown for every row, so nothing would
                            ' be selected.
                            strSqlWhereBuild.Append(CStr(aAPInfos.GetValue(2, nAP)).Replace("'", "''"))
                            strSqlWhereBuild.Append("' AND IDTRSVIR IS NOT NULL)")
                            ' All parameter values are now copied into the query text, so the
                            ' recordset can be closed before the Command is reused.
                            oRs.Close()
                            oRs = Nothing
                            'Recuperation de la liste des categories
                            strSqlBuild.Append("SELECT IDCAT FROM AP_CAT WHERE IDAP =")
                            ' Categories are keyed on IDAP (column 3), not on the task id used in
                            ' the queries above.
                            strSqlBuild.Append(aAPInfos.GetValue(3, nAP).ToString())
                            oCmd.CommandText = strSqlBuild.ToString()
                            strSqlBuild.Remove(0, strSqlBuild.Length)
                            oRs = oCmd.Execute()
                            ' Category ids are joined with commas, so 4, 7 and 9 give 4,7,9, and
                            ' they are inserted without quotes. An empty list adds no category
                            ' restriction.
                            strCatLst = ""
                            While Not oRs.EOF
                                If String.IsNullOrEmpty(strCatLst) Then
                                    strCatLst = oRs.Fields("IDCAT").Value.ToString()
                                Else
                                    strCatLst = strCatLst + "," + oRs.Fields("IDCAT").Value.ToString()
                                End If
                                oRs.MoveNext()
                            End While
                            'Constitution de la condition de sélection sur la liste des categories
                            If Not String.IsNullOrEmpty(strCatLst) Then
                                strSqlWhereBuild.Append(" AND VIR.IDCAT in (")
                                strSqlWhereBuild.Append(strCatLst)
                                strSqlWhereBuild.Append(")")
                            End If

                            'Recupérer la liste des virement a supprimer
                            oCmd.CommandText = strSqlWhereBuild.ToString()

                            ' The finished VIR query runs once, and the builder is emptied
                            ' afterwards so the next rule starts its selection from nothing.
                            oRs = oCmd.Execute()
                            strSqlWhereBuild.Remove(0, strSqlWhereBuild.Length)
                            If Not oRs.EOF Then
                                ' GetRows copies every selected row before any delete runs, so the
                                ' deletions cannot disturb the list being walked.
                                aCats = oRs.GetRows()
                                oRs.Close()
                                oRs = Nothing
                                For nCat = 0 To aCats.GetLength(1) - 1
                                    ' Each selected transfer gets its own transaction, so rows
                                    ' already committed stay deleted if a later one fails; nTrans
                                    ' holds only the current level when the catch block runs.
                                    nTrans = oConnection.BeginTrans()
                                    ' The local names differ from the columns: strIdBatch holds
                                    ' column 0 (IDREMISE), strIdRemise column 1 (IDTRSVIR) and
                                    ' strIdTrsVir column 2 (IDBATCH). The argument order in the
                                    ' call swaps them back, so p_strIdRemise gets IDREMISE,
                                    ' p_strIdBatch IDBATCH and p_strIdTrsVir IDTRSVIR; change both
                                    ' sides together. A NULL column arrives as an empty string and
                                    ' steers m_RunSqlDelVir's branches.
                                    strIdBatch = aCats.GetValue(0, nCat).ToString()
                                    strIdRemise = aCats.GetValue(1, nCat).ToString()
                                    strIdTrsVir = aCats.GetValue(2, nCat).ToString()
                                    m_RunSqlDelVir(oCmd, strIdBatch, strIdTrsVir, strIdRemise)
                                    oConnection.CommitTrans()
                                Next
                            Else
                                oRs.Close()
                                oRs = Nothing
                            End If
                        End If
                    End If
                Next
            End If
            ' The connection is closed here only on normal exit; on error FreeDbContext receives
            ' it instead.
            oCmd = Nothing
            oConnection.Close()
            oConnection = Nothing
            strSqlBuild = Nothing
            strSqlWhereBuild = Nothing
        Catch ex As Exception
            strSqlBuild = Nothing
            strSqlWhereBuild = Nothing
            ' The builders are dropped first because they hold no database resources; the
            ' recordset, command, connection and transaction level go to FreeDbContext.
            FreeDbContext(oRs, oCmd, oConnection, nTrans)
            ' The stack trace is embedded in an HTML-style comment only while WriteStackTrace is
            ' false. The flag is then set, so later reports from any method that checks it carry
            ' just the message.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[12007]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[12007]" & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deletes one selected transfer, its remise or its batch, depending on which ids are
    ''' non-empty. The ids are appended to the SQL without quotes. It runs on the caller's Command,
    ''' so it belongs to the caller's open transaction, and errors are reported with tag [12008].
    ''' </summary>
    Public Sub m_RunSqlDelVir(ByRef p_oCmd As ADODB.Command, ByVal p_strIdRemise As String, ByVal p_strIdBatch As String, ByVal p_strIdTrsVir As String)
        Dim strSqlBuild As New System.Text.StringBuilder("", 512)
        Try
            ' Without a batch: a transfer id with no remise deletes only that VIR row, while a
            ' remise id deletes every VIR row of the remise and then the REMISE row. With neither
            ' a batch nor a transfer id, nothing is deleted.
            If String.IsNullOrEmpty(p_strIdBatch) Then
                If Not String.IsNullOrEmpty(p_strIdTrsVir) Then
                    If String.IsNullOrEmpty(p_strIdRemise) Then
                        strSqlBuild.Append("DELETE FROM VIR WHERE IDTRSVIR = ")
                        strSqlBuild.Append(p_strIdTrsVir)
                        p_oCmd.CommandText = strSqlBuild.ToString()
                        strSqlBuild.Remove(0, strSqlBuild.Length)
                        p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    Else
                        ' Deleting by IDREMISE also removes the remise's other transfers. If the
                        ' same rule selected those too, their later calls find nothing left and
                        ' delete zero rows, which is not an error. The VIR rows are removed before
                        ' the REMISE row they point to.
                        strSqlBuild.Append("DELETE FROM VIR WHERE IDREMISE = ")
                        strSqlBuild.Append(p_strIdRemise)
                        p_oCmd.CommandText = strSqlBuild.ToString()
                        strSqlBuild.Remove(0, strSqlBuild.Length)
                        p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                        strSqlBuild.Append("DELETE FROM REMISE WHERE IDREMISE = ")
                        strSqlBuild.Append(p_strIdRemise)
                        p_oCmd.CommandText = strSqlBuild.ToString()
                        strSqlBuild.Remove(0, strSqlBuild.Length)
                        p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    End If
                End If
            Else
                ' When a batch id is given, PAYBATCH and the remise are deleted here; the
                ' database deletes the batch's VIR rows with their PAYBATCH row.
                strSqlBuild.Append("DELETE FROM PAYBATCH WHERE IDBATCH = ")
                strSqlBuild.Append(p_strIdBatch)
                p_oCmd.CommandText = strSqlBuild.ToString()
                strSqlBuild.Remove(0, strSqlBuild.Length)
                p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                ' The remise is deleted only when its id is given; a batch without one removes
                ' just the PAYBATCH row. The transfer id is not used on this path.
                If Not String.IsNullOrEmpty(p_strIdRemise) Then
                    strSqlBuild.Append("DELETE FROM REMISE WHERE IDREMISE = ")
                    strSqlBuild.Append(p_strIdRemise)
                    p_oCmd.CommandText = strSqlBuild.ToString()
                    strSqlBuild.Remove(0, strSqlBuild.Length)
                    p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                End If
            End If

        Catch ex As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[12008]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[12008]" & ex.Message)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates one PAYBATCH row for an AP run and appends its generated IDBATCH to p_strIdBatch. It
    ''' then records the batch's initial status and an AP_EXEC link, all on the caller's Command,
    ''' and errors are reported with tag [12013].
    ''' </summary>
    Private Sub m_CreateOpBatchId(ByRef p_oCmd As ADODB.Command, ByVal p_strCpEntityName As String, ByVal p_strCpVuname As String, ByRef p_strIdBatch As StringBuilder, ByVal p_strApId As String)
        Dim datenow As New DateTime
        Dim nIdBatch As Long
        Dim strDateNow As String
        Dim strRandom As String = Nothing
        Dim oRandom As Random = New Random
        Dim strSqlBuild As New System.Text.StringBuilder("", 512)
        Try

            'Creation d'un identifiant de batch
            datenow = DateTime.Now
            ' The format escapes t, s and the quotes, giving an ODBC timestamp literal of the form
            ' {ts 'yyyy-MM-dd HH:mm:ss'}. Invariant culture keeps digits and separators fixed
            ' whatever the machine locale. The insert, the lookup and the status row all reuse
            ' this one literal, so they carry the same value to the second.
            strDateNow = datenow.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            ' Random.Next(n) returns a value from 0 to n-1, with n being the object's hash code
            ' masked to be non-negative; if that mask gives 0, Next returns 0.
            strRandom = oRandom.Next(oRandom.GetHashCode() And Integer.MaxValue).ToString()
            ' REC_DATE takes the server clock through {fn now()}, while DATE_TIME_CREAT takes the
            ' client-side literal built above.
            strSqlBuild.Append("INSERT INTO PAYBATCH (FILENAME,APP_ORI,APP_DESC,STATUS,RANDOM,REC_DATE,DATE_TIME_CREAT,VUNAME,IMPLEVEL,IMPSOURCE,IMPTYPE,IDFILE) VALUES ('$GENIDBATCH$','XBE','',0,")
            strSqlBuild.Append(strRandom)
            strSqlBuild.Append(",{fn now()},")
            strSqlBuild.Append(strDateNow.ToString())
            strSqlBuild.Append(",'")
            ' A Nothing user name becomes an empty string before its quotes are doubled.
            strSqlBuild.Append(If(p_strCpVuname, "").Replace("'", "''"))
            strSqlBuild.Append("',0,1,'op',null)")
            p_oCmd.CommandText = strSqlBuild.ToString()
            strSqlBuild.Remove(0, strSqlBuild.Length)
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            ' The generated id is read back by matching the random number and creation timestamp
            ' this insert chose itself. If two rows share both values, Fields(0) takes whichever
            ' row comes first.
            strSqlBuild.Append("select IDBATCH from PAYBATCH where RANDOM = ")
            strSqlBuild.Append(strRandom)
            strSqlBuild.Append(" AND DATE_TIME_CREAT = ")
            strSqlBuild.Append(strDateNow.ToString())
            p_oCmd.CommandText = strSqlBuild.ToString()
            strSqlBuild.Remove(0, strSqlBuild.Length)
            nIdBatch = p_oCmd.Execute().Fields(0).Value
            ' p_strIdBatch builds a comma-separated list across calls: with 12 already present and
            ' new id 15 it becomes 12,15, and the first id gets no leading comma.
            If p_strIdBatch.Length <> 0 Then
                p_strIdBatch.Append(",")
            End If
            p_strIdBatch.Append(nIdBatch)
            ' The initial status 0 reuses the same timestamp literal and writes $SYSTEM$ in both
            ' user-name columns.
            strSqlBuild.Append("INSERT INTO STATUS_PAYBATCH (IDBATCH,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) values (")
            strSqlBuild.Append(nIdBatch.ToString())
            strSqlBuild.Append(",0,")
            strSqlBuild.Append(strDateNow.ToString())
            strSqlBuild.Append(",'$SYSTEM$','$SYSTEM$')")
            p_oCmd.CommandText = strSqlBuild.ToString()
            strSqlBuild.Remove(0, strSqlBuild.Length)
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            ' AP_EXEC links the rule p_strApId, appended without quotes, to the new batch, with
            ' the status, notification and lock flags all 0.
            strSqlBuild.Append("INSERT INTO AP_EXEC (IDAP,IDBATCH,STATUS,ISNOTIFSENT,ISLOCKBY) VALUES (")
            strSqlBuild.Append(p_strApId)
            strSqlBuild.Append(",")
            strSqlBuild.Append(nIdBatch)
            strSqlBuild.Append(",0,0,0)")
            p_oCmd.CommandText = strSqlBuild.ToString()
            strSqlBuild.Remove(0, strSqlBuild.Length)
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            oRandom = Nothing
            datenow = Nothing
            strRandom = Nothing
            strSqlBuild = Nothing
        Catch ex As Exception
            oRandom = Nothing
            datenow = Nothing
            strRandom = Nothing
            strSqlBuild = Nothing
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[12013]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[12013]" & ex.Message)
            End If
        End Try
    End Sub

End Class
