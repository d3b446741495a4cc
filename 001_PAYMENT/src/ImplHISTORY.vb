Imports System.Xml

Imports System.Xml.XPath
Imports System.Text.RegularExpressions
Imports ADODB

''' <summary>
''' ImplHISTORY builds XML fragments for history screens from queries on REMISE, VIR, ORDERPAYDATA,
''' PAYCORRID and their status tables, and writes statuses read from status files back into those
''' tables. The list, summary and update methods each open their own ADODB connection on Dsn_Fi and
''' do their work inside a transaction. They report failures through RaiseComException with a
''' bracketed numeric prefix, and the stack trace is attached only while WriteStackTrace is still
''' False.
''' </summary>
Public Class ImplHISTORY
    Inherits BASE

    ''' <summary>
    ''' Retrieves language information for the current thread.
    ''' 0x0409 (1033) is en-US.
    ''' 0x040c (1036) is fr-FR.
    ''' 0x0416 (1046) is pt-BR.
    ''' </summary>
    ''' <returns></returns>
    <System.Runtime.InteropServices.DllImport("kernel32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Private Shared Function GetThreadLocale() As Integer
    End Function

    ''' <summary>
    ''' Converts a numeric identifier to its invariant integer text for use in a SQL statement.
    ''' </summary>
    Private Shared Function FormatSqlNumber(ByVal p_strValue As String) As String
        ' Long.Parse with NumberStyles.Integer accepts surrounding whitespace and a leading sign
        ' and nothing else, so the text that comes back is always plain digits with an optional
        ' minus: " 0042 " becomes "42" and "-7" stays "-7". Input such as "12a" throws
        ' FormatException, a value beyond the Int64 range throws OverflowException, and Nothing
        ' throws ArgumentNullException. The callers let these exceptions reach their own Catch
        ' blocks, where they become COM errors carrying the calling method's code.
        Return Long.Parse(p_strValue, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function


#Region "History List"
    ''' <summary>
    ''' Returns the pagination block from GetPagination, followed by an &lt;lsthstrm&gt; list with
    ''' one &lt;row&gt; per distinct VIR.IDREMISE of type p_strType owned by Entity_Name.
    ''' p_strSqlWhere is pasted right after the FROM list and is followed by " AND ...", so it must
    ''' begin with its own WHERE clause. The page is cut on the client: the whole ordered result is
    ''' fetched, then Move skips the earlier pages and GetRows takes p_strPageSize rows.
    ''' </summary>
    Public Function ImplLstHstRm(ByVal p_strType As String, ByVal p_strSqlWhere As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
        Dim l_strRequest As New System.Text.StringBuilder("", 4096)
        ' Two builders hold the count SQL and the list SQL. Both repeat the same caller filter and
        ' entity condition, so the total that GetPagination reports covers the same rows that are
        ' paged through below.
        Dim l_strRightFilter As New System.Text.StringBuilder("", 1024)
        Dim l_strRequestRM As New System.Text.StringBuilder("", 1024)
        Dim l_objConnection As ADODB.Connection = New ADODB.ConnectionClass()
        Dim l_objCommand As ADODB.Command = New ADODB.CommandClass()
        Dim l_objRecordset As ADODB.Recordset = Nothing
        Dim l_ArrRecordSet As System.Array
        Dim index As Integer
        Dim l_strDate As String
        ' TransactionID stays 0 until BeginTrans returns. The error handler therefore receives 0
        ' when the failure happens during connection setup or in the view-option step.
        Dim TransactionID As Integer = 0
        ' Assigning the function name here makes the empty string the result on any path that does
        ' not set it again, including the Catch path when RaiseComException returns.
        ImplLstHstRm = ""

        Try
            'Initialisation du command
            InitCommand(l_objCommand, True)

            'Ouverture de la base
            l_objConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' CursorLocation is set before Open, so recordsets from this connection use
            ' client-side cursors. The later Move and GetRows calls depend on the full result
            ' being held on the client.
            l_objConnection.Open(Dsn_Fi)
            InitConnection(l_objConnection) 'ligne rajoutée le 19.10.2015 : dev SEPA INC Mantis 0002413

            'Positionnement du command
            l_objCommand.ActiveConnection = l_objConnection

            '------------------------------------------------------------
            ' Options de vues
            '------------------------------------------------------------
            Dim l_bOptView As Boolean = False
            Dim l_bOptCount As Boolean = False
            ' l_bOptView and l_bOptCount start as False and are read right after this call. The
            ' code relies on OptionViewList, given "PAYEFR", "3" and Entity_Name, to set them;
            ' they then decide the isolation level and whether the real count is skipped.
            OptionViewList("PAYEFR", "3", Entity_Name, l_objCommand, l_bOptView, l_bOptCount)

            '09/12/2015 : Dev SEPA INC Mantis 0002413 dans sql server l'utilisation de transaction pour des commandes select est plus gerée
            If (l_bOptView AndAlso Dsn_FiType = 1) Then
                ' ADO applies IsolationLevel at the next BeginTrans, so setting it here, before
                ' the transaction opens further down, makes the page reads run read-uncommitted.
                ' This happens only when l_bOptView is set and Dsn_FiType is 1.
                l_objConnection.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If

            'Si égale 0, on ne fait pas le count et on retourne  0 directement
            If l_bOptCount AndAlso String.IsNullOrEmpty(p_strPageSize) Then
                ' When counting is turned off and no page size was given, GetPagination receives a
                ' constant query returning a zero count instead of the real count, together with a
                ' page size of "20". The one-row query is written with FROM DUAL for every
                ' Dsn_FiType except 1.
                l_strRequest.Append(GetPagination(p_strCurrentPage, "20", If(Dsn_FiType = 1, "SELECT 0 AS NUMELMNT", "SELECT 0 AS NUMELMNT FROM DUAL"), l_objCommand, ""))
                'Fermeture des objects
                l_objCommand = Nothing

                ' This early exit closes the connection without RollbackTrans, because BeginTrans
                ' has not yet been called on this path.
                l_objConnection.Close()
                l_objConnection = Nothing

                ' On this path the result holds only the pagination block; no <lsthstrm> element
                ' is produced.
                ImplLstHstRm = l_strRequest.ToString()
                Exit Function

            End If

            ' A missing page size defaults to 20 rows. Non-numeric page text later makes CInt
            ' throw InvalidCastException, which ends in the [17000] error.
            If String.IsNullOrEmpty(p_strPageSize) Then
                p_strPageSize = "20"
            End If

            'Début de transaction
            TransactionID = l_objConnection.BeginTrans()

            'COUNT SELECT
            l_strRightFilter.Append(" select count(*) AS NUMELMNT from ")
            ' The count wraps SELECT DISTINCT VIR.IDREMISE in the derived table RC, so it counts
            ' IDREMISE values rather than VIR rows. An IDREMISE with ten matching VIR lines counts
            ' once, matching the DISTINCT list below.
            l_strRightFilter.Append("( select distinct(VIR.IDREMISE) from REMISE,CAT_TRANS_PAY,CPTE,VIR ")
            l_strRightFilter.Append(p_strSqlWhere)
            l_strRightFilter.Append(" AND VIR.VIR_TYPE = ")
            ' FormatSqlNumber turns p_strType into canonical integer text before it enters the
            ' SQL, so a non-integer type throws here instead of producing a broken query.
            l_strRightFilter.Append(FormatSqlNumber(p_strType))
            ' The join to REMISE and the VPNAME = Entity_Name test appear in both the count and
            ' the list, so the page total and the rows listed come from the same set.
            l_strRightFilter.Append(" AND VIR.IDREMISE=REMISE.IDREMISE and REMISE.VPNAME='")
            l_strRightFilter.Append(Entity_Name)
            l_strRightFilter.Append("' ) RC")
            'SELECT
            l_strRequestRM.Append(" select distinct VIR.IDBATCH,VIR.IDREMISE,VIR.VIR_TYPE,REMISE.STATUS,REMISE.REC_DATE,REMISE.VUNAME,REMISE.FULLVUNAME,REMISE.LIB_REMISE from REMISE,CAT_TRANS_PAY,CPTE,VIR ")
            ' The list query repeats the count's FROM list, caller filter and conditions exactly;
            ' only the select list and the ORDER BY differ. Any change to the filter must be made
            ' in both builders.
            l_strRequestRM.Append(p_strSqlWhere)
            l_strRequestRM.Append(" AND VIR.VIR_TYPE = ")
            l_strRequestRM.Append(FormatSqlNumber(p_strType))
            l_strRequestRM.Append(" AND VIR.IDREMISE=REMISE.IDREMISE and REMISE.VPNAME='")
            l_strRequestRM.Append(Entity_Name)
            ' Descending IDREMISE puts the highest ids on page 1. Paging moves through this
            ' ordered result, so changing the ORDER BY changes which rows each page shows.
            l_strRequestRM.Append("' ORDER BY VIR.IDREMISE DESC")

            ' GetPagination gets the count SQL and the command, and its output is placed first in
            ' the response, ahead of the list element.
            l_strRequest.Append(GetPagination(p_strCurrentPage, p_strPageSize, l_strRightFilter.ToString(), l_objCommand, ""))
            ' CommandText is assigned only after GetPagination has used the command, so whatever
            ' GetPagination left in the command is replaced by the list query.
            l_objCommand.CommandText = l_strRequestRM.ToString()
            l_strRequestRM.Remove(0, l_strRequestRM.Length)

            ' With the client-side cursor, Execute returns every matching row, not only the
            ' requested page.
            l_objRecordset = l_objCommand.Execute()
            ' An empty result skips the list element entirely, leaving only the pagination block.
            If Not l_objRecordset.EOF Then
                'Récupérer le range dans lequel il faut se mettre
                If (Not String.IsNullOrEmpty(p_strCurrentPage)) Then
                    ' Move skips (page − 1) × size rows from the first record. For example, page 3
                    ' with size 20 gives 3×20−20 = 40, so GetRows then returns rows 41 to 60. An
                    ' empty p_strCurrentPage reads from the first row, and a non-numeric one makes
                    ' CInt throw.
                    l_objRecordset.Move(CInt(p_strCurrentPage) * CInt(p_strPageSize) - CInt(p_strPageSize), Type.Missing)
                    'Récupérer les enregistements sous forme de tableau
                    l_ArrRecordSet = l_objRecordset.GetRows(CInt(p_strPageSize), Type.Missing, Type.Missing)
                Else
                    'Récupérer les enregistements sous forme de tableau
                    l_ArrRecordSet = l_objRecordset.GetRows(CInt(p_strPageSize), Type.Missing, Type.Missing)
                End If

                'Fermeture du recordset
                l_objRecordset.Close()
                ' After GetRows has copied the page into the array, the recordset is closed, and
                ' the XML loop below reads only the array.
                l_objRecordset = Nothing

                l_strRequest.Append("<lsthstrm>")
                ' GetRows returns a two-dimensional array indexed as (field, row). GetLength(1) is
                ' therefore the number of rows actually fetched, which can be smaller than the
                ' page size on the last page. The first index follows the SELECT column order.
                For index = 0 To l_ArrRecordSet.GetLength(1) - 1
                    l_strRequest.Append("<row>")
                    l_strRequest.Append("<idbatch>")
                    ' Columns 0 to 7 follow the SELECT list in order: IDBATCH, IDREMISE, VIR_TYPE,
                    ' STATUS, REC_DATE, VUNAME, FULLVUNAME and LIB_REMISE. ToString on a DBNull
                    ' value gives an empty string, so a null column becomes an empty element.
                    l_strRequest.Append(l_ArrRecordSet.GetValue(0, index).ToString())
                    l_strRequest.Append("</idbatch>")
                    l_strRequest.Append("<idremise>")
                    l_strRequest.Append(l_ArrRecordSet.GetValue(1, index).ToString())
                    l_strRequest.Append("</idremise>")
                    l_strRequest.Append("<vir_type>")
                    ' VIR_TYPE and STATUS are written as the ToString text of the stored numbers;
                    ' no lookup or translation happens here.
                    l_strRequest.Append(l_ArrRecordSet.GetValue(2, index).ToString())
                    l_strRequest.Append("</vir_type>")
                    l_strRequest.Append("<status>")
                    l_strRequest.Append(l_ArrRecordSet.GetValue(3, index).ToString())
                    l_strRequest.Append("</status>")

                    ' The thread locale is read for every row. When it equals
                    ' CLocaleId.CEnglish_United_States the date is written month-first, and any
                    ' other locale gets day-first, so 4 March prints as 03/04/yyyy in the first
                    ' case and 04/03/yyyy in the second.
                    If GetThreadLocale = CLocaleId.CEnglish_United_States Then
                        ' REC_DATE has no null check: CDate on a DBNull value throws
                        ' InvalidCastException, which abandons the whole list and ends in [17000].
                        l_strDate = CDate(l_ArrRecordSet.GetValue(4, index)).ToString("MM/dd/yyyy")
                    Else
                        l_strDate = CDate(l_ArrRecordSet.GetValue(4, index)).ToString("dd/MM/yyyy")
                    End If
                    l_strRequest.Append("<rec_date>")
                    l_strRequest.Append(l_strDate)
                    l_strRequest.Append("</rec_date>")

                    l_strRequest.Append("<vuname>")
                    l_strRequest.Append(l_ArrRecordSet.GetValue(5, index).ToString())
                    l_strRequest.Append("</vuname>")

                    ' FULLVUNAME and LIB_REMISE are wrapped in CDATA so that text containing <, >
                    ' or & passes through without escaping. The numeric and date fields are
                    ' appended as plain text.
                    l_strRequest.Append("<fullvuname><![CDATA[")
                    l_strRequest.Append(l_ArrRecordSet.GetValue(6, index).ToString())
                    l_strRequest.Append("]]></fullvuname>")

                    l_strRequest.Append("<lib_remise><![CDATA[")
                    l_strRequest.Append(l_ArrRecordSet.GetValue(7, index).ToString())
                    l_strRequest.Append("]]></lib_remise>")

                    l_strRequest.Append("</row>")
                Next
                l_strRequest.Append("</lsthstrm>")
            Else
                'Fermeture du recordset
                l_objRecordset = Nothing
            End If


            'Fermeture des objects
            l_objCommand = Nothing

            ' Only SELECT statements ran inside this transaction, so it is ended with
            ' RollbackTrans; nothing written needs to be kept.
            l_objConnection.RollbackTrans()

            l_objConnection.Close()
            l_objConnection = Nothing

            l_strRightFilter = Nothing
            l_strRequestRM = Nothing

            ' The returned string is the pagination block followed by <lsthstrm>…</lsthstrm>, or
            ' the pagination block alone when the query returned no rows.
            ImplLstHstRm = l_strRequest.ToString()
        Catch ex As Exception
            ' Dropping the builders discards any partial XML, so a failed call never returns a
            ' half-built list; the result stays the empty string set at the start.
            l_strRightFilter = Nothing
            l_strRequestRM = Nothing
            l_strRequest = Nothing

            ' FreeDbContext gets the recordset, command, connection and TransactionID as they
            ' stand at the failure. TransactionID is still 0 if the failure came before
            ' BeginTrans.
            FreeDbContext(l_objRecordset, l_objCommand, l_objConnection, TransactionID)

            ' The first failure reported while WriteStackTrace is False carries the stack trace
            ' inside <!-- -->. The flag is then set, so later failures reported through the same
            ' flag carry only the code and message. Nothing in this class clears the flag.
            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                'Cette exception est catchée dans ImplHistory
                RaiseComException("[17000]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[17000]" & ex.Message)
            End If
        End Try

    End Function
#End Region

#Region "Resume des remises"
    ''' <summary>
    ''' Returns an &lt;srm&gt; list of the STATUS_REMISE history for p_strIdRemise, newest
    ''' STATUS_DATE first, limited to VIR rows of type p_strType owned by Entity_Name. Each
    ''' &lt;item&gt; carries IDREMISE as attribute i and the elements sd (date and time), s
    ''' (status), sf, sc (cause) and gpiorgtr.
    ''' </summary>
    Public Function ImplHstRmStatusList(ByVal p_strType As String, ByVal p_strIdRemise As String) As String
        Dim l_objConnection As ADODB.Connection = New ADODB.ConnectionClass()
        Dim l_objCommand As ADODB.Command = New ADODB.CommandClass()
        Dim l_objRecordset As ADODB.Recordset = Nothing
        Dim l_strRequest As New System.Text.StringBuilder("", 4096)
        Dim l_strWhere As New System.Text.StringBuilder("", 1024)
        Dim l_strDate As String
        Dim l_lngStatus As Integer
        Dim TransactionID As Integer = 0
        ImplHstRmStatusList = ""
        Try
            'Initialisation du command
            InitCommand(l_objCommand, True)

            'Ouverture de la base
            l_objConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            '09/12/2015 : Dev SEPA INC Mantis 0002413 dans sql server l'utilisation de transaction pour des commandes select est plus gerée
            If Dsn_FiType = 1 Then
                ' Here read-uncommitted is applied whenever Dsn_FiType is 1, without consulting
                ' view options. It is set before Open, and it still takes effect because
                ' BeginTrans comes later.
                l_objConnection.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_objConnection.Open(Dsn_Fi)
            InitConnection(l_objConnection)

            'Positionnement du command
            l_objCommand.ActiveConnection = l_objConnection

            'Début de transaction
            TransactionID = l_objConnection.BeginTrans()

            'Formatage de la requete
            l_strWhere.Append(" select distinct STATUS_REMISE.IDREMISE,STATUS_REMISE.STATUS,STATUS_REMISE.STATUS_DATE,STATUS_REMISE.STATUS_FULLVUNAME,STATUS_REMISE.CAUSE,STATUS_REMISE.GPIORGTR ")
            l_strWhere.Append(" from STATUS_REMISE,VIR ")
            ' The join to VIR is what applies the type and entity filters. Without DISTINCT, an
            ' IDREMISE with several matching VIR rows would repeat each of its status rows once
            ' per VIR row.
            l_strWhere.Append("where VIR.IDREMISE=STATUS_REMISE.IDREMISE AND STATUS_REMISE.IDREMISE=")
            ' The remise id and the type both pass through FormatSqlNumber, so non-integer input
            ' throws here and ends in [17001].
            l_strWhere.Append(FormatSqlNumber(p_strIdRemise))
            l_strWhere.Append(" AND VIR.VIR_TYPE =")
            l_strWhere.Append(FormatSqlNumber(p_strType))
            l_strWhere.Append(" AND VIR.VPNAME ='")
            l_strWhere.Append(Entity_Name)
            l_strWhere.Append("'")

            '01-12-2016 PAYDEV-312 - correction de tri pour sybase
            If Dsn_FiType = 2 Then
                l_strWhere.Append(" order by STATUS_DATE DESC")
            ElseIf Dsn_FiType = 3 Then
                l_strWhere.Append(" order by STATUS_DATE DESC")
            Else
                l_strWhere.Append(" order by STATUS_REMISE.STATUS_DATE DESC")
            End If

            l_objCommand.CommandText = l_strWhere.ToString
            l_objRecordset = l_objCommand.Execute()

            'Construction du dataisland
            l_strRequest.Append("<srm>")
            ' The loop walks the recordset directly with MoveNext instead of GetRows, since every
            ' row is emitted. An empty result still yields <srm></srm>.
            While Not l_objRecordset.EOF
                'Formatage du status + Date
                l_lngStatus = CInt(l_objRecordset("STATUS").Value)
                ' Chr(34) is the double quote, so each item opens as <item i="…"> with the
                ' IDREMISE value between the quotes.
                l_strRequest.Append("<item i=" & Chr(34))
                l_strRequest.Append(l_objRecordset("IDREMISE").Value)
                l_strRequest.Append(Chr(34) & ">")
                ' Status dates include the time in 24-hour HH:mm:ss, with the same locale switch
                ' between month-first and day-first as the list methods.
                If GetThreadLocale = CLocaleId.CEnglish_United_States Then
                    l_strDate = CDate(l_objRecordset("STATUS_DATE").Value).ToString("MM/dd/yyyy HH:mm:ss")
                Else
                    l_strDate = CDate(l_objRecordset("STATUS_DATE").Value).ToString("dd/MM/yyyy HH:mm:ss")
                End If
                l_strRequest.Append("<sd>")
                l_strRequest.Append(l_strDate)
                l_strRequest.Append("</sd>")

                l_strRequest.Append("<s>")
                l_strRequest.Append(l_objRecordset("STATUS").Value)
                l_strRequest.Append("</s>")
                'N PAYDEV-520 
                l_strRequest.Append("<sf><![CDATA[")
                l_strRequest.Append(l_objRecordset("STATUS_FULLVUNAME").Value)
                l_strRequest.Append("]]></sf>")
                '--Correction ticket PAYPLUS-380 la description dans le status remise si vide
                'Formatage de la cause si volontairement oublié de la mettre
                If (Not IsDBNull(l_objRecordset("CAUSE").Value)) Then
                    If ((l_lngStatus >= 3001 AndAlso l_lngStatus <= 3009)) Then
                        Dim l_strMsg As String = l_objRecordset("CAUSE").Value.ToString()
                        Dim startWithMsg As Boolean = True
                        ' Select Case True runs only the first Case whose StartsWith test is True,
                        ' so at most one prefix is handled, and "ACK SWIFT" is tested before the
                        ' MT prefixes. For example, a CAUSE of "MT019 X1" becomes "SWIFT X1"; a
                        ' CAUSE with none of these prefixes reaches TranslateCause unchanged.
                        Select Case startWithMsg
                            Case l_strMsg.StartsWith("ACK SWIFT")
                                l_strMsg = l_strMsg.Replace("ACK SWIFT", "SWIFT")
                            Case l_strMsg.StartsWith("MT010")
                                l_strMsg = l_strMsg.Replace("MT010", "SWIFT")
                            Case l_strMsg.StartsWith("MT011")
                                l_strMsg = l_strMsg.Replace("MT011", "SWIFT")
                            Case l_strMsg.StartsWith("MT019")
                                l_strMsg = l_strMsg.Replace("MT019", "SWIFT")
                            Case l_strMsg.StartsWith("CAMT054")
                                l_strMsg = l_strMsg.Replace("CAMT054", "Xml")
                            Case l_strMsg.StartsWith("PSR")
                                ' Replace changes every occurrence, not just the leading one, so
                                ' "PSR A PSR" becomes "Xml A Xml".
                                l_strMsg = l_strMsg.Replace("PSR", "Xml")
                        End Select
                        l_strRequest.Append("<sc><![CDATA[")
                        ' m_UpdateStatus stores CAUSE as the message type, a space and the reason
                        ' code. This rewrite therefore maps the stored type prefix before the text
                        ' is handed to TranslateCause.
                        l_strRequest.Append(TranslateCause(l_strMsg))
                        l_strRequest.Append("]]></sc>")
                    Else
                        l_strRequest.Append("<sc><![CDATA[")
                        l_strRequest.Append(l_objRecordset("CAUSE").Value)
                        l_strRequest.Append("]]></sc>")
                    End If
                Else
                    l_strRequest.Append("<sc><![CDATA[]]></sc>")
                End If
                l_strRequest.Append("<gpiorgtr><![CDATA[")
                ' GPIORGTR is appended inside CDATA; a DBNull value gives an empty element.
                l_strRequest.Append(l_objRecordset("GPIORGTR").Value)
                l_strRequest.Append("]]></gpiorgtr>")

                l_strRequest.Append("</item>")
                l_objRecordset.MoveNext()
            End While
            l_strRequest.Append("</srm>")

            'Libération de l'objet recordset
            l_objRecordset = Nothing

            'Libération de l'objet command
            l_objCommand = Nothing

            ' Nothing was written in this transaction, so it is rolled back rather than committed.
            l_objConnection.RollbackTrans()

            'Fermeture de l'objet connection
            l_objConnection.Close()

            l_objConnection = Nothing
            l_strWhere = Nothing

            ImplHstRmStatusList = l_strRequest.ToString()
        Catch ex As Exception

            l_strWhere = Nothing
            l_strRequest = Nothing

            FreeDbContext(l_objRecordset, l_objCommand, l_objConnection, TransactionID)

            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                'Cette exception est catchée dans ImplHistory
                RaiseComException("[17001]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                RaiseComException("[17001]" + ex.Message)
            End If
        End Try
    End Function
#End Region

#Region "History List"
    ''' <summary>
    ''' Returns the pagination block plus an &lt;lsthsttrs&gt; list of payments for type p_strType
    ''' ("1" to "7"). Each row carries the ids, status, account, reference, operation date,
    ''' formatted amount and payee, plus a &lt;FormatToolTipPay&gt; group. The column layout differs
    ''' by type, and the XML loop reads fixed column positions, so a type's SELECT and the emitting
    ''' code below must be changed together.
    ''' </summary>
    Public Function ImplLstHstTrs(ByVal p_strType As String, ByVal p_strSqlWhere As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
        Dim l_strRequest As New System.Text.StringBuilder("", 4096)
        Dim l_strRightFilter As New System.Text.StringBuilder("", 1024)
        Dim l_strRequestRM As New System.Text.StringBuilder("", 1024)
        Dim l_objConnection As ADODB.Connection = New ADODB.ConnectionClass()
        Dim l_objCommand As ADODB.Command = New ADODB.CommandClass()
        Dim l_objRecordset As ADODB.Recordset = Nothing
        Dim l_ArrRecordSet As System.Array
        Dim index As Integer
        Dim l_strDate As String
        Dim TransactionID As Integer = 0
        ImplLstHstTrs = ""

        Try
            'Initialisation du command
            InitCommand(l_objCommand, True)

            'Ouverture de la base
            l_objConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_objConnection.Open(Dsn_Fi)
            InitConnection(l_objConnection) 'ligne rajoutée le 19.10.2015 : dev SEPA INC Mantis 0002413

            'Positionnement du command
            l_objCommand.ActiveConnection = l_objConnection

            '------------------------------------------------------------
            ' Options de vues
            '------------------------------------------------------------
            Dim l_bOptView As Boolean = False
            Dim l_bOptCount As Boolean = False
            ' The view-option handling matches ImplLstHstRm: it may switch reads to
            ' read-uncommitted and, when no page size is given, report a constant zero count and
            ' return before any transaction starts.
            OptionViewList("PAYEFR", "3", Entity_Name, l_objCommand, l_bOptView, l_bOptCount)

            '09/12/2015 : Dev SEPA INC Mantis 0002413 dans sql server l'utilisation de transaction pour des commandes select est plus gerée
            If (l_bOptView AndAlso Dsn_FiType = 1) Then
                l_objConnection.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If

            'Si égale 0, on ne fait pas le count et on retourne  0 directement
            If l_bOptCount AndAlso String.IsNullOrEmpty(p_strPageSize) Then
                l_strRequest.Append(GetPagination(p_strCurrentPage, "20", If(Dsn_FiType = 1, "SELECT 0 AS NUMELMNT", "SELECT 0 AS NUMELMNT FROM DUAL"), l_objCommand, ""))
                'Fermeture des objects
                l_objCommand = Nothing

                l_objConnection.Close()
                l_objConnection = Nothing

                ImplLstHstTrs = l_strRequest.ToString()
                Exit Function

            End If


            If String.IsNullOrEmpty(p_strPageSize) Then
                p_strPageSize = "20"
            End If

            'Début de transaction
            TransactionID = l_objConnection.BeginTrans()
            ' String.Compare against "1" is an exact match. Any value other than "1" through "7"
            ' leaves both builders empty, so no count or list SQL is built for it.
            If String.Compare(p_strType, "1") = 0 Then

                'JOIN ENTITE utilisé dans le filtre sur vpname de la fonction d'origine
                l_strRightFilter.Append(" Select count(*) AS NUMELMNT from CAT_TRANS_PAY,CPTE,VIR ")
                ' For type 1 the LEFT OUTER JOIN on ENTITE follows VIR directly, so p_strSqlWhere
                ' must start with its own WHERE. Because the join is an outer join, VIR rows whose
                ' VPNAME has no ENTITE row still appear, with null ENTITE columns.
                l_strRightFilter.Append(" LEFT OUTER JOIN ENTITE ON VIR.VPNAME = ENTITE.VPNAME ")
                l_strRightFilter.Append(p_strSqlWhere)
                ' Each branch hardcodes its own VIR_TYPE literal instead of using p_strType, so
                ' the type in the SQL always matches the branch taken.
                l_strRightFilter.Append(" AND VIR_TYPE=1")
                l_strRightFilter.Append(" AND VIR.VPNAME='")
                l_strRightFilter.Append(Entity_Name)
                l_strRightFilter.Append("'")
                ' For type 1, columns 10 to 12 are ENTITE.VPNAME, ENTITE.NOM and VIR.ACCT_TO. The
                ' XML loop emits them as vpname, nom and acct_to instead of beneficiary details.
                l_strRequestRM.Append("Select VIR.IDBATCH,VIR.IDREMISE,VIR.IDTRSVIR,VIR.STATUS,VIR.ACCT_FROM,VIR.REFERENCE,VIR.OP_DATE,VIR.AMOUNT,VIR.CURRENCY_AMOUNT,VIR.PAYE,ENTITE.VPNAME,ENTITE.NOM,VIR.ACCT_TO from CAT_TRANS_PAY,CPTE,VIR")
                l_strRequestRM.Append(" LEFT OUTER JOIN ENTITE ON VIR.VPNAME = ENTITE.VPNAME ")
                l_strRequestRM.Append(p_strSqlWhere)
                ' The type-1 list repeats the count's ENTITE join and conditions, so page totals
                ' and listed rows come from the same set.
                l_strRequestRM.Append(" AND VIR_TYPE=1 AND VIR.VPNAME='")
                l_strRequestRM.Append(Entity_Name)
                l_strRequestRM.Append("'")

            ElseIf String.Compare(p_strType, "2") = 0 Then

                l_strRightFilter.Append(" select count(*) AS NUMELMNT from CAT_TRANS_PAY,CPTE,VIR ")
                l_strRightFilter.Append(p_strSqlWhere)
                l_strRightFilter.Append(" AND VIR_TYPE=2")
                l_strRightFilter.Append(" AND VIR.VPNAME='")
                l_strRightFilter.Append(Entity_Name)
                l_strRightFilter.Append("'")
                ' Types 2, 3 and 4 share one layout: columns 0 to 9 come from VIR, columns 10 to
                ' 18 are the nine beneficiary fields, and column 19 is VIR.IDTRSOP, which the loop
                ' emits as <idtrsop>.
                l_strRequestRM.Append(" select VIR.IDBATCH,VIR.IDREMISE,VIR.IDTRSVIR,VIR.STATUS,VIR.ACCT_FROM,VIR.REFERENCE,VIR.OP_DATE,VIR.AMOUNT,VIR.CURRENCY_AMOUNT,VIR.PAYE,")

                'ajout case when
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_COUNTRY ")
                l_strRequestRM.Append(" else BENEF.BENEF_COUNTRY end as BENEF_COUNTRY,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_NAME ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_NAME end as BENEF_BANK_NAME,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_COUNTRY ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_COUNTRY end as BENEF_BANK_COUNTRY,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BIC_CODE ")
                l_strRequestRM.Append(" else BENEF.BENEF_BIC_CODE end as BENEF_BIC_CODE,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_RIB_TYPE ")
                l_strRequestRM.Append(" else BENEF.BENEF_RIB_TYPE end as BENEF_RIB_TYPE,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_TOWN ")
                l_strRequestRM.Append(" else BENEF.BENEF_TOWN end as BENEF_TOWN,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_TOWN ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_TOWN end as BENEF_BANK_TOWN,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_LABEL ")
                l_strRequestRM.Append(" else BENEF.BENEF_LABEL end as BENEF_LABEL,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_RIB ")
                l_strRequestRM.Append(" else BENEF.BENEF_RIB end as BENEF_RIB, VIR.IDTRSOP")

                'Jointure de BENEF avec VIR avec vpname - PAYDEV 312
                l_strRequestRM.Append(" from CAT_TRANS_PAY,CPTE,VIR")
                ' BENEF is matched on the payee name and the owning VPNAME, and BENEF_TMP on the
                ' payee name, the VIR id and the tiers flag. Both are outer joins, so a VIR row
                ' with neither match still appears, with null beneficiary columns.
                l_strRequestRM.Append(" left outer join BENEF on VIR.PAYE=BENEF.BENEF_NAME and VIR.VPNAME=BENEF.VPNAME")
                l_strRequestRM.Append(" left outer join BENEF_TMP on VIR.PAYE=BENEF_TMP.BENEF_NAME and VIR.IDTRSVIR=BENEF_TMP.IDTRSVIRPROD and VIR.IS_PAYE_TIERS_OCC=BENEF_TMP.IS_TIERS_OCC")
                l_strRequestRM.Append(p_strSqlWhere)
                l_strRequestRM.Append(" AND VIR_TYPE=2 AND VIR.VPNAME='")
                l_strRequestRM.Append(Entity_Name)
                l_strRequestRM.Append("'")
            ElseIf String.Compare(p_strType, "3") = 0 Then

                l_strRightFilter.Append(" select count(*) AS NUMELMNT from CAT_TRANS_PAY,CPTE,VIR ")
                l_strRightFilter.Append(p_strSqlWhere)
                l_strRightFilter.Append(" AND VIR_TYPE=3")
                l_strRightFilter.Append(" AND VIR.VPNAME='")
                l_strRightFilter.Append(Entity_Name)
                l_strRightFilter.Append("'")
                l_strRequestRM.Append(" select VIR.IDBATCH,VIR.IDREMISE,VIR.IDTRSVIR,VIR.STATUS,VIR.ACCT_FROM,VIR.REFERENCE,VIR.OP_DATE,VIR.AMOUNT,VIR.CURRENCY_AMOUNT,VIR.PAYE,")

                '20/12/18 ajout des conditions sur les status pour lire dans la table bénéf_tmp : 8,2001,2002,2003,3001 à 3009,4001,4002,4003,10001 à 10011
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_COUNTRY ")
                l_strRequestRM.Append(" else BENEF.BENEF_COUNTRY end as BENEF_COUNTRY,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_NAME ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_NAME end as BENEF_BANK_NAME,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_COUNTRY ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_COUNTRY end as BENEF_BANK_COUNTRY,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BIC_CODE ")
                l_strRequestRM.Append(" else BENEF.BENEF_BIC_CODE end as BENEF_BIC_CODE,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_RIB_TYPE ")
                l_strRequestRM.Append(" else BENEF.BENEF_RIB_TYPE end as BENEF_RIB_TYPE,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_TOWN ")
                l_strRequestRM.Append(" else BENEF.BENEF_TOWN end as BENEF_TOWN,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_TOWN ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_TOWN end as BENEF_BANK_TOWN,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_LABEL ")
                l_strRequestRM.Append(" else BENEF.BENEF_LABEL end as BENEF_LABEL,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_RIB ")
                l_strRequestRM.Append(" else BENEF.BENEF_RIB end as BENEF_RIB, VIR.IDTRSOP")
                l_strRequestRM.Append(" from CAT_TRANS_PAY,CPTE,VIR")
                l_strRequestRM.Append(" left outer join BENEF on VIR.PAYE=BENEF.BENEF_NAME and VIR.VPNAME=BENEF.VPNAME")
                l_strRequestRM.Append(" left outer join BENEF_TMP on VIR.PAYE=BENEF_TMP.BENEF_NAME and VIR.IDTRSVIR=BENEF_TMP.IDTRSVIRPROD and VIR.IS_PAYE_TIERS_OCC=BENEF_TMP.IS_TIERS_OCC")
                l_strRequestRM.Append(p_strSqlWhere)
                l_strRequestRM.Append(" AND VIR_TYPE=3 AND VIR.VPNAME='")
                l_strRequestRM.Append(Entity_Name)
                l_strRequestRM.Append("'")
            ElseIf String.Compare(p_strType, "4") = 0 Then

                l_strRightFilter.Append(" select count(*) AS NUMELMNT from CAT_TRANS_PAY,CPTE,VIR ")
                l_strRightFilter.Append(p_strSqlWhere)
                l_strRightFilter.Append(" AND VIR_TYPE=4")
                l_strRightFilter.Append(" AND VIR.VPNAME='")
                l_strRightFilter.Append(Entity_Name)
                l_strRightFilter.Append("'")
                l_strRequestRM.Append(" select VIR.IDBATCH,VIR.IDREMISE,VIR.IDTRSVIR,VIR.STATUS,VIR.ACCT_FROM,VIR.REFERENCE,VIR.OP_DATE,VIR.AMOUNT,VIR.CURRENCY_AMOUNT,VIR.PAYE,")

                '20/12/18 ajout des conditions sur les status pour lire dans la table bénéf_tmp : 8,2001,2002,2003,3001 à 3009,4001,4002,4003,10001 à 10011
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_COUNTRY ")
                l_strRequestRM.Append(" else BENEF.BENEF_COUNTRY end as BENEF_COUNTRY,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_NAME ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_NAME end as BENEF_BANK_NAME,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_COUNTRY ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_COUNTRY end as BENEF_BANK_COUNTRY,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BIC_CODE ")
                l_strRequestRM.Append(" else BENEF.BENEF_BIC_CODE end as BENEF_BIC_CODE,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_RIB_TYPE ")
                l_strRequestRM.Append(" else BENEF.BENEF_RIB_TYPE end as BENEF_RIB_TYPE,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_TOWN ")
                l_strRequestRM.Append(" else BENEF.BENEF_TOWN end as BENEF_TOWN,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_TOWN ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_TOWN end as BENEF_BANK_TOWN,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_LABEL ")
                l_strRequestRM.Append(" else BENEF.BENEF_LABEL end as BENEF_LABEL,")
                l_strRequestRM.Append(" case when VIR.IS_PAYE_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_RIB ")
                l_strRequestRM.Append(" else BENEF.BENEF_RIB end as BENEF_RIB, VIR.IDTRSOP")
                l_strRequestRM.Append(" from CAT_TRANS_PAY,CPTE,VIR")
                l_strRequestRM.Append(" left outer join BENEF on VIR.PAYE=BENEF.BENEF_NAME and VIR.VPNAME=BENEF.VPNAME")
                l_strRequestRM.Append(" left outer join BENEF_TMP on VIR.PAYE=BENEF_TMP.BENEF_NAME and VIR.IDTRSVIR=BENEF_TMP.IDTRSVIRPROD and VIR.IS_PAYE_TIERS_OCC=BENEF_TMP.IS_TIERS_OCC")
                l_strRequestRM.Append(p_strSqlWhere)
                l_strRequestRM.Append(" AND VIR_TYPE=4 AND VIR.VPNAME='")
                l_strRequestRM.Append(Entity_Name)
                l_strRequestRM.Append("'")
            ElseIf String.Compare(p_strType, "5") = 0 Then

                l_strRightFilter.Append(" select count(*) AS NUMELMNT from CAT_TRANS_PAY,CPTE,VIR ")
                l_strRightFilter.Append(p_strSqlWhere)
                l_strRightFilter.Append(" AND VIR_TYPE=5")
                l_strRightFilter.Append(" AND VIR.VPNAME='")
                l_strRightFilter.Append(Entity_Name)
                l_strRightFilter.Append("'")
                ' Types 5 and 6 take the beneficiary from VIR.BENEF_NAME and test
                ' IS_BENEF_NAME_TIERS_OCC instead of PAYE and IS_PAYE_TIERS_OCC. Column 9
                ' therefore holds BENEF_NAME, even though the loop emits it as <paye>.
                l_strRequestRM.Append(" select VIR.IDBATCH,VIR.IDREMISE,VIR.IDTRSVIR,VIR.STATUS,VIR.ACCT_FROM,VIR.REFERENCE,VIR.OP_DATE,VIR.AMOUNT,VIR.CURRENCY_AMOUNT,VIR.BENEF_NAME,")

                '20/12/18 ajout des conditions sur les status pour lire dans la table bénéf_tmp : 8,2001,2002,2003,3001 à 3009,4001,4002,4003,10001 à 10011
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_COUNTRY ")
                l_strRequestRM.Append(" else BENEF.BENEF_COUNTRY end as BENEF_COUNTRY,")
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_NAME ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_NAME end as BENEF_BANK_NAME,")
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_COUNTRY ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_COUNTRY end as BENEF_BANK_COUNTRY,")
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BIC_CODE ")
                l_strRequestRM.Append(" else BENEF.BENEF_BIC_CODE end as BENEF_BIC_CODE,")
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_RIB_TYPE ")
                l_strRequestRM.Append(" else BENEF.BENEF_RIB_TYPE end as BENEF_RIB_TYPE,")
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_TOWN ")
                l_strRequestRM.Append(" else BENEF.BENEF_TOWN end as BENEF_TOWN,")
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_TOWN ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_TOWN end as BENEF_BANK_TOWN,")
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_LABEL ")
                l_strRequestRM.Append(" else BENEF.BENEF_LABEL end as BENEF_LABEL,")
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_RIB ")
                ' The type-5 select list ends at column 18, so none of the optional column-19
                ' elements is emitted for this type.
                l_strRequestRM.Append(" else BENEF.BENEF_RIB end as BENEF_RIB")
                l_strRequestRM.Append(" from CAT_TRANS_PAY,CPTE,VIR ")
                ' For types 5 and 6 both beneficiary joins key on BENEF_NAME; the BENEF_TMP join
                ' also uses the BENEF_NAME tiers flag.
                l_strRequestRM.Append(" left outer join BENEF on VIR.BENEF_NAME=BENEF.BENEF_NAME and VIR.VPNAME=BENEF.VPNAME")
                l_strRequestRM.Append(" left outer join BENEF_TMP on VIR.BENEF_NAME=BENEF_TMP.BENEF_NAME and VIR.IDTRSVIR=BENEF_TMP.IDTRSVIRPROD and VIR.IS_BENEF_NAME_TIERS_OCC=BENEF_TMP.IS_TIERS_OCC")
                l_strRequestRM.Append(p_strSqlWhere)
                l_strRequestRM.Append(" AND VIR_TYPE=5 AND VIR.VPNAME='")
                l_strRequestRM.Append(Entity_Name)
                l_strRequestRM.Append("'")
            ElseIf String.Compare(p_strType, "6") = 0 Then

                l_strRightFilter.Append(" select count(*) AS NUMELMNT from CAT_TRANS_PAY,CPTE,VIR ")
                l_strRightFilter.Append(p_strSqlWhere)
                l_strRightFilter.Append(" AND VIR_TYPE=6")
                l_strRightFilter.Append(" AND VIR.VPNAME='")
                l_strRightFilter.Append(Entity_Name)
                l_strRightFilter.Append("'")
                l_strRequestRM.Append(" select VIR.IDBATCH,VIR.IDREMISE,VIR.IDTRSVIR,VIR.STATUS,VIR.ACCT_FROM,VIR.REFERENCE,VIR.OP_DATE,VIR.AMOUNT,VIR.CURRENCY_AMOUNT,VIR.BENEF_NAME,")

                '20/12/18 ajout des conditions sur les status pour lire dans la table bénéf_tmp : 8,2001,2002,2003,3001 à 3009,4001,4002,4003,10001 à 10011
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_COUNTRY ")
                l_strRequestRM.Append(" else BENEF.BENEF_COUNTRY end as BENEF_COUNTRY,")
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_NAME ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_NAME end as BENEF_BANK_NAME,")
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_COUNTRY ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_COUNTRY end as BENEF_BANK_COUNTRY,")
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BIC_CODE ")
                l_strRequestRM.Append(" else BENEF.BENEF_BIC_CODE end as BENEF_BIC_CODE,")
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_RIB_TYPE ")
                l_strRequestRM.Append(" else BENEF.BENEF_RIB_TYPE end as BENEF_RIB_TYPE,")
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_TOWN ")
                l_strRequestRM.Append(" else BENEF.BENEF_TOWN end as BENEF_TOWN,")
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_TOWN ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_TOWN end as BENEF_BANK_TOWN,")
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_LABEL ")
                l_strRequestRM.Append(" else BENEF.BENEF_LABEL end as BENEF_LABEL,")
                l_strRequestRM.Append(" case when VIR.IS_BENEF_NAME_TIERS_OCC=1 or VIR.STATUS=8 OR (VIR.STATUS >= 2001 AND VIR.STATUS <= 2003) OR (VIR.STATUS >= 3001 AND VIR.STATUS <= 3009) OR (VIR.STATUS >= 4001 AND VIR.STATUS <= 4003) OR (VIR.STATUS >= 10001 AND VIR.STATUS <= 10011) then BENEF_TMP.BENEF_RIB ")
                ' Type 6 adds VIR.NOTIFDEBTOR_DATE as column 19, which the loop emits as <ndebdt>
                ' with date and time.
                l_strRequestRM.Append(" else BENEF.BENEF_RIB end as BENEF_RIB,VIR.NOTIFDEBTOR_DATE")
                l_strRequestRM.Append(" from CAT_TRANS_PAY,CPTE,VIR ")
                l_strRequestRM.Append(" left outer join BENEF on VIR.BENEF_NAME=BENEF.BENEF_NAME and VIR.VPNAME=BENEF.VPNAME")
                l_strRequestRM.Append(" left outer join BENEF_TMP on VIR.BENEF_NAME=BENEF_TMP.BENEF_NAME and VIR.IDTRSVIR=BENEF_TMP.IDTRSVIRPROD and VIR.IS_BENEF_NAME_TIERS_OCC=BENEF_TMP.IS_TIERS_OCC")
                l_strRequestRM.Append(p_strSqlWhere)
                l_strRequestRM.Append(" AND VIR_TYPE=6 AND VIR.VPNAME='")
                l_strRequestRM.Append(Entity_Name)
                l_strRequestRM.Append("'")
            ElseIf String.Compare(p_strType, "7") = 0 Then

                ' Type 7 reads ORDERPAYDATA aliased as VIR, so p_strSqlWhere can use the same
                ' VIR.* column names as for the other types.
                l_strRightFilter.Append(" select count(*) AS NUMELMNT from CAT_TRANS_PAY,CPTE,ORDERPAYDATA VIR ")
                l_strRightFilter.Append(p_strSqlWhere)
                l_strRightFilter.Append(" AND VIR_TYPE=7")
                l_strRightFilter.Append(" AND VIR.VPNAME='")
                l_strRightFilter.Append(Entity_Name)
                l_strRightFilter.Append("'")
                ' The first type-7 part returns the literal '0' as IDREMISE, and the CP_Type = 1
                ' second part returns '1', so a row's <idremise> shows which part produced it.
                l_strRequestRM.Append(" select VIR.IDBATCH,'0' AS IDREMISE,VIR.IDTRSVIR,VIR.STATUS,VIR.ACCT_FROM,VIR.REFERENCE,VIR.OP_DATE,VIR.AMOUNT,VIR.CURRENCY_AMOUNT,VIR.PAYE,")

                'Critères d'affichage de l'onglet bénéficiaire
                '20/12/18 ajout des conditions sur les status pour lire dans la table bénéf_tmp : 8,2001,2002,2003,3001 à 3009,4001,4002,4003,10001 à 10011
                l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_COUNTRY ")
                l_strRequestRM.Append(" else BENEF.BENEF_COUNTRY end as BENEF_COUNTRY,")
                l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_NAME ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_NAME end as BENEF_BANK_NAME,")
                l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_COUNTRY ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_COUNTRY end as BENEF_BANK_COUNTRY,")
                l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_BIC_CODE ")
                l_strRequestRM.Append(" else BENEF.BENEF_BIC_CODE end as BENEF_BIC_CODE,")
                l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_RIB_TYPE ")
                l_strRequestRM.Append(" else BENEF.BENEF_RIB_TYPE end as BENEF_RIB_TYPE,")
                l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_TOWN ")
                l_strRequestRM.Append(" else BENEF.BENEF_TOWN end as BENEF_TOWN,")
                l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_TOWN ")
                l_strRequestRM.Append(" else BENEF.BENEF_BANK_TOWN end as BENEF_BANK_TOWN,")
                l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_LABEL ")
                l_strRequestRM.Append(" else BENEF.BENEF_LABEL end as BENEF_LABEL,")
                l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_RIB ")
                l_strRequestRM.Append(" else BENEF.BENEF_RIB end as BENEF_RIB,VIR.IDBATCHVIRCP")
                ' When CP_Type is not 1, three more columns follow IDBATCHVIRCP: IDBATCHOPCP, the
                ' VIRTRANSLATE status and the VIRTRANSLATE id, as columns 20 to 22. The loop reads
                ' them only under the same CP_Type test.
                If CP_Type <> 1 Then
                    l_strRequestRM.Append(",VIR.IDBATCHOPCP,VIRTRANSLATE.STATUS AS STATUSVIRCP,VIRTRANSLATE.IDTRSVIR AS IDTRSVIRCP")
                End If

                l_strRequestRM.Append(" from CAT_TRANS_PAY,CPTE,ORDERPAYDATA VIR")
                l_strRequestRM.Append(" left outer join BENEF on VIR.PAYE=BENEF.BENEF_NAME ")
                ' The BENEF owner is matched on VIR.PAYEUR when CP_Type is not 1, and on
                ' VIR.VPNAME otherwise.
                If CP_Type <> 1 Then
                    l_strRequestRM.Append(" and VIR.PAYEUR=BENEF.VPNAME ")
                Else
                    l_strRequestRM.Append(" and VIR.VPNAME=BENEF.VPNAME ")
                End If
                ' VIRTRANSLATE is VIR joined back through IDTRSOP, which links each ORDERPAYDATA
                ' row to the VIR row that refers to it.
                l_strRequestRM.Append(" LEFT OUTER JOIN VIR VIRTRANSLATE on VIRTRANSLATE.IDTRSOP = VIR.IDTRSVIR")
                ' BENEF_TMP is matched through VIRTRANSLATE's payee, id and tiers flag, not
                ' through ORDERPAYDATA's.
                l_strRequestRM.Append(" left outer join BENEF_TMP on VIRTRANSLATE.PAYE=BENEF_TMP.BENEF_NAME and VIRTRANSLATE.IDTRSVIR=BENEF_TMP.IDTRSVIRPROD and VIRTRANSLATE.IS_PAYE_TIERS_OCC=BENEF_TMP.IS_TIERS_OCC")
                l_strRequestRM.Append(p_strSqlWhere)
                ' The type filter is qualified as VIR.VIR_TYPE here because VIRTRANSLATE, being
                ' the VIR table, also has a VIR_TYPE column in this FROM clause.
                l_strRequestRM.Append(" AND VIR.VIR_TYPE=7 AND VIR.VPNAME='")
                l_strRequestRM.Append(Entity_Name)
                l_strRequestRM.Append("'")

                'PAYC243 
                'L'OD inscrit une annulation de virement CP emis par le BENEF, le statut du virement CP est violet
                ' 2 req pour le virement CP du BENEF : 1 er req : payé = BENEF et payeur = binôme (payeur) , 2em req : payé = OD et payeur= binôme
                '1er req : payé = BENEF et payeur = binôme (payeur)
                If CP_Type = 1 Then

                    'Rechercher les remises avec IDBATCHOPCP = 1
                    '0 , les virements qui existent dans la remise, que l'OD a reçu du bénéf avec IDOPCP=1 OU le payeur = binome
                    '1 , si le virement CP a été émis par le binôme
                    p_strSqlWhere = p_strSqlWhere.Replace("CAT_TRANS_PAY.RESCP = 1", "CAT_TRANS_PAY.RESCP = 0")
                    ' Both replacements take effect only when p_strSqlWhere contains the exact
                    ' text, spacing included. "CAT_TRANS_PAY.RESCP = 1" becomes "= 0", and
                    ' VIR.IDBATCH references become VIR.IDBATCHOPCP. The first part was already
                    ' appended with the original filter, so only the second part sees the change.
                    p_strSqlWhere = p_strSqlWhere.Replace("VIR.IDBATCH", "VIR.IDBATCHOPCP")

                    ' With UNION ALL the count SQL returns one count row per part rather than a
                    ' single total.
                    l_strRightFilter.Append(" UNION ALL ")
                    l_strRightFilter.Append(" select count(*) AS NUMELMNT from CAT_TRANS_PAY,CPTE,ORDERPAYDATA VIR ")
                    l_strRightFilter.Append(p_strSqlWhere)
                    ' The second count part covers rows owned by any entity whose NAME_CP equals
                    ' Entity_Name, filtered by the rewritten text.
                    l_strRightFilter.Append(" AND VIR_TYPE=7 AND VIR.VPNAME in (select VPNAME from ENTITE where NAME_CP = '")
                    l_strRightFilter.Append(Entity_Name)
                    l_strRightFilter.Append("')")

                    ' Inserting at position 0 wraps the first SELECT in an outer SELECT … FROM ( …
                    ' ) VIR. The outer list names the same 20 columns (0 to 19) that both inner
                    ' parts produce, which matches what the loop reads for CP_Type = 1.
                    l_strRequestRM.Insert(0, "select VIR.IDBATCH,VIR.IDREMISE,VIR.IDTRSVIR,VIR.STATUS,VIR.ACCT_FROM,VIR.REFERENCE,VIR.OP_DATE,VIR.AMOUNT,VIR.CURRENCY_AMOUNT,VIR.PAYE,VIR.BENEF_COUNTRY,VIR.BENEF_BANK_NAME,VIR.BENEF_BANK_COUNTRY,VIR.BENEF_BIC_CODE,VIR.BENEF_RIB_TYPE,VIR.BENEF_TOWN,VIR.BENEF_BANK_TOWN,VIR.BENEF_LABEL,VIR.BENEF_RIB,VIR.IDBATCHVIRCP FROM (")
                    ' UNION, unlike UNION ALL, drops identical rows. Because the parts tag
                    ' IDREMISE as '0' and '1', a row from one part never merges with a row from
                    ' the other.
                    l_strRequestRM.Append(" UNION ")

                    ' The second part returns IDBATCHOPCP under the IDBATCH name, so <idbatch>
                    ' shows that value for these rows.
                    l_strRequestRM.Append(" select VIR.IDBATCHOPCP AS IDBATCH,'1' AS IDREMISE,VIR.IDTRSVIR,VIR.STATUS,VIR.ACCT_FROM,VIR.REFERENCE,VIR.OP_DATE,VIR.AMOUNT,VIR.CURRENCY_AMOUNT,VIR.PAYE,")

                    '20/12/18 ajout des conditions sur les status pour lire dans la table bénéf_tmp : 8,2001,2002,2003,3001 à 3009,4001,4002,4003,10001 à 10011
                    l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_COUNTRY ")
                    l_strRequestRM.Append(" else BENEF.BENEF_COUNTRY end as BENEF_COUNTRY,")
                    l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_NAME ")
                    l_strRequestRM.Append(" else BENEF.BENEF_BANK_NAME end as BENEF_BANK_NAME,")
                    l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_COUNTRY ")
                    l_strRequestRM.Append(" else BENEF.BENEF_BANK_COUNTRY end as BENEF_BANK_COUNTRY,")
                    l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_BIC_CODE ")
                    l_strRequestRM.Append(" else BENEF.BENEF_BIC_CODE end as BENEF_BIC_CODE,")
                    l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_RIB_TYPE ")
                    l_strRequestRM.Append(" else BENEF.BENEF_RIB_TYPE end as BENEF_RIB_TYPE,")
                    l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_TOWN ")
                    l_strRequestRM.Append(" else BENEF.BENEF_TOWN end as BENEF_TOWN,")
                    l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_BANK_TOWN ")
                    l_strRequestRM.Append(" else BENEF.BENEF_BANK_TOWN end as BENEF_BANK_TOWN,")
                    l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_LABEL ")
                    l_strRequestRM.Append(" else BENEF.BENEF_LABEL end as BENEF_LABEL,")
                    l_strRequestRM.Append(" case when VIRTRANSLATE.STATUS=8 OR (VIRTRANSLATE.STATUS >= 2001 AND VIRTRANSLATE.STATUS <= 2003) OR (VIRTRANSLATE.STATUS >= 3001 AND VIRTRANSLATE.STATUS <= 3009) OR ( VIRTRANSLATE.STATUS >= 4001 AND  VIRTRANSLATE.STATUS <= 4003) OR (VIRTRANSLATE.STATUS >= 10001 AND VIRTRANSLATE.STATUS <= 10011) then BENEF_TMP.BENEF_RIB ")
                    l_strRequestRM.Append(" else BENEF.BENEF_RIB end as BENEF_RIB,VIR.IDBATCHVIRCP")

                    'Ajout de la condition PAYEUR au lieu de PAYE - PayDev-312
                    l_strRequestRM.Append(" from CAT_TRANS_PAY,CPTE,ORDERPAYDATA VIR")
                    ' In the second part BENEF is always matched on VIR.PAYEUR, whatever the first
                    ' part used.
                    l_strRequestRM.Append(" left outer join BENEF on VIR.PAYE=BENEF.BENEF_NAME and VIR.PAYEUR=BENEF.VPNAME")
                    l_strRequestRM.Append(" LEFT OUTER JOIN VIR VIRTRANSLATE on VIRTRANSLATE.IDTRSOP = VIR.IDTRSVIR")
                    l_strRequestRM.Append(" left outer join BENEF_TMP on VIRTRANSLATE.PAYE=BENEF_TMP.BENEF_NAME and VIRTRANSLATE.IDTRSVIR=BENEF_TMP.IDTRSVIRPROD and VIRTRANSLATE.IS_PAYE_TIERS_OCC=BENEF_TMP.IS_TIERS_OCC")
                    l_strRequestRM.Append(p_strSqlWhere)
                    'PAYDEV-1072 : Message erreur (0x80040E14) RAC affichage Ordre de paiement 
                    l_strRequestRM.Append(" AND VIR.VIR_TYPE=7 AND VIR.VPNAME in (select VPNAME from ENTITE where NAME_CP = '")
                    l_strRequestRM.Append(Entity_Name)
                    l_strRequestRM.Append("')")

                    'Fin Modif PayDev-312
                    l_strRequestRM.Append(") VIR ")
                End If
            End If

            ' The count SQL goes to GetPagination first. The list command text is set only
            ' afterwards, on the same command.
            l_strRequest.Append(GetPagination(p_strCurrentPage, p_strPageSize, l_strRightFilter.ToString(), l_objCommand, ""))
            ' LimiteRow gets the list SELECT, the page size, the page number, the sort
            ' "VIR.IDTRSVIR DESC" and Dsn_FiType, and its return value is what executes. The loop
            ' below emits every row the command returns, so any row limit for the page has to come
            ' from LimiteRow.
            l_objCommand.CommandText = LimiteRow(l_strRequestRM.ToString(), p_strPageSize, p_strCurrentPage, "VIR.IDTRSVIR DESC", Dsn_FiType)
            l_strRequestRM.Remove(0, l_strRequestRM.Length)

            l_objRecordset = l_objCommand.Execute()
            If Not l_objRecordset.EOF Then
                'Récupérer les enregistements sous forme de tableau
                l_ArrRecordSet = l_objRecordset.GetRows(-1, Type.Missing, Type.Missing)
                'Fermeture du recordset
                l_objRecordset.Close()
                l_objRecordset = Nothing

                l_strRequest.Append("<lsthsttrs>")
                ' One <row> is emitted per fetched row, with every field read by its fixed column
                ' position.
                For index = 0 To l_ArrRecordSet.GetLength(1) - 1
                    l_strRequest.Append("<row>")
                    l_strRequest.Append("<idbatch>")
                    ' Columns 0 to 9 mean the same thing in every type's SELECT, with two
                    ' exceptions: type 7's second part supplies IDBATCHOPCP at 0 and '1' at 1, and
                    ' types 5 and 6 supply BENEF_NAME at 9.
                    l_strRequest.Append(l_ArrRecordSet.GetValue(0, index).ToString())
                    l_strRequest.Append("</idbatch>")
                    l_strRequest.Append("<idremise>")
                    l_strRequest.Append(l_ArrRecordSet.GetValue(1, index).ToString())
                    l_strRequest.Append("</idremise>")
                    l_strRequest.Append("<idtrsvir>")
                    l_strRequest.Append(l_ArrRecordSet.GetValue(2, index).ToString())
                    l_strRequest.Append("</idtrsvir>")

                    l_strRequest.Append("<status>")
                    l_strRequest.Append(l_ArrRecordSet.GetValue(3, index).ToString())
                    l_strRequest.Append("</status>")

                    l_strRequest.Append("<acct_from>")
                    l_strRequest.Append(l_ArrRecordSet.GetValue(4, index).ToString())
                    l_strRequest.Append("</acct_from>")

                    ' REFERENCE and the payee are wrapped in CDATA; ids, status, account and
                    ' amounts are appended as plain text.
                    l_strRequest.Append("<reference><![CDATA[")
                    l_strRequest.Append(l_ArrRecordSet.GetValue(5, index).ToString())
                    l_strRequest.Append("]]></reference>")

                    ' A null OP_DATE gives an empty <op_date>. A present one is written date-only,
                    ' using the same locale switch as the other dates.
                    If Not (l_ArrRecordSet.GetValue(6, index) Is System.DBNull.Value) Then
                        If GetThreadLocale = CLocaleId.CEnglish_United_States Then
                            l_strDate = CDate(l_ArrRecordSet.GetValue(6, index)).ToString("MM/dd/yyyy")
                        Else
                            l_strDate = CDate(l_ArrRecordSet.GetValue(6, index)).ToString("dd/MM/yyyy")
                        End If
                    Else
                        l_strDate = ""
                    End If
                    l_strRequest.Append("<op_date>")
                    l_strRequest.Append(l_strDate)
                    l_strRequest.Append("</op_date>")

                    l_strRequest.Append("<amount>")
                    ' Column 8 holds the currency and column 7 the amount. AmountToDbl converts
                    ' the amount text, Math.Round keeps three decimals (12.34567 becomes 12.346),
                    ' and FormatISOAmount formats the result for that currency. The raw currency
                    ' code is also emitted separately just below.
                    l_strRequest.Append(FormatISOAmount(l_ArrRecordSet.GetValue(8, index).ToString(), Math.Round(AmountToDbl(l_ArrRecordSet.GetValue(7, index).ToString()), 3)))
                    l_strRequest.Append("</amount>")

                    l_strRequest.Append("<currency_amount>")
                    l_strRequest.Append(l_ArrRecordSet.GetValue(8, index).ToString())
                    l_strRequest.Append("</currency_amount>")

                    l_strRequest.Append("<paye><![CDATA[")
                    l_strRequest.Append(l_ArrRecordSet.GetValue(9, index).ToString())
                    l_strRequest.Append("]]></paye>")

                    ' FormatToolTipPay groups the extra fields shown with the payee, and its
                    ' content depends on the type.
                    l_strRequest.Append("<FormatToolTipPay>")
                    ' Every type except "1" emits the nine beneficiary columns 10 to 18. Type 1
                    ' has ENTITE columns in those positions instead, emitted in the Else branch.
                    If String.Compare(p_strType, "1") <> 0 Then
                        l_strRequest.Append("<benef_country><![CDATA[")
                        l_strRequest.Append(l_ArrRecordSet.GetValue(10, index).ToString())
                        l_strRequest.Append("]]></benef_country>")

                        l_strRequest.Append("<benef_bank_name><![CDATA[")
                        l_strRequest.Append(l_ArrRecordSet.GetValue(11, index).ToString())
                        l_strRequest.Append("]]></benef_bank_name>")

                        l_strRequest.Append("<benef_bank_country><![CDATA[")
                        l_strRequest.Append(l_ArrRecordSet.GetValue(12, index).ToString())
                        l_strRequest.Append("]]></benef_bank_country>")

                        l_strRequest.Append("<benef_bic_code><![CDATA[")
                        l_strRequest.Append(l_ArrRecordSet.GetValue(13, index).ToString())
                        l_strRequest.Append("]]></benef_bic_code>")

                        l_strRequest.Append("<benef_rib_type>")
                        l_strRequest.Append(l_ArrRecordSet.GetValue(14, index).ToString())
                        l_strRequest.Append("</benef_rib_type>")

                        l_strRequest.Append("<benef_town><![CDATA[")
                        l_strRequest.Append(l_ArrRecordSet.GetValue(15, index).ToString())
                        l_strRequest.Append("]]></benef_town>")

                        l_strRequest.Append("<benef_bank_town><![CDATA[")
                        l_strRequest.Append(l_ArrRecordSet.GetValue(16, index).ToString())
                        l_strRequest.Append("]]></benef_bank_town>")

                        l_strRequest.Append("<benef_label><![CDATA[")
                        l_strRequest.Append(l_ArrRecordSet.GetValue(17, index).ToString())
                        l_strRequest.Append("]]></benef_label>")

                        l_strRequest.Append("<benef_rib><![CDATA[")
                        l_strRequest.Append(l_ArrRecordSet.GetValue(18, index).ToString())
                        l_strRequest.Append("]]></benef_rib>")
                    Else
                        l_strRequest.Append("<vpname><![CDATA[")
                        l_strRequest.Append(l_ArrRecordSet.GetValue(10, index).ToString())
                        l_strRequest.Append("]]></vpname>")

                        l_strRequest.Append("<nom><![CDATA[")
                        l_strRequest.Append(l_ArrRecordSet.GetValue(11, index).ToString())
                        l_strRequest.Append("]]></nom>")

                        l_strRequest.Append("<acct_to><![CDATA[")
                        l_strRequest.Append(l_ArrRecordSet.GetValue(12, index).ToString())
                        l_strRequest.Append("]]></acct_to>")
                    End If

                    l_strRequest.Append("</FormatToolTipPay>")

                    ' VB's Or evaluates all three comparisons. The element is added for types 2, 3
                    ' and 4, whose SELECT places IDTRSOP at column 19.
                    If String.Compare(p_strType, "2") = 0 Or String.Compare(p_strType, "3") = 0 Or String.Compare(p_strType, "4") = 0 Then
                        l_strRequest.Append("<idtrsop>")
                        l_strRequest.Append(l_ArrRecordSet.GetValue(19, index).ToString())
                        l_strRequest.Append("</idtrsop>")
                    End If

                    ' For type 7, column 19 is IDBATCHVIRCP in both layouts. Columns 20 to 22
                    ' exist only when CP_Type is not 1, the same test used when the SELECT was
                    ' built.
                    If String.Compare(p_strType, "7") = 0 Then
                        l_strRequest.Append("<idbatchvircp>")
                        l_strRequest.Append(l_ArrRecordSet.GetValue(19, index).ToString())
                        l_strRequest.Append("</idbatchvircp>")
                        If CP_Type <> 1 Then
                            l_strRequest.Append("<idbatchopcp>")
                            l_strRequest.Append(l_ArrRecordSet.GetValue(20, index).ToString())
                            l_strRequest.Append("</idbatchopcp>")
                            l_strRequest.Append("<statusvircp>")
                            l_strRequest.Append(l_ArrRecordSet.GetValue(21, index).ToString())
                            l_strRequest.Append("</statusvircp>")
                            l_strRequest.Append("<idtrsvircp>")
                            l_strRequest.Append(l_ArrRecordSet.GetValue(22, index).ToString())
                            l_strRequest.Append("</idtrsvircp>")
                        End If
                    End If

                    ' Only the type-6 SELECT puts NOTIFDEBTOR_DATE at column 19, and a null value
                    ' gives an empty <ndebdt>.
                    If String.Compare(p_strType, "6") = 0 Then
                        If (l_ArrRecordSet.GetValue(19, index) IsNot System.DBNull.Value) Then
                            If GetThreadLocale = CLocaleId.CEnglish_United_States Then
                                l_strDate = CDate(l_ArrRecordSet.GetValue(19, index)).ToString("MM/dd/yyyy HH:mm:ss")
                            Else
                                l_strDate = CDate(l_ArrRecordSet.GetValue(19, index)).ToString("dd/MM/yyyy HH:mm:ss")
                            End If
                        Else
                            l_strDate = ""
                        End If
                        l_strRequest.Append("<ndebdt>")
                        l_strRequest.Append(l_strDate)
                        l_strRequest.Append("</ndebdt>")
                    End If
                    l_strRequest.Append("</row>")

                Next
                l_strRequest.Append("</lsthsttrs>")
            Else
                'Fermeture du recordset
                l_objRecordset = Nothing
            End If

            'Fermeture des objects
            l_objCommand = Nothing

            l_objConnection.RollbackTrans()

            l_objConnection.Close()
            l_objConnection = Nothing

            l_strRightFilter = Nothing
            l_strRequestRM = Nothing

            ' The string returned is the pagination block followed by the list, or the block alone
            ' when the page came back empty.
            ImplLstHstTrs = l_strRequest.ToString()
        Catch ex As Exception
            l_strRightFilter = Nothing
            l_strRequestRM = Nothing
            l_strRequest = Nothing

            FreeDbContext(l_objRecordset, l_objCommand, l_objConnection, TransactionID)

            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                'Cette exception est catchée dans ImplHistory
                RaiseComException("[17002]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[17002]" & ex.Message)
            End If
        End Try

    End Function
#End Region

#Region "Resume des batch"
    ''' <summary>
    ''' Returns a &lt;resume&gt; summary for batch p_strIdBatch owned by Entity_Name. For type "3"
    ''' it gives the number of IDREMISE groups (nbrm) and of VIR rows (nbtrs). For type "7" it gives
    ''' the ORDERPAYDATA row total, plus the sum and currency only when a single currency is
    ''' present. For any other type it gives nbrm, nbtrs, sum and cur.
    ''' </summary>
    Public Function ImplResumeHstBatch(ByVal p_strIdBatch As String, ByVal p_strType As String) As String
        Dim l_objConnection As ADODB.Connection = New ADODB.ConnectionClass()
        Dim l_objCommand As ADODB.Command = New ADODB.CommandClass()
        Dim l_objRecordset As ADODB.Recordset = Nothing
        Dim l_strRequest As New System.Text.StringBuilder("", 512)
        Dim l_strWhere As New System.Text.StringBuilder("", 1024)
        ' index is a Long running total of rows across currency groups for type 7, not a loop
        ' position.
        Dim index As Long = 0
        Dim TransactionID As Integer = 0
        ImplResumeHstBatch = ""
        Try
            'Initialisation du command
            InitCommand(l_objCommand, True)

            'Ouverture de la base
            l_objConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            '09/12/2015 : Dev SEPA INC Mantis 0002413 dans sql server l'utilisation de transaction pour des commandes select est plus gerée
            If Dsn_FiType = 1 Then
                l_objConnection.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_objConnection.Open(Dsn_Fi)
            InitConnection(l_objConnection)

            'Positionnement du command
            l_objCommand.ActiveConnection = l_objConnection

            'Début de transaction
            TransactionID = l_objConnection.BeginTrans()

            'Formatage de la requete
            If String.Compare(p_strType, "3") = 0 Then
                ' The inner query counts VIR rows per IDREMISE. The outer count(*) then gives the
                ' number of IDREMISE groups, and sum(NBTRSBYRM) the number of rows: groups with 3
                ' and 2 rows give NBRM 2 and NBTRS 5.
                l_strWhere.Append(" SELECT count(*) AS NBRM, sum(TRS.NBTRSBYRM) AS NBTRS FROM ")
                l_strWhere.Append(" ( SELECT COUNT(*) AS NBTRSBYRM, VIR.IDREMISE FROM VIR WHERE VIR.IDBATCH = ")
                ' The batch id passes through FormatSqlNumber, so non-integer input throws and
                ' ends in [17003].
                l_strWhere.Append(FormatSqlNumber(p_strIdBatch))
                l_strWhere.Append(" AND VIR.VPNAME = '")
                l_strWhere.Append(Entity_Name)
                l_strWhere.Append("' GROUP BY VIR.IDREMISE ")
                l_strWhere.Append(") TRS ")
            ElseIf String.Compare(p_strType, "7") = 0 Then
                ' Type 7 groups ORDERPAYDATA by CURRENCY_AMOUNT, returning one row per currency
                ' with its row count and amount total.
                l_strWhere.Append(" SELECT COUNT(*) AS NBTRSBYCURRENCY, SUM(AMOUNT) AS TOTALBYCURRENCY, ORDERPAYDATA.CURRENCY_AMOUNT FROM ORDERPAYDATA WHERE ORDERPAYDATA.IDBATCH = ")
                l_strWhere.Append(FormatSqlNumber(p_strIdBatch))
                l_strWhere.Append(" AND ORDERPAYDATA.VPNAME = '")
                l_strWhere.Append(Entity_Name)
                l_strWhere.Append("' GROUP BY ORDERPAYDATA.CURRENCY_AMOUNT ")

                'PAYC243 
                'L'OD inscrit une annulation de virement CP emis par le BENEF, le statut du virement CP est violet
                ' 2 req pour le virement CP du BENEF : 1 er req : la remise que l'OD a reçu du bénéf avec le paye = BENEF et payeur = binôme (payeur)
                ',  2em req : les virements qui existent dans la remise, que l'OD a reçu du bénéf avec le paye = OD et payeur= binôme
                '1er req : la remise que l'OD a reçu du bénéf avec le paye = BENEF et payeur = binome (payeur)
                If CP_Type = 1 Then

                    'Rechercher les remises avec IDBATCHOPCP = 1
                    '0 , les virements qui existent dans la remise, que l'OD a reçu du bénéf avec IDOPCP=1 OU le payeur = binome
                    '1 , si le virement CP a été émis par le binôme
                    l_strWhere.Append(" UNION ")
                    ' With CP_Type = 1, a second grouped query is added by UNION. It covers rows
                    ' whose IDBATCHOPCP is this batch and whose owner belongs to an ENTITE with
                    ' NAME_CP equal to Entity_Name. UNION removes rows identical in count, total
                    ' and currency, so two equal groups from the two parts are counted once.
                    l_strWhere.Append(" SELECT COUNT(*) AS NBTRSBYCURRENCY, SUM(AMOUNT) AS TOTALBYCURRENCY, ORDERPAYDATA.CURRENCY_AMOUNT FROM ORDERPAYDATA ")
                    l_strWhere.Append(" WHERE ORDERPAYDATA.IDBATCHOPCP = ")
                    l_strWhere.Append(FormatSqlNumber(p_strIdBatch))
                    l_strWhere.Append(" AND ORDERPAYDATA.VPNAME in (select VPNAME from ENTITE where NAME_CP = '")
                    l_strWhere.Append(Entity_Name)
                    l_strWhere.Append("') ")
                    l_strWhere.Append("GROUP BY ORDERPAYDATA.CURRENCY_AMOUNT ")
                End If
            Else
                ' Other types group VIR by currency and IDREMISE, then regroup by currency, so
                ' each output row gives one currency's number of IDREMISE groups, rows and amount
                ' total. For example, IDREMISE A with 2 EUR rows and IDREMISE B with 1 EUR row
                ' produce one EUR row with NBRM 2 and NBTRS 3.
                l_strWhere.Append(" SELECT count(*) AS NBRM, sum(TRS.NBTRSBYRM) AS NBTRS, sum(TRS.TOTALBYRM) AS TOTAL, TRS.CURRENCY_AMOUNT  FROM ")
                l_strWhere.Append(" ( SELECT COUNT(*) AS NBTRSBYRM, SUM(AMOUNT) AS TOTALBYRM, VIR.CURRENCY_AMOUNT, VIR.IDREMISE FROM VIR WHERE VIR.IDBATCH = ")
                l_strWhere.Append(FormatSqlNumber(p_strIdBatch))
                l_strWhere.Append(" AND VIR.VPNAME = '")
                l_strWhere.Append(Entity_Name)
                l_strWhere.Append("' GROUP BY VIR.CURRENCY_AMOUNT, VIR.IDREMISE ")
                l_strWhere.Append(") TRS GROUP BY TRS.CURRENCY_AMOUNT")
            End If
            l_objCommand.CommandText = l_strWhere.ToString()
            l_objRecordset = l_objCommand.Execute()

            l_strRequest.Append("<resume>")
            ' An empty result leaves <resume></resume>. The type-3 query always returns one row,
            ' because its outer count has no GROUP BY.
            If Not l_objRecordset.EOF Then

                If String.Compare(p_strType, "7") = 0 Then

                    'ORDREPAIEMENT
                    While Not l_objRecordset.EOF
                        ' index adds up NBTRSBYCURRENCY across every currency row, so 3 EUR rows
                        ' and 2 USD rows bring it to 5.
                        index = index + CLng(l_objRecordset("NBTRSBYCURRENCY").Value)
                        ' RecordCount gives the row total here because the cursor is client-side.
                        ' Sum and cur are written only when exactly one currency row came back, so
                        ' a mixed-currency batch shows a count but no amount.
                        If (l_objRecordset.RecordCount = 1) Then
                            l_strRequest.Append("<sum>")
                            l_strRequest.Append(FormatISOAmount(l_objRecordset("CURRENCY_AMOUNT").Value.ToString(), Math.Round(AmountToDbl(l_objRecordset("TOTALBYCURRENCY").Value.ToString()), 3)))
                            l_strRequest.Append("</sum>")

                            l_strRequest.Append("<cur>")
                            l_strRequest.Append(l_objRecordset("CURRENCY_AMOUNT").Value.ToString())
                            l_strRequest.Append("</cur>")
                        End If
                        l_objRecordset.MoveNext()
                    End While

                    l_strRequest.Append("<nbtrs>")
                    l_strRequest.Append(index)
                    l_strRequest.Append("</nbtrs>")
                Else
                    ' For the non-7 types only the current row is read. When grouping by currency
                    ' produced several rows, only the first row's counts and sum reach the XML.
                    l_strRequest.Append("<nbrm>")
                    l_strRequest.Append(l_objRecordset("NBRM").Value)
                    l_strRequest.Append("</nbrm>")

                    l_strRequest.Append("<nbtrs>")
                    ' For type 3 on a batch with no matching VIR rows, NBRM is 0 and the sum is
                    ' null, so <nbtrs> comes out empty.
                    l_strRequest.Append(l_objRecordset("NBTRS").Value)
                    l_strRequest.Append("</nbtrs>")

                    ' Type 3 shows only the counts, since its query selects no TOTAL or
                    ' CURRENCY_AMOUNT column.
                    If String.Compare(p_strType, "3") <> 0 Then
                        l_strRequest.Append("<sum>")
                        ' The total is rounded to three decimals and formatted for the currency
                        ' code of the same row.
                        l_strRequest.Append(FormatISOAmount(l_objRecordset("CURRENCY_AMOUNT").Value.ToString(), Math.Round(AmountToDbl(l_objRecordset("TOTAL").Value.ToString()), 3)))
                        l_strRequest.Append("</sum>")

                        l_strRequest.Append("<cur>")
                        l_strRequest.Append(l_objRecordset("CURRENCY_AMOUNT").Value.ToString())
                        l_strRequest.Append("</cur>")
                    End If
                End If
            End If
            l_strRequest.Append("</resume>")

            l_strWhere = Nothing

            'Libération de l'objet recordset
            l_objRecordset = Nothing

            'Libération de l'objet command
            l_objCommand = Nothing

            l_objConnection.RollbackTrans()

            'Fermeture de l'objet connection
            l_objConnection.Close()

            l_objConnection = Nothing

            ImplResumeHstBatch = l_strRequest.ToString()
        Catch ex As Exception
            l_strWhere = Nothing
            l_strRequest = Nothing

            FreeDbContext(l_objRecordset, l_objCommand, l_objConnection, TransactionID)

            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                'Cette exception est catchée dans ImplHistory
                RaiseComException("[17003]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[17003]" & ex.Message)
            End If
        End Try
    End Function
#End Region

#Region "Resume des remises"
    ''' <summary>
    ''' Returns a &lt;resume&gt; summary for one IDREMISE owned by Entity_Name: nbtrs only for type
    ''' "3"; for other types nbtrs, sum and cur from a query grouped by currency.
    ''' </summary>
    Public Function ImplResumeHstRm(ByVal p_strIdRemise As String, ByVal p_strType As String) As String
        Dim l_objConnection As ADODB.Connection = New ADODB.ConnectionClass()
        Dim l_objCommand As ADODB.Command = New ADODB.CommandClass()
        Dim l_objRecordset As ADODB.Recordset = Nothing
        Dim l_strRequest As New System.Text.StringBuilder("", 512)
        Dim l_strWhere As New System.Text.StringBuilder("", 1024)
        Dim TransactionID As Integer = 0
        ImplResumeHstRm = ""
        Try
            'Initialisation du command
            InitCommand(l_objCommand, True)

            'Ouverture de la base
            l_objConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            '09/12/2015 : Dev SEPA INC Mantis 0002413 dans sql server l'utilisation de transaction pour des commandes select est plus gerée
            If Dsn_FiType = 1 Then
                l_objConnection.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_objConnection.Open(Dsn_Fi)
            InitConnection(l_objConnection)

            'Positionnement du command
            l_objCommand.ActiveConnection = l_objConnection

            'Début de transaction
            TransactionID = l_objConnection.BeginTrans()

            'Formatage de la requête
            If String.Compare(p_strType, "3") = 0 Then
                ' This ungrouped count always returns one row, so an IDREMISE with no VIR rows
                ' still yields <nbtrs>0</nbtrs>.
                l_strWhere.Append(" SELECT count(*) AS NBTRS FROM VIR WHERE VIR.IDREMISE = ")
                l_strWhere.Append(FormatSqlNumber(p_strIdRemise))
                l_strWhere.Append(" AND VIR.VPNAME = '")
                l_strWhere.Append(Entity_Name)
                l_strWhere.Append("'")
            Else
                ' Grouped by currency, this query returns no row when no VIR row matches, which
                ' leaves <resume></resume>, and one row per currency otherwise. Only the first row
                ' is read below.
                l_strWhere.Append(" SELECT count(*) AS NBTRS, sum(VIR.AMOUNT) AS TOTAL, VIR.CURRENCY_AMOUNT  FROM VIR WHERE VIR.IDREMISE = ")
                l_strWhere.Append(FormatSqlNumber(p_strIdRemise))
                l_strWhere.Append(" AND VIR.VPNAME = '")
                l_strWhere.Append(Entity_Name)
                l_strWhere.Append("' GROUP BY VIR.CURRENCY_AMOUNT")
            End If
            l_objCommand.CommandText = l_strWhere.ToString()
            l_objRecordset = l_objCommand.Execute()

            l_strRequest.Append("<resume>")
            If Not l_objRecordset.EOF Then
                l_strRequest.Append("<nbtrs>")
                l_strRequest.Append(l_objRecordset("NBTRS").Value)
                l_strRequest.Append("</nbtrs>")

                If String.Compare(p_strType, "3") <> 0 Then
                    l_strRequest.Append("<sum>")
                    ' The total is rounded to three decimals before FormatISOAmount formats it for
                    ' that row's currency.
                    l_strRequest.Append(FormatISOAmount(l_objRecordset("CURRENCY_AMOUNT").Value.ToString(), Math.Round(AmountToDbl(l_objRecordset("TOTAL").Value.ToString()), 3)))
                    l_strRequest.Append("</sum>")

                    l_strRequest.Append("<cur>")
                    l_strRequest.Append(l_objRecordset("CURRENCY_AMOUNT").Value.ToString())
                    l_strRequest.Append("</cur>")
                End If
            End If
            l_strRequest.Append("</resume>")

            l_strWhere = Nothing

            'Libération de l'objet recordset
            l_objRecordset = Nothing

            'Libération de l'objet command
            l_objCommand = Nothing

            l_objConnection.RollbackTrans()

            'Fermeture de l'objet connection
            l_objConnection.Close()

            l_objConnection = Nothing

            ImplResumeHstRm = l_strRequest.ToString()
        Catch ex As Exception
            l_strWhere = Nothing
            l_strRequest = Nothing

            FreeDbContext(l_objRecordset, l_objCommand, l_objConnection, TransactionID)

            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                'Cette exception est catchée dans ImplHistory
                RaiseComException("[17004]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[17004]" & ex.Message)
            End If
        End Try
    End Function
#End Region

#Region "Liste des status des paiements"
    ''' <summary>
    ''' Returns an &lt;strs&gt; list of the status history for payment id p_strIdTrs, newest first.
    ''' It reads ORDERPAYSTATUS for type "7" and STATUS_VIR otherwise. Type "6" adds the linked ids
    ''' ftrsvir and mtrsvir, and types other than "6" and "7" add gpiorgtr and gpiuetr, which only
    ''' the default query selects.
    ''' </summary>
    Public Function ImplHstTrsStatusList(ByVal p_strType As String, ByVal p_strIdTrs As String) As String
        Dim l_objConnection As ADODB.Connection = New ADODB.ConnectionClass()
        Dim l_objCommand As ADODB.Command = New ADODB.CommandClass()
        Dim l_objRecordset As ADODB.Recordset = Nothing
        Dim l_strRequest As New System.Text.StringBuilder("", 512)
        Dim l_strWhere As New System.Text.StringBuilder("", 1024)
        Dim l_strDate As String
        Dim l_lngStatus As Integer
        Dim TransactionID As Integer = 0
        ImplHstTrsStatusList = ""
        Try

            'Initialisation du command
            InitCommand(l_objCommand, True)

            'Ouverture de la base
            l_objConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            '09/12/2015 : Dev SEPA INC Mantis 0002413 dans sql server l'utilisation de transaction pour des commandes select est plus gerée
            If Dsn_FiType = 1 Then
                l_objConnection.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_objConnection.Open(Dsn_Fi)
            InitConnection(l_objConnection)

            'Positionnement du command
            l_objCommand.ActiveConnection = l_objConnection

            'Début de transaction
            TransactionID = l_objConnection.BeginTrans()

            If String.Compare(p_strType, "7") = 0 Then
                ' The type-7 SELECT names the same columns as the default one, minus GPIORGTR and
                ' GPIUETR, so both share the emitting code below up to IDCAUSE.
                l_strWhere.Append(" SELECT STATUS,STATUS_DATE,STATUS_FULLVUNAME,OP_DATE,AMOUNT,CURRENCY_AMOUNT,ACCT_FROM,CAUSE,IDCAUSE from ORDERPAYSTATUS where IDTRSVIR=")
                l_strWhere.Append(FormatSqlNumber(p_strIdTrs))
                l_strWhere.Append(" ORDER BY STATUS_DATE DESC")
            ElseIf String.Compare(p_strType, "6") = 0 Then
                ' Type 6 self-joins VIR as V on V.RTRN_IDTRSVIR = VIR.IDTRSVIR. The outer join
                ' keeps the status rows when no such V row exists, and several matching V rows
                ' repeat each status row once per match.
                l_strWhere.Append(" SELECT STATUS_VIR.STATUS,STATUS_VIR.STATUS_DATE,STATUS_VIR.STATUS_FULLVUNAME,STATUS_VIR.OP_DATE,STATUS_VIR.AMOUNT,STATUS_VIR.CURRENCY_AMOUNT,STATUS_VIR.ACCT_FROM,STATUS_VIR.CAUSE,STATUS_VIR.IDCAUSE,VIR.RTRN_IDTRSVIR,V.IDTRSVIR ")
                l_strWhere.Append("from STATUS_VIR,VIR LEFT OUTER JOIN VIR V ON V.RTRN_IDTRSVIR = VIR.IDTRSVIR ")
                l_strWhere.Append("where STATUS_VIR.IDTRSVIR = VIR.IDTRSVIR AND STATUS_VIR.IDTRSVIR=")
                l_strWhere.Append(FormatSqlNumber(p_strIdTrs))
                l_strWhere.Append(" ORDER BY STATUS_VIR.STATUS_DATE DESC")
            Else
                l_strWhere.Append(" SELECT STATUS,STATUS_DATE,STATUS_FULLVUNAME,OP_DATE,AMOUNT,CURRENCY_AMOUNT,ACCT_FROM,CAUSE,IDCAUSE,GPIORGTR,GPIUETR from STATUS_VIR where IDTRSVIR=")
                l_strWhere.Append(FormatSqlNumber(p_strIdTrs))
                l_strWhere.Append(" ORDER BY STATUS_DATE DESC")
            End If

            l_objCommand.CommandText = l_strWhere.ToString()
            l_objRecordset = l_objCommand.Execute()

            'Construction du dataisland
            l_strRequest.Append("<strs>")
            While Not l_objRecordset.EOF
                ' As in ImplHstRmStatusList, the integer status decides whether CAUSE is
                ' rewritten. Here the range also includes 20000 to 20007.
                l_lngStatus = CInt(l_objRecordset("STATUS").Value)
                l_strRequest.Append("<row>")
                l_strRequest.Append("<status>")
                l_strRequest.Append(l_objRecordset("STATUS").Value)
                l_strRequest.Append("</status>")
                If GetThreadLocale = CLocaleId.CEnglish_United_States Then
                    l_strDate = CDate(l_objRecordset("STATUS_DATE").Value).ToString("MM/dd/yyyy HH:mm:ss")
                Else
                    l_strDate = CDate(l_objRecordset("STATUS_DATE").Value).ToString("dd/MM/yyyy HH:mm:ss")
                End If
                l_strRequest.Append("<status_date>")
                l_strRequest.Append(l_strDate)
                l_strRequest.Append("</status_date>")

                l_strRequest.Append("<status_fullvuname><![CDATA[")
                l_strRequest.Append(l_objRecordset("STATUS_FULLVUNAME").Value)
                l_strRequest.Append("]]></status_fullvuname>")
                ' A null OP_DATE gives an empty <op_date>.
                If (Not l_objRecordset("OP_DATE").Value Is DBNull.Value) Then
                    If GetThreadLocale = CLocaleId.CEnglish_United_States Then
                        l_strDate = CDate(l_objRecordset("OP_DATE").Value).ToString("MM/dd/yyyy")
                    Else
                        l_strDate = CDate(l_objRecordset("OP_DATE").Value).ToString("dd/MM/yyyy")
                    End If
                    l_strRequest.Append("<op_date>")
                    l_strRequest.Append(l_strDate)
                    l_strRequest.Append("</op_date>")
                Else
                    l_strRequest.Append("<op_date></op_date>")
                End If

                ' There are three cases. With no AMOUNT, an empty <amount> is written and no
                ' <currency_amount>. With an AMOUNT but no currency, the amount is written raw
                ' with an empty <currency_amount>. With both present, the rounded,
                ' currency-formatted amount is written plus the currency code.
                If (Not l_objRecordset("AMOUNT").Value Is DBNull.Value) Then
                    If (Not l_objRecordset("CURRENCY_AMOUNT").Value Is DBNull.Value) Then
                        l_strRequest.Append("<amount>")
                        l_strRequest.Append(FormatISOAmount(l_objRecordset("CURRENCY_AMOUNT").Value.ToString(), Math.Round(AmountToDbl(l_objRecordset("AMOUNT").Value.ToString()), 3)))
                        l_strRequest.Append("</amount>")

                        l_strRequest.Append("<currency_amount>")
                        l_strRequest.Append(l_objRecordset("CURRENCY_AMOUNT").Value)
                        l_strRequest.Append("</currency_amount>")
                    Else
                        l_strRequest.Append("<amount>")
                        l_strRequest.Append(l_objRecordset("AMOUNT").Value)
                        l_strRequest.Append("</amount>")

                        l_strRequest.Append("<currency_amount></currency_amount>")
                    End If
                Else
                    l_strRequest.Append("<amount></amount>")
                End If

                l_strRequest.Append("<acct_from>")
                l_strRequest.Append(l_objRecordset("ACCT_FROM").Value)
                l_strRequest.Append("</acct_from>")

                If (Not IsDBNull(l_objRecordset("CAUSE").Value)) Then
                    ' The prefix rewrite and TranslateCause apply to STATUS 3001–3009 and
                    ' 20000–20007. Other statuses show CAUSE as stored, and a null CAUSE gives an
                    ' empty CDATA element.
                    If ((l_lngStatus >= 3001 AndAlso l_lngStatus <= 3009) OrElse (l_lngStatus >= 20000 AndAlso l_lngStatus <= 20007)) Then
                        Dim l_strMsg As String = l_objRecordset("CAUSE").Value.ToString()
                        Dim startWithMsg As Boolean = True
                        Select Case startWithMsg
                            Case l_strMsg.StartsWith("ACK SWIFT")
                                l_strMsg = l_strMsg.Replace("ACK SWIFT", "SWIFT")
                            Case l_strMsg.StartsWith("MT010")
                                l_strMsg = l_strMsg.Replace("MT010", "SWIFT")
                            Case l_strMsg.StartsWith("MT011")
                                l_strMsg = l_strMsg.Replace("MT011", "SWIFT")
                            Case l_strMsg.StartsWith("MT019")
                                l_strMsg = l_strMsg.Replace("MT019", "SWIFT")
                            Case l_strMsg.StartsWith("CAMT054")
                                l_strMsg = l_strMsg.Replace("CAMT054", "Xml")
                            Case l_strMsg.StartsWith("PSR")
                                l_strMsg = l_strMsg.Replace("PSR", "Xml")
                        End Select
                        l_strRequest.Append("<cause><![CDATA[")
                        l_strRequest.Append(TranslateCause(l_strMsg))
                        l_strRequest.Append("]]></cause>")
                    Else
                        l_strRequest.Append("<cause><![CDATA[")
                        l_strRequest.Append(l_objRecordset("CAUSE").Value)
                        l_strRequest.Append("]]></cause>")
                    End If
                Else
                    l_strRequest.Append("<cause><![CDATA[]]></cause>")
                End If

                ' IDCAUSE is appended as stored; a null value gives an empty element.
                l_strRequest.Append("<idcause>")
                l_strRequest.Append(l_objRecordset("IDCAUSE").Value)
                l_strRequest.Append("</idcause>")

                ' In the type-6 query the only IDTRSVIR column selected is V.IDTRSVIR. So
                ' "IDTRSVIR" here is the id of a row whose RTRN_IDTRSVIR points to this payment,
                ' and "RTRN_IDTRSVIR" is this payment's own link. Both are empty when null.
                If String.Compare(p_strType, "6") = 0 Then
                    l_strRequest.Append("<ftrsvir>")
                    l_strRequest.Append(l_objRecordset("IDTRSVIR").Value)
                    l_strRequest.Append("</ftrsvir>")

                    l_strRequest.Append("<mtrsvir>")
                    l_strRequest.Append(l_objRecordset("RTRN_IDTRSVIR").Value)
                    l_strRequest.Append("</mtrsvir>")
                End If

                ' Only the default STATUS_VIR query selects GPIORGTR and GPIUETR, so this test
                ' keeps the field lookups to the query that actually has those columns.
                If String.Compare(p_strType, "7") <> 0 AndAlso String.Compare(p_strType, "6") <> 0 Then

                    l_strRequest.Append("<gpiorgtr><![CDATA[")
                    l_strRequest.Append(l_objRecordset("GPIORGTR").Value)
                    l_strRequest.Append("]]></gpiorgtr>")

                    l_strRequest.Append("<gpiuetr><![CDATA[")
                    l_strRequest.Append(l_objRecordset("GPIUETR").Value)
                    l_strRequest.Append("]]></gpiuetr>")
                End If
                l_strRequest.Append("</row>")
                l_objRecordset.MoveNext()
            End While
            l_strRequest.Append("</strs>")

            l_strWhere = Nothing

            'Libération de l'objet recordset
            l_objRecordset = Nothing

            'Libération de l'objet command
            l_objCommand = Nothing

            l_objConnection.RollbackTrans()

            'Fermeture de l'objet connection
            l_objConnection.Close()

            l_objConnection = Nothing

            ImplHstTrsStatusList = l_strRequest.ToString()
        Catch ex As Exception
            l_strWhere = Nothing
            l_strRequest = Nothing

            FreeDbContext(l_objRecordset, l_objCommand, l_objConnection, TransactionID)

            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                'Cette exception est catchée dans ImplHistory
                RaiseComException("[17005]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[17005]" & ex.Message)
            End If
        End Try
    End Function
#End Region

#Region "Process status file"
    ''' <summary>
    ''' Reads an XML status file and, for each /pain.raldevio.001_list/pain.raldevio.001 message,
    ''' calls m_UpdateStatus once per id found. The ids come from GrpHdr/OrnglFile (as IDFIC),
    ''' GrpHdr/ItgInformation (IDINTERCHANGE), each GrpHdr/MsgInformation (IDMESSAGE), each
    ''' OrgnlGrpInfAndSts (IDREMISE or IDFICEXT) and each TxInfAndSts (IDTRSVIR). Every field except
    ''' IDTRSVIR also rewrites all VIR rows linked through PAYCORRID, so the per-row TxInfAndSts
    ''' updates, which run last in each message, override the broader ones. Returns True once the
    ''' whole file has been processed.
    ''' </summary>
    Public Function ImplProcessStatusFile(ByVal p_strFileName As String) As Boolean
        Dim l_objDoc As XPathDocument
        Dim l_objNav As XPathNavigator
        Dim l_objTestMsgIterator As XPathNodeIterator = Nothing
        Dim l_objStsItr As XPathNodeIterator = Nothing
        Dim l_strTypeMsg As String
        Dim l_strMsgId As String
        Dim l_strMsgDate As String
        Dim l_strID As String = ""
        Dim l_strStsCode As String = ""
        Dim l_strRsn As String = ""
        Dim l_strGpiuetr As String = "" 'GPI Mandatory Change Request

        ImplProcessStatusFile = False
        Try
            ' XPathDocument loads the whole file into a read-only tree. A missing or malformed
            ' file throws here and ends in [17006].
            l_objDoc = New XPathDocument(p_strFileName)
            l_objNav = l_objDoc.CreateNavigator()
            l_objTestMsgIterator = l_objNav.Select("/pain.raldevio.001_list/pain.raldevio.001")
            While l_objTestMsgIterator.MoveNext
                ' Tp, Id and CreDtTm under GrpHdr/Msgreturn are required: SelectSingleNode returns
                ' Nothing for a missing node, and reading .Value then throws, which abandons the
                ' remaining messages. Updates already applied for earlier messages stay, because
                ' each m_UpdateStatus call commits on its own.
                l_strTypeMsg = l_objTestMsgIterator.Current.SelectSingleNode("GrpHdr/Msgreturn/Tp").Value.Trim()
                l_strMsgId = l_objTestMsgIterator.Current.SelectSingleNode("GrpHdr/Msgreturn/Id").Value.Trim()
                l_strMsgDate = l_objTestMsgIterator.Current.SelectSingleNode("GrpHdr/Msgreturn/CreDtTm").Value.Trim()

                ' The OrnglFile and ItgInformation blocks are optional. When the id node is
                ' absent, the working strings are cleared and no update is made for that block.
                If l_objTestMsgIterator.Current.SelectSingleNode("GrpHdr/OrnglFile/ID") Is Nothing Then
                    l_strID = ""
                    l_strRsn = ""
                    l_strStsCode = ""
                Else
                    l_strID = l_objTestMsgIterator.Current.SelectSingleNode("GrpHdr/OrnglFile/ID").Value.Trim()
                    ' An empty id is skipped too. When the id is present, Sts is required, while
                    ' Rsn is optional and defaults to an empty string.
                    If l_strID <> "" Then
                        l_strStsCode = l_objTestMsgIterator.Current.SelectSingleNode("GrpHdr/OrnglFile/Sts").Value.Trim()
                        If l_objTestMsgIterator.Current.SelectSingleNode("GrpHdr/OrnglFile/Rsn") Is Nothing Then
                            l_strRsn = ""
                        Else
                            l_strRsn = l_objTestMsgIterator.Current.SelectSingleNode("GrpHdr/OrnglFile/Rsn").Value.Trim()
                        End If
                        m_UpdateStatus("IDFIC", l_strTypeMsg, l_strMsgId, l_strMsgDate, l_strID, l_strStsCode, l_strRsn)
                        ' l_strID is reset after each call, so the next block starts clean even if
                        ' its own id node is missing.
                        l_strID = ""
                    End If
                End If

                If l_objTestMsgIterator.Current.SelectSingleNode("GrpHdr/ItgInformation/ItgOrgnlId") Is Nothing Then
                    l_strID = ""
                    l_strRsn = ""
                    l_strStsCode = ""
                Else
                    l_strID = l_objTestMsgIterator.Current.SelectSingleNode("GrpHdr/ItgInformation/ItgOrgnlId").Value.Trim()
                    If l_strID <> "" Then
                        ' Once ItgOrgnlId is non-empty, both ItgSts and StsRsnInf/StsRsn/Cd are
                        ' required; a missing one throws.
                        l_strStsCode = l_objTestMsgIterator.Current.SelectSingleNode("GrpHdr/ItgInformation/ItgSts").Value.Trim()
                        l_strRsn = l_objTestMsgIterator.Current.SelectSingleNode("GrpHdr/ItgInformation/StsRsnInf/StsRsn/Cd").Value.Trim()
                        m_UpdateStatus("IDINTERCHANGE", l_strTypeMsg, l_strMsgId, l_strMsgDate, l_strID, l_strStsCode, l_strRsn)
                        l_strID = ""
                    End If
                End If

                ' The nested Try/Finally only drops the iterator reference; exceptions still reach
                ' the outer Catch.
                Try
                    ' Every GrpHdr/MsgInformation element is processed, and each raises its own
                    ' IDMESSAGE update.
                    l_objStsItr = l_objTestMsgIterator.Current.Select("GrpHdr/MsgInformation")
                    While l_objStsItr.MoveNext
                        If l_objStsItr.Current.SelectSingleNode("MsgOrgnlId") Is Nothing Then
                            l_strID = ""
                            l_strRsn = ""
                            l_strStsCode = ""
                        Else
                            l_strID = l_objStsItr.Current.SelectSingleNode("MsgOrgnlId").Value.Trim()
                            If l_strID <> "" Then
                                l_strStsCode = l_objStsItr.Current.SelectSingleNode("MsgSts").Value.Trim()
                                ' Within each MsgInformation, MsgSts and the reason code are
                                ' required once MsgOrgnlId is non-empty.
                                l_strRsn = l_objStsItr.Current.SelectSingleNode("StsRsnInf/StsRsn/Cd").Value.Trim()
                                m_UpdateStatus("IDMESSAGE", l_strTypeMsg, l_strMsgId, l_strMsgDate, l_strID, l_strStsCode, l_strRsn)
                                l_strID = ""
                            End If
                        End If
                    End While
                Finally
                    l_objStsItr = Nothing
                End Try
                ' l_strOrgtr is set on every path before it is passed on, so no value leaks from
                ' an earlier group.
                Dim l_strOrgtr As String
                Try
                    ' Each OrgnlGrpInfAndSts element directly under the message raises one update.
                    l_objStsItr = l_objTestMsgIterator.Current.Select("OrgnlGrpInfAndSts")
                    While l_objStsItr.MoveNext
                        If l_objStsItr.Current.SelectSingleNode("OrgnlMsgId") Is Nothing Then
                            l_strID = ""
                            l_strRsn = ""
                            l_strStsCode = ""
                            l_strOrgtr = ""

                        Else
                            l_strID = l_objStsItr.Current.SelectSingleNode("OrgnlMsgId").Value.Trim()
                            If l_strID <> "" Then
                                ' GrpSts is the status passed on. m_UpdateStatus ignores the call
                                ' entirely when IsValidNumber rejects it.
                                l_strStsCode = l_objStsItr.Current.SelectSingleNode("GrpSts").Value.Trim()
                                l_strRsn = l_objStsItr.Current.SelectSingleNode("StsRsnInf/StsRsn/Cd").Value.Trim()
                                ' When the reason code is NARR, the free text in StsRsn/Rsn
                                ' replaces it and becomes the stored cause.
                                If l_strRsn = "NARR" Then
                                    l_strRsn = l_objStsItr.Current.SelectSingleNode("StsRsnInf/StsRsn/Rsn").Value.Trim()
                                End If
                                ' "Is Nothing = False" reads as (node Is Nothing) = False, meaning
                                ' the Orgtr node exists; its text is passed on as the GPIORGTR
                                ' value.
                                If l_objStsItr.Current.SelectSingleNode("StsRsnInf/Orgtr") Is Nothing = False Then
                                    l_strOrgtr = l_objStsItr.Current.SelectSingleNode("StsRsnInf/Orgtr").Value.Trim()
                                Else
                                    l_strOrgtr = ""
                                End If

                                ' A group id that IsValidNumber rejects is suffixed with ":" and
                                ' Entity_Name and matched as IDFICEXT text, so "ABC1" becomes
                                ' "ABC1:" followed by the entity name. An accepted id is matched
                                ' as a numeric IDREMISE.
                                If (Not IsValidNumber(l_strID)) Then
                                    l_strID = l_strID & ":"
                                    l_strID = l_strID & Entity_Name
                                    m_UpdateStatus("IDFICEXT", l_strTypeMsg, l_strMsgId, l_strMsgDate, l_strID, l_strStsCode, l_strRsn, l_strOrgtr)
                                Else
                                    m_UpdateStatus("IDREMISE", l_strTypeMsg, l_strMsgId, l_strMsgDate, l_strID, l_strStsCode, l_strRsn, l_strOrgtr)
                                End If
                                l_strID = ""
                            End If
                        End If
                    End While
                Finally
                    l_objStsItr = Nothing
                End Try
                'Maj des virements
                Try
                    ' Each TxInfAndSts element raises one update for the VIR rows linked to its
                    ' id.
                    l_objStsItr = l_objTestMsgIterator.Current.Select("TxInfAndSts")
                    While l_objStsItr.MoveNext
                        ' CAMT054 messages identify the payment by OrgnlEndToEndId, and every
                        ' other type by OrgnlInstrId. Both then read TxSts and the reason code as
                        ' required nodes, and Orgtr and OrgnlUETR as optional ones.
                        If String.Compare(l_strTypeMsg, "CAMT054") = 0 Then
                            If l_objStsItr.Current.SelectSingleNode("OrgnlEndToEndId") Is Nothing Then
                                l_strID = ""
                                l_strRsn = ""
                                l_strStsCode = ""
                                l_strOrgtr = ""
                                l_strGpiuetr = ""

                            Else
                                l_strID = l_objStsItr.Current.SelectSingleNode("OrgnlEndToEndId").Value.Trim()
                                If l_strID <> "" Then
                                    l_strStsCode = l_objStsItr.Current.SelectSingleNode("TxSts").Value.Trim()
                                    l_strRsn = l_objStsItr.Current.SelectSingleNode("StsRsnInf/StsRsn/Cd").Value.Trim()
                                    If l_objStsItr.Current.SelectSingleNode("StsRsnInf/Orgtr") Is Nothing = False Then
                                        l_strOrgtr = l_objStsItr.Current.SelectSingleNode("StsRsnInf/Orgtr").Value.Trim()
                                    Else
                                        l_strOrgtr = ""
                                    End If

                                    ' OrgnlUETR is optional. When present, its text is stored in
                                    ' the GPIUETR column of the STATUS_VIR history.
                                    If l_objStsItr.Current.SelectSingleNode("OrgnlUETR") Is Nothing = False Then
                                        l_strGpiuetr = l_objStsItr.Current.SelectSingleNode("OrgnlUETR").Value.Trim()
                                    Else
                                        l_strGpiuetr = ""
                                    End If

                                    ' IDTRSVIR updates touch only VIR and STATUS_VIR, and pass
                                    ' both the originator and the UETR text.
                                    m_UpdateStatus("IDTRSVIR", l_strTypeMsg, l_strMsgId, l_strMsgDate, l_strID, l_strStsCode, l_strRsn, l_strOrgtr, l_strGpiuetr)
                                    l_strID = ""
                                End If
                            End If
                        Else
                            If l_objStsItr.Current.SelectSingleNode("OrgnlInstrId") Is Nothing Then
                                l_strID = ""
                                l_strRsn = ""
                                l_strStsCode = ""
                                l_strOrgtr = ""
                                l_strGpiuetr = ""

                            Else
                                l_strID = l_objStsItr.Current.SelectSingleNode("OrgnlInstrId").Value.Trim()
                                If l_strID <> "" Then
                                    l_strStsCode = l_objStsItr.Current.SelectSingleNode("TxSts").Value.Trim()
                                    l_strRsn = l_objStsItr.Current.SelectSingleNode("StsRsnInf/StsRsn/Cd").Value.Trim()
                                    If l_objStsItr.Current.SelectSingleNode("StsRsnInf/Orgtr") Is Nothing = False Then
                                        l_strOrgtr = l_objStsItr.Current.SelectSingleNode("StsRsnInf/Orgtr").Value.Trim()
                                    Else
                                        l_strOrgtr = ""
                                    End If

                                    If l_objStsItr.Current.SelectSingleNode("OrgnlUETR") Is Nothing = False Then
                                        l_strGpiuetr = l_objStsItr.Current.SelectSingleNode("OrgnlUETR").Value.Trim()
                                    Else
                                        l_strGpiuetr = ""
                                    End If
                                    m_UpdateStatus("IDTRSVIR", l_strTypeMsg, l_strMsgId, l_strMsgDate, l_strID, l_strStsCode, l_strRsn, l_strOrgtr, l_strGpiuetr)
                                    l_strID = ""
                                End If
                            End If
                        End If

                    End While
                Finally
                    l_objStsItr = Nothing
                End Try
            End While
            l_objTestMsgIterator = Nothing

            ' True is set only after every message has been processed; when an exception is
            ' caught, the result stays False.
            ImplProcessStatusFile = True
        Catch ex As Exception
            l_objStsItr = Nothing
            l_objTestMsgIterator = Nothing

            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                'Cette exception est catchée dans ImplProcessStatusFile
                RaiseComException("[17006]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[17006]" & ex.Message)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Writes one status to every REMISE and VIR row that PAYCORRID links to l_ID through column
    ''' l_Field, and appends matching history rows to STATUS_REMISE and STATUS_VIR, all in one
    ''' committed transaction. l_Field is pasted into the SQL as a column name; in the calls shown
    ''' it is always IDFIC, IDINTERCHANGE, IDMESSAGE, IDREMISE, IDFICEXT or IDTRSVIR. IDTRSVIR skips
    ''' the REMISE part.
    ''' </summary>
    Private Sub m_UpdateStatus(ByVal l_Field As String, ByVal l_TypeMessage As String, ByVal l_MessageID As String, ByVal l_Date As String, ByVal l_ID As String, ByVal l_Status As String, ByVal l_Code As String, Optional ByVal p_strGpiorgtr As String = "", Optional ByVal p_strGpiuetr As String = "")
        Dim l_objConnection As ADODB.Connection = New ADODB.ConnectionClass()
        Dim l_objCommand As ADODB.Command = New ADODB.CommandClass()
        Dim l_objRecordset As ADODB.Recordset = Nothing

        Dim l_strSQLCmd As New System.Text.StringBuilder("", 512)
        Dim TransactionID As Integer = 0
        Try
            ' A status that IsValidNumber rejects turns the call into a silent no-op: no
            ' connection is opened and nothing is recorded.
            If (IsValidNumber(l_Status) = False) Then
                Exit Sub
            End If

            'Initialisation du command
            InitCommand(l_objCommand, True)

            'Ouverture de la base
            l_objConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_objConnection.Open(Dsn_Fi)
            InitConnection(l_objConnection)

            'Positionnement du command
            l_objCommand.ActiveConnection = l_objConnection

            'Début de transaction
            TransactionID = l_objConnection.BeginTrans()

            'Verrouillage de la table SEMAPHORE
            'Formatage de la requete
            If (Dsn_FiType = 1) Then
                ' Before any write the semaphore table is locked, so callers that take the same
                ' lock run one at a time. The statement depends on Dsn_FiType: a TABLOCKX read for
                ' 1, LOCK TABLE … IN EXCLUSIVE MODE for 2, and for 3 a LOCK TABLES naming every
                ' table this method reads or writes.
                l_strSQLCmd.Append("SELECT TOP 1 * FROM TAB_SEMAPHORE WITH (TABLOCKX)")
            ElseIf (Dsn_FiType = 3) Then
                l_strSQLCmd.Append("LOCK TABLES TAB_SEMAPHORE WRITE,REMISE WRITE,PAYCORRID READ,STATUS_REMISE WRITE,VIR WRITE,STATUS_VIR WRITE")
            ElseIf (Dsn_FiType = 2) Then
                l_strSQLCmd.Append("LOCK TABLE TAB_SEMAPHORE IN EXCLUSIVE MODE")
            End If
            l_objCommand.CommandText = l_strSQLCmd.ToString()
            ' The builder is emptied as soon as its text is handed to the command, so each
            ' statement below starts from an empty builder.
            l_strSQLCmd.Remove(0, l_strSQLCmd.Length)
            ' The lock statement runs inside the transaction opened above. For Dsn_FiType 3 the
            ' lock is released explicitly with UNLOCK TABLES further down.
            l_objCommand.Execute()

            ' Single quotes are doubled in each text value that is placed between quotes below;
            ' the GPI values are doubled where they are appended.
            l_TypeMessage = l_TypeMessage.Replace("'", "''")
            l_MessageID = l_MessageID.Replace("'", "''")
            l_Date = l_Date.Replace("'", "''")
            l_Code = l_Code.Replace("'", "''")
            l_ID = l_ID.Replace("'", "''")

            ' Any field other than IDTRSVIR first updates the REMISE rows and their history, then
            ' falls through to the VIR update shared by all fields.
            If (String.Compare(l_Field, "IDTRSVIR") <> 0) Then
                'Modification du statut des remises
                l_strSQLCmd.Append("update REMISE set STATUS=")
                ' CInt converts the status text. A value it cannot convert throws and ends in
                ' [17007].
                l_strSQLCmd.Append(CInt(l_Status))
                l_strSQLCmd.Append(" where IDREMISE in ")
                ' DISTINCT in the subquery lists each linked IDREMISE once, however many PAYCORRID
                ' rows share it.
                l_strSQLCmd.Append("(select distinct IDREMISE from PAYCORRID where ")
                ' IDINTERCHANGE, IDMESSAGE and IDFICEXT are compared as quoted text. IDFIC,
                ' IDREMISE and IDTRSVIR go through FormatSqlNumber, so a non-integer id for those
                ' fields throws and ends in [17007].
                If (((String.Compare(l_Field, "IDINTERCHANGE") = 0) Or (String.Compare(l_Field, "IDMESSAGE") = 0)) Or (String.Compare(l_Field, "IDFICEXT") = 0)) Then
                    l_strSQLCmd.Append(l_Field)
                    l_strSQLCmd.Append("='")
                    l_strSQLCmd.Append(l_ID)
                    l_strSQLCmd.Append("')")
                Else
                    l_strSQLCmd.Append(l_Field)
                    l_strSQLCmd.Append("=")
                    l_strSQLCmd.Append(FormatSqlNumber(l_ID))
                    l_strSQLCmd.Append(")")
                End If
                l_objCommand.CommandText = l_strSQLCmd.ToString()
                l_strSQLCmd.Remove(0, l_strSQLCmd.Length)
                l_objCommand.Execute()
                'correction ticket PAYPLUS-380 la description dans le status remise si vide
                l_strSQLCmd.Append("insert into STATUS_REMISE ")
                l_strSQLCmd.Append("(IDREMISE,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME,CAUSE,GPIORGTR) ")
                l_strSQLCmd.Append("select distinct IDREMISE")
                l_strSQLCmd.Append(",")
                l_strSQLCmd.Append(CInt(l_Status))
                l_strSQLCmd.Append(",")
                ' {fn now()} is the ODBC escape for the current timestamp, so the database
                ' supplies STATUS_DATE at insert time.
                l_strSQLCmd.Append("{fn now()}")
                l_strSQLCmd.Append(",")
                ' STATUS_VUNAME is always the fixed marker $SYSTEM$.
                l_strSQLCmd.Append("'" + "$SYSTEM$" + "'")
                l_strSQLCmd.Append(",")
                ' STATUS_FULLVUNAME reads "$SYSTEM$ - <type> N° <message id>/<date>"; for type
                ' PSR, id M1 and date D1 it is "$SYSTEM$ - PSR N° M1/D1". The N prefix makes each
                ' literal a national-character string.
                l_strSQLCmd.Append("N'")
                l_strSQLCmd.Append("$SYSTEM$")
                l_strSQLCmd.Append(" - ")
                l_strSQLCmd.Append(l_TypeMessage)
                l_strSQLCmd.Append(" N° ")
                l_strSQLCmd.Append(l_MessageID)
                l_strSQLCmd.Append("/")
                l_strSQLCmd.Append(l_Date)
                l_strSQLCmd.Append("'")
                l_strSQLCmd.Append(",")
                ' CAUSE is the message type, a space and the reason code, for example "PSR X1".
                ' The status-list methods later turn that prefix into "Xml" or "SWIFT" before
                ' translating it.
                l_strSQLCmd.Append("N'")
                l_strSQLCmd.Append(l_TypeMessage)
                l_strSQLCmd.Append(" ")
                l_strSQLCmd.Append(l_Code)
                l_strSQLCmd.Append("'")
                l_strSQLCmd.Append(",")
                l_strSQLCmd.Append("N'")
                ' GPIORGTR defaults to an empty string when the caller passes none, so the column
                ' receives N'' rather than NULL.
                l_strSQLCmd.Append(p_strGpiorgtr.Replace("'", "''"))
                l_strSQLCmd.Append("'")
                l_strSQLCmd.Append(" from PAYCORRID where ")
                If (((String.Compare(l_Field, "IDINTERCHANGE") = 0) Or (String.Compare(l_Field, "IDMESSAGE") = 0)) Or (String.Compare(l_Field, "IDFICEXT") = 0)) Then
                    l_strSQLCmd.Append(l_Field)
                    l_strSQLCmd.Append("='")
                    l_strSQLCmd.Append(l_ID)
                    l_strSQLCmd.Append("'")
                Else
                    l_strSQLCmd.Append(l_Field)
                    l_strSQLCmd.Append("=")
                    l_strSQLCmd.Append(FormatSqlNumber(l_ID))
                End If
                l_objCommand.CommandText = l_strSQLCmd.ToString()
                l_strSQLCmd.Remove(0, l_strSQLCmd.Length)
                l_objCommand.Execute()
            End If

            'Modification du statut des virements
            l_strSQLCmd.Append("update VIR set STATUS=")
            l_strSQLCmd.Append(CInt(l_Status))
            l_strSQLCmd.Append(" where IDTRSVIR in ")
            ' VIR rows are found through PAYCORRID.IDTRSVIR, using the same id condition as the
            ' REMISE statements.
            l_strSQLCmd.Append("(select distinct IDTRSVIR from PAYCORRID where ")
            If (((String.Compare(l_Field, "IDINTERCHANGE") = 0) Or (String.Compare(l_Field, "IDMESSAGE") = 0)) Or (String.Compare(l_Field, "IDFICEXT") = 0)) Then
                l_strSQLCmd.Append(l_Field)
                l_strSQLCmd.Append("='")
                l_strSQLCmd.Append(l_ID)
                l_strSQLCmd.Append("')")
            Else
                l_strSQLCmd.Append(l_Field)
                l_strSQLCmd.Append("=")
                l_strSQLCmd.Append(FormatSqlNumber(l_ID))
                l_strSQLCmd.Append(")")
            End If
            l_objCommand.CommandText = l_strSQLCmd.ToString()
            l_strSQLCmd.Remove(0, l_strSQLCmd.Length)
            l_objCommand.Execute()
            ' The STATUS_VIR history mirrors the STATUS_REMISE insert, one row per distinct linked
            ' IDTRSVIR, and also stores the UETR value.
            l_strSQLCmd.Append("insert into STATUS_VIR ")
            l_strSQLCmd.Append("(IDTRSVIR,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME,CAUSE,GPIORGTR,GPIUETR) ")
            l_strSQLCmd.Append("select distinct IDTRSVIR")
            l_strSQLCmd.Append(",")
            l_strSQLCmd.Append(CInt(l_Status))
            l_strSQLCmd.Append(",")
            l_strSQLCmd.Append("{fn now()}")
            l_strSQLCmd.Append(",")
            l_strSQLCmd.Append("'" + "$SYSTEM$" + "'")
            l_strSQLCmd.Append(",")
            l_strSQLCmd.Append("N'")
            l_strSQLCmd.Append("$SYSTEM$")
            l_strSQLCmd.Append(" - ")
            l_strSQLCmd.Append(l_TypeMessage)
            l_strSQLCmd.Append(" N° ")
            l_strSQLCmd.Append(l_MessageID)
            l_strSQLCmd.Append("/")
            l_strSQLCmd.Append(l_Date)
            l_strSQLCmd.Append("'")
            l_strSQLCmd.Append(",")
            l_strSQLCmd.Append("N'")
            l_strSQLCmd.Append(l_TypeMessage)
            l_strSQLCmd.Append(" ")
            l_strSQLCmd.Append(l_Code)
            l_strSQLCmd.Append("'")
            l_strSQLCmd.Append(",")
            l_strSQLCmd.Append("N'")
            l_strSQLCmd.Append(p_strGpiorgtr.Replace("'", "''"))
            l_strSQLCmd.Append("'")
            l_strSQLCmd.Append(",")
            l_strSQLCmd.Append("N'")
            ' GPIUETR is an empty string unless the IDTRSVIR calls from ImplProcessStatusFile
            ' found an OrgnlUETR.
            l_strSQLCmd.Append(p_strGpiuetr.Replace("'", "''"))
            l_strSQLCmd.Append("'")
            l_strSQLCmd.Append(" from PAYCORRID where ")
            If (((String.Compare(l_Field, "IDINTERCHANGE") = 0) Or (String.Compare(l_Field, "IDMESSAGE") = 0)) Or (String.Compare(l_Field, "IDFICEXT") = 0)) Then
                l_strSQLCmd.Append(l_Field)
                l_strSQLCmd.Append("='")
                l_strSQLCmd.Append(l_ID)
                l_strSQLCmd.Append("'")
            Else
                l_strSQLCmd.Append(l_Field)
                l_strSQLCmd.Append("=")
                l_strSQLCmd.Append(FormatSqlNumber(l_ID))
            End If
            l_objCommand.CommandText = l_strSQLCmd.ToString()
            l_strSQLCmd.Remove(0, l_strSQLCmd.Length)
            l_objCommand.Execute()

            ' One commit covers the REMISE and VIR updates and both history inserts, so they
            ' succeed or fail together.
            l_objConnection.CommitTrans()

            If (Dsn_FiType = 3) Then
                ' For Dsn_FiType 3 the LOCK TABLES lock is not ended by the commit, so UNLOCK
                ' TABLES is sent explicitly.
                l_objCommand.CommandText = "UNLOCK TABLES"
                l_objCommand.Execute()
            End If

            'Libération de l'objet command
            l_objCommand = Nothing

            'Fermeture des objects
            l_objConnection.Close()
            l_objConnection = Nothing

            l_strSQLCmd = Nothing
        Catch ex As Exception
            l_strSQLCmd = Nothing

            If (Dsn_FiType = 3) Then
                Try
                    ' On failure the unlock is tried first and any error it raises is swallowed,
                    ' so the error reported is the original one.
                    l_objCommand.CommandText = "UNLOCK TABLES"
                    l_objCommand.Execute()
                Catch ex1 As Exception
                    'Cette exception est filtrée
                    'car il y a déjà eu une exception sur update remise ou update virement
                    'et qu'il faut remonter l'exception principale
                End Try
            End If

            ' TransactionID is non-zero here whenever BeginTrans had run, which is how
            ' FreeDbContext receives the open transaction for this connection.
            FreeDbContext(l_objRecordset, l_objCommand, l_objConnection, TransactionID)

            ' When this error reaches ImplProcessStatusFile's handler, WriteStackTrace has already
            ' been set here. The stack trace therefore travels with [17007], and the outer [17006]
            ' carries only the message.
            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                'Cette exception est catchée dans ImplProcessStatusFile
                RaiseComException("[17007]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[17007]" & ex.Message)
            End If
        End Try
    End Sub


    ''<summary>Modification du statut des historiques pour les dégager </summary>
    ''<param name="p_strType">Type des historiques</param>
    ''<param name="p_strStatus">Nouveau statut</param>
    ''<param name="p_strIdTrs">Identifiant du paiement</param>
    ''<remarks></remarks>
    Public Function ImplHstUpdateStatus(ByVal p_strType As String, ByVal p_strStatus As String, ByVal p_strIdTrs As String) As Integer
        ' Only type "7" changes anything. The ORDERPAYDATA row p_strIdTrs, if its owner belongs to
        ' an ENTITE whose NAME_CP equals Entity_Name, gets the new status and has IDBATCHOPCP and
        ' IDBATCHVIRCP cleared, and a history entry is then requested through UpdateTableStatus.
        ' Returns the number of ORDERPAYDATA rows changed; any other type commits an empty
        ' transaction and returns 0.
        Dim l_objConnection As ADODB.Connection = New ADODB.ConnectionClass()
        Dim l_objCommand As ADODB.Command = New ADODB.CommandClass()
        Dim l_strSQLCmd As New System.Text.StringBuilder("", 512)
        Dim TransactionID As Integer = 0
        Dim rowsaffected As Object = Nothing
        Dim intRowsAffected As Integer = 0

        ImplHstUpdateStatus = 0

        Try
            'Initialisation du command
            InitCommand(l_objCommand, True)

            'Ouverture de la base
            l_objConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_objConnection.Open(Dsn_Fi)
            InitConnection(l_objConnection)

            'Positionnement du command
            l_objCommand.ActiveConnection = l_objConnection

            'Début de transaction
            TransactionID = l_objConnection.BeginTrans()

            If String.Compare(p_strType, "7") = 0 Then

                l_strSQLCmd.Append("UPDATE ORDERPAYDATA SET IDBATCHOPCP=null,IDBATCHVIRCP=null,STATUS=")
                ' Both the status and the id pass through FormatSqlNumber, so non-integer input
                ' throws before any statement runs.
                l_strSQLCmd.Append(FormatSqlNumber(p_strStatus))
                l_strSQLCmd.Append(" WHERE VPNAME in (select VPNAME from ENTITE where NAME_CP = '")
                l_strSQLCmd.Append(Entity_Name)
                l_strSQLCmd.Append("') AND IDTRSVIR=")
                l_strSQLCmd.Append(FormatSqlNumber(p_strIdTrs))

                l_objCommand.CommandText = l_strSQLCmd.ToString()
                l_strSQLCmd.Remove(0, l_strSQLCmd.Length)

                ' Execute returns the affected-row count through its first argument, and CInt then
                ' turns it into intRowsAffected.
                l_objCommand.Execute(rowsaffected)
                intRowsAffected = CInt(rowsaffected)

                'Modification du statut du virement
                If (intRowsAffected <> 0) Then
                    ' UpdateTableStatus is called only when the update matched a row, and it uses
                    ' the same command, so it runs inside the same transaction as the update.
                    UpdateTableStatus(l_objCommand, p_strIdTrs, p_strStatus, User_Name, FullUser_Name, "", "", "", "", "", "ORDERPAYSTATUS", "")
                End If
            End If

            l_objConnection.CommitTrans()

            'Libération de l'objet command
            l_objCommand = Nothing

            'Fermeture des objects
            l_objConnection.Close()
            l_objConnection = Nothing

            l_strSQLCmd = Nothing

            'retour du nombre de lignes modifiées
            ImplHstUpdateStatus = intRowsAffected
        Catch ex As Exception
            l_strSQLCmd = Nothing

            ' An empty recordset is declared here only to fill FreeDbContext's first argument,
            ' since this method opens none.
            Dim l_objRecordset As Recordset = Nothing
            FreeDbContext(l_objRecordset, l_objCommand, l_objConnection, TransactionID)

            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                RaiseComException("[17006]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[17006]" & ex.Message)
            End If
        End Try

    End Function
#End Region

#Region "Process status file"

    ''<param name="p_strFileName">Fichier à traiter</param>
    Public Function ImplProcessStatusEbics(ByVal p_strFileName As String) As Boolean
        ' Reads the same pain.raldevio.001 list format but handles only OrgnlGrpInfAndSts. Each
        ' non-empty OrgnlMsgId updates HST_TRF and EVENT through m_UpdateStatusEbics, then REMISE
        ' and VIR through m_UpdateStatus as IDFICEXT, with ":" and Entity_Name appended. Unlike
        ' ImplProcessStatusFile, OrgnlMsgId, GrpSts and the reason code are all required here; a
        ' missing one throws and ends in [17008].
        Dim l_objDoc As XPathDocument
        Dim l_objNav As XPathNavigator
        Dim l_objTestMsgIterator As XPathNodeIterator = Nothing
        Dim l_objStsItr As XPathNodeIterator = Nothing
        Dim l_strTypeMsg As String
        Dim l_strMsgId As String
        Dim l_strMsgDate As String
        Dim l_strID As String = ""
        Dim l_strStsCode As String = ""
        Dim l_strRsn As String = ""

        ImplProcessStatusEbics = False
        Try
            l_objDoc = New XPathDocument(p_strFileName)
            l_objNav = l_objDoc.CreateNavigator()
            l_objTestMsgIterator = l_objNav.Select("/pain.raldevio.001_list/pain.raldevio.001")
            While l_objTestMsgIterator.MoveNext
                ' The Tp, Id and CreDtTm nodes are required here as well; Id is also written to
                ' the EVENT row as IDINT.
                l_strTypeMsg = l_objTestMsgIterator.Current.SelectSingleNode("GrpHdr/Msgreturn/Tp").Value.Trim()
                l_strMsgId = l_objTestMsgIterator.Current.SelectSingleNode("GrpHdr/Msgreturn/Id").Value.Trim()
                l_strMsgDate = l_objTestMsgIterator.Current.SelectSingleNode("GrpHdr/Msgreturn/CreDtTm").Value.Trim()

                Try
                    l_objStsItr = l_objTestMsgIterator.Current.Select("OrgnlGrpInfAndSts")
                    While l_objStsItr.MoveNext
                        l_strID = l_objStsItr.Current.SelectSingleNode("OrgnlMsgId").Value.Trim()
                        If l_strID <> "" Then
                            Dim l_strStsTemp As String
                            l_strStsTemp = l_objStsItr.Current.SelectSingleNode("GrpSts").Value.Trim()
                            l_strRsn = l_objStsItr.Current.SelectSingleNode("StsRsnInf/StsRsn/Cd").Value.Trim()
                            ' As in ImplProcessStatusFile, a NARR reason is replaced by the
                            ' free-text Rsn.
                            If l_strRsn = "NARR" Then
                                l_strRsn = l_objStsItr.Current.SelectSingleNode("StsRsnInf/StsRsn/Rsn").Value.Trim()
                            End If
                            ' GrpSts "3008" sets the HST_TRF rows to TYPE 0 and records status
                            ' "2002" on the linked REMISE and VIR rows. Any other GrpSts sets TYPE
                            ' 2 with the received code and reason, and records "2003". For
                            ' example, GrpSts "3010" with reason NARR and Rsn "text" writes
                            ' RRC[text][3010] to HST_TRF and status 2003 to REMISE and VIR.
                            If l_strStsTemp <> "3008" Then
                                m_UpdateStatusEbics(l_strID, l_strMsgId, l_strMsgDate, False, l_strStsTemp, l_strRsn)
                                l_strStsTemp = "2003"
                            Else
                                m_UpdateStatusEbics(l_strID, l_strMsgId, l_strMsgDate, True)
                                l_strStsTemp = "2002"
                            End If
                            ' The raw OrgnlMsgId goes to m_UpdateStatusEbics as ORDERID, while the
                            ' suffixed form goes to m_UpdateStatus, matching the IDFICEXT values
                            ' that ImplProcessStatusFile builds.
                            l_strID = l_strID & ":"
                            l_strID = l_strID & Entity_Name
                            m_UpdateStatus("IDFICEXT", l_strTypeMsg, l_strMsgId, l_strMsgDate, l_strID, l_strStsTemp, l_strRsn)
                            l_strID = ""
                        End If
                    End While
                Finally
                    l_objStsItr = Nothing
                End Try
            End While
            l_objTestMsgIterator = Nothing

            ImplProcessStatusEbics = True
        Catch ex As Exception
            l_objStsItr = Nothing
            l_objTestMsgIterator = Nothing

            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                RaiseComException("[17008]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[17008]" & ex.Message)
            End If
        End Try
    End Function

    ''<param name="l_MessageID">Identifiant dans le HST_TRF</param>
    ''<param name="l_Date">Date de traitement dans les fichiers</param>
    ''<param name="l_Status">Status du virement en dur</param>
    ''<param name="l_StatusCode">Code statut</param>
    ''<param name="l_Reason">Description du code statut</param>
    Private Sub m_UpdateStatusEbics(ByVal l_MessageID As String, ByVal l_RefID As String, ByVal l_Date As String, ByVal l_Status As Boolean, Optional ByVal l_StatusCode As String = "", Optional ByVal l_Reason As String = "")
        ' Under the semaphore lock, this moves the HST_TRF rows for ORDERID l_MessageID and
        ' Entity_Name out of TYPE 3: to 0 on success, or to 2 with an RRC[reason][code] text in
        ' PTCLIBRC otherwise. It also logs one EVENT row, and everything is committed together.
        ' Only rows still at TYPE 3 with MODETRF and ACCES equal to 0 change, so processing the
        ' same file again updates no HST_TRF row but still adds another EVENT row.
        Dim l_objConnection As ADODB.Connection = New ADODB.ConnectionClass()
        Dim l_objCommand As ADODB.Command = New ADODB.CommandClass()
        Dim l_objRecordset As ADODB.Recordset = Nothing

        Dim l_strSQLCmd As New System.Text.StringBuilder("", 512)
        Dim TransactionID As Integer = 0
        ' DateTime is a structure, so Nothing gives its default value here; it is replaced by
        ' DateTime.Now before use.
        Dim strDate As DateTime = Nothing

        Dim l_strRrcTemp As New System.Text.StringBuilder("", 512)

        Try
            'Initialisation du command
            InitCommand(l_objCommand, True)

            'Ouverture de la base
            l_objConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_objConnection.Open(Dsn_Fi)
            InitConnection(l_objConnection)

            'Positionnement du command
            l_objCommand.ActiveConnection = l_objConnection

            'Début de transaction
            TransactionID = l_objConnection.BeginTrans()

            'Verrouillage de la table SEMAPHORE
            'Formatage de la requête
            If (Dsn_FiType = 1) Then
                l_strSQLCmd.Append("SELECT TOP 1 * FROM TAB_SEMAPHORE WITH (TABLOCKX)")
            ElseIf (Dsn_FiType = 3) Then
                ' For Dsn_FiType 3 the lock names HST_TRF and EVENT, the two tables written in
                ' this method, alongside the semaphore.
                l_strSQLCmd.Append("LOCK TABLES TAB_SEMAPHORE WRITE,HST_TRF WRITE,EVENT WRITE")
            ElseIf (Dsn_FiType = 2) Then
                l_strSQLCmd.Append("LOCK TABLE TAB_SEMAPHORE IN EXCLUSIVE MODE")
            End If
            l_objCommand.CommandText = l_strSQLCmd.ToString()
            l_objCommand.Execute()
            ' Here the builder is cleared after Execute rather than before. When a statement
            ' fails, its text is still in l_strSQLCmd and appears in the detailed error report.
            l_strSQLCmd.Remove(0, l_strSQLCmd.Length)

            'Modification du statut des virements
            If (l_Status) Then
                ' On success only TYPE changes; PTCLIBRC keeps its value.
                l_strSQLCmd.Append("update HST_TRF set TYPE=0")
            Else
                ' The failure text is built once and used both in PTCLIBRC and in the event
                ' message; for reason R1 and code C1 it reads RRC[R1][C1].
                l_strRrcTemp.Append("RRC[")
                l_strRrcTemp.Append(l_Reason)
                l_strRrcTemp.Append("][")
                l_strRrcTemp.Append(l_StatusCode)
                l_strRrcTemp.Append("]")
                l_strSQLCmd.Append("update HST_TRF set TYPE=2, PTCLIBRC='")
                l_strSQLCmd.Append(l_strRrcTemp.ToString().Replace("'", "''"))
                l_strSQLCmd.Append("'")
            End If
            l_strSQLCmd.Append(" where MODETRF=0 and ACCES=0 and ORDERID='")
            l_strSQLCmd.Append(l_MessageID.Replace("'", "''"))
            l_strSQLCmd.Append("'")
            l_strSQLCmd.Append(" and VPNAME='")
            l_strSQLCmd.Append(Entity_Name)
            l_strSQLCmd.Append("'")
            l_strSQLCmd.Append(" and TYPE=3")
            l_objCommand.CommandText = l_strSQLCmd.ToString()
            l_objCommand.Execute()
            l_strSQLCmd.Remove(0, l_strSQLCmd.Length)

            'Insertion d'un nouveau statut pour les virements
            l_strSQLCmd.Append("INSERT INTO EVENT (DATETIME_EVT,TYPE_EVT,IDINT,NOMDOM,NOMMODULE,NOMUTILISATEUR,LIBELLE1) VALUES (")
            strDate = DateTime.Now
            ' The backslash-escaped format produces an ODBC timestamp literal of the form {ts
            ' 'yyyy-MM-dd HH:mm:ss'} from the local clock. InvariantInfo keeps the separators
            ' fixed whatever the thread culture.
            l_strSQLCmd.Append(strDate.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo))
            strDate = Nothing
            l_strSQLCmd.Append(",")
            l_strSQLCmd.Append("0")
            l_strSQLCmd.Append(",")
            l_strSQLCmd.Append("N'")
            ' The event takes TYPE_EVT 0, IDINT from l_RefID, the module name PSFEBICS, and null
            ' NOMDOM and NOMUTILISATEUR.
            l_strSQLCmd.Append(l_RefID.Replace("'", "''"))
            l_strSQLCmd.Append("',")
            l_strSQLCmd.Append("null")
            l_strSQLCmd.Append(",")
            l_strSQLCmd.Append("N'PSFEBICS'")
            l_strSQLCmd.Append(",")
            l_strSQLCmd.Append("null")
            l_strSQLCmd.Append(",")
            ' LIBELLE1 separates its lines with the literal %r%n markers, and the Status line is
            ' added only on failure.
            l_strSQLCmd.Append("N'Transfert reconciliation %r%nPartner:")
            l_strSQLCmd.Append(Entity_Name)
            l_strSQLCmd.Append(";%r%nOrderID:")
            l_strSQLCmd.Append(l_MessageID.Replace("'", "''"))
            If l_Status = False Then
                l_strSQLCmd.Append(";%r%nStatus:")
                l_strSQLCmd.Append(l_strRrcTemp.ToString().Replace("'", "''"))
            End If
            l_strSQLCmd.Append("')")
            l_objCommand.CommandText = l_strSQLCmd.ToString()
            l_objCommand.Execute()

            l_objConnection.CommitTrans()

            If (Dsn_FiType = 3) Then
                l_objCommand.CommandText = "UNLOCK TABLES"
                l_objCommand.Execute()
            End If
        Catch ex As Exception
            If (Dsn_FiType = 3) Then
                Try
                    l_objCommand.CommandText = "UNLOCK TABLES"
                    l_objCommand.Execute()
                Catch ex1 As Exception
                    'Cette exception est filtrée
                    'car il y a déjà eu une exception sur update remise ou update virement
                    'et qu'il faut remonter l'exception principale
                End Try
            End If

            FreeDbContext(l_objRecordset, l_objCommand, l_objConnection, TransactionID)

            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                'Cette exception est catchée dans ImplProcessStatusFile
                RaiseComException("[17009]" & ex.Message & "<!--" & ex.StackTrace & "-->[" & l_strSQLCmd.ToString() & "]")
                l_strSQLCmd = Nothing
            Else
                RaiseComException("[17009]" & ex.Message)
                l_strSQLCmd = Nothing
            End If
        End Try

        'Libération de l'objet command
        l_objCommand = Nothing

        'Fermeture des objects
        l_objConnection.Close()
        l_objConnection = Nothing

        l_strSQLCmd = Nothing
    End Sub

#End Region
#Region "Liste des batchs empaquetés par fichier"
    ''' <summary>
    ''' Lists, per IDFIC in PAYCORRID, the file id with its row and IDREMISE counts, as the
    ''' pagination block plus &lt;lstincfile&gt;. A file appears when at least one of its PAYCORRID
    ''' rows points to a VIR row that passes p_strWhereRight, has type p_strType and belongs to
    ''' Entity_Name. p_strWhereFile is appended right after that test, so it must be empty or begin
    ''' with AND.
    ''' </summary>
    Public Function ImplLstHstFile(ByVal p_strType As String, ByVal p_strWhereRight As String, ByVal p_strWhereFile As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
        Dim l_strRequest As New System.Text.StringBuilder("", 4096)
        Dim l_strRightFilter As New System.Text.StringBuilder("", 1024)
        Dim l_strRequestRM As New System.Text.StringBuilder("", 1024)
        ' l_strBatchsFilter holds the PAYCORRID.IDTRSVIR IN (…) test shared by the count and the
        ' list, so both see the same set of files.
        Dim l_strBatchsFilter As New System.Text.StringBuilder("", 1024)

        Dim l_objConnection As ADODB.Connection = New ADODB.ConnectionClass()
        Dim l_objCommand As ADODB.Command = New ADODB.CommandClass()
        Dim l_objRecordset As ADODB.Recordset = Nothing
        Dim l_ArrRecordSet As System.Array
        Dim index As Integer

        Dim TransactionID As Integer = 0
        ImplLstHstFile = ""

        Try
            'Initialisation du command
            InitCommand(l_objCommand, True)

            'Ouverture de la base
            l_objConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_objConnection.Open(Dsn_Fi)
            InitConnection(l_objConnection) 'ligne rajoutée le 19.10.2015 : dev SEPA INC Mantis 0002413

            'Positionnement du command
            l_objCommand.ActiveConnection = l_objConnection

            '------------------------------------------------------------
            ' Options de vues
            '------------------------------------------------------------
            Dim l_bOptView As Boolean = False
            Dim l_bOptCount As Boolean = False
            ' View options are handled as in the other list methods: possible read-uncommitted
            ' reads, and a constant zero count with an early return when counting is off and no
            ' page size is given.
            OptionViewList("PAYEFR", "3", Entity_Name, l_objCommand, l_bOptView, l_bOptCount)

            '09/12/2015 : Dev SEPA INC Mantis 0002413 dans sql server l'utilisation de transaction pour des commandes select est plus gerée
            If (l_bOptView AndAlso Dsn_FiType = 1) Then
                l_objConnection.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If

            'Si égale 0, on ne fait pas le count et on retourne  0 directement
            If l_bOptCount AndAlso String.IsNullOrEmpty(p_strPageSize) Then
                l_strRequest.Append(GetPagination(p_strCurrentPage, "20", If(Dsn_FiType = 1, "SELECT 0 AS NUMELMNT", "SELECT 0 AS NUMELMNT FROM DUAL"), l_objCommand, ""))
                'Fermeture des objects
                l_objCommand = Nothing

                l_objConnection.Close()
                l_objConnection = Nothing

                ImplLstHstFile = l_strRequest.ToString()
                Exit Function

            End If

            If String.IsNullOrEmpty(p_strPageSize) Then
                p_strPageSize = "20"
            End If

            'Début de transaction
            TransactionID = l_objConnection.BeginTrans()

            'Construct Right Filter on VIR
            l_strBatchsFilter.Append(" PAYCORRID.IDTRSVIR IN (select VIR.IDTRSVIR from CAT_TRANS_PAY,CPTE,VIR ")
            ' p_strWhereRight follows the FROM list inside the subquery and is followed by AND, so
            ' it must supply the subquery's WHERE.
            l_strBatchsFilter.Append(p_strWhereRight)
            l_strBatchsFilter.Append(" AND VIR.VIR_TYPE=")
            l_strBatchsFilter.Append(FormatSqlNumber(p_strType))
            'PAYDEV-1108 : Message erreur (0x80040E14) Incohérence de données RAC Liste des fichiers
            l_strBatchsFilter.Append(" AND VIR.VPNAME='")
            l_strBatchsFilter.Append(Entity_Name)
            l_strBatchsFilter.Append("') ")

            'COUNT SELECT
            l_strRightFilter.Append(" SELECT COUNT(*) AS NUMELMNT FROM (SELECT IDFIC FROM PAYCORRID WHERE ")
            l_strRightFilter.Append(l_strBatchsFilter.ToString())
            l_strRightFilter.Append(p_strWhereFile)
            l_strRightFilter.Append(" GROUP BY IDFIC) TABFILE")


            l_strRequestRM.Append(" select PAYCORRID.IDFIC, TRN.CNTTRS, RM.CNTRM FROM PAYCORRID,")
            ' TRN and RM are computed over all of PAYCORRID, not only the filtered rows, so the
            ' counts are whole-file totals. A file with 5 PAYCORRID rows spread over 2 IDREMISE
            ' values shows 5 and 2 even when only 3 of its rows pass the filter.
            l_strRequestRM.Append("(SELECT COUNT(*) AS CNTTRS,IDFIC FROM PAYCORRID GROUP BY IDFIC) TRN,")
            l_strRequestRM.Append(" (SELECT COUNT(*) AS CNTRM,TAB.IDFIC FROM (SELECT IDREMISE,IDFIC FROM PAYCORRID GROUP BY IDREMISE,IDFIC) TAB GROUP BY TAB.IDFIC) RM WHERE ")
            l_strRequestRM.Append(l_strBatchsFilter.ToString())
            l_strRequestRM.Append(p_strWhereFile)
            ' Grouping by IDFIC and its two counts returns one row per file; since the counts are
            ' constant for each IDFIC, they never split a group.
            l_strRequestRM.Append(" AND PAYCORRID.IDFIC = TRN.IDFIC AND PAYCORRID.IDFIC = RM.IDFIC GROUP BY PAYCORRID.IDFIC, TRN.CNTTRS, RM.CNTRM ")

            l_strRequest.Append(GetPagination(p_strCurrentPage, p_strPageSize, l_strRightFilter.ToString(), l_objCommand, ""))
            ' LimiteRow applies the page and the order PAYCORRID.IDFIC DESC to this query, so the
            ' highest file ids come first.
            l_objCommand.CommandText = LimiteRow(l_strRequestRM.ToString(), p_strPageSize, p_strCurrentPage, "PAYCORRID.IDFIC DESC", Dsn_FiType)
            l_strRequestRM.Remove(0, l_strRequestRM.Length)
            l_objRecordset = l_objCommand.Execute()

            If Not l_objRecordset.EOF Then
                'Récupérer les enregistements sous forme de tableau
                l_ArrRecordSet = l_objRecordset.GetRows(-1, Type.Missing, Type.Missing)
                'Fermeture du recordset
                l_objRecordset.Close()
                l_objRecordset = Nothing

                l_strRequest.Append("<lstincfile>")
                For index = 0 To l_ArrRecordSet.GetLength(1) - 1
                    l_strRequest.Append("<row>")
                    l_strRequest.Append("<idfic>")
                    ' The columns are IDFIC, CNTTRS and CNTRM, emitted as idfic, nbtrs and nbrm.
                    l_strRequest.Append(l_ArrRecordSet.GetValue(0, index).ToString())
                    l_strRequest.Append("</idfic>")
                    l_strRequest.Append("<nbtrs>")
                    l_strRequest.Append(l_ArrRecordSet.GetValue(1, index).ToString())
                    l_strRequest.Append("</nbtrs>")
                    l_strRequest.Append("<nbrm>")
                    l_strRequest.Append(l_ArrRecordSet.GetValue(2, index).ToString())
                    l_strRequest.Append("</nbrm>")
                    l_strRequest.Append("</row>")

                Next
                l_strRequest.Append("</lstincfile>")
            Else
                'Fermeture du recordset
                l_objRecordset = Nothing
            End If

            'Fermeture des objects
            l_objCommand = Nothing

            l_objConnection.RollbackTrans()

            l_objConnection.Close()
            l_objConnection = Nothing

            ImplLstHstFile = l_strRequest.ToString()

        Catch ex As Exception
            FreeDbContext(l_objRecordset, l_objCommand, l_objConnection, TransactionID)

            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                'Cette exception est catchée dans ImplHistory
                RaiseComException("[17010]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[17010]" & ex.Message)
            End If
        Finally
            ' The Finally block clears the builders on both paths; on success the return value has
            ' already been copied out as a string.
            l_strRightFilter = Nothing
            l_strRequestRM = Nothing
            l_strRequest = Nothing
            l_strBatchsFilter = Nothing
        End Try

    End Function
#End Region

End Class
