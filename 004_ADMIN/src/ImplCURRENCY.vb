Imports System.Text
Imports COMMONPAY
Imports ADODB

''' <summary>
''' Currency administration for the current entity (Entity_Name). It lists rates as XML, registers
''' currencies and the reference currency, changes one rate and deletes currencies. Each public
''' method opens and closes its own connection from Dsn_Fi, and every query is filtered on VPNAME.
''' </summary>
Public Class ImplCURRENCY
    Inherits BASE
    ''' <summary>
    ''' Win32 call that returns the locale id of the calling thread; ImpList compares it with
    ''' CLocaleId.CEnglish_United_States to choose the date format.
    ''' </summary>
    <System.Runtime.InteropServices.DllImportAttribute("kernel32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto)> Private Shared Function GetThreadLocale() As Integer
    End Function
    ''' <summary>
    ''' Builds an XML fragment in this order: a values block echoing the selection parameters, the
    ''' output of GetPagination, a lstcur list of the requested page (absent when the entity has no
    ''' rates), then devref with the reference currency.
    ''' </summary>
    Public Function ImpList(ByVal p_strPageSize As String, ByVal p_strCurrentPage As String, _
                        Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", _
                        Optional ByVal p_NbRefAll As String = "") As String
        Dim rst As ADODB.Recordset = Nothing
        Dim l_oDBCom As ADODB.Command = New ADODB.CommandClass
        Dim sXML As New Text.StringBuilder("", 4096)
        Dim strSql As New Text.StringBuilder("", 1024)
        Dim strSqlCount As New Text.StringBuilder("", 1024)
        Dim l_oDBConn As ADODB.Connection = New ADODB.ConnectionClass
        Dim l_var As System.Array
        Dim l_i As Integer
        Dim strNumElmnt As New StringBuilder("", 256)
        ImpList = ""

        Try
            InitCommand(l_oDBCom)
            l_oDBConn.CursorLocation = CursorLocationEnum.adUseClient
            l_oDBConn.Open(Dsn_Fi)
            InitConnection(l_oDBConn)
            l_oDBCom.ActiveConnection = l_oDBConn

            ' Only GetPagination uses this count query; the rows themselves come from strSql
            ' below.
            strSqlCount.Append("SELECT COUNT(*) AS NUMELMNT FROM COURS_DEVISE_WEB WHERE VPNAME = '")
            strSqlCount.Append(Entity_Name)
            strSqlCount.Append("'")

            strSql.Append("SELECT DEVISE,COURS,MAJDATE,MAJSTATUS FROM COURS_DEVISE_WEB WHERE VPNAME = '")
            strSql.Append(Entity_Name)
            strSql.Append("' ORDER BY DEVISE ASC")

            sXML.Append("<values>")

            ' The three selection parameters are echoed back unchanged in CDATA, so the caller can
            ' send them again to ImplDelDev.
            sXML.Append("<nb_ref><![CDATA[")
            sXML.Append(p_strNbRef.ToString())
            sXML.Append("]]></nb_ref>")

            'Ajout de la balise p_strNbRefRmv
            sXML.Append("<nb_ref_rmv><![CDATA[")
            sXML.Append(p_strNbRefRmv.ToString())
            sXML.Append("]]></nb_ref_rmv>")

            sXML.Append("<nb_ref_all><![CDATA[")
            sXML.Append(p_NbRefAll.Trim)
            sXML.Append("]]></nb_ref_all>")

            ' nb_ref_rq carries the Base64 text of a selection query. ImplDelDev decodes it but
            ' only tests whether it is empty, because it rebuilds the query for the current entity
            ' itself.
            sXML.Append("<nb_ref_rq><![CDATA[")
            strNumElmnt.Append("SELECT DEVISE AS NUMELMNT FROM COURS_DEVISE_WEB WHERE VPNAME = '")
            strNumElmnt.Append(Entity_Name)
            strNumElmnt.Append("'")

            sXML.Append(TxtToBase64(strNumElmnt.ToString))
            sXML.Append("]]></nb_ref_rq>")

            sXML.Append("</values>")


            ' Pagination output goes between the values block and the list, using the same command
            ' object before its CommandText is replaced.
            sXML.Append(GetPagination(p_strCurrentPage, p_strPageSize, strSqlCount.ToString, l_oDBCom))


            ' Execute the SQL.
            l_oDBCom.CommandText = strSql.ToString
            ' The builder is emptied right after its text is handed to the command, so it can be
            ' reused for the DEVISE_REF_WEB query further down.
            strSql.Remove(0, strSql.Length)


            rst = l_oDBCom.Execute

            ' With no rows, lstcur is not written at all; only devref follows.
            If Not rst.EOF Then
                ' Paging example: page 3 with size 20 gives Move(40), and GetRows(20) then returns
                ' rows 41 to 60. Fewer rows come back on the last page. A non-numeric page or size
                ' makes CInt throw, which is reported as 50000.
                If Not String.IsNullOrEmpty(p_strCurrentPage) Then
                    'Positionnement sur l'element de début (enregistrement de la page courante)
                    rst.Move((CInt(p_strCurrentPage) - 1) * CInt(p_strPageSize))
                    'Recupération de la page courante
                    l_var = rst.GetRows(CInt(p_strPageSize))
                Else
                    ' Without a current page, the first p_strPageSize rows are returned.
                    l_var = rst.GetRows(CInt(p_strPageSize))
                End If

                ' GetRows has already copied the rows into l_var, so the recordset can be closed
                ' before the XML is written.
                rst.Close()
                rst = Nothing


                sXML.Append("<lstcur>")

                ' GetRows returns a two-dimensional array indexed (field, row), so dimension 1
                ' counts rows. Fields 0 to 3 follow the SELECT order: DEVISE, COURS, MAJDATE,
                ' MAJSTATUS.
                For l_i = 0 To l_var.GetLength(1) - 1
                    sXML.Append("<row>")
                    sXML.Append("<dev>")
                    sXML.Append(l_var.GetValue(0, l_i).ToString)
                    sXML.Append("</dev>")
                    sXML.Append("<cours>")
                    ' The rate is converted with AmountToDbl and rounded to 5 decimals, so
                    ' 1.2345678 becomes 1.23457.
                    sXML.Append(Math.Round(AmountToDbl(l_var.GetValue(1, l_i).ToString), 5))
                    sXML.Append("</cours>")
                    ' US-English threads get month first and all others get day first. In a .NET
                    ' custom format, "/" is replaced by the current culture's date separator.
                    If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                        sXML.Append("<date>")
                        sXML.Append(CDate(l_var.GetValue(2, l_i)).ToString("MM/dd/yyyy"))
                        sXML.Append("</date>")
                    Else
                        sXML.Append("<date>")
                        sXML.Append(CDate(l_var.GetValue(2, l_i)).ToString("dd/MM/yyyy"))
                        sXML.Append("</date>")
                    End If
                    sXML.Append("<devname><![CDATA[")
                    ' The display name is looked up from the ISO code in field 0.
                    sXML.Append(GetNameFromIsoCurrencyCode(l_var.GetValue(0, l_i).ToString))
                    sXML.Append("]]></devname>")
                    ' MAJSTATUS is turned into 1 or 0 in the s element.
                    If CBool(l_var.GetValue(3, l_i)) Then
                        sXML.Append("<s>1</s>")
                    Else
                        sXML.Append("<s>0</s>")
                    End If
                    sXML.Append("</row>")
                Next
                sXML.Append("</lstcur>")
            Else
                rst = Nothing
            End If

            ' The reference currency is read on the same connection after the rate list is done.
            strSql.Append("SELECT DEVISE FROM DEVISE_REF_WEB WHERE VPNAME = '")
            strSql.Append(Entity_Name)
            strSql.Append("'")

            l_oDBCom.CommandText = strSql.ToString
            rst = l_oDBCom.Execute

            sXML.Append("<devref>")
            If Not rst.EOF Then
                ' Only the first row is used; with none, devref stays empty.
                sXML.Append(((rst.Fields("DEVISE")).Value).ToString)
            End If
            sXML.Append("</devref>")
            rst = Nothing

            ' The connection is closed only on success; on failure FreeDbContext receives the
            ' objects instead.
            l_oDBCom = Nothing
            l_oDBConn.Close()
            l_oDBConn = Nothing

            strSqlCount = Nothing
            strSql = Nothing
            strNumElmnt = Nothing

            ImpList = sXML.ToString


        Catch e As Exception
            ' Whichever of rst, command and connection are still set are handed to FreeDbContext
            ' before the error is raised.
            FreeDbContext(rst, l_oDBCom, l_oDBConn)


            strSqlCount = Nothing
            strSql = Nothing
            strNumElmnt = Nothing


            ' WriteStackTrace is not local, so only the first failure reported while it is False
            ' carries the stack trace, inside an XML comment. Later failures send the bracketed
            ' code and message only.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException(" [ 50000 ] " + e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException(" [ 50000 ] " + e.Message)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Stores the entity's reference currency and a ';'-separated list of allowed currencies within
    ''' one transaction. Existing rate rows are never changed here.
    ''' </summary>
    Public Sub ImplSave(ByVal p_strLstDev As String, ByVal p_strDevRef As String)

        Dim l_oDBConn As ADODB.Connection = New ADODB.ConnectionClass
        Dim l_oDBCom As ADODB.Command = New ADODB.CommandClass
        Dim strSql As New Text.StringBuilder("", 256)
        Dim l_rs As ADODB.Recordset = Nothing
        Dim l_i As Integer
        Dim l_tabDev() As String
        Dim l_lngTransID As Integer

        Try

            InitCommand(l_oDBCom)
            l_oDBConn.CursorLocation = CursorLocationEnum.adUseClient
            l_oDBConn.Open(Dsn_Fi)
            InitConnection(l_oDBConn)
            l_oDBCom.ActiveConnection = l_oDBConn

            ' Every read, delete and insert below runs inside this transaction, and CommitTrans is
            ' reached only if none of them throws.
            l_lngTransID = l_oDBConn.BeginTrans()

            'Mise à jour du referentiel de devise
            If Not String.IsNullOrEmpty(p_strDevRef) Then
                ' The reference currency is looked up first, so nothing is written when it is
                ' already the stored one.
                strSql.Append(" SELECT DEVISE FROM DEVISE_REF_WEB WHERE VPNAME = '")
                strSql.Append(Entity_Name)
                strSql.Append("' AND DEVISE = '")
                ' Doubling single quotes keeps a quote in the code inside the SQL string literal.
                strSql.Append(Replace(p_strDevRef, "'", "''"))
                strSql.Append("'")
                l_oDBCom.CommandText = strSql.ToString()
                l_rs = l_oDBCom.Execute()
                strSql.Remove(0, strSql.Length)

                ' If the code is not present, every reference row of the entity is deleted before
                ' the insert, leaving a single reference row for the entity.
                If l_rs.EOF Then
                    strSql.Append("DELETE FROM DEVISE_REF_WEB WHERE VPNAME = '")
                    strSql.Append(Entity_Name)
                    strSql.Append("'")
                    l_oDBCom.CommandText = strSql.ToString()
                    l_oDBCom.Execute()
                    strSql.Remove(0, strSql.Length)

                    strSql.Append("INSERT INTO DEVISE_REF_WEB (VPNAME,DEVISE) VALUES ('")
                    strSql.Append(Entity_Name)
                    strSql.Append("','")
                    strSql.Append(Replace(p_strDevRef, "'", "''"))
                    strSql.Append("')")
                    l_oDBCom.CommandText = strSql.ToString()
                    l_oDBCom.Execute()
                    strSql.Remove(0, strSql.Length)
                End If

                ' The recordset is closed in both cases, whether or not the reference was
                ' replaced.
                l_rs.Close()
                l_rs = Nothing
            End If

            'Sauvegarde de la liste des devises possibles
            If Not String.IsNullOrEmpty(p_strLstDev) Then
                ' Example: "EUR;USD" gives two codes, and each is checked separately against
                ' COURS_DEVISE_WEB.
                l_tabDev = p_strLstDev.Split(";"c)


                For l_i = 0 To l_tabDev.GetLength(0) - 1
                    strSql.Append(" SELECT DEVISE FROM COURS_DEVISE_WEB WHERE VPNAME = '")
                    strSql.Append(Entity_Name)
                    strSql.Append("' AND DEVISE = '")
                    strSql.Append(Replace(l_tabDev(l_i), "'", "''"))
                    strSql.Append("'")
                    l_oDBCom.CommandText = strSql.ToString()
                    l_rs = l_oDBCom.Execute()
                    strSql.Remove(0, strSql.Length)

                    ' Only missing codes are inserted, with a starting rate of 1. If EUR already
                    ' exists, its rate is kept and only USD is added.
                    If l_rs.EOF Then
                        strSql.Append("INSERT INTO COURS_DEVISE_WEB (VPNAME,DEVISE,COURS) VALUES ('")
                        strSql.Append(Entity_Name)
                        strSql.Append("','")
                        strSql.Append(Replace(l_tabDev(l_i), "'", "''"))
                        strSql.Append("',1)")
                        l_oDBCom.CommandText = strSql.ToString()
                        l_oDBCom.Execute()
                        strSql.Remove(0, strSql.Length)
                    End If

                    l_rs.Close()
                    l_rs = Nothing
                Next

            End If

            ' Commit happens after every currency in the list has been processed.
            l_oDBConn.CommitTrans()

            l_oDBCom = Nothing
            l_oDBConn.Close()
            l_oDBConn = Nothing

            strSql = Nothing


        Catch e As Exception
            strSql = Nothing
            ' The transaction id from BeginTrans is passed along with the objects to
            ' FreeDbContext.
            FreeDbContext(l_rs, l_oDBCom, l_oDBConn, l_lngTransID)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException(" [ 50001 ] " + e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException(" [ 50001 ] " + e.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sets COURS for one currency of the entity. No transaction is used, and if no row matches,
    ''' the UPDATE changes nothing and raises no error.
    ''' </summary>
    Public Sub ImplMdfRate(ByVal p_strDev As String, ByVal p_strRate As String)

        Dim l_oDBConn As ADODB.Connection = New ADODB.ConnectionClass
        Dim l_oDBCom As ADODB.Command = New ADODB.CommandClass
        Dim strSql As New Text.StringBuilder("", 256)

        Try
            InitCommand(l_oDBCom)
            l_oDBConn.CursorLocation = CursorLocationEnum.adUseClient
            l_oDBConn.Open(Dsn_Fi)
            InitConnection(l_oDBConn)
            l_oDBCom.ActiveConnection = l_oDBConn

            strSql.Append("UPDATE COURS_DEVISE_WEB SET COURS=")
            ' The rate is parsed with the invariant culture and NumberStyles.Float, then written
            ' back in invariant form. So "1.5E-3" becomes 0.0015, while "1,5" throws
            ' FormatException because thousands separators are not allowed, and that is reported
            ' as 50002.
            strSql.Append(Decimal.Parse(p_strRate, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture))
            strSql.Append(" WHERE DEVISE = '")
            strSql.Append(Replace(p_strDev, "'", "''"))
            strSql.Append("' AND VPNAME = '")
            strSql.Append(Entity_Name)
            strSql.Append("'")
            l_oDBCom.CommandText = strSql.ToString()
            ' A single statement with no recordset to read.
            l_oDBCom.Execute()


            l_oDBCom = Nothing
            l_oDBConn.Close()
            l_oDBConn = Nothing

            strSql = Nothing

        Catch e As Exception
            strSql = Nothing
            ' No recordset exists in this method, so Nothing is passed.
            FreeDbContext(Nothing, l_oDBCom, l_oDBConn)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException(" [ 50002 ] " + e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException(" [ 50002 ] " + e.Message)
            End If
        End Try
    End Sub

    'Ajout du param p_strNbRefRmv
    Public Sub ImplDelDev(ByVal p_strNbRef As String, ByVal p_strNbRefRmv As String, ByVal p_strNbRefAll As String, ByVal p_strNbRefRq As String)

        ' Deletes currencies of the entity in one transaction, either every row matched by the
        ' selection query or an explicit list of codes.
        Dim l_oDBConn As ADODB.Connection = New ADODB.ConnectionClass
        Dim l_oDBCom As ADODB.Command = New ADODB.CommandClass


        Dim strSql As New Text.StringBuilder("", 256)
        Dim strList As New StringBuilder("", 3072)
        Dim l_Arr() As String = Nothing
        Dim l_j As Integer
        Dim j As Integer
        Dim l_lngTransID As Integer
        Try
            InitCommand(l_oDBCom)
            l_oDBConn.CursorLocation = CursorLocationEnum.adUseClient
            l_oDBConn.Open(Dsn_Fi)
            InitConnection(l_oDBConn)
            l_oDBCom.ActiveConnection = l_oDBConn

            l_lngTransID = l_oDBConn.BeginTrans()

            ' Null arguments become empty strings so the string calls below cannot fail on
            ' Nothing.
            If p_strNbRef Is Nothing Then p_strNbRef = ""
            If p_strNbRefRmv Is Nothing Then p_strNbRefRmv = ""
            If p_strNbRefAll Is Nothing Then p_strNbRefAll = ""
            If p_strNbRefRq Is Nothing Then p_strNbRefRq = ""

            ' The decoded text only decides whether a query was sent; when it is non-empty it is
            ' replaced by a query built here for Entity_Name.
            p_strNbRefRq = Base64ToTxt(p_strNbRefRq)
            If Not String.IsNullOrEmpty(p_strNbRefRq) Then
                'La requete de selection est reconstruite cote serveur pour l'entite courante
                Dim l_sbRq As New StringBuilder("", 256)
                l_sbRq.Append("SELECT DEVISE AS NUMELMNT FROM COURS_DEVISE_WEB WHERE VPNAME = '")
                l_sbRq.Append(Entity_Name)
                l_sbRq.Append("'")
                p_strNbRefRq = l_sbRq.ToString
            End If


            'If the deletion concern all items (as defined by the request parameters)'
            goAsyncMode(p_strNbRefAll, p_strNbRefRq, p_strNbRefRmv, p_strNbRef, strList, l_Arr, l_oDBCom, "COURS_DEVISE_WEB", "COURS_DEVISE_WEB.DEVISE")
            ' The exact, case-sensitive value "ALL" selects the query-based delete; any other
            ' value uses the list in l_Arr.
            If String.Compare(p_strNbRefAll, "ALL") = 0 Then
                If Not String.IsNullOrEmpty(p_strNbRefRq) Then

                    strSql.Append("DELETE FROM COURS_DEVISE_WEB ")
                    strSql.Append(" WHERE COURS_DEVISE_WEB.VPNAME = '")
                    strSql.Append(Entity_Name)
                    strSql.Append("'")
                    strSql.Append(" AND COURS_DEVISE_WEB.DEVISE in (")
                    strSql.Append(p_strNbRefRq)
                    strSql.Append(")")
                    ' Codes collected in strList, as goAsyncMode leaves it, are excluded from the
                    ' ALL delete.
                    If (strList.Length <> 0) Then
                        strSql.Append(" and COURS_DEVISE_WEB.DEVISE not in (")
                        strSql.Append(strList.ToString)
                        strSql.Append(")")
                    End If
                    l_oDBCom.CommandText = strSql.ToString
                    l_oDBCom.Execute()
                    strSql.Remove(0, strSql.Length)
                End If
            Else
                ' Index 0 is skipped. A string such as "&NUMELMNT=EUR&NUMELMNT=USD" split on '&'
                ' has an empty first element, and with one element or fewer nothing is deleted.
                For j = 1 To l_Arr.GetLength(0) - 1
                    ' Only the text after the first '=' is used, so "NUMELMNT=EUR" yields EUR.
                    l_j = l_Arr(j).IndexOf("="c)
                    If strList.Length = 0 Then
                        strList.Append("'")
                        strList.Append(Replace(l_Arr(j).Substring(l_j + 1, l_Arr(j).Length - 1 - l_j), "'", "''"))
                        strList.Append("'")
                    Else
                        strList.Append(",")
                        strList.Append("'")
                        strList.Append(Replace(l_Arr(j).Substring(l_j + 1, l_Arr(j).Length - 1 - l_j), "'", "''"))
                        strList.Append("'")
                    End If

                    ' Codes are flushed in batches. With 3-letter codes, the first adds 5
                    ' characters and each later one adds 6, so the length passes 2500 at the 417th
                    ' code and a DELETE runs; the rest go out with the last element.
                    If strList.Length > 2500 Or j = l_Arr.GetLength(0) - 1 Then

                        strSql.Append("DELETE FROM COURS_DEVISE_WEB ")
                        strSql.Append(" WHERE COURS_DEVISE_WEB.VPNAME = '")
                        strSql.Append(Entity_Name)
                        strSql.Append("' and COURS_DEVISE_WEB.DEVISE in (")
                        strSql.Append(strList.ToString)
                        strSql.Append(") ")
                        l_oDBCom.CommandText = strSql.ToString
                        l_oDBCom.Execute()
                        strSql.Remove(0, strSql.Length)
                        strList.Remove(0, strList.Length)
                    End If
                Next
            End If

            ' All batches are committed together.
            l_oDBConn.CommitTrans()

            l_oDBCom = Nothing
            l_oDBConn.Close()
            l_oDBConn = Nothing
            strSql = Nothing

        Catch e As Exception
            strSql = Nothing
            FreeDbContext(Nothing, l_oDBCom, l_oDBConn, l_lngTransID)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException(" [ 50003 ] " + e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException(" [ 50003 ] " + e.Message)
            End If
        End Try
    End Sub

End Class
