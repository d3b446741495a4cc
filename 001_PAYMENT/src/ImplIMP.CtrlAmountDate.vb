' Runs per-transfer checks during a payment import and writes an XML rejection entry for each
' transfer that fails. m_CtrlMaxAmount compares an amount against a bank ceiling or a default
' ceiling and returns a code. m_CtrlOpDate classifies the execution date against today in the
' database and stores the result in the shared hashtable. m_CtrlII_urlvir copies a transfer's URL
' rows from URLVIR_TMP into URLVIR. Failures in the date and URL checks go through
' m_GenXmlRptRejet into the same reject stream. All queries reuse the caller's ADODB.Command, and
' the WriteStackTrace flag is shared by every error path.
Imports System.Text
Imports OBaseCom.clsSrvCtl
Imports System.Collections.Generic
Imports Sage.Eb.Sync.Data

Partial Public Class ImplIMP
    Inherits BASE

#Region "Membres privés propres au composant "

#End Region

#Region "Fonctions privées"

    ''' <summary>
    ''' Appends one &lt;rej&gt;&lt;item&gt; block to the reject stream, with the reason code, row
    ''' index, transfer id, error text, a class name and the reference, currency, amount and party
    ''' fields read from p_objRs. Any exception is re-raised as a COM exception with code [3003].
    ''' </summary>
    Private Sub m_GenXmlRptRejet(ByVal p_intI As Integer, ByRef p_objRs As ADODB.Recordset, _
                                    ByVal p_strMotif As String, ByVal p_strErrDesc As String, _
                                    ByRef p_hwdRjFile As System.IO.StreamWriter, ByVal p_strVirType As String)

        Dim l_strAmount As String = ""
        Try

            If Not Gen_Rpt Then
                'Si aucune génération n'est paramétrée
                Exit Sub
            End If

            p_hwdRjFile.WriteLine("<rej>")
            ' The row index p_intI is written as attribute r and also decides the class element
            ' below.
            p_hwdRjFile.WriteLine("<item m=""" & p_strMotif.ToString & """ r=""" & p_intI.ToString & """ id=""" & p_objRs("IDTRSVIR").Value.ToString & """>")
            p_hwdRjFile.WriteLine("<err><![CDATA[" & p_strErrDesc.ToString & "]]></err>")
            ' Even indexes such as 0, 2 and 4 get clsRqLstLight, and odd indexes get clsRqLst.
            If p_intI Mod 2 = 0 Then
                p_hwdRjFile.WriteLine("<class>clsRqLstLight</class>")
            Else
                p_hwdRjFile.WriteLine("<class>clsRqLst</class>")
            End If
            ' String.Compare is case-sensitive here, so a type such as "VTS" does not match and
            ' falls to the final branch. These five types take the party name from PAYE and write
            ' it as payee.
            If (String.Compare(p_strVirType, "vts") = 0 Or String.Compare(p_strVirType, "vdom") = 0 Or _
            String.Compare(p_strVirType, "vcom") = 0 Or String.Compare(p_strVirType, "vint") = 0 Or _
            String.Compare(p_strVirType, "op") = 0) Then
                p_hwdRjFile.WriteLine("<ref><![CDATA[")
                ' Every field follows the same rule: an empty value is written as "?" inside the
                ' CDATA section.
                If String.IsNullOrEmpty(p_objRs("REFERENCE").Value.ToString()) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(p_objRs("REFERENCE").Value.ToString())
                End If
                p_hwdRjFile.Write("]]></ref>")
                p_hwdRjFile.WriteLine("<cur><![CDATA[")
                'macro pour insertion de <![CDATA[
                If String.IsNullOrEmpty(p_objRs("CURRENCY_AMOUNT").Value.ToString()) Then
                    p_hwdRjFile.Write("?")
                Else
                    ' The currency text is kept because the amount formatting below uses it. When
                    ' the currency is empty, l_strAmount stays "" and the amount is formatted with
                    ' an empty currency.
                    l_strAmount = p_objRs("CURRENCY_AMOUNT").Value.ToString()
                    p_hwdRjFile.Write(l_strAmount)
                End If
                p_hwdRjFile.Write("]]></cur>")
                p_hwdRjFile.WriteLine("<amount><![CDATA[")
                'macro pour insertion de <![CDATA[
                If String.IsNullOrEmpty(p_objRs("AMOUNT").Value.ToString()) Then
                    p_hwdRjFile.Write("?")
                Else
                    ' The stored amount is converted by AmountToDbl and rounded to three decimals
                    ' before FormatISOAmount applies the currency. For example, 12.3456 becomes
                    ' 12.346 before formatting.
                    p_hwdRjFile.Write(FormatISOAmount(l_strAmount, Math.Round(AmountToDbl(p_objRs("AMOUNT").Value.ToString()), 3)))
                End If
                p_hwdRjFile.Write("]]></amount>")
                p_hwdRjFile.WriteLine("<payee><![CDATA[")
                'macro pour insertion de <![CDATA[
                If String.IsNullOrEmpty(p_objRs("PAYE").Value.ToString()) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(p_objRs("PAYE").Value.ToString())
                End If
                p_hwdRjFile.Write("]]></payee>")
            ElseIf (String.Compare(p_strVirType, "chq") = 0) Then
                p_hwdRjFile.WriteLine("<ref><![CDATA[")
                If String.IsNullOrEmpty(p_objRs("REFERENCE").Value.ToString()) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(p_objRs("REFERENCE").Value.ToString())
                End If
                p_hwdRjFile.Write("]]></ref>")
                p_hwdRjFile.WriteLine("<cur><![CDATA[")
                'macro pour insertion de <![CDATA[
                If String.IsNullOrEmpty(p_objRs("CURRENCY_AMOUNT").Value.ToString()) Then
                    p_hwdRjFile.Write("?")
                Else
                    l_strAmount = p_objRs("CURRENCY_AMOUNT").Value.ToString()
                    p_hwdRjFile.Write(l_strAmount)
                End If
                p_hwdRjFile.Write("]]></cur>")
                p_hwdRjFile.WriteLine("<amount><![CDATA[")
                'macro pour insertion de <![CDATA[
                If String.IsNullOrEmpty(p_objRs("AMOUNT").Value.ToString()) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(FormatISOAmount(l_strAmount, Math.Round(AmountToDbl(p_objRs("AMOUNT").Value.ToString()), 3)))
                End If
                p_hwdRjFile.Write("]]></amount>")
                p_hwdRjFile.WriteLine("<payee><![CDATA[")
                'macro pour insertion de <![CDATA[
                If String.IsNullOrEmpty(p_objRs("BENEF_NAME").Value.ToString()) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(p_objRs("BENEF_NAME").Value.ToString())
                End If
                p_hwdRjFile.Write("]]></payee>")
            Else
                ' Every other type also reads BENEF_NAME, but writes it under a payor element
                ' instead of payee.
                p_hwdRjFile.WriteLine("<ref><![CDATA[")
                If String.IsNullOrEmpty(p_objRs("REFERENCE").Value.ToString()) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(p_objRs("REFERENCE").Value.ToString())
                End If
                p_hwdRjFile.Write("]]></ref>")
                p_hwdRjFile.WriteLine("<cur><![CDATA[")
                'macro pour insertion de <![CDATA[
                If String.IsNullOrEmpty(p_objRs("CURRENCY_AMOUNT").Value.ToString()) Then
                    p_hwdRjFile.Write("?")
                Else
                    l_strAmount = p_objRs("CURRENCY_AMOUNT").Value.ToString()
                    p_hwdRjFile.Write(l_strAmount)
                End If
                p_hwdRjFile.Write("]]></cur>")
                p_hwdRjFile.WriteLine("<amount><![CDATA[")
                'macro pour insertion de <![CDATA[
                If String.IsNullOrEmpty(p_objRs("AMOUNT").Value.ToString()) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(FormatISOAmount(l_strAmount, Math.Round(AmountToDbl(p_objRs("AMOUNT").Value.ToString()), 3)))
                End If
                p_hwdRjFile.Write("]]></amount>")
                p_hwdRjFile.WriteLine("<payor><![CDATA[")
                'macro pour insertion de <![CDATA[
                If String.IsNullOrEmpty(p_objRs("BENEF_NAME").Value.ToString()) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(p_objRs("BENEF_NAME").Value.ToString())
                End If
                p_hwdRjFile.Write("]]></payor>")
            End If
            p_hwdRjFile.WriteLine("</item>")
            p_hwdRjFile.WriteLine("</rej>")
        Catch ex As Exception
            ' The flag is shared by the class, so only the first error raised includes the stack
            ' trace, placed inside an XML comment. Later errors carry the message alone.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3003]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3003]" & ex.Message)
            End If
        End Try
        Exit Sub
    End Sub
    ''' <summary>
    ''' Returns 0 when the default ceiling is zero or negative, or when the amount is within the
    ''' ceiling that applies. Paths with no Return statement end the function with the Integer
    ''' default of 0.
    ''' </summary>
    Private Function m_CtrlMaxAmount(ByVal p_iVxdefaultmaxamount As Integer, ByVal p_strBankEmet As String, _
                                     ByRef p_oCmd As ADODB.Command, ByRef p_strAmount As String) As Integer
        '----- Déclaration et initialisation des variables
        ' Type de retour de la fonction :
        '   0 = pas d'erreur,
        '   1 = erreur le montant est supérieur au montant maximum autorisé pour la banque dans PAYINST
        '   2 = erreur le montant est supérieur au montant maximum autorisé (donnée technique xml)
        '-----------------------------------------------
        Dim l_strSQL As New System.Text.StringBuilder("", 512)
        Dim l_rs As ADODB.Recordset = Nothing
        Dim l_iMaxAmount As Long

        ' A bank-specific ceiling is looked up only when a positive default exists, so a default
        ' of 0 turns the whole check off.
        If p_iVxdefaultmaxamount > 0 Then
            'On contrôle que le montant ne dépasse pas le montant maximum autorisé
            l_strSQL.Append("SELECT PAYINST.MAXAMOUNT, PAYINST.DEBCNTRY, PAYINST.DEBBIC FROM PAYINST, ")
            'Récupération du code pays de J
            l_strSQL.Append("(SELECT SIGN_ENT.CODEPAYS,SIGN_ENT.IDBIC from ENTITE,SIGN_ENT WHERE ENTITE.TYPE_PARTENAIRE = 1 ")
            l_strSQL.Append("AND ENTITE.VPNAME = SIGN_ENT.VPNAME AND ENTITE.VPNAME = '")
            ' Single quotes in the bank name are doubled so that the name stays inside the SQL
            ' string literal.
            l_strSQL.Append(p_strBankEmet.Replace("'", "''"))
            l_strSQL.Append("') TAB")
            ' PAYINST rows match the issuing bank's country or its BIC. Only the first row in
            ' ascending DEBCNTRY, then DEBBIC order is read.
            l_strSQL.Append(" WHERE PAYINST.DEBCNTRY = TAB.CODEPAYS OR PAYINST.DEBBIC = TAB.IDBIC ORDER BY PAYINST.DEBCNTRY ASC, PAYINST.DEBBIC ASC")
            p_oCmd.CommandText = l_strSQL.ToString()
            l_rs = p_oCmd.Execute()
            l_strSQL.Remove(0, l_strSQL.Length)
            If Not l_rs.EOF Then
                ' A missing PAYINST row, or a MAXAMOUNT of 0, means the default ceiling applies
                ' instead.
                l_iMaxAmount = CLng(l_rs("MAXAMOUNT").Value)
            Else
                l_iMaxAmount = 0
            End If
            l_rs.Close()
            l_rs = Nothing
            ' Example with a default of 1000: if PAYINST gives 500, an amount of "600" returns 1.
            ' With no PAYINST row, "1500" returns 2 and "800" returns 0. CLng raises an error for
            ' amount text that is not numeric.
            If l_iMaxAmount > 0 Then
                If CLng(p_strAmount) > l_iMaxAmount Then
                    'rejeter ce virement 
                    Return 1
                End If
            Else
                If CLng(p_strAmount) > p_iVxdefaultmaxamount Then
                    'rejeter ce virement
                    Return 2
                End If
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Fonction spécifique à l'IMP
    ''' Retourne false si ok, true si l'opération est rejetée
    ''' </summary>
    Private Function m_CtrlOpDate(ByVal p_strVal As String, ByRef p_oCmd As ADODB.Command, _
                                ByRef p_hashVal As Hashtable, ByVal p_i As Integer, _
                                ByRef p_hwdRjFile As System.IO.StreamWriter, _
                                ByVal p_strType As String) As Boolean
        Dim l_rs As ADODB.Recordset = Nothing
        Dim l_strSQL As New StringBuilder("", 512)
        Dim l_dateOp As New StringBuilder("", 50)
        Dim l_strDateSysdate As String
        ' Starts as True, which means rejected. Every rejection path returns it unchanged, and
        ' only the success path at the end sets it to False.
        Dim l_ctrlDateJ_L As Boolean = True
        Dim l_intPart As Integer

        'Contrôles sur la date d'éxécution 
        'Retour du paramétrage de la date d'exécution trop différée, on passe donc en J si la date d'éxécution est différée
        If Not m_blnCtrlDateExec Then
            'Remplacement de la date par la date systeme et passage en J
            Return False
        End If
        'Contrôle de la date
        If p_strVal Is Nothing OrElse p_strVal.Length < 10 OrElse _
           Not Integer.TryParse(p_strVal.Substring(6, 4), l_intPart) OrElse _
           Not Integer.TryParse(p_strVal.Substring(0, 2), l_intPart) OrElse _
           Not Integer.TryParse(p_strVal.Substring(3, 2), l_intPart) Then
            ' Only the digits are checked here. A value shorter than ten characters is
            ' rejected, and out-of-range parts are left to the database, where a failing
            ' query is rejected by the catch below.
            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", "", p_hwdRjFile, p_strType)
            ' The rejection has already been written to the report, so the caller only needs the
            ' True result.
            Return l_ctrlDateJ_L
        End If
        'Récupération de la date correspondante dans la table de conversion
        l_dateOp.Append("{ts '")
        ' Characters 6–9 become the year, 0–1 the month and 3–4 the day. The input is therefore
        ' read as month, day and year, with separators at positions 2 and 5, and turned into an
        ' ODBC {ts} escape at midnight.
        l_dateOp.Append(p_strVal.Substring(6, 4))
        l_dateOp.Append("-")
        l_dateOp.Append(p_strVal.Substring(0, 2))
        l_dateOp.Append("-")
        l_dateOp.Append(p_strVal.Substring(3, 2))
        l_dateOp.Append(" 00:00:00'}")
        ' Dsn_FiType chooses a date-only "today" expression for the database dialect. Type 2
        ' truncates sysdate, type 3 uses CURRENT_DATE, and any other value strips the time by
        ' flooring getdate() as a float.
        If Dsn_FiType = 2 Then
            l_strDateSysdate = " trunc(sysdate) "
        ElseIf Dsn_FiType = 3 Then
            l_strDateSysdate = " CURRENT_DATE "
        Else
            l_strDateSysdate = " CAST(FLOOR(CAST( getdate() AS float)) AS datetime) "
        End If
        ' The CASE returns 1 when the date is today, 2 when it is later, and 0 when it is earlier.
        ' The comparison is done by the database, so today's date comes from the server clock.
        l_strSQL.Append("SELECT CASE WHEN ")
        l_strSQL.Append(l_dateOp.ToString)
        l_strSQL.Append(" = ")
        l_strSQL.Append(l_strDateSysdate)
        l_strSQL.Append(" THEN 1 ")
        l_strSQL.Append("WHEN ")
        l_strSQL.Append(l_dateOp.ToString)
        l_strSQL.Append("> ")
        l_strSQL.Append(l_strDateSysdate)
        l_strSQL.Append(" THEN 2 ")
        l_strSQL.Append("ELSE 0 END AS VIR_MODE")
        ' Dialect 2 needs a FROM clause even for a constant SELECT, so the one-row DUAL table is
        ' added.
        If Dsn_FiType = 2 Then
            l_strSQL.Append(" FROM DUAL")
        End If
        Try
            p_oCmd.CommandText = l_strSQL.ToString()
            l_rs = p_oCmd.Execute()
            l_strSQL.Remove(0, l_strSQL.Length)
        Catch ex As Exception
            l_rs = Nothing
            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, _
                                    p_hwdRjFile, p_strType)
            Return l_ctrlDateJ_L
        End Try
        ' The mode is written into the caller's hashtable as the text "1" or "2", so the
        ' transfer's values carry whether it executes today or later.
        If CInt(l_rs("VIR_MODE").Value) = 1 Then
            p_hashVal("VIR_MODE") = "1"
        ElseIf CInt(l_rs("VIR_MODE").Value) = 2 Then
            p_hashVal("VIR_MODE") = "2"
        Else
            l_rs.Close()
            l_rs = Nothing
            ' A date before today is rejected with its own reason code, and VIR_MODE is left
            ' unset.
            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_OPDATE_INF_DATE_J", "", p_hwdRjFile, p_strType)
            Return l_ctrlDateJ_L
        End If
        l_rs.Close()
        l_rs = Nothing
        l_ctrlDateJ_L = False
        Return l_ctrlDateJ_L
    End Function

    ''' <summary>
    ''' Copies every URLVIR_TMP row for the transfer id held in the hashtable into URLVIR, under the
    ''' new id p_lngIdTrsVir. Any failure reports a rejection and sets p_blnSuccess to False. The
    ''' method never sets it to True, so the caller must initialise it.
    ''' </summary>
    Private Sub m_CtrlII_urlvir(ByRef p_oCmd As ADODB.Command, ByRef p_hashVal As Hashtable, _
                            ByVal p_strVirType As String, ByVal p_lngIdTrsVir As Long, _
                             ByRef p_hwdRjFile As System.IO.StreamWriter, ByRef p_blnSuccess As Boolean, ByVal p_i As Integer)
        Dim l_rs As ADODB.Recordset = Nothing
        Dim l_strSQL As New System.Text.StringBuilder("", 4096)
        Dim tabSql() As String, i As Integer
        Dim l_lngIdTmp As Long

        Try
            ' The id must parse as a Long before it is placed in the SQL. Note that the original
            ' text is appended to the query, not the parsed value.
            If Not Long.TryParse(p_hashVal("IDTRSVIR").ToString, l_lngIdTmp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", "", p_hwdRjFile, p_strVirType)
                p_blnSuccess = False
                Exit Sub
            End If
            l_strSQL.Append("SELECT * FROM URLVIR_TMP WHERE IDTRSVIR = ")
            l_strSQL.Append(p_hashVal("IDTRSVIR").ToString)
            Try
                p_oCmd.CommandText = l_strSQL.ToString()
                l_rs = p_oCmd.Execute()
                l_strSQL.Remove(0, l_strSQL.Length)
            Catch ex As Exception
                l_rs = Nothing
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", "", p_hwdRjFile, p_strVirType)
                p_blnSuccess = False
                Exit Sub
            End Try

            i = 0
            ' All INSERT statements are built first and run only after the recordset is closed, so
            ' the shared command is not reused while the read is still open. Text values have
            ' single quotes doubled.
            While Not l_rs.EOF
                ReDim Preserve tabSql(i)
                l_strSQL.Append("INSERT INTO URLVIR (IDTRSVIR,VPNAME,URLBASE,URLFILE) VALUES (")
                l_strSQL.Append(p_lngIdTrsVir)
                l_strSQL.Append(",'")
                l_strSQL.Append(l_rs("VPNAME").Value.ToString().Replace("'", "''"))
                l_strSQL.Append("','")
                l_strSQL.Append(l_rs("URLBASE").Value.ToString().Replace("'", "''"))
                l_strSQL.Append("','")
                l_strSQL.Append(l_rs("URLFILE").Value.ToString().Replace("'", "''"))
                l_strSQL.Append("')")
                tabSql(i) = l_strSQL.ToString()
                l_strSQL.Remove(0, l_strSQL.Length)
                i = i + 1
                l_rs.MoveNext()
            End While
            l_rs.Close()
            l_rs = Nothing

            ' The array stays Nothing when the temp table has no rows for this id, and then
            ' nothing is inserted.
            If Not tabSql Is Nothing Then
                For i = 0 To tabSql.Length - 1
                    Try
                        p_oCmd.CommandText = tabSql(i)
                        p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    Catch ex As Exception
                        ' When an insert fails, the loop stops, but inserts already executed are
                        ' not undone here.
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", "", p_hwdRjFile, p_strVirType)
                        p_blnSuccess = False
                        Exit Sub
                    End Try
                Next
            End If

        Catch ex As Exception
            ' Unexpected errors release the open recordset before raising code [3060], with the
            ' same stack-trace rule as the report writer.
            FreeDbContext(l_rs, Nothing, Nothing, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3060]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3060]" & ex.Message)
            End If
        Finally
            ' Runs on every exit path, including the early Exit Sub returns, and releases the
            ' statement array and the builder.
            If Not tabSql Is Nothing Then
                Array.Clear(tabSql, 0, tabSql.Length)
                tabSql = Nothing
            End If

            l_strSQL = Nothing
        End Try
    End Sub

#End Region

End Class
