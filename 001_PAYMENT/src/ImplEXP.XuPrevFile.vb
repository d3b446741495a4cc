' Exports payment transfers to a fixed-width text file. ImplGenXuPrevFile gets the select list,
' table list and base criteria for the requested transaction type from m_GetSqlElmntForXuFile. It
' then adds filters taken from the request: batch, status, a creation-date window and a
' status-date window. It also adds the current user's account and entity restrictions, runs the
' statement through ADODB and writes one line per selected row. m_ToSqlList turns comma-separated
' request values into SQL literal lists for the batch and status filters. Failures are re-raised
' with a [9014] prefix, and the database objects and writer are released in Finally whether or not
' the export finished.
Imports ADODB
Imports System.IO
Imports System.Security
Imports System.Text
Imports Sage.Eb.Sync.Data
Imports System.Globalization

Partial Public Class ImplEXP
    Inherits BASE

#Region "Membres"
#End Region

#Region "Méthodes Page"


#Region "Xu"

#Region "CREER_FICHIER_ADX"
    ''' <summary>
    ''' Writes the file at p_strXuFile from the transfers matched by p_oValues. TYPETRANS is
    ''' required, while BATCH or IDBATCH, expstatus, DATECREA and DATES are optional and each adds
    ''' AND clauses to l_strSqlStateTrt. The whole statement is built before any connection or file
    ''' is opened, so a bad filter value fails before the file is created.
    ''' </summary>
    Public Sub ImplGenXuPrevFile(ByVal p_strXuFile As String, ByRef p_oValues As REQUESTDATA)
        Dim l_objConnection As New Connection
        Dim l_objCommand As New Command
        Dim l_nMode As Integer
        ' The three builders hold the select list passed to m_GetSqlElmntForXuFile, the filter
        ' clauses added here, and the final statement assembled from both; the capacities are only
        ' initial sizes.
        Dim l_strSqlCatTrans As New System.Text.StringBuilder("", 1024)
        Dim l_strSqlStateTrt As New System.Text.StringBuilder("", 2048)
        Dim l_strSqlFull As New System.Text.StringBuilder("", 4096)
        Dim l_objRs As ADODB.Recordset = Nothing
        Dim l_strCritSelectWhere As String = Nothing
        Dim l_strTranscoIdcat As String = Nothing
        Dim l_strTable As String = Nothing
        Dim l_strCritSelectJoin As String = Nothing
        Dim l_strTypetrans As String = Nothing
        Dim l_SWHeader As StreamWriter = Nothing
        Try
            If p_oValues("TYPETRANS") IsNot Nothing Then
                ' The builder and the three fragment variables passed here are appended to the
                ' statement below, and the returned transaction type is later inserted unquoted
                ' into the CAT_TRANS_PAY.TYPETRANS test.
                l_strTypetrans = m_GetSqlElmntForXuFile(l_strSqlCatTrans, _
                    p_oValues("TYPETRANS").ToString, l_strTable, l_strCritSelectJoin, l_strCritSelectWhere)
            Else
                ' If RaiseComException throws here, the Catch below wraps this message with the
                ' [9014] prefix like any other failure.
                RaiseComException("Transaction Type Unknown")
            End If
            ' An explicit IDBATCH takes precedence over BATCH. A BATCH that is missing, empty or
            ' exactly "MANUAL" selects transfers with no batch, "ALL" adds no batch filter, and
            ' anything else is read as a list of batch ids. The comparisons are case-sensitive, so
            ' an unquoted "manual" goes to m_ToSqlList and is rejected there.
            If p_oValues("IDBATCH") Is Nothing Then
                If p_oValues("BATCH") Is Nothing _
                    OrElse String.IsNullOrEmpty(p_oValues("BATCH").ToString) _
                    OrElse String.Compare(p_oValues("BATCH").ToString, "MANUAL") = 0 Then
                    l_strSqlStateTrt.Append(" AND VIR.IDBATCH IS NULL ")
                ElseIf String.Compare(p_oValues("BATCH").ToString, "ALL") <> 0 Then
                    l_strSqlStateTrt.Append(" AND VIR.IDBATCH in (")
                    l_strSqlStateTrt.Append(m_ToSqlList(p_oValues("BATCH").ToString))
                    l_strSqlStateTrt.Append(")")
                End If
            Else
                ' m_ToSqlList returns a comma-separated list, so this equality forms valid SQL
                ' only when IDBATCH holds a single value; for example, "42" gives " AND
                ' VIR.IDBATCH = 42".
                l_strSqlStateTrt.Append(" AND VIR.IDBATCH = ")
                l_strSqlStateTrt.Append(m_ToSqlList(p_oValues("IDBATCH").ToString))
            End If

            ' expstatus uses the same list syntax as BATCH; for example, "1,'X'" becomes " AND
            ' VIR.STATUS in(1,'X')".
            If p_oValues("expstatus") IsNot Nothing AndAlso Not String.IsNullOrEmpty(p_oValues("expstatus").ToString) Then
                l_strSqlStateTrt.Append(" AND VIR.STATUS in(")
                l_strSqlStateTrt.Append(m_ToSqlList(p_oValues("expstatus").ToString))
                l_strSqlStateTrt.Append(")")
            End If

            ' DATECREA is a signed day offset from today, applied to VIR.REC_DATE with the time of
            ' day removed. A negative N keeps the last |N| days through today, a positive N keeps
            ' today through N days ahead, and 0 keeps today only. Both bounds are inclusive, so -7
            ' spans eight calendar days.
            If p_oValues("DATECREA") IsNot Nothing _
                AndAlso Not String.IsNullOrEmpty(p_oValues("DATECREA").ToString) Then
                ' CInt throws for non-numeric text, and that exception reaches the Catch and is
                ' reported with the [9014] prefix.
                l_nMode = CInt(p_oValues("DATECREA"))
                ' Each Dsn_FiType branch writes the same range in a different SQL form: trunc with
                ' SYSDATE for 2, a cast to DATE with CURRENT_DATE for 3, and a floored float cast
                ' with getdate() for any other value.
                If Dsn_FiType = 2 Then
                    If l_nMode < 0 Then

                        l_strSqlStateTrt.Append(" AND trunc(VIR.REC_DATE) ")
                        l_strSqlStateTrt.Append(" <= trunc(SYSDATE)")

                        l_strSqlStateTrt.Append(" AND trunc(VIR.REC_DATE) ")
                        l_strSqlStateTrt.Append(" >= trunc(SYSDATE) - ")
                        l_strSqlStateTrt.Append(Math.Abs(l_nMode))
                    ElseIf l_nMode > 0 Then
                        l_strSqlStateTrt.Append(" AND trunc(VIR.REC_DATE) ")
                        l_strSqlStateTrt.Append(" >= trunc(SYSDATE)")
                        l_strSqlStateTrt.Append(" AND trunc(VIR.REC_DATE) ")
                        l_strSqlStateTrt.Append(" <= trunc(SYSDATE) + ")
                        l_strSqlStateTrt.Append(Math.Abs(l_nMode))
                    ElseIf l_nMode = 0 Then
                        l_strSqlStateTrt.Append(" AND trunc(VIR.REC_DATE) ")
                        l_strSqlStateTrt.Append(" = trunc(SYSDATE)")
                    End If
                ElseIf Dsn_FiType = 3 Then
                    If l_nMode < 0 Then

                        l_strSqlStateTrt.Append(" AND cast(VIR.REC_DATE AS DATE) ")
                        l_strSqlStateTrt.Append(" <= CURRENT_DATE")

                        l_strSqlStateTrt.Append(" AND cast(VIR.REC_DATE AS DATE) ")
                        l_strSqlStateTrt.Append(" >= CURRENT_DATE - ")
                        l_strSqlStateTrt.Append(Math.Abs(l_nMode))
                    ElseIf l_nMode > 0 Then
                        l_strSqlStateTrt.Append(" AND cast(VIR.REC_DATE AS DATE) ")
                        l_strSqlStateTrt.Append(" >= CURRENT_DATE")
                        l_strSqlStateTrt.Append(" AND cast(VIR.REC_DATE AS DATE) ")
                        l_strSqlStateTrt.Append(" <= CURRENT_DATE + ")
                        l_strSqlStateTrt.Append(Math.Abs(l_nMode))
                    ElseIf l_nMode = 0 Then
                        l_strSqlStateTrt.Append(" AND cast(VIR.REC_DATE AS DATE) ")
                        l_strSqlStateTrt.Append(" = CURRENT_DATE")
                    End If
                Else
                    If l_nMode < 0 Then

                        ' Casting a datetime to float and flooring it drops the fractional day, so
                        ' casting back gives midnight and both sides compare as whole days; the
                        ' integer offset then moves the bound by that many days.
                        l_strSqlStateTrt.Append(" AND CAST(FLOOR(CAST(VIR.REC_DATE AS float)) AS datetime) ")
                        l_strSqlStateTrt.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")

                        l_strSqlStateTrt.Append(" AND CAST(FLOOR(CAST(VIR.REC_DATE AS float)) AS datetime) ")
                        l_strSqlStateTrt.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) - ")
                        l_strSqlStateTrt.Append(Math.Abs(l_nMode))
                    ElseIf l_nMode > 0 Then
                        l_strSqlStateTrt.Append(" AND CAST(FLOOR(CAST(VIR.REC_DATE AS float)) AS datetime) ")
                        l_strSqlStateTrt.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                        l_strSqlStateTrt.Append(" AND CAST(FLOOR(CAST(VIR.REC_DATE AS float)) AS datetime) ")
                        l_strSqlStateTrt.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) + ")
                        l_strSqlStateTrt.Append(Math.Abs(l_nMode))
                    ElseIf l_nMode = 0 Then
                        l_strSqlStateTrt.Append(" AND CAST(FLOOR(CAST(VIR.REC_DATE AS float)) AS datetime) ")
                        l_strSqlStateTrt.Append(" = CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                    End If
                End If

            End If
            ' DATES uses the same offset rules as DATECREA, applied to the transfer's rows in the
            ' status table whose STATUS equals its current status.
            If p_oValues("DATES") IsNot Nothing AndAlso Not String.IsNullOrEmpty(p_oValues("DATES").ToString) Then
                l_nMode = CInt(p_oValues("DATES"))
                ' The EXISTS subquery is correlated on IDTRSVIR and the current STATUS, so a
                ' transfer matches when at least one such status row falls in the window.
                ' m_strStatusTab is inserted as the table name exactly as stored.
                l_strSqlStateTrt.Append(" AND EXISTS ( ")
                l_strSqlStateTrt.Append("SELECT STATUS_VIR.IDTRSVIR ")
                l_strSqlStateTrt.Append("FROM " & Me.m_strStatusTab & " STATUS_VIR WHERE STATUS_VIR.IDTRSVIR = VIR.IDTRSVIR AND STATUS_VIR.STATUS = VIR.STATUS ")
                ' The same dialect split as for DATECREA, applied to STATUS_VIR.STATUS_DATE inside
                ' the subquery.
                If Dsn_FiType = 2 Then
                    If l_nMode < 0 Then
                        l_strSqlStateTrt.Append(" AND trunc(STATUS_VIR.STATUS_DATE) ")
                        l_strSqlStateTrt.Append(" <= trunc(SYSDATE)")
                        l_strSqlStateTrt.Append(" AND trunc(STATUS_VIR.STATUS_DATE) ")
                        l_strSqlStateTrt.Append(" >= trunc(SYSDATE) - ")
                        l_strSqlStateTrt.Append(Math.Abs(l_nMode))
                    ElseIf l_nMode > 0 Then
                        l_strSqlStateTrt.Append(" AND trunc(STATUS_VIR.STATUS_DATE) ")
                        l_strSqlStateTrt.Append(" >= trunc(SYSDATE)")
                        l_strSqlStateTrt.Append(" AND trunc(STATUS_VIR.STATUS_DATE) ")
                        l_strSqlStateTrt.Append(" <= trunc(SYSDATE) + ")
                        l_strSqlStateTrt.Append(Math.Abs(l_nMode))
                    ElseIf l_nMode = 0 Then
                        l_strSqlStateTrt.Append(" AND trunc(STATUS_VIR.STATUS_DATE) ")
                        l_strSqlStateTrt.Append(" = trunc(SYSDATE)")
                    End If
                ElseIf Dsn_FiType = 3 Then
                    If l_nMode < 0 Then
                        l_strSqlStateTrt.Append(" AND cast(STATUS_VIR.STATUS_DATE AS DATE) ")
                        l_strSqlStateTrt.Append(" <= CURRENT_DATE")
                        l_strSqlStateTrt.Append(" AND cast(STATUS_VIR.STATUS_DATE AS DATE) ")
                        l_strSqlStateTrt.Append(" >= CURRENT_DATE - ")
                        l_strSqlStateTrt.Append(Math.Abs(l_nMode))
                    ElseIf l_nMode > 0 Then
                        l_strSqlStateTrt.Append(" AND cast(STATUS_VIR.STATUS_DATE AS DATE) ")
                        l_strSqlStateTrt.Append(" >= CURRENT_DATE")
                        l_strSqlStateTrt.Append(" AND cast(STATUS_VIR.STATUS_DATE AS DATE) ")
                        l_strSqlStateTrt.Append(" <= CURRENT_DATE + ")
                        l_strSqlStateTrt.Append(Math.Abs(l_nMode))
                    ElseIf l_nMode = 0 Then
                        l_strSqlStateTrt.Append(" AND cast(STATUS_VIR.STATUS_DATE AS DATE) ")
                        l_strSqlStateTrt.Append(" = CURRENT_DATE")
                    End If
                Else
                    If l_nMode < 0 Then
                        l_strSqlStateTrt.Append(" AND CAST(FLOOR(CAST(STATUS_VIR.STATUS_DATE AS float)) AS datetime) ")
                        l_strSqlStateTrt.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                        l_strSqlStateTrt.Append(" AND CAST(FLOOR(CAST(STATUS_VIR.STATUS_DATE AS float)) AS datetime) ")
                        l_strSqlStateTrt.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) - ")
                        l_strSqlStateTrt.Append(Math.Abs(l_nMode))
                    ElseIf l_nMode > 0 Then
                        l_strSqlStateTrt.Append(" AND CAST(FLOOR(CAST(STATUS_VIR.STATUS_DATE AS float)) AS datetime) ")
                        l_strSqlStateTrt.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                        l_strSqlStateTrt.Append(" AND CAST(FLOOR(CAST(STATUS_VIR.STATUS_DATE AS float)) AS datetime) ")
                        l_strSqlStateTrt.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) + ")
                        l_strSqlStateTrt.Append(Math.Abs(l_nMode))
                    ElseIf l_nMode = 0 Then
                        l_strSqlStateTrt.Append(" AND CAST(FLOOR(CAST(STATUS_VIR.STATUS_DATE AS float)) AS datetime) ")
                        l_strSqlStateTrt.Append(" = CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                    End If
                End If
                ' Closes the EXISTS subquery, so the date clauses above belong to the subquery and
                ' not to the outer WHERE.
                l_strSqlStateTrt.Append(")")
            End If
            ' These restrictions are added on every call. The account must be active and linked to
            ' the current user through USCPT or AMITIE, the category must not be listed for that
            ' user in AUTOACCTRANS, and the category must belong to the current entity and the
            ' requested transaction type.
            l_strSqlStateTrt.Append(" AND CPTE.COMPTE_ACTIF = 1 AND CPTE.COMPTE IN ( select COMPTE as UCMPT from USCPT where VUNAME='")
            ' Concatenating with "" turns a Nothing user name into an empty string, and doubling
            ' single quotes keeps the name inside its SQL literal; for example, ab'c becomes
            ' ab''c.
            l_strSqlStateTrt.Append((Me.User_Name & "").Replace("'", "''"))
            l_strSqlStateTrt.Append("' Union select COMPTE as UCMPT from AMITIE where VUNAME='")
            l_strSqlStateTrt.Append((Me.User_Name & "").Replace("'", "''"))
            l_strSqlStateTrt.Append("' )")
            l_strSqlStateTrt.Append(" and VIR.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
            l_strSqlStateTrt.Append((Me.User_Name & "").Replace("'", "''"))
            l_strSqlStateTrt.Append("') and VIR.IDCAT=CAT_TRANS_PAY.IDCAT and CAT_TRANS_PAY.TYPETRANS=")
            l_strSqlStateTrt.Append(l_strTypetrans)
            l_strSqlStateTrt.Append(" and CAT_TRANS_PAY.VPNAME='")
            l_strSqlStateTrt.Append((Me.Entity_Name & "").Replace("'", "''"))
            l_strSqlStateTrt.Append("'")
            ' The statement is SELECT list FROM tables WHERE, followed by the base criteria, the
            ' filters built here and finally the join fragment. Because every filter starts with "
            ' AND", l_strCritSelectWhere must already hold a complete condition.
            l_strSqlFull.Append("SELECT ")
            l_strSqlFull.Append(l_strSqlCatTrans.ToString)
            l_strSqlFull.Append(" FROM ")
            l_strSqlFull.Append(l_strTable)
            l_strSqlFull.Append(" WHERE ")
            l_strSqlFull.Append(l_strCritSelectWhere)
            l_strSqlFull.Append(l_strSqlStateTrt.ToString)
            l_strSqlFull.Append(l_strCritSelectJoin)
            l_objConnection.CursorLocation = CursorLocationEnum.adUseClient
            l_objConnection.Open(Dsn_Fi)
            ' InitConnection receives the opened connection before the command is bound to it and
            ' executed.
            InitConnection(l_objConnection)
            l_objCommand.ActiveConnection = l_objConnection
            l_objCommand.CommandText = l_strSqlFull.ToString
            ' l_objCommand stays bound to this connection after Execute and is passed to
            ' m_IsPossibleExp for each row in the join layout.
            l_objRs = l_objCommand.Execute()

            ' File.CreateText creates the file or overwrites an existing one with UTF-8 text. It
            ' runs only after the query has returned, so a failed query leaves any earlier file
            ' untouched.
            l_SWHeader = File.CreateText(p_strXuFile)
            While Not l_objRs.EOF
                ' GetTranscoValue receives the row's IDCAT and l_strTranscoIdcat, whose value then
                ' fills the ten-character category field of the line.
                GetTranscoValue(l_strTranscoIdcat, l_objRs("IDCAT").Value.ToString)
                ' A non-empty join fragment selects the remittance layout. Rows are written only
                ' when m_IsPossibleExp accepts the transaction type and the row's IDPROFIL, and
                ' the last two fields come from IDREMISE and LIB_REMISE.
                If Not String.IsNullOrEmpty(l_strCritSelectJoin) Then
                    If m_IsPossibleExp(l_strTypetrans, l_objRs("IDPROFIL").Value.ToString, l_objCommand) Then
                        ' Each line is fixed-width with no separators: 30 + 10 + 15 + 3 + 8 + 35 +
                        ' 10 = 111 characters. PadRight followed by Substring pads short values
                        ' with spaces and cuts long ones. An AMOUNT of "1234.5" becomes "1234,5"
                        ' plus nine spaces; the Replace runs after padding, so the width stays
                        ' fixed. OP_DATE is written as day, month and four-digit year digits in
                        ' the invariant culture.
                        l_SWHeader.WriteLine( _
                               "{0}{1}{2}{3}{4}{5}{6}", _
                               l_objRs("ACCT_FROM").Value.ToString.PadRight(30, " "c).Substring(0, 30), _
                               l_strTranscoIdcat.PadRight(10, " "c).Substring(0, 10), _
                               l_objRs("AMOUNT").Value.ToString.PadRight(15, " "c).Substring(0, 15).Replace(".", ","), _
                               l_objRs("CURRENCY_AMOUNT").Value.ToString.PadRight(3, " "c).Substring(0, 3), _
                               CDate(l_objRs("OP_DATE").Value).ToString("ddMMyyyy", DateTimeFormatInfo.InvariantInfo), _
                               l_objRs("IDREMISE").Value.ToString.PadRight(35, " "c).Substring(0, 35), _
                               l_objRs("LIB_REMISE").Value.ToString.PadRight(10, " "c).Substring(0, 10))
                    End If
                Else
                    ' Without a join fragment every row is written, with IDTRSVIR and REFERENCE as
                    ' the last two fields. A NULL column becomes an all-space field through
                    ' ToString, except OP_DATE, where CDate throws and ends the export.
                    l_SWHeader.WriteLine( _
                           "{0}{1}{2}{3}{4}{5}{6}", _
                           l_objRs("ACCT_FROM").Value.ToString.PadRight(30, " "c).Substring(0, 30), _
                           l_strTranscoIdcat.PadRight(10, " "c).Substring(0, 10), _
                           l_objRs("AMOUNT").Value.ToString.PadRight(15, " "c).Substring(0, 15).Replace(".", ","), _
                           l_objRs("CURRENCY_AMOUNT").Value.ToString.PadRight(3, " "c).Substring(0, 3), _
                           CDate(l_objRs("OP_DATE").Value).ToString("ddMMyyyy", DateTimeFormatInfo.InvariantInfo), _
                           l_objRs("IDTRSVIR").Value.ToString.PadRight(35, " "c).Substring(0, 35), _
                           l_objRs("REFERENCE").Value.ToString.PadRight(10, " "c).Substring(0, 10))
                End If
                l_objRs.MoveNext()
            End While

        Catch t_e As Exception

            ' WriteStackTrace lives outside this method, so only the first failure that finds it
            ' False carries the stack trace, embedded as an HTML comment after the message; later
            ' failures report the message only.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[9014]" & t_e.Message & "<!--" & t_e.StackTrace & "-->")
            Else
                RaiseComException("[9014]" & t_e.Message)
            End If

        Finally
            ' Finally runs on success and on failure. FreeDbContext receives the recordset,
            ' command and connection, and closing the writer flushes the lines already written, so
            ' a failure partway through the loop leaves a partial file.
            FreeDbContext(l_objRs, l_objCommand, l_objConnection, 0)
            If l_SWHeader IsNot Nothing Then
                l_SWHeader.Close()
                l_SWHeader.Dispose()
                l_SWHeader = Nothing
            End If

            l_strSqlCatTrans = Nothing
            l_strSqlFull = Nothing
            l_strSqlStateTrt = Nothing
            l_strSqlCatTrans = Nothing
            l_strTranscoIdcat = Nothing
            l_strTable = Nothing
            l_strCritSelectJoin = Nothing
            l_strCritSelectWhere = Nothing
            l_strTypetrans = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Turns a comma-separated request value into a SQL list. Only whole numbers and single-quoted
    ''' strings are accepted, and any other item throws ArgumentException; for example, " 5, 'A''B'
    ''' ,-3" gives "5,'A''B',-3".
    ''' </summary>
    Private Shared Function m_ToSqlList(ByVal p_strValues As String) As String
        Dim l_oList As New System.Text.StringBuilder()
        ' The split happens at every comma, including commas inside quotes, so "'a,b'" yields the
        ' items "'a" and "b'", and both are rejected. An empty input yields one empty item, which
        ' also throws.
        For Each l_strItem As String In p_strValues.Split(","c)
            Dim l_strValue As String = l_strItem.Trim()
            Dim l_nValue As Long
            If l_oList.Length > 0 Then l_oList.Append(",")
            If l_strValue.Length >= 2 AndAlso l_strValue.StartsWith("'") AndAlso l_strValue.EndsWith("'") Then
                l_oList.Append("'")
                ' Inner quotes are first collapsed from doubled to single and then all doubled
                ' again, so an item written as 'A''B' or as 'A'B' comes out as 'A''B'.
                l_oList.Append(l_strValue.Substring(1, l_strValue.Length - 2).Replace("''", "'").Replace("'", "''"))
                l_oList.Append("'")
            ElseIf Long.TryParse(l_strValue, NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, l_nValue) Then
                l_oList.Append(l_nValue.ToString(CultureInfo.InvariantCulture))
            Else
                Throw New ArgumentException("Invalid value list")
            End If
        Next
        Return l_oList.ToString()
    End Function
#End Region

#End Region

#End Region
End Class
