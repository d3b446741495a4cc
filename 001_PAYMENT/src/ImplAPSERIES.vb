Imports ADODB
Imports System.Text

''' <summary>
''' Maintains the series kept as type-0 rows of the AP table for the current Entity_Name: it lists,
''' views, creates, edits, deletes and changes their status, and it also shows and drives their runs
''' through the AP_EXEC, AP_EXEC_HST and PAYBATCH tables. Every public method opens its own ADODB
''' connection to Dsn_Fi with a client-side cursor, runs SQL text built in StringBuilders, and then
''' closes the connection. On failure each method passes whatever it still holds to FreeDbContext
''' and reports through RaiseComException with its own bracketed code, from 7000 to 7011.
''' </summary>
Public Class ImplAPSERIES
    Inherits BASE

#Region "Private API"

    ''' <summary>
    ''' Win32 call that returns the locale identifier of the calling thread. ImplEditHstSeries
    ''' compares it with CLocaleId.CEnglish_United_States to decide whether dates are written
    ''' month-first or day-first.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("kernel32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto)>
    Private Shared Function GetThreadLocale() As Integer
    End Function

#End Region
#Region "Public Function"

    ''' -----------------------------------------------------------------------------
    ''' Project	 : PAYMENT
    ''' Class	 : ImplAPSERIES
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Modify Serie
    ''' </summary>
    ''' <param name="p_arrValues"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function ImplModSerie(ByRef p_arrValues As REQUESTDATA, ByVal p_iAll As Short) As Boolean

        'Construction du Where Clause 
        Dim strSQL As New StringBuilder("", 1024)
        ' ImplModSerie updates one AP row, found by IDAP and Entity_Name, inside a single
        ' transaction. The on/off columns come from whether a request key is present. When p_iAll
        ' is 1 it also rewrites LABEL, DATATYPE and APLEVEL and replaces the AP_CAT category
        ' links. The result is False on success. It stays True if the catch path returns after
        ' RaiseComException.
        Dim p_oConn As New Connection
        Dim p_oCmd As New Command
        Dim p_iLoop As Integer
        Dim arrIdCat() As String
        Dim p_iTransacId As Integer = 0

        'Return Code
        '============================================================================================
        '0:The Function has been successfully ended
        '1:An error occured while processing
        '============================================================================================
        ImplModSerie = True

        Try

            ' This is the opening sequence every public method in the class uses: prepare the
            ' command, choose a client cursor, open the DSN, apply InitConnection, then attach the
            ' command to the connection.
            InitCommand(p_oCmd, True)
            p_oConn.CursorLocation = CursorLocationEnum.adUseClient
            p_oConn.Open(Dsn_Fi)
            InitConnection(p_oConn)

            p_oCmd.ActiveConnection = p_oConn
            ' The value from BeginTrans is kept so the catch block can pass it to FreeDbContext.
            ' If the failure happens before this line, the value stays 0.
            p_iTransacId = p_oConn.BeginTrans

            strSQL.Append("UPDATE AP SET ")

            ' Each flag depends only on whether Item returns Nothing. Any present value, including
            ' "0" or an empty string, writes 1. For example, APSTATUS = "0" still sets STATUS = 1.
            If (p_arrValues.Item("APSTATUS") Is Nothing) Then
                strSQL.Append("STATUS = 0")
            Else
                strSQL.Append("STATUS = 1")
            End If

            If (p_arrValues.Item("RESTART") Is Nothing) Then
                strSQL.Append(",RESTART = 0")
            Else
                strSQL.Append(",RESTART = 1")
            End If

            ' Any p_iAll other than 1 limits the update to the flag columns. With 1, LABEL is
            ' written as an N'' literal with single quotes doubled, so a'b is stored from 'a''b'.
            ' DATATYPE and APLEVEL pass through CLng, so a non-numeric value throws before any SQL
            ' runs, and "2.5" is rounded to 2.
            If (p_iAll = 1) Then

                strSQL.Append(",LABEL = N'")
                strSQL.Append(p_arrValues.Item("APLABEL").ToString.Replace("'", "''"))
                strSQL.Append("'")
                strSQL.Append(",DATATYPE = ")
                strSQL.Append(CLng(p_arrValues.Item("DATATYPE").ToString).ToString)
                strSQL.Append(",APLEVEL = ")
                strSQL.Append(CLng(p_arrValues.Item("APLEVEL").ToString).ToString)

            End If
            ' MODEGESTBATCH is set to 1 on every modify, which matches the constant 1 that
            ' ImplCreateSerie inserts.
            strSQL.Append(",MODEGESTBATCH = 1")
            If (p_arrValues.Item("MODEMODIFBATCH") Is Nothing) Then
                strSQL.Append(",MODEMODIFBATCH = 0")
            Else
                strSQL.Append(",MODEMODIFBATCH = 1")
            End If

            If (p_arrValues.Item("MODEANNULBATCH") Is Nothing) Then
                strSQL.Append(",MODEANNULBATCH = 0")
            Else
                strSQL.Append(",MODEANNULBATCH = 1")
            End If

            ' When BREAKNOTIF is absent, both alert columns are set to SQL null. When it is
            ' present, each missing GRP1 or GRP2 becomes an empty N'' string rather than null, and
            ' present values have their quotes doubled.
            If (p_arrValues.Item("BREAKNOTIF") Is Nothing) Then
                strSQL.Append(",BREAK_NOTIF = 0,BREAK_ALERT1 = null,BREAK_ALERT2 = null")
            Else
                strSQL.Append(",BREAK_NOTIF = 1,BREAK_ALERT1 = N'")
                If (p_arrValues.Item("GRP1") Is Nothing) Then
                    strSQL.Append("',BREAK_ALERT2 = N'")
                Else
                    strSQL.Append(p_arrValues.Item("GRP1").ToString.Replace("'", "''"))
                    strSQL.Append("',BREAK_ALERT2 = N'")
                End If
                If (p_arrValues.Item("GRP2") Is Nothing) Then
                    strSQL.Append("'")
                Else
                    strSQL.Append(p_arrValues.Item("GRP2").ToString.Replace("'", "''"))
                    strSQL.Append("'")
                End If
            End If

            ' IDAP goes through CLng, so a non-numeric id fails here and the transaction is never
            ' committed. A numeric id that matches no row for this entity updates nothing and
            ' raises no error.
            strSQL.Append(" WHERE IDAP =")
            strSQL.Append(CLng(p_arrValues.Item("IDAP").ToString).ToString)
            strSQL.Append(" AND  VPNAME = '")
            strSQL.Append(Entity_Name)
            strSQL.Append("'")
            p_oCmd.CommandText = strSQL.ToString
            p_oCmd.Execute()

            ' The category list is replaced only on a full edit that carries IDCATLST. If IDCATLST
            ' is absent, the existing AP_CAT rows are left as they are.
            If (p_iAll = 1) Then
                If (p_arrValues.Item("IDCATLST") Is Nothing) Then
                Else
                    ' The parameterised existence check on IDAP and VPNAME must run before the
                    ' delete. The AP_CAT delete below filters by IDAP alone, so this check is what
                    ' keeps one entity from removing another entity's category links. When the
                    ' count is 0, the ArgumentException goes to the catch block together with the
                    ' UPDATE already run.
                    If CLng(m_NewCmd(p_oConn, "SELECT COUNT(*) FROM AP WHERE IDAP = ? AND VPNAME = ?", CLng(p_arrValues.Item("IDAP").ToString), Entity_Name).Execute().Fields(0).Value) = 0 Then Throw New ArgumentException("IDAP")
                    strSQL.Remove(0, strSQL.Length)
                    strSQL.Append("DELETE FROM AP_CAT WHERE IDAP = ")
                    strSQL.Append(CLng(p_arrValues.Item("IDAP").ToString).ToString)
                    p_oCmd.CommandText = strSQL.ToString
                    p_oCmd.Execute()

                    strSQL.Remove(0, strSQL.Length)

                    ' The list is split on commas, so "4,9" produces two INSERTs, for IDCAT 4 and
                    ' 9. An empty entry such as the one in "4,,9" makes CLng fail, and the whole
                    ' transaction then goes to the catch block.
                    arrIdCat = p_arrValues.Item("IDCATLST").ToString.Split(",")

                    For p_iLoop = 0 To arrIdCat.Length - 1

                        strSQL.Append("INSERT INTO AP_CAT (IDCAT,IDAP) VALUES(")
                        strSQL.Append(CLng(arrIdCat(p_iLoop)).ToString)
                        strSQL.Append(",")
                        strSQL.Append(CLng(p_arrValues.Item("IDAP").ToString).ToString)
                        strSQL.Append(")")

                        p_oCmd.CommandText = strSQL.ToString
                        p_oCmd.Execute()
                        strSQL.Remove(0, strSQL.Length)

                    Next p_iLoop
                End If
            End If

            ' The commit comes after every statement, so the flag update and the category rewrite
            ' succeed or fail together. The success value is set only after the connection is
            ' closed.
            p_oConn.CommitTrans()
            p_oCmd = Nothing
            p_oConn.Close()
            p_oConn = Nothing
            strSQL = Nothing

            ImplModSerie = False

        Catch p_oEx As Exception

            ' On failure the command, the connection and the transaction id all go to
            ' FreeDbContext. The recordset argument is Nothing because this method opens none.
            strSQL = Nothing
            Call FreeDbContext(Nothing, p_oCmd, p_oConn, p_iTransacId)
            If Not p_oCmd Is Nothing Then p_oCmd = Nothing
            If Not p_oConn Is Nothing Then p_oConn = Nothing

            ' Only the first failure that reaches one of these handlers adds the stack trace,
            ' inside an HTML comment. That failure sets WriteStackTrace, and no method in this
            ' class clears it, so later failures report only the coded message.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[7007]" & p_oEx.Message & "<!--" & p_oEx.StackTrace & "-->")
            Else
                RaiseComException("[7007]" & p_oEx.Message)
            End If

        End Try

    End Function

    ''' -----------------------------------------------------------------------------
    ''' Project	 : PAYMENT
    ''' Class	 : ImplAPSERIES
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Suppression d'une serie
    ''' </summary>
    ''' <param name="p_arrValues"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function ImplDelSerie(ByRef p_arrValues As REQUESTDATA) As Boolean
        ' ImplDelSerie deletes the selected series of this entity in one transaction, but only
        ' rows with STATUS = 0 and APTYPE = 0. Rows with any other status are left in place. The
        ' selection comes either as "ALL" with an exclusion list, or as a list of individual
        ' entries that goAsyncMode produces.
        Dim p_iTransacId As Integer = 0

        'Construction du Where Clause 
        Dim strSQL As New StringBuilder("", 1024)
        Dim p_oConn As New Connection
        Dim p_oCmd As New Command

        Dim p_iLoop As Integer
        Dim p_iPos As Integer
        Dim p_strNumElmnt As String = ""
        Dim p_strUnselect As String = ""
        Dim p_strGlobal As String = ""
        Dim p_strNbRefRq As String = ""

        Dim p_strFilter As New StringBuilder("", 2048)
        Dim p_strArrFilter() As String = Nothing

        'Return Code
        '============================================================================================
        '0:The Function has been successfully ended
        '1:An error occured while processing
        '============================================================================================
        ImplDelSerie = True

        Try

            InitCommand(p_oCmd, True)
            p_oConn.CursorLocation = CursorLocationEnum.adUseClient
            p_oConn.Open(Dsn_Fi)
            InitConnection(p_oConn)
            p_oCmd.ActiveConnection = p_oConn

            ' The three selection strings stay empty when their keys are absent. They are passed
            ' to goAsyncMode as they are.
            If (p_arrValues.Item("NB_REF") IsNot Nothing) Then
                p_strNumElmnt = p_arrValues.Item("NB_REF").ToString
            End If

            If (p_arrValues.Item("NB_REF_RMV") IsNot Nothing) Then
                p_strUnselect = p_arrValues.Item("NB_REF_RMV").ToString
            End If

            If (p_arrValues.Item("NB_REF_ALL") IsNot Nothing) Then
                p_strGlobal = p_arrValues.Item("NB_REF_ALL").ToString
            End If

            ' NB_REF_RQ works only as a switch. Its content is never used; when it is non-empty,
            ' the text from m_SerieIdQuery is used instead.
            If (p_arrValues.Item("NB_REF_RQ") IsNot Nothing) AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("NB_REF_RQ").ToString) Then
                p_strNbRefRq = m_SerieIdQuery()
            End If

            ' goAsyncMode gets the selection strings, the filter builder, the still-Nothing array
            ' and the command. The code after it reads p_strFilter and p_strArrFilter, so the
            ' non-ALL branch needs the array to have been assigned by this call.
            Me.goAsyncMode(p_strGlobal, p_strNbRefRq, p_strUnselect, p_strNumElmnt, p_strFilter, p_strArrFilter, p_oCmd, "AP", "AP.IDAP", "", False)


            ' The transaction begins only after goAsyncMode. Any statement that call runs through
            ' p_oCmd therefore runs outside this transaction.
            p_iTransacId = p_oConn.BeginTrans

            ' String.Compare here is case-sensitive, so "all" does not take this branch and falls
            ' through to the per-entry loop.
            If 0 = String.Compare(p_strGlobal, "ALL") Then

                ' If "ALL" is sent without NB_REF_RQ, nothing is deleted, and the empty
                ' transaction is still committed.
                If Not String.IsNullOrEmpty(p_strNbRefRq) Then

                    strSQL.Append("DELETE FROM AP ")
                    strSQL.Append(" WHERE STATUS = 0 AND AP.APTYPE = 0 AND AP.IDAP in (")
                    strSQL.Append(p_strNbRefRq)
                    strSQL.Append(") AND VPNAME = '")
                    strSQL.Append(Entity_Name)
                    strSQL.Append("' ")
                    ' A non-empty p_strFilter at this point is treated as a comma list of IDAP
                    ' values to keep, and it is appended as a NOT IN clause.
                    If p_strFilter.Length <> 0 Then
                        strSQL.Append(" and AP.IDAP not in (")
                        strSQL.Append(p_strFilter.ToString())
                        strSQL.Append(")")
                    End If

                    p_oCmd.CommandText = strSQL.ToString
                    p_oCmd.Execute()
                End If

            Else

                ' Index 0 of the array is skipped. With a one-element array the loop does not run
                ' and nothing is deleted. Each entry is cut after its first '='; for "x=42",
                ' IndexOf gives 1 and Substring(2, 2) gives "42". An entry with no '=' gives -1
                ' and is used whole.
                For p_iLoop = 1 To p_strArrFilter.GetLength(0) - 1
                    p_iPos = p_strArrFilter(p_iLoop).IndexOf("="c)

                    ' A comma is added only after the first id of each batch. This works because
                    ' the builder is emptied after every flush.
                    If p_strFilter.Length = 0 Then
                        p_strFilter.Append(p_strArrFilter(p_iLoop).Substring(p_iPos + 1, p_strArrFilter(p_iLoop).Length - 1 - p_iPos))
                    Else
                        p_strFilter.Append(",")
                        p_strFilter.Append(p_strArrFilter(p_iLoop).Substring(p_iPos + 1, p_strArrFilter(p_iLoop).Length - 1 - p_iPos))
                    End If

                    ' A DELETE runs whenever the id list passes 2500 characters, or when the last
                    ' entry is reached. With 5-digit ids, each id adds 6 characters, so the first
                    ' statement carries 418 ids (6*418-1 = 2507). The remainder goes out with the
                    ' last entry.
                    If p_strFilter.Length > 2500 Or p_iLoop = (p_strArrFilter.GetLength(0) - 1) Then
                        strSQL.Append("DELETE FROM AP ")
                        strSQL.Append(" WHERE STATUS = 0 AND AP.APTYPE = 0 AND AP.IDAP in (")
                        strSQL.Append(p_strFilter.ToString())
                        strSQL.Append(") AND VPNAME = '")
                        strSQL.Append(Entity_Name)
                        strSQL.Append("'")

                        p_oCmd.CommandText = strSQL.ToString
                        ' The SQL builder can be emptied before Execute because CommandText
                        ' already holds its own copy of the text.
                        strSQL.Remove(0, strSQL.Length)

                        p_oCmd.Execute()
                        p_strFilter.Remove(0, p_strFilter.Length)
                    End If

                Next

            End If

            ' All batches are committed together, so a failure in a later batch also undoes the
            ' earlier ones, through the catch block.
            p_oConn.CommitTrans()
            p_oCmd = Nothing
            p_oConn.Close()
            p_oConn = Nothing
            strSQL = Nothing
            p_strFilter = Nothing

            ImplDelSerie = False

        Catch p_oEx As Exception

            ' This error path matches ImplModSerie, with its own code 7006.
            strSQL = Nothing
            p_strFilter = Nothing
            Call FreeDbContext(Nothing, p_oCmd, p_oConn, p_iTransacId)
            If Not p_oCmd Is Nothing Then p_oCmd = Nothing
            If Not p_oConn Is Nothing Then p_oConn = Nothing

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[7006]" & p_oEx.Message & "<!--" & p_oEx.StackTrace & "-->")
            Else
                RaiseComException("[7006]" & p_oEx.Message)
            End If

        End Try

    End Function

    ''' -----------------------------------------------------------------------------
    ''' Project	 : PAYMENT
    ''' Class	 : ImplAPSERIES
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Change STATUS of on serie
    ''' </summary>
    ''' <param name="p_arrValues"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function ImplChgStatusSerie(ByRef p_arrValues As REQUESTDATA, ByVal p_iStatus As Integer) As Boolean
        ' ImplChgStatusSerie writes p_iStatus into STATUS for the selected type-0 series of this
        ' entity. It uses the same selection handling and batching as ImplDelSerie, but any
        ' current STATUS qualifies, not only 0. The result is False on success.
        Dim p_iTransacId As Integer = 0

        'Construction du Where Clause 
        Dim strSQL As New StringBuilder("", 1024)
        Dim p_oConn As New Connection
        Dim p_oCmd As New Command

        Dim p_iLoop As Integer
        Dim p_iPos As Integer
        Dim p_strNumElmnt As String = ""
        Dim p_strUnselect As String = ""
        Dim p_strGlobal As String = ""
        Dim p_strNbRefRq As String = ""

        Dim p_strFilter As New StringBuilder("", 2048)
        Dim p_strArrFilter() As String = Nothing

        'Return Code
        '============================================================================================
        '0:The Function has been successfully ended
        '1:An error occured while processing
        '============================================================================================
        ImplChgStatusSerie = True

        Try

            InitCommand(p_oCmd, True)
            p_oConn.CursorLocation = CursorLocationEnum.adUseClient
            p_oConn.Open(Dsn_Fi)
            InitConnection(p_oConn)
            p_oCmd.ActiveConnection = p_oConn

            If (p_arrValues.Item("NB_REF") IsNot Nothing) Then
                p_strNumElmnt = p_arrValues.Item("NB_REF").ToString
            End If

            If (p_arrValues.Item("NB_REF_RMV") IsNot Nothing) Then
                p_strUnselect = p_arrValues.Item("NB_REF_RMV").ToString
            End If

            If (p_arrValues.Item("NB_REF_ALL") IsNot Nothing) Then
                p_strGlobal = p_arrValues.Item("NB_REF_ALL").ToString
            End If

            ' As in ImplDelSerie, the request value only switches on the use of m_SerieIdQuery as
            ' the IN subquery.
            If (p_arrValues.Item("NB_REF_RQ") IsNot Nothing) AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("NB_REF_RQ").ToString) Then
                p_strNbRefRq = m_SerieIdQuery()
            End If

            Me.goAsyncMode(p_strGlobal, p_strNbRefRq, p_strUnselect, p_strNumElmnt, p_strFilter, p_strArrFilter, p_oCmd, "AP", "AP.IDAP", "", False)

            p_iTransacId = p_oConn.BeginTrans

            ' The "ALL" match is case-sensitive. Without NB_REF_RQ this branch changes nothing but
            ' still commits.
            If 0 = String.Compare(p_strGlobal, "ALL") Then

                If Not String.IsNullOrEmpty(p_strNbRefRq) Then

                    ' p_iStatus is written in its Integer text form, so no range check is applied
                    ' and any integer is stored.
                    strSQL.Append("UPDATE AP SET STATUS = ")
                    strSQL.Append(p_iStatus.ToString)
                    strSQL.Append(" WHERE AP.APTYPE = 0 AND AP.IDAP in (")
                    strSQL.Append(p_strNbRefRq)
                    strSQL.Append(") AND VPNAME = '")
                    strSQL.Append(Entity_Name)
                    strSQL.Append("' ")
                    If p_strFilter.Length <> 0 Then
                        strSQL.Append(" and AP.IDAP not in (")
                        strSQL.Append(p_strFilter.ToString())
                        strSQL.Append(")")
                    End If

                    p_oCmd.CommandText = strSQL.ToString
                    p_oCmd.Execute()
                End If

            Else

                ' The id extraction and flushing follow the same rules as the loop in
                ' ImplDelSerie. Entries start at index 1, the value after '=' is taken, and an
                ' UPDATE is issued once the list passes 2500 characters or the last entry is
                ' reached.
                For p_iLoop = 1 To p_strArrFilter.GetLength(0) - 1
                    p_iPos = p_strArrFilter(p_iLoop).IndexOf("="c)

                    If p_strFilter.Length = 0 Then
                        p_strFilter.Append(p_strArrFilter(p_iLoop).Substring(p_iPos + 1, p_strArrFilter(p_iLoop).Length - 1 - p_iPos))
                    Else
                        p_strFilter.Append(",")
                        p_strFilter.Append(p_strArrFilter(p_iLoop).Substring(p_iPos + 1, p_strArrFilter(p_iLoop).Length - 1 - p_iPos))
                    End If

                    If p_strFilter.Length > 2500 Or p_iLoop = (p_strArrFilter.GetLength(0) - 1) Then
                        strSQL.Append("UPDATE AP SET STATUS = ")
                        strSQL.Append(p_iStatus.ToString)
                        strSQL.Append(" WHERE AP.APTYPE = 0 AND AP.IDAP in (")
                        strSQL.Append(p_strFilter.ToString())
                        strSQL.Append(") AND VPNAME = '")
                        strSQL.Append(Entity_Name)
                        strSQL.Append("' ")

                        p_oCmd.CommandText = strSQL.ToString
                        strSQL.Remove(0, strSQL.Length)

                        p_oCmd.Execute()
                        ' The id list is emptied after each UPDATE so that the next batch starts
                        ' with no leading comma.
                        p_strFilter.Remove(0, p_strFilter.Length)
                    End If
                Next
            End If

            ' One commit covers every batch UPDATE.
            p_oConn.CommitTrans()
            p_oCmd = Nothing
            p_oConn.Close()
            p_oConn = Nothing
            strSQL = Nothing
            p_strFilter = Nothing

            ImplChgStatusSerie = False

        Catch p_oEx As Exception

            ' This error path matches ImplModSerie, with its own code 7005.
            strSQL = Nothing
            p_strFilter = Nothing
            Call FreeDbContext(Nothing, p_oCmd, p_oConn, p_iTransacId)
            If Not p_oCmd Is Nothing Then p_oCmd = Nothing
            If Not p_oConn Is Nothing Then p_oConn = Nothing

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[7005]" & p_oEx.Message & "<!--" & p_oEx.StackTrace & "-->")
            Else
                RaiseComException("[7005]" & p_oEx.Message)
            End If

        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' Project	 : PAYMENT
    ''' Class	 : ImplAPSERIES
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Liste des séries
    ''' </summary>
    ''' <param name="p_strCurrentPage">
    ''' Page courante
    ''' </param>
    ''' <param name="p_strPageSize">
    ''' Taille de la page
    ''' </param>
    ''' <returns>
    ''' Résultat en XML
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function ImplLstSeries(ByVal p_strCurrentPage As String, _
                                  ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", _
                                  Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String
        'Construction du Where Clause 
        Dim strXml As New StringBuilder("", 4096)
        ' ImplLstSeries returns an XML string with four parts, in this order: a values block that
        ' echoes the selection, the pagination markup from GetPagination, one page of series rows,
        ' and, for each row, its category labels. If the query finds no series, the lstap element
        ' is left out.
        Dim strCountSQL As New StringBuilder("", 1024)
        Dim strSQL As New StringBuilder("", 1024)
        Dim p_oConn As New Connection
        Dim p_oCmd As New Command
        Dim p_oRs As Recordset = Nothing
        Dim arrRes As System.Array
        Dim p_iIndRow As Integer
        Dim strHlpSQL As New StringBuilder("", 256)
        Dim p_clsPayORDERPAY As New ImplORDERPAY
        'Valeur de retour par défaut en cas d'erreur
        ImplLstSeries = ""

        Try

            InitCommand(p_oCmd, True)
            p_oConn.CursorLocation = CursorLocationEnum.adUseClient
            p_oConn.Open(Dsn_Fi)
            InitConnection(p_oConn)
            p_oCmd.ActiveConnection = p_oConn

            'Nombre d'éléments
            strCountSQL.Append("SELECT COUNT(*) AS NUMELMNT FROM AP WHERE AP.APTYPE = 0 AND VPNAME = '")
            ' This count uses the same APTYPE and VPNAME filter as the list query. GetPagination
            ' receives it so that its page figures match the rows listed below.
            strCountSQL.Append(Entity_Name)
            strCountSQL.Append("'")

            'Requete SQL
            strSQL.Append("SELECT AP.IDAP,AP.LABEL,AP.DATATYPE,AP.APLEVEL,AP.STATUS,sum(CASE WHEN AP_TASK.IDAP IS NULL THEN 0 ELSE 1  END) AS NBTASK, AP.CP FROM AP LEFT OUTER JOIN AP_TASK ON AP.IDAP = AP_TASK.IDAP WHERE AP.APTYPE = 0 AND AP.VPNAME = '")
            ' The LEFT OUTER JOIN keeps series that have no AP_TASK rows, and the SUM of the CASE
            ' gives them 0 tasks. The column order fixes the arrRes indexes used below: 0 IDAP, 1
            ' LABEL, 2 DATATYPE, 3 APLEVEL, 4 STATUS, 5 NBTASK, 6 CP.
            strSQL.Append(Entity_Name)
            strSQL.Append("' GROUP BY AP.IDAP,AP.LABEL,AP.DATATYPE,AP.APLEVEL,AP.STATUS,AP.CP")

            'On construit le cmd xml
            strXml.Append("<values>")
            ' The selection strings are echoed inside CDATA without changes, except that
            ' nb_ref_all is trimmed. The element names match the request keys NB_REF, NB_REF_RMV,
            ' NB_REF_ALL and NB_REF_RQ that ImplDelSerie and ImplChgStatusSerie read.
            strXml.Append("<nb_ref><![CDATA[")
            strXml.Append(p_strNbRef)
            strXml.Append("]]></nb_ref>")
            strXml.Append("<nb_ref_rmv><![CDATA[")
            strXml.Append(p_strNbRefRmv)
            strXml.Append("]]></nb_ref_rmv>")
            strXml.Append("<nb_ref_all><![CDATA[")
            strXml.Append(p_NbRefAll.Trim)
            strXml.Append("]]></nb_ref_all>")
            strXml.Append("<nb_ref_rq><![CDATA[")
            ' nb_ref_rq carries the id subquery from m_SerieIdQuery, passed through TxtToBase64
            ' rather than as plain text.
            strHlpSQL.Append(m_SerieIdQuery())

            strXml.Append(Me.TxtToBase64(strHlpSQL.ToString))
            strXml.Append("]]></nb_ref_rq>")
            strXml.Append("</values>")

            strXml.Append(GetPagination(p_strCurrentPage, p_strPageSize, strCountSQL.ToString, p_oCmd, ""))

            p_oCmd.CommandText = strSQL.ToString
            strSQL.Remove(0, strSQL.Length)
            p_oRs = p_oCmd.Execute
            If p_oRs.EOF = False Then

                'positionnement du recordset sur la page courante.
                If Not String.IsNullOrEmpty(p_strCurrentPage) Then
                    ' The page is reached by skipping rows. For page 3 with a size of 20, Move
                    ' skips 40 rows and GetRows reads up to 20. With an empty page number, the
                    ' first rows are read. CInt needs a numeric page size in both branches.
                    p_oRs.Move((CInt(p_strCurrentPage) - 1) * CInt(p_strPageSize))
                    arrRes = p_oRs.GetRows((CInt(p_strPageSize)))
                Else
                    arrRes = p_oRs.GetRows((CInt(p_strPageSize)))
                End If

                p_oRs.Close()
                p_oRs = Nothing

                strXml.Append("<lstap>")

                ' GetRows returns an array indexed as (field, row), so dimension 1 holds the
                ' number of rows actually read. On the last page this can be fewer than the page
                ' size.
                For p_iIndRow = 0 To arrRes.GetLength(1) - 1


                    strXml.Append("<row>")

                    strXml.Append("<id>")
                    strXml.Append(arrRes.GetValue(0, p_iIndRow).ToString)
                    strXml.Append("</id>")

                    strXml.Append("<label><![CDATA[")
                    strXml.Append(arrRes.GetValue(1, p_iIndRow).ToString)
                    strXml.Append("]]></label>")

                    strXml.Append("<datatype>")
                    strXml.Append(arrRes.GetValue(2, p_iIndRow).ToString)
                    strXml.Append("</datatype>")

                    strXml.Append("<level>")
                    strXml.Append(arrRes.GetValue(3, p_iIndRow).ToString)
                    strXml.Append("</level>")

                    strXml.Append("<status>")
                    strXml.Append(arrRes.GetValue(4, p_iIndRow).ToString)
                    strXml.Append("</status>")

                    strXml.Append("<nbtask>")
                    strXml.Append(arrRes.GetValue(5, p_iIndRow).ToString)
                    strXml.Append("</nbtask>")

                    strXml.Append("<lstcat>")
                    ' For each series, a second query lists the labels of its linked categories.
                    ' Categories listed in AUTOACCTRANS for the current User_Name are left out.
                    strSQL.Append("SELECT CAT_TRANS_PAY.LIBELLE FROM CAT_TRANS_PAY,AP_CAT WHERE AP_CAT.IDCAT = CAT_TRANS_PAY.IDCAT AND CAT_TRANS_PAY.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
                    strSQL.Append(User_Name)
                    strSQL.Append("') AND IDAP = ")
                    strSQL.Append(arrRes.GetValue(0, p_iIndRow).ToString)
                    strSQL.Append(" AND ")
                    ' When DATATYPE is 7 and CP_Type is 1, the series' own CP column decides the
                    ' clause. CP = 1 asks GetCatTransPayClauseForOp for type 1. Any other value
                    ' limits the labels to this entity's categories with RESCP = 0. Every other
                    ' case uses the instance's CP_Type.
                    If CInt(arrRes.GetValue(2, p_iIndRow)) = 7 AndAlso Me.CP_Type = 1 Then
                        If CInt(arrRes.GetValue(6, p_iIndRow)) = 1 Then
                            strSQL.Append(Me.GetCatTransPayClauseForOp(arrRes.GetValue(2, p_iIndRow).ToString(), "CAT_TRANS_PAY", 1S, Me.CP_Name, Me.Entity_Name))
                        Else
                            strSQL.Append("CAT_TRANS_PAY.VPNAME='")
                            strSQL.Append(Me.Entity_Name)
                            strSQL.Append("' AND CAT_TRANS_PAY.RESCP = 0")
                        End If
                    Else
                        strSQL.Append(Me.GetCatTransPayClauseForOp(arrRes.GetValue(2, p_iIndRow).ToString(), "CAT_TRANS_PAY", Me.CP_Type, Me.CP_Name, Me.Entity_Name))
                    End If

                    p_oCmd.CommandText = strSQL.ToString
                    strSQL.Remove(0, strSQL.Length)

                    ' The same command is reused for each row's label query. The page recordset
                    ' was already closed after GetRows, so p_oRs is free to hold this result.
                    p_oRs = p_oCmd.Execute

                    While Not p_oRs.EOF
                        strXml.Append("<n><![CDATA[")
                        strXml.Append(p_oRs.Fields("LIBELLE").Value.ToString)
                        strXml.Append("]]></n>")

                        p_oRs.MoveNext()
                    End While
                    p_oRs.Close()
                    p_oRs = Nothing
                    strXml.Append("</lstcat>")

                    strXml.Append("</row>")

                Next p_iIndRow

                strXml.Append("</lstap>")

            Else
                ' When the list is empty, only the values block and the pagination are returned.
                p_oRs.Close()
                p_oRs = Nothing
            End If
            p_oCmd = Nothing
            p_oConn.Close()
            p_oConn = Nothing
            strCountSQL = Nothing
            strSQL = Nothing
            strHlpSQL = Nothing
            ' The XML is assigned only after every part has been built. On failure the function
            ' keeps its default, an empty string.
            ImplLstSeries = strXml.ToString()

        Catch p_oEx As Exception

            ' Here the open recordset is passed to FreeDbContext as well, because a failure inside
            ' the row loop can leave one open.
            Call FreeDbContext(p_oRs, p_oCmd, p_oConn, 0)
            strCountSQL = Nothing
            strSQL = Nothing
            strHlpSQL = Nothing

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[7000]" & p_oEx.Message & "<!--" & p_oEx.StackTrace & "-->")
            Else
                RaiseComException("[7000]" & p_oEx.Message)
            End If

        End Try

    End Function

    ''' -----------------------------------------------------------------------------
    ''' Project	 : PAYMENT
    ''' Class	 : ImplAPSERIES
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Création d'une série
    ''' </summary>
    ''' <param name="p_arrValues"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function ImplCreateSerie(ByRef p_arrValues As REQUESTDATA) As Long

        ' ImplCreateSerie inserts a new type-0 AP row and its AP_CAT links in one transaction, and
        ' returns the new IDAP. The return value is 0 until the commit succeeds. The new key is
        ' found again by searching for the RECDATE and RANDOM values the insert just wrote.
        Dim p_oConn As Connection = New Connection()
        Dim p_oCmd As Command = New Command()
        Dim strSQL As New StringBuilder("", 4096)
        Dim p_iRecDate As New DateTime
        Dim p_oRandom As New Random
        Dim p_strDatetime As String
        Dim p_strRandom As String
        Dim p_lngIdAp As Long
        Dim p_arrIdCat() As String
        Dim p_iLoop As Integer
        Dim p_iTransacId As Integer = 0

        ImplCreateSerie = 0

        Try

            InitCommand(p_oCmd, True)
            p_oConn.CursorLocation = CursorLocationEnum.adUseClient
            p_oConn.Open(Dsn_Fi)
            InitConnection(p_oConn)

            p_iTransacId = p_oConn.BeginTrans
            p_oCmd.ActiveConnection = p_oConn

            p_iRecDate = DateTime.Now
            ' The escaped format turns the current time into an ODBC timestamp literal, {ts
            ' 'yyyy-MM-dd HH:mm:ss'}, written with the invariant culture so the digits do not
            ' depend on the thread culture. Precision stops at whole seconds.
            p_strDatetime = p_iRecDate.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            p_iRecDate = Nothing

            ' The upper bound is the Random object's hash code with the sign bit cleared, so the
            ' result lies between 0 and that bound minus one. A bound of 0 gives 0. This number
            ' and the timestamp together are the only key used to find the new row again.
            p_strRandom = p_oRandom.Next(p_oRandom.GetHashCode() And Integer.MaxValue).ToString
            p_oRandom = Nothing

            'INSERT dans la table AP
            strSQL.Append("INSERT INTO AP (RECDATE,RANDOM,APTYPE,STATUS,VPNAME,LABEL,DATATYPE,APLEVEL,RESTART,MODEGESTBATCH,MODEMODIFBATCH,MODEANNULBATCH,BREAK_NOTIF,BREAK_ALERT1,BREAK_ALERT2,CP) values (")
            strSQL.Append(p_strDatetime)
            strSQL.Append(",")
            strSQL.Append(p_strRandom)
            strSQL.Append(",0,")

            If (p_arrValues.Item("APSTATUS") Is Nothing) Then
                ' The status value is followed by the opening quote of the VPNAME literal, which
                ' the Entity_Name append below completes.
                strSQL.Append("0,'")
            Else
                strSQL.Append("1,'")
            End If

            strSQL.Append(Entity_Name)
            strSQL.Append("',N'")
            ' The value order must match the column list above. After STATUS and VPNAME come LABEL
            ' (N'' with quotes doubled), then DATATYPE and APLEVEL as CLng values, which throw
            ' when not numeric.
            strSQL.Append(p_arrValues.Item("APLABEL").ToString.Replace("'", "''"))
            strSQL.Append("',")
            strSQL.Append(CLng(p_arrValues.Item("DATATYPE").ToString).ToString)
            strSQL.Append(",")
            strSQL.Append(CLng(p_arrValues.Item("APLEVEL").ToString).ToString)
            strSQL.Append(",")

            If (p_arrValues.Item("RESTART") Is Nothing) Then
                strSQL.Append("0,")
            Else
                strSQL.Append("1,")
            End If

            ' This is the constant MODEGESTBATCH value. It takes the tenth position in the column
            ' list, between RESTART and MODEMODIFBATCH.
            strSQL.Append("1,")

            If (p_arrValues.Item("MODEMODIFBATCH") Is Nothing) Then
                strSQL.Append("0,")
            Else
                strSQL.Append("1,")
            End If

            If (p_arrValues.Item("MODEANNULBATCH") Is Nothing) Then
                strSQL.Append("0,")
            Else
                strSQL.Append("1,")
            End If

            If (p_arrValues.Item("BREAKNOTIF") Is Nothing) Then
                ' The break-notification values follow the same rules as in ImplModSerie: nulls
                ' when absent, and empty N'' strings for a missing GRP1 or GRP2 when present.
                strSQL.Append("0,null,null")
            Else
                strSQL.Append("1,N'")
                If (p_arrValues.Item("GRP1") Is Nothing) Then
                    strSQL.Append("',N'")
                Else
                    strSQL.Append(p_arrValues.Item("GRP1").ToString.Replace("'", "''"))
                    strSQL.Append("',N'")
                End If
                If (p_arrValues.Item("GRP2") Is Nothing) Then
                    strSQL.Append("'")
                Else
                    strSQL.Append(p_arrValues.Item("GRP2").ToString.Replace("'", "''"))
                    strSQL.Append("'")
                End If
            End If

            ' CP is a presence flag like the others. It is set only at creation; ImplModSerie
            ' never writes it.
            If (p_arrValues.Item("CP") Is Nothing) Then
                strSQL.Append(",0")
            Else
                strSQL.Append(",1")
            End If


            strSQL.Append(")")

            p_oCmd.CommandText = strSQL.ToString
            p_oCmd.Execute()
            strSQL.Remove(0, strSQL.Length)

            ' The lookup reuses the exact timestamp and random strings from the INSERT, so its
            ' WHERE matches the values just stored.
            strSQL.Append("SELECT IDAP FROM AP WHERE RECDATE = ")
            strSQL.Append(p_strDatetime)
            strSQL.Append("AND RANDOM = ")
            strSQL.Append(p_strRandom)

            p_oCmd.CommandText = strSQL.ToString
            ' Fields(0) of the first returned row supplies the new id. Every later AP_CAT insert
            ' uses this id.
            p_lngIdAp = p_oCmd.Execute.Fields(0).Value
            strSQL.Remove(0, strSQL.Length)

            If (p_arrValues.Item("IDCATLST") Is Nothing) Then
            Else
                ' The category list is split on commas, and each entry is inserted through CLng.
                ' "3,8" creates two links to the new id, and an empty entry makes the whole
                ' creation fail in the catch block.
                p_arrIdCat = p_arrValues.Item("IDCATLST").ToString.Split(",")

                For p_iLoop = 0 To p_arrIdCat.Length - 1

                    strSQL.Append("INSERT INTO AP_CAT (IDCAT,IDAP) VALUES(")
                    strSQL.Append(CLng(p_arrIdCat(p_iLoop)).ToString)
                    strSQL.Append(",")
                    strSQL.Append(p_lngIdAp.ToString)
                    strSQL.Append(")")

                    p_oCmd.CommandText = strSQL.ToString
                    p_oCmd.Execute()

                    strSQL.Remove(0, strSQL.Length)
                Next p_iLoop

            End If

            p_oConn.CommitTrans()
            strSQL = Nothing
            p_oCmd = Nothing
            p_oConn.Close()
            p_oConn = Nothing

            ' The id is returned only after the commit and the close have succeeded.
            ImplCreateSerie = p_lngIdAp

        Catch p_oEx As Exception

            ' Only the transaction id and the ADO objects go to FreeDbContext, since this method
            ' opens no recordset.
            strSQL = Nothing
            p_iRecDate = Nothing
            p_oRandom = Nothing
            Call FreeDbContext(Nothing, p_oCmd, p_oConn, p_iTransacId)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[7004]" & p_oEx.Message & "<!--" & p_oEx.StackTrace & "-->")
            Else
                RaiseComException("[7004]" & p_oEx.Message)
            End If

        End Try

    End Function

    ''' -----------------------------------------------------------------------------
    ''' Project	 : PAYMENT
    ''' Class	 : ImplAPSERIES
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Liste des séries
    ''' </summary>
    ''' <param name="p_strCurrentPage">
    ''' Page courante
    ''' </param>
    ''' <param name="p_strPageSize">
    ''' Taille de la page
    ''' </param>
    ''' <returns>
    ''' Résultat en XML
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function ImplLstHstSeries(ByVal p_strCurrentPage As String, _
                               ByVal p_strPageSize As String) As String

        ' ImplLstHstSeries returns pagination markup followed by one page of series runs. Each run
        ' is a row of AP_EXEC joined to its AP series and PAYBATCH batch, and each carries that
        ' series' category labels. The lsthstap element appears only when at least one run exists.
        Dim strXml As New StringBuilder("", 4096)
        Dim strCountSQL As New StringBuilder("", 1024)
        Dim strSQL As New StringBuilder("", 1024)
        Dim p_oConn As New Connection
        Dim p_oCmd As New Command
        Dim p_oRs As Recordset = Nothing
        Dim arrRes As System.Array
        Dim p_iIndRow As Integer
        Dim p_clsPayORDERPAY As New ImplORDERPAY
        'Valeur de retour par défaut en cas d'erreur
        ImplLstHstSeries = ""

        Try

            InitCommand(p_oCmd, True)
            p_oConn.CursorLocation = CursorLocationEnum.adUseClient
            p_oConn.Open(Dsn_Fi)
            InitConnection(p_oConn)
            p_oCmd.ActiveConnection = p_oConn

            'Nombre d'éléments
            strCountSQL.Append("SELECT COUNT(*) AS NUMELMNT FROM PAYBATCH,AP,AP_EXEC WHERE AP.IDAP = AP_EXEC.IDAP AND PAYBATCH.IDBATCH = AP_EXEC.IDBATCH AND AP.APTYPE = 0 AND AP.VPNAME = '")
            ' This count uses the same three-table join and filters as the list query, so the page
            ' figures agree with the rows.
            strCountSQL.Append(Entity_Name)
            strCountSQL.Append("'")

            'Requete SQL
            strSQL.Append("SELECT PAYBATCH.IDBATCH,AP.DATATYPE,PAYBATCH.APP_DESC,PAYBATCH.APP_ORI,AP.IDAP,AP_EXEC.STATUS,AP_EXEC.ISLOCKBY,AP.CP FROM PAYBATCH,AP,AP_EXEC WHERE AP.IDAP = AP_EXEC.IDAP AND PAYBATCH.IDBATCH = AP_EXEC.IDBATCH AND AP.APTYPE = 0 AND AP.VPNAME = '")
            ' The rows come out with the highest IDBATCH first. The arrRes indexes used below
            ' follow this column order: 0 IDBATCH, 1 DATATYPE, 2 APP_DESC, 3 APP_ORI, 4 IDAP, 5
            ' AP_EXEC.STATUS, 6 ISLOCKBY, 7 CP.
            strSQL.Append(Entity_Name)
            strSQL.Append("' ORDER BY PAYBATCH.IDBATCH DESC")


            strXml.Append(GetPagination(p_strCurrentPage, p_strPageSize, strCountSQL.ToString, p_oCmd, ""))

            p_oCmd.CommandText = strSQL.ToString
            strSQL.Remove(0, strSQL.Length)

            p_oRs = p_oCmd.Execute

            If p_oRs.EOF = False Then

                'positionnement du recordset sur la page courante.
                If Not String.IsNullOrEmpty(p_strCurrentPage) Then
                    ' Paging works as in ImplLstSeries: rows are skipped by (page - 1) * size,
                    ' then up to size rows are read.
                    p_oRs.Move((CInt(p_strCurrentPage) - 1) * CInt(p_strPageSize))
                    arrRes = p_oRs.GetRows((CInt(p_strPageSize)))
                Else
                    arrRes = p_oRs.GetRows((CInt(p_strPageSize)))
                End If

                p_oRs.Close()
                p_oRs = Nothing

                strXml.Append("<lsthstap>")

                For p_iIndRow = 0 To arrRes.GetLength(1) - 1

                    strXml.Append("<row>")

                    strXml.Append("<idbatch>")
                    strXml.Append(arrRes.GetValue(0, p_iIndRow).ToString)
                    strXml.Append("</idbatch>")

                    strXml.Append("<datatype>")
                    strXml.Append(arrRes.GetValue(1, p_iIndRow).ToString)
                    strXml.Append("</datatype>")

                    strXml.Append("<app_desc><![CDATA[")
                    strXml.Append(arrRes.GetValue(2, p_iIndRow).ToString)
                    strXml.Append("]]></app_desc>")

                    strXml.Append("<app_ori><![CDATA[")
                    strXml.Append(arrRes.GetValue(3, p_iIndRow).ToString)
                    strXml.Append("]]></app_ori>")

                    strXml.Append("<idap>")
                    strXml.Append(arrRes.GetValue(4, p_iIndRow).ToString)
                    strXml.Append("</idap>")

                    ' s carries the run status from AP_EXEC and b carries ISLOCKBY. Neither value
                    ' is translated here.
                    strXml.Append("<s>")
                    strXml.Append(arrRes.GetValue(5, p_iIndRow).ToString)
                    strXml.Append("</s>")

                    strXml.Append("<b>")
                    strXml.Append(arrRes.GetValue(6, p_iIndRow).ToString)
                    strXml.Append("</b>")

                    strXml.Append("<lstcat>")
                    ' The category labels are chosen by the same rules as in ImplLstSeries. Here
                    ' the series id comes from index 4, DATATYPE from index 1 and CP from index 7.
                    strSQL.Append("SELECT CAT_TRANS_PAY.LIBELLE FROM CAT_TRANS_PAY,AP_CAT WHERE AP_CAT.IDCAT = CAT_TRANS_PAY.IDCAT AND CAT_TRANS_PAY.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
                    strSQL.Append(User_Name)
                    strSQL.Append("') AND IDAP = ")
                    strSQL.Append(arrRes.GetValue(4, p_iIndRow).ToString)
                    strSQL.Append(" AND ")
                    If CInt(arrRes.GetValue(1, p_iIndRow)) = 7 AndAlso Me.CP_Type = 1 Then
                        If CInt(arrRes.GetValue(7, p_iIndRow)) = 1 Then
                            strSQL.Append(Me.GetCatTransPayClauseForOp(arrRes.GetValue(1, p_iIndRow).ToString(), "CAT_TRANS_PAY", 1S, Me.CP_Name, Me.Entity_Name))
                        Else
                            strSQL.Append("CAT_TRANS_PAY.VPNAME='")
                            strSQL.Append(Me.Entity_Name)
                            strSQL.Append("' AND CAT_TRANS_PAY.RESCP = 0")
                        End If
                    Else
                        strSQL.Append(Me.GetCatTransPayClauseForOp(arrRes.GetValue(1, p_iIndRow).ToString(), "CAT_TRANS_PAY", Me.CP_Type, Me.CP_Name, Me.Entity_Name))
                    End If

                    p_oCmd.CommandText = strSQL.ToString
                    strSQL.Remove(0, strSQL.Length)

                    p_oRs = p_oCmd.Execute

                    While Not p_oRs.EOF
                        strXml.Append("<n><![CDATA[")
                        strXml.Append(p_oRs.Fields("LIBELLE").Value.ToString)
                        strXml.Append("]]></n>")

                        p_oRs.MoveNext()
                    End While
                    p_oRs.Close()
                    p_oRs = Nothing
                    strXml.Append("</lstcat>")

                    strXml.Append("</row>")

                Next p_iIndRow

                strXml.Append("</lsthstap>")

            Else
                p_oRs.Close()
                p_oRs = Nothing
            End If
            p_oCmd = Nothing
            p_oConn.Close()
            p_oConn = Nothing
            strCountSQL = Nothing
            strSQL = Nothing
            ImplLstHstSeries = strXml.ToString()

        Catch p_oEx As Exception

            ' The open recordset, the command and the connection go to FreeDbContext. No
            ' transaction was started, so the transaction id is 0.
            strCountSQL = Nothing
            strSQL = Nothing
            Call FreeDbContext(p_oRs, p_oCmd, p_oConn, 0)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[7008]" & p_oEx.Message & "<!--" & p_oEx.StackTrace & "-->")
            Else
                RaiseComException("[7008]" & p_oEx.Message)
            End If

        End Try

    End Function

    ''' -----------------------------------------------------------------------------
    ''' Project	 : PAYMENT
    ''' Class	 : ImplAPSERIES
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Liste des séries
    ''' </summary>
    ''' <param name="p_strCurrentPage">
    ''' Page courante
    ''' </param>
    ''' <param name="p_strPageSize">
    ''' Taille de la page
    ''' </param>
    ''' <returns>
    ''' Résultat en XML
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function ImplEditHstSeries(ByVal p_strIdSerie As String, _
                                      ByVal p_strIdBatch As String, _
                                      ByVal p_strCurrentPage As String, _
                                      ByVal p_strPageSize As String) As String
        'Construction du Where Clause 
        Dim strXml As New StringBuilder("", 4096)
        ' ImplEditHstSeries returns the task history of one run, identified by the (IDAP, IDBATCH)
        ' pair. It reads the run's status from AP_EXEC first, then returns pagination plus one
        ' page of AP_EXEC_HST rows, with their dates formatted for the thread locale.
        Dim strCountSQL As New StringBuilder("", 1024)
        Dim strSQL As New StringBuilder("", 1024)
        Dim p_oConn As New Connection
        Dim p_oCmd As New Command
        Dim p_oRs As Recordset = Nothing
        Dim arrRes As System.Array
        Dim p_iIndRow As Integer
        Dim p_strStatusSerie As String = Nothing

        'Valeur de retour par défaut en cas d'erreur
        ImplEditHstSeries = ""

        Try
            InitCommand(p_oCmd, True)
            p_oConn.CursorLocation = CursorLocationEnum.adUseClient
            p_oConn.Open(Dsn_Fi)
            InitConnection(p_oConn)

            p_oCmd.ActiveConnection = p_oConn

            'Récupération du statut de la série concerné
            strSQL.Append("SELECT AP_EXEC.STATUS FROM AP_EXEC WHERE AP_EXEC.IDAP = ")
            ' Both ids pass through CLng before any query is built, so a non-numeric id fails
            ' here.
            strSQL.Append(CLng(p_strIdSerie).ToString)
            strSQL.Append(" AND AP_EXEC.IDBATCH = ")
            strSQL.Append(CLng(p_strIdBatch).ToString)

            p_oCmd.CommandText = strSQL.ToString
            strSQL.Remove(0, strSQL.Length)

            p_oRs = p_oCmd.Execute
            If p_oRs.EOF = False Then
                ' When the run has no AP_EXEC row, the status stays Nothing. Appending Nothing
                ' adds no text, so the s attribute below comes out empty.
                p_strStatusSerie = p_oRs.Fields("STATUS").Value.ToString
            End If
            p_oRs.Close()
            p_oRs = Nothing

            'Nombre d'éléments
            strCountSQL.Append("SELECT COUNT(*) AS NUMELMNT FROM AP_EXEC_HST WHERE AP_EXEC_HST.IDAP = ")
            strCountSQL.Append(CLng(p_strIdSerie).ToString)
            strCountSQL.Append(" AND AP_EXEC_HST.IDBATCH = ")
            strCountSQL.Append(CLng(p_strIdBatch).ToString)

            'Requete SQL
            strSQL.Append("SELECT AP_EXEC_HST.STATUS,AP_EXEC_HST.LABEL,AP_EXEC_HST.DATE_BEGIN,AP_EXEC_HST.DATE_END,AP_EXEC_HST.IDRAP,AP_EXEC_HST.IDREJ,AP_EXEC_HST.IDJOB,AP_EXEC_HST.IDTASK,AP_EXEC_HST.TASKTYPE, CASE WHEN AP_EXEC_HST.DATE_BEGIN IS NULL THEN 1 ELSE 0 END AS POS FROM AP_EXEC_HST WHERE AP_EXEC_HST.IDAP = ")
            ' POS is 1 for rows with a null DATE_BEGIN, so tasks that have started come first in
            ' start order and tasks not yet started follow at the end.
            strSQL.Append(CLng(p_strIdSerie).ToString)
            strSQL.Append(" AND AP_EXEC_HST.IDBATCH = ")
            strSQL.Append(CLng(p_strIdBatch).ToString)
            strSQL.Append(" ORDER BY POS ASC,DATE_BEGIN ASC")

            'On construit le cmd xml
            strXml.Append(GetPagination(p_strCurrentPage, p_strPageSize, strCountSQL.ToString, p_oCmd, ""))

            p_oCmd.CommandText = strSQL.ToString
            strSQL.Remove(0, strSQL.Length)

            p_oRs = p_oCmd.Execute
            If p_oRs.EOF = False Then

                'positionnement du recordset sur la page courante.
                If Not String.IsNullOrEmpty(p_strCurrentPage) Then
                    p_oRs.Move((CInt(p_strCurrentPage) - 1) * CInt(p_strPageSize))
                    arrRes = p_oRs.GetRows((CInt(p_strPageSize)))
                Else
                    arrRes = p_oRs.GetRows((CInt(p_strPageSize)))
                End If

                p_oRs.Close()
                p_oRs = Nothing

                ' The idbatch and idap attributes are written from the raw parameter strings, not
                ' from their CLng values. "007" therefore appears as 007 even though the queries
                ' used 7.
                strXml.Append("<lsthstap idbatch=""")
                strXml.Append(p_strIdBatch)
                strXml.Append(""" idap=""")
                strXml.Append(p_strIdSerie)
                strXml.Append(""" s=""")
                strXml.Append(p_strStatusSerie)
                strXml.Append(""">")

                For p_iIndRow = 0 To arrRes.GetLength(1) - 1

                    strXml.Append("<row>")

                    strXml.Append("<s>")
                    strXml.Append(arrRes.GetValue(0, p_iIndRow).ToString)
                    strXml.Append("</s>")

                    strXml.Append("<label><![CDATA[")
                    strXml.Append(arrRes.GetValue(1, p_iIndRow).ToString)
                    strXml.Append("]]></label>")

                    strXml.Append("<dateb>")
                    ' Null dates come back from GetRows as DBNull. Its ToString is empty, so the
                    ' date element is left empty instead of raising an error in CDate.
                    If Not String.IsNullOrEmpty(arrRes.GetValue(2, p_iIndRow).ToString) Then
                        ' The thread locale alone picks the format. US English gives month-first
                        ' text such as 03/14/… , and every other locale gives day-first text.
                        If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                            strXml.Append(CDate(arrRes.GetValue(2, p_iIndRow)).ToString("MM/dd/yyyy HH:mm:ss"))
                        Else
                            strXml.Append(CDate(arrRes.GetValue(2, p_iIndRow)).ToString("dd/MM/yyyy HH:mm:ss"))
                        End If
                    End If
                    strXml.Append("</dateb>")

                    strXml.Append("<datee>")
                    If Not String.IsNullOrEmpty(arrRes.GetValue(3, p_iIndRow).ToString) Then
                        If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                            strXml.Append(CDate(arrRes.GetValue(3, p_iIndRow)).ToString("MM/dd/yyyy HH:mm:ss"))
                        Else
                            strXml.Append(CDate(arrRes.GetValue(3, p_iIndRow)).ToString("dd/MM/yyyy HH:mm:ss"))
                        End If
                    End If
                    strXml.Append("</datee>")

                    strXml.Append("<rpt>")
                    strXml.Append(arrRes.GetValue(4, p_iIndRow).ToString)
                    strXml.Append("</rpt>")

                    strXml.Append("<rj>")
                    strXml.Append(arrRes.GetValue(5, p_iIndRow).ToString)
                    strXml.Append("</rj>")

                    strXml.Append("<idjob>")
                    strXml.Append(arrRes.GetValue(6, p_iIndRow).ToString)
                    strXml.Append("</idjob>")

                    strXml.Append("<idtask>")
                    strXml.Append(arrRes.GetValue(7, p_iIndRow).ToString)
                    strXml.Append("</idtask>")

                    strXml.Append("<tasktype>")
                    strXml.Append(arrRes.GetValue(8, p_iIndRow).ToString)
                    strXml.Append("</tasktype>")

                    strXml.Append("</row>")

                Next p_iIndRow

                strXml.Append("</lsthstap>")

            Else
                p_oRs.Close()
                p_oRs = Nothing
            End If

            p_oCmd = Nothing
            p_oConn.Close()
            p_oConn = Nothing
            strCountSQL = Nothing
            strSQL = Nothing

            ImplEditHstSeries = strXml.ToString()

        Catch p_oEx As Exception
            strCountSQL = Nothing
            strSQL = Nothing
            Call FreeDbContext(p_oRs, p_oCmd, p_oConn, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[7009]" & p_oEx.Message & "<!--" & p_oEx.StackTrace & "-->")
            Else
                RaiseComException("[7009]" & p_oEx.Message)
            End If

        End Try

    End Function
    ''' <summary>
    ''' Activation du démarrage immédiat d'une tache pour une série
    ''' </summary>
    ''' <param name="p_strIdAp"></param>
    ''' <param name="p_strIdBatch"></param>
    ''' <param name="p_strIdTask"></param>
    ''' <remarks>
    ''' </remarks>
    Public Sub ImplStartTaskNow(ByVal p_strIdAp As String, _
             ByVal p_strIdBatch As String, _
             ByVal p_strIdTask As String)

        ' ImplStartTaskNow sets one task of a run to start again immediately, in one transaction.
        ' Each statement touches only rows that are in the expected prior status, so calling it
        ' again changes nothing that was already moved.
        Dim p_oConn As New Connection
        Dim p_oCmd As New Command
        Dim strSql As New StringBuilder("", 512)
        Dim p_oVal As Object = Nothing
        Dim p_iTransacId As Integer = 0

        Try

            InitCommand(p_oCmd, True)
            p_oConn.CursorLocation = CursorLocationEnum.adUseClient
            p_oConn.Open(Dsn_Fi)
            InitConnection(p_oConn)

            p_iTransacId = p_oConn.BeginTrans
            p_oCmd.ActiveConnection = p_oConn
            ''positionnement du statut du batch à actif
            strSql.Append("UPDATE PAYBATCH SET STATUS = 1 WHERE STATUS = 3 AND IDBATCH = ")
            strSql.Append(CLng(p_strIdBatch).ToString)
            p_oCmd.CommandText = strSql.ToString
            ' The overload that takes an argument fills p_oVal with the number of records
            ' affected. That count controls whether the status history row below is written.
            p_oCmd.Execute(p_oVal)
            strSql.Remove(0, strSql.Length)
            ' A STATUS_PAYBATCH entry is added only when the batch really moved from status 3 to
            ' 1. {fn now()} is an ODBC scalar function, so the database supplies the time. The
            ' full user name has its quotes doubled.
            If CInt(p_oVal) > 0 Then
                strSql.Append("INSERT INTO STATUS_PAYBATCH (IDBATCH,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) values (")
                strSql.Append(CLng(p_strIdBatch).ToString)
                strSql.Append(",1,{fn now()},'")
                strSql.Append(Me.User_Name & "',N'")
                strSql.Append(Me.FullUser_Name.Replace("'", "''"))
                strSql.Append("')")
                p_oCmd.CommandText = strSql.ToString
                p_oCmd.Execute()
                strSql.Remove(0, strSql.Length)
            End If

            ' Only a task in status 3 is reset: its status goes back to 0 and its dates and job
            ' are cleared. A task in any other status is left unchanged.
            strSql.Append("UPDATE AP_EXEC_HST SET STATUS = 0, DATE_BEGIN = NULL, DATE_END = NULL, IDJOB = NULL WHERE STATUS = 3 AND IDAP = ")
            strSql.Append(CLng(p_strIdAp).ToString)
            strSql.Append(" AND IDBATCH = ")
            strSql.Append(CLng(p_strIdBatch).ToString)
            strSql.Append(" AND IDTASK = ")
            strSql.Append(CLng(p_strIdTask).ToString)

            p_oCmd.CommandText = strSql.ToString
            p_oCmd.Execute()
            strSql.Remove(0, strSql.Length)

            ' The run moves from status 5 to 6 only if it is in status 5. This update runs even
            ' when the batch and task updates matched no rows.
            strSql.Append("UPDATE AP_EXEC SET STATUS = 6 WHERE STATUS = 5 AND IDAP = ")
            strSql.Append(CLng(p_strIdAp).ToString)
            strSql.Append(" AND IDBATCH = ")
            strSql.Append(CLng(p_strIdBatch).ToString)
            p_oCmd.CommandText = strSql.ToString
            p_oCmd.Execute()

            p_oConn.CommitTrans()
            p_oCmd = Nothing
            p_oConn.Close()
            p_oConn = Nothing
            strSql = Nothing

        Catch exp As Exception
            strSql = Nothing
            Call FreeDbContext(Nothing, p_oCmd, p_oConn, p_iTransacId)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[7010]" & exp.Message & "<!--" & exp.StackTrace & "-->")
            Else
                RaiseComException("[7010]" & exp.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Arrêt immédiat d'une série
    ''' </summary>
    ''' <param name="p_strIdAp"></param>
    ''' <param name="p_strIdBatch"></param>
    ''' <remarks>
    ''' </remarks>
    Public Sub ImplStopSerieNow(ByVal p_strIdAp As String, _
             ByVal p_strIdBatch As String)

        ' ImplStopSerieNow stops a run in one transaction. It moves the batch from status 3 to 2,
        ' logs the change when one happened, and moves the run from status 5 to 7.
        Dim p_oConn As New Connection
        Dim p_oCmd As New Command
        Dim strSql As New StringBuilder("", 512)
        Dim p_oVal As Object = Nothing
        Dim p_iTransacId As Integer = 0

        Try

            InitCommand(p_oCmd, True)
            p_oConn.CursorLocation = CursorLocationEnum.adUseClient
            p_oConn.Open(Dsn_Fi)
            InitConnection(p_oConn)

            p_iTransacId = p_oConn.BeginTrans
            p_oCmd.ActiveConnection = p_oConn
            ''positionnement du statut du batch
            strSql.Append("UPDATE PAYBATCH SET STATUS = 2 WHERE STATUS = 3 AND IDBATCH = ")
            strSql.Append(CLng(p_strIdBatch).ToString)
            p_oCmd.CommandText = strSql.ToString
            ' As in ImplStartTaskNow, p_oVal receives the affected-row count and controls the
            ' history insert.
            p_oCmd.Execute(p_oVal)
            strSql.Remove(0, strSql.Length)
            If CInt(p_oVal) > 0 Then
                strSql.Append("INSERT INTO STATUS_PAYBATCH (IDBATCH,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) values (")
                strSql.Append(CLng(p_strIdBatch).ToString)
                ' This STATUS_PAYBATCH row records status 6, while the PAYBATCH update above
                ' writes 2 to the batch itself.
                strSql.Append(",6,{fn now()},'")
                strSql.Append(Me.User_Name & "',N'")
                strSql.Append(Me.FullUser_Name.Replace("'", "''"))
                strSql.Append("')")
                p_oCmd.CommandText = strSql.ToString
                p_oCmd.Execute()
                strSql.Remove(0, strSql.Length)
            End If

            ' Only a run currently in status 5 is changed. Runs in any other status stay as they
            ' are.
            strSql.Append("UPDATE AP_EXEC SET STATUS = 7 WHERE STATUS = 5 AND IDAP = ")
            strSql.Append(CLng(p_strIdAp).ToString)
            strSql.Append(" AND IDBATCH = ")
            strSql.Append(CLng(p_strIdBatch).ToString)
            p_oCmd.CommandText = strSql.ToString
            p_oCmd.Execute()

            p_oConn.CommitTrans()
            p_oCmd = Nothing
            p_oConn.Close()
            p_oConn = Nothing
            strSql = Nothing

        Catch exp As Exception
            strSql = Nothing
            Call FreeDbContext(Nothing, p_oCmd, p_oConn, p_iTransacId)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[7011]" & exp.Message & "<!--" & exp.StackTrace & "-->")
            Else
                RaiseComException("[7011]" & exp.Message)
            End If
        End Try
    End Sub
#End Region


#Region "Private Function"

    ''' <summary>
    ''' Builds the subquery text that selects every type-0 series id of the current entity.
    ''' ImplDelSerie and ImplChgStatusSerie place it inside IN (...), and ImplLstSeries sends it in
    ''' nb_ref_rq.
    ''' </summary>
    Private Function m_SerieIdQuery() As String
        Return "SELECT AP.IDAP AS NUMELMNT FROM AP WHERE AP.APTYPE = 0 AND VPNAME = '" & Entity_Name & "'"
    End Function

    ''' -----------------------------------------------------------------------------
    ''' Project	 : PAYMENT
    ''' Class	 : ImplAPSERIES
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Contruction du XML quand on ajoute une série
    ''' </summary>
    ''' <param name="p_strXml">
    ''' Fichier XML à renvoyer
    ''' </param>
    ''' <param name="p_strIdAp">
    ''' Id de la série
    ''' </param>
    ''' <param name="p_oCmd">
    ''' Représente un objet ADO command à une procédure ou à une requête SQL. Un objet command peut définir des paramètres et 
    ''' exécuter la commande. La commande peut renvoyer un objet recordset nommé ou ne pas renvoyer de valeur (comme dans 
    ''' le cas d'une requête qui met à jour une base de données). Un objet recordset obtenu par l'exécution d'un objet command
    ''' cmd peut avoir ses propriétés mises à jour automatiquement.
    ''' </param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub m_ViewAddSerie(ByRef p_strXml As StringBuilder, ByVal p_strIdAp As String, ByRef p_oCmd As Command)
        ' This method does nothing by itself except pass non-empty ids to m_ViewModSerie. ADD with
        ' an id therefore returns that series' values, and ADD without one adds no ap element.
        Try
            If Not String.IsNullOrEmpty(p_strIdAp) Then
                Call m_ViewModSerie(p_strXml, p_strIdAp, p_oCmd)
            End If

        Catch p_oEx As Exception

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[7002]" & p_oEx.Message & "<!--" & p_oEx.StackTrace & "-->")
            Else
                RaiseComException("[7002]" & p_oEx.Message)
            End If

        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' Project	 : PAYMENT
    ''' Class	 : ImplAPSERIES
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Contruction du XML quand on modifie une série
    ''' </summary>
    ''' <param name="p_strXml">
    ''' Fichier XML à renvoyer
    ''' </param>
    ''' <param name="p_strIdAp">
    ''' Id de la série
    ''' </param>
    ''' <param name="p_oCmd">
    ''' Représente un objet ADO command à une procédure ou à une requête SQL. Un objet command peut définir des paramètres et 
    ''' exécuter la commande. La commande peut renvoyer un objet recordset nommé ou ne pas renvoyer de valeur (comme dans 
    ''' le cas d'une requête qui met à jour une base de données). Un objet recordset obtenu par l'exécution d'un objet command
    ''' cmd peut avoir ses propriétés mises à jour automatiquement.
    ''' </param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub m_ViewModSerie(ByRef p_strXml As StringBuilder, ByVal p_strIdAp As String, ByRef p_oCmd As Command)
        ' m_ViewModSerie reads one series of this entity through the caller's command and appends
        ' its values as an ap element. It never opens or closes the connection; it handles only
        ' its own recordset.
        Dim strSQL As New StringBuilder("", 1024)
        Dim p_oRs As Recordset = Nothing
        Dim arrRes As System.Array

        Try
            strSQL.Append("SELECT AP.IDAP,AP.LABEL,AP.DATATYPE,AP.APLEVEL,AP.STATUS,RESTART,BREAK_NOTIF,BREAK_ALERT1,BREAK_ALERT2,AP.MODEMODIFBATCH,AP.MODEANNULBATCH,AP.MODEGESTBATCH,AP.CP FROM AP WHERE AP.APTYPE = 0 AND AP.VPNAME = '")
            strSQL.Append(Entity_Name)
            strSQL.Append("' AND AP.IDAP = ")
            strSQL.Append(CLng(p_strIdAp).ToString)

            p_oCmd.CommandText = strSQL.ToString
            strSQL.Remove(0, strSQL.Length)
            p_oRs = p_oCmd.Execute
            If p_oRs.EOF = False Then
                ' GetRows with no count reads every matching row, but only row 0 is used. IDAP
                ' combined with the entity filter selects at most that one series.
                arrRes = p_oRs.GetRows

                p_oRs.Close()
                p_oRs = Nothing

                ' The element order follows the SELECT columns 0 to 12. The three batch-mode tags
                ' and CP are written in upper case, unlike the rest.
                p_strXml.Append("<ap>")
                p_strXml.Append("<values>")

                p_strXml.Append("<id>")
                p_strXml.Append(arrRes.GetValue(0, 0).ToString)
                p_strXml.Append("</id>")

                p_strXml.Append("<label><![CDATA[")
                p_strXml.Append(arrRes.GetValue(1, 0).ToString)
                p_strXml.Append("]]></label>")

                p_strXml.Append("<datatype>")
                p_strXml.Append(arrRes.GetValue(2, 0).ToString)
                p_strXml.Append("</datatype>")

                p_strXml.Append("<level>")
                p_strXml.Append(arrRes.GetValue(3, 0).ToString)
                p_strXml.Append("</level>")

                p_strXml.Append("<status>")
                p_strXml.Append(arrRes.GetValue(4, 0).ToString)
                p_strXml.Append("</status>")

                p_strXml.Append("<restart>")
                p_strXml.Append(arrRes.GetValue(5, 0).ToString)
                p_strXml.Append("</restart>")

                p_strXml.Append("<break_notif>")
                p_strXml.Append(arrRes.GetValue(6, 0).ToString)
                p_strXml.Append("</break_notif>")

                p_strXml.Append("<break_alert1><![CDATA[")
                p_strXml.Append(arrRes.GetValue(7, 0).ToString)
                p_strXml.Append("]]></break_alert1>")

                p_strXml.Append("<break_alert2><![CDATA[")
                p_strXml.Append(arrRes.GetValue(8, 0).ToString)
                p_strXml.Append("]]></break_alert2>")

                p_strXml.Append("<MODEMODIFBATCH>")
                p_strXml.Append(arrRes.GetValue(9, 0).ToString)
                p_strXml.Append("</MODEMODIFBATCH>")

                p_strXml.Append("<MODEANNULBATCH>")
                p_strXml.Append(arrRes.GetValue(10, 0).ToString)
                p_strXml.Append("</MODEANNULBATCH>")

                p_strXml.Append("<MODEGESTBATCH>")
                p_strXml.Append(arrRes.GetValue(11, 0).ToString)
                p_strXml.Append("</MODEGESTBATCH>")

                p_strXml.Append("<CP>")
                p_strXml.Append(arrRes.GetValue(12, 0).ToString)
                p_strXml.Append("</CP>")

                p_strXml.Append("</values>")
                p_strXml.Append("</ap>")

            Else
                ' When the id does not belong to this entity, no ap element is appended, and the
                ' caller's XML still comes back.
                p_oRs.Close()
                p_oRs = Nothing
            End If

            strSQL = Nothing

        Catch p_oEx As Exception

            ' Only the recordset goes to FreeDbContext. The command and connection belong to the
            ' caller, which releases them in its own catch block.
            Call FreeDbContext(p_oRs, Nothing, Nothing, 0)
            strSQL = Nothing

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[7003]" & p_oEx.Message & "<!--" & p_oEx.StackTrace & "-->")
            Else
                RaiseComException("[7003]" & p_oEx.Message)
            End If

        End Try

    End Sub

#End Region

#Region "Puplic Function"

    ''' -----------------------------------------------------------------------------
    ''' Project	 : PAYMENT
    ''' Class	 : ImplAPSERIES
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Préparation de l'affichage de la série
    ''' </summary>
    ''' <param name="p_strCmd">
    ''' Commende à effectuer
    ''' </param>
    ''' <param name="p_strIdAp">
    ''' Id de la série
    ''' </param>
    ''' <returns>
    ''' Chaine de caractére contenant le code XML
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function ImplViewSerie(ByVal p_strCmd As String, ByVal p_strIdAp As String) As String

        ' ImplViewSerie builds the form XML for one series. It holds notification data from
        ' GetLstNotif, the command echoed in a cmd element, and, for ADD or MOD, the series
        ' values. It owns the connection that the helper methods reuse.
        Dim strXml As New StringBuilder("", 4096)
        Dim p_oConn As New Connection
        Dim p_oCmd As New Command

        'Valeur de retour par defaut en cas d'erreur
        ImplViewSerie = ""

        Try
            InitCommand(p_oCmd, True)
            p_oConn.CursorLocation = CursorLocationEnum.adUseClient
            p_oConn.Open(Dsn_Fi)
            InitConnection(p_oConn)
            p_oCmd.ActiveConnection = p_oConn

            ' GetLstNotif writes into the same builder first, so anything it appends comes before
            ' the cmd element.
            Call Me.GetLstNotif(p_oCmd, strXml, Me.Entity_Name)

            'Conctruction du fichier XML contenant les valeurs
            strXml.Append("<cmd>")
            ' The command text is inserted as it is, with no CDATA wrapping.
            strXml.Append(p_strCmd)
            strXml.Append("</cmd>")

            'Traitement selon a la commande:
            '
            '-'ADD'
            If 0 = String.Compare(p_strCmd, "ADD") Then
                ' Both comparisons are case-sensitive. Any other value, including "add", returns
                ' only the notification part and the cmd element.
                Call m_ViewAddSerie(strXml, p_strIdAp, p_oCmd)
                '-'MOD'
            ElseIf 0 = String.Compare(p_strCmd, "MOD") Then
                Call m_ViewModSerie(strXml, p_strIdAp, p_oCmd)
            End If
            ' The connection is closed only after the helpers have finished using the shared
            ' command.
            p_oCmd = Nothing
            p_oConn.Close()
            p_oConn = Nothing

            ImplViewSerie = strXml.ToString()

        Catch p_oEx As Exception

            ' Errors raised inside the helpers also end up here, so this catch releases the
            ' connection that they shared.
            Call FreeDbContext(Nothing, p_oCmd, p_oConn, 0)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[7001]" & p_oEx.Message & "<!--" & p_oEx.StackTrace & "-->")
            Else
                RaiseComException("[7001]" & p_oEx.Message)
            End If

        End Try

    End Function

#End Region

End Class
