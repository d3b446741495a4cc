Imports System.Text
Imports ADODB
Imports COMMONPAY
Partial Public Class ImplORDERPAY
    Inherits BASE

    ''' <summary>
    ''' Creation d'une regle par défaut de type 2 : ORIGINATOR BENEFICIARY FROM
    ''' </summary>
    ''' <param name="p_oCmd"></param>
    ''' <param name="p_objValues"></param>
    ''' <param name="p_lngIdCat"></param>
    ''' <remarks></remarks>
    Private Sub m_insertDefRuleType2(ByRef p_oCmd As ADODB.Command, _
        ByRef p_objValues As REQUESTDATA, _
        ByVal p_lngIdCat As Long)
        ' Writes type 2 default rules for category p_lngIdCat as the cross product of the
        ' semicolon-separated "applicant" and "country" values, with each country stored in the
        ' BKPAYEE column. For applicant "A;B" and country "FR;DE" the loops run four times and
        ' send eight statements. Every statement goes through the caller's command, so it shares
        ' the caller's connection and any transaction open on it.
        Dim l_strSQLQuery As StringBuilder = New StringBuilder("", 512)
        Dim l_strApplicant() As String
        Dim l_strBeneficiary() As String
        Dim i As Integer
        Dim k As Integer
        Try
            ' Splitting an empty value yields one empty string, so an empty applicant or country
            ' still produces one rule with an empty column rather than none. A trailing semicolon
            ' likewise adds an empty entry.
            l_strApplicant = p_objValues.Item("applicant").ToString.Split(";")
            l_strBeneficiary = p_objValues.Item("country").ToString.Split(";")
            '
            For i = 0 To l_strApplicant.GetLength(0) - 1
                For k = 0 To l_strBeneficiary.GetLength(0) - 1
                    '-- Suppression de la regle existante
                    l_strSQLQuery.Append("delete from ORDERPAYDEF WHERE ")
                    ' The matching row (same category, applicant, payee and type) is deleted
                    ' before the insert, which keeps one row per combination. Resubmitting the
                    ' same values therefore replaces a rule instead of duplicating it.
                    l_strSQLQuery.Append("IDCAT = ")
                    l_strSQLQuery.Append(p_lngIdCat.ToString)
                    l_strSQLQuery.Append(" AND ")
                    l_strSQLQuery.Append("APPLICANT = N'")
                    ' Single quotes are doubled so a value such as O'Neil stays inside the N'...'
                    ' literal, and the N prefix keeps the text as Unicode.
                    l_strSQLQuery.Append(l_strApplicant(i).Replace("'", "''"))
                    l_strSQLQuery.Append("' AND ")
                    l_strSQLQuery.Append("BKPAYEE = N'")
                    l_strSQLQuery.Append(l_strBeneficiary(k).Replace("'", "''"))
                    l_strSQLQuery.Append("' AND TYPE = 2")
                    p_oCmd.CommandText = l_strSQLQuery.ToString
                    ' The buffer has to be emptied here because the INSERT is built in the same
                    ' buffer; without this the INSERT text would be appended to the DELETE text.
                    l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
                    '
                    p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                    '
                    l_strSQLQuery.Append("INSERT INTO ORDERPAYDEF (IDCAT,APPLICANT,BKPAYEE,IDCATCORRESP,TYPE) values (")
                    l_strSQLQuery.Append(p_lngIdCat.ToString)
                    l_strSQLQuery.Append(",N'")
                    l_strSQLQuery.Append(l_strApplicant(i).Replace("'", "''"))
                    l_strSQLQuery.Append("',N'")
                    l_strSQLQuery.Append(l_strBeneficiary(k).Replace("'", "''"))
                    l_strSQLQuery.Append("',")
                    ' cattrans is the category written to IDCATCORRESP. A non-numeric value makes
                    ' CLng throw on the first pair, after that pair's delete has already run, and
                    ' the error surfaces as [16006].
                    l_strSQLQuery.Append(CLng(p_objValues.Item("cattrans").ToString).ToString)
                    l_strSQLQuery.Append(",2)")
                    p_oCmd.CommandText = l_strSQLQuery.ToString
                    l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
                    p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                Next k
            Next i
            l_strSQLQuery = Nothing
            '
        Catch Ex As Exception
            l_strSQLQuery = Nothing
            ' WriteStackTrace lets only the first raise in a chain carry the stack trace, wrapped
            ' in an HTML comment after the message. Once the flag is set, later raises send only
            ' the numbered code and the message.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16006]" & Ex.Message & "<!--" & Ex.StackTrace & "-->")
            Else
                RaiseComException("[16006]" & Ex.Message)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Creation d'une regle par defaut de type 3 : ORIGINATOR CCY BENEFICIARY FROM
    ''' </summary>
    ''' <param name="p_oCmd"></param>
    ''' <param name="p_objValues"></param>
    ''' <param name="p_lngIdCat"></param>
    ''' <remarks></remarks>
    Private Sub m_insertDefRuleType3(ByRef p_oCmd As ADODB.Command, _
    ByRef p_objValues As REQUESTDATA, _
    ByVal p_lngIdCat As Long)
        ' Uses the same delete-then-insert pattern as type 2, with currency added as a third
        ' dimension. The number of rules is applicants × currencies × countries: "A", "EUR;USD"
        ' and "FR;DE" give four rules and eight statements. The loop order decides only the order
        ' in which the statements run.
        Dim l_strSQLQuery As StringBuilder = New StringBuilder("", 512)
        Dim l_strApplicant() As String
        Dim l_strBeneficiary() As String
        Dim l_strCur() As String
        Dim i As Integer
        Dim k As Integer
        Dim m As Integer
        Try
            l_strApplicant = p_objValues.Item("applicant").ToString.Split(";")
            l_strCur = p_objValues.Item("currency").ToString.Split(";")
            l_strBeneficiary = p_objValues.Item("country").ToString.Split(";")
            '
            For i = 0 To l_strApplicant.GetLength(0) - 1
                For k = 0 To l_strCur.GetLength(0) - 1
                    For m = 0 To l_strBeneficiary.GetLength(0) - 1
                        '-- Suppression de la regle existante
                        l_strSQLQuery.Append("delete from ORDERPAYDEF WHERE ")
                        l_strSQLQuery.Append("IDCAT = ")
                        l_strSQLQuery.Append(p_lngIdCat.ToString)
                        l_strSQLQuery.Append(" AND ")
                        l_strSQLQuery.Append("APPLICANT = N'")
                        l_strSQLQuery.Append(l_strApplicant(i).Replace("'", "''"))
                        l_strSQLQuery.Append("' AND ")
                        ' CURRENCY is part of the delete key, so a type 3 rule for one currency
                        ' never removes the same applicant and payee under another currency.
                        l_strSQLQuery.Append("CURRENCY = N'")
                        l_strSQLQuery.Append(l_strCur(k).Replace("'", "''"))
                        l_strSQLQuery.Append("' AND ")
                        l_strSQLQuery.Append("BKPAYEE = N'")
                        l_strSQLQuery.Append(l_strBeneficiary(m).Replace("'", "''"))
                        l_strSQLQuery.Append("' AND TYPE = 3")
                        p_oCmd.CommandText = l_strSQLQuery.ToString
                        l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
                        '
                        p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                        '
                        l_strSQLQuery.Append("INSERT INTO ORDERPAYDEF (IDCAT,APPLICANT,CURRENCY,BKPAYEE,IDCATCORRESP,TYPE) values (")
                        l_strSQLQuery.Append(p_lngIdCat.ToString)
                        l_strSQLQuery.Append(",N'")
                        l_strSQLQuery.Append(l_strApplicant(i).Replace("'", "''"))
                        l_strSQLQuery.Append("',N'")
                        l_strSQLQuery.Append(l_strCur(k).Replace("'", "''"))
                        l_strSQLQuery.Append("',N'")
                        l_strSQLQuery.Append(l_strBeneficiary(m).Replace("'", "''"))
                        l_strSQLQuery.Append("',")
                        ' CLng is evaluated again for every combination, so a bad cattrans fails
                        ' on the first insert, after the first combination's delete has already
                        ' run.
                        l_strSQLQuery.Append(CLng(p_objValues.Item("cattrans").ToString).ToString)
                        l_strSQLQuery.Append(",3)")
                        p_oCmd.CommandText = l_strSQLQuery.ToString
                        l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
                        p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                    Next m
                Next k
            Next i
            l_strSQLQuery = Nothing
            '
        Catch Ex As Exception
            l_strSQLQuery = Nothing
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16007]" & Ex.Message & "<!--" & Ex.StackTrace & "-->")
            Else
                RaiseComException("[16007]" & Ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creation d'une regle par defaut de type 4 : ORIGINATOR FROM 
    ''' </summary>
    ''' <param name="p_oCmd"></param>
    ''' <param name="p_objValues"></param>
    ''' <param name="p_lngIdCat"></param>
    ''' <remarks></remarks>
    Private Sub m_insertDefRuleType4(ByRef p_oCmd As ADODB.Command, _
        ByRef p_objValues As REQUESTDATA, _
        ByVal p_lngIdCat As Long)
        ' Only the applicant varies here: one delete and one insert per semicolon-separated
        ' applicant, with no payee or currency columns. A type 4 rule therefore matches on
        ' applicant alone within the category.
        Dim l_strSQLQuery As StringBuilder = New StringBuilder("", 512)
        Dim l_strApplicant() As String
        Dim i As Integer
        Try
            l_strApplicant = p_objValues.Item("applicant").ToString.Split(";")
            '
            For i = 0 To l_strApplicant.GetLength(0) - 1
                '-- Suppression de la regle existante
                l_strSQLQuery.Append("delete from ORDERPAYDEF WHERE ")
                l_strSQLQuery.Append("IDCAT = ")
                l_strSQLQuery.Append(p_lngIdCat.ToString)
                l_strSQLQuery.Append(" AND ")
                l_strSQLQuery.Append("APPLICANT = N'")
                l_strSQLQuery.Append(l_strApplicant(i).Replace("'", "''"))
                ' The delete key names only category, applicant and type, so any type 4 row for
                ' that applicant in the category is replaced, whatever its other columns hold.
                l_strSQLQuery.Append("' AND TYPE = 4")
                p_oCmd.CommandText = l_strSQLQuery.ToString
                l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
                '
                p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                '
                l_strSQLQuery.Append("INSERT INTO ORDERPAYDEF (IDCAT,APPLICANT,IDCATCORRESP,TYPE) values (")
                l_strSQLQuery.Append(p_lngIdCat.ToString)
                l_strSQLQuery.Append(",N'")
                l_strSQLQuery.Append(l_strApplicant(i).Replace("'", "''"))
                l_strSQLQuery.Append("',")
                l_strSQLQuery.Append(CLng(p_objValues.Item("cattrans").ToString).ToString)
                l_strSQLQuery.Append(",4)")
                p_oCmd.CommandText = l_strSQLQuery.ToString
                l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
                p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
            Next i
            l_strSQLQuery = Nothing
            '
        Catch Ex As Exception
            l_strSQLQuery = Nothing
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16008]" & Ex.Message & "<!--" & Ex.StackTrace & "-->")
            Else
                RaiseComException("[16008]" & Ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Récupération de l'identifiant de la catégorie
    ''' </summary>
    ''' <param name="p_oCmd"></param>
    ''' <param name="p_strLibCat"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function m_GetIdCat( _
        ByRef p_oCmd As ADODB.Command, _
        ByVal p_strLibCat As String) As Long
        '
        Dim l_strSQLQuery As StringBuilder = New StringBuilder("", 256)
        ' Looks up the category id by its label within the current entity, matching Entity_Name
        ' against VPNAME, and uses the caller's command. Only the first row is read. When no row
        ' matches the function returns 0, and callers go on with that 0 rather than stopping.
        Dim l_lngIdCat As Long = 0
        Dim l_oRs As ADODB.Recordset = Nothing
        '
        m_GetIdCat = 0
        '
        Try
            l_strSQLQuery.Append("select IDCAT from CAT_TRANS_PAY where VPNAME = '")
            l_strSQLQuery.Append(Entity_Name)
            l_strSQLQuery.Append("'")
            l_strSQLQuery.Append(" AND LIBELLE = N'")
            '21 09 07
            l_strSQLQuery.Append(p_strLibCat.Replace("'", "''"))
            l_strSQLQuery.Append("'")
            '
            p_oCmd.CommandText = l_strSQLQuery.ToString
            ' Executing here replaces CommandText on the shared command, so each caller sets its
            ' own text again before its next statement.
            l_oRs = p_oCmd.Execute()
            '
            If Not l_oRs.EOF Then
                l_lngIdCat = l_oRs.Fields.Item("IDCAT").Value
            End If
            '
            l_strSQLQuery = Nothing
            ' The recordset is handed to FreeDbContext on both the normal and the error path.
            ' Nothing is passed for the command and the connection, since those belong to the
            ' caller.
            FreeDbContext(l_oRs, Nothing, Nothing, 0)
            '
            m_GetIdCat = l_lngIdCat
            '
        Catch Ex As Exception
            l_strSQLQuery = Nothing
            FreeDbContext(l_oRs, Nothing, Nothing, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16009]" & Ex.Message & "<!--" & Ex.StackTrace & "-->")
            Else
                RaiseComException("[16009]" & Ex.Message)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Creation d'une regle par defaut
    ''' </summary>
    ''' <param name="p_objValues"></param>
    ''' <param name="p_strDefType"></param>
    ''' <remarks></remarks>
    Public Sub ImplCreaDefRule(ByRef p_objValues As REQUESTDATA, p_strDefType As String)
        ' Opens its own client-cursor connection, starts a transaction, resolves the category id
        ' from "libcat" and dispatches on p_strDefType to the matching insert routine. All of this
        ' runs through one command, so every delete and insert shares that connection and
        ' transaction. Only "1" to "4" write anything; any other string still commits an empty
        ' transaction. The lookup runs before dispatch, so an unknown label passes IDCAT 0 to the
        ' insert routine.
        Dim l_oCn As New Connection
        Dim l_oCmd As New Command
        Dim l_lngIdCat As Long = 0
        ' BeginTrans returns the transaction nesting level. The value stays 0 until the
        ' transaction starts, so a failure before BeginTrans hands 0 to FreeDbContext.
        Dim l_lngTResult As Integer = 0
        '
        Try
            InitCommand(l_oCmd, True)
            '
            l_oCn.CursorLocation = CursorLocationEnum.adUseClient
            l_oCn.Open(Dsn_Fi)
            InitConnection(l_oCn)
            l_oCmd.ActiveConnection = l_oCn
            '
            l_lngTResult = l_oCn.BeginTrans()
            '
            '-- Récupération de l'identifiant de la catégorie
            l_lngIdCat = m_GetIdCat(l_oCmd, p_objValues.Item("libcat").ToString)
            '
            If String.Compare(p_strDefType, "1") = 0 Then
                m_insertDefRuleType1(l_oCmd, p_objValues, l_lngIdCat)
            ElseIf String.Compare(p_strDefType, "2") = 0 Then
                m_insertDefRuleType2(l_oCmd, p_objValues, l_lngIdCat)
            ElseIf String.Compare(p_strDefType, "3") = 0 Then
                m_insertDefRuleType3(l_oCmd, p_objValues, l_lngIdCat)
            ElseIf String.Compare(p_strDefType, "4") = 0 Then
                m_insertDefRuleType4(l_oCmd, p_objValues, l_lngIdCat)
            End If
            '
            l_oCn.CommitTrans()
            ' The commit happens only after every combination has been written, so all rules of
            ' one request are committed together.
            l_oCmd = Nothing
            l_oCn.Close()
            l_oCn = Nothing
            '
        Catch Ex As Exception
            ' Failures raised by m_GetIdCat or the insert routines also land here. l_lngTResult
            ' tells FreeDbContext whether a transaction was begun on l_oCn.
            FreeDbContext(Nothing, l_oCmd, l_oCn, l_lngTResult)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16004]" & Ex.Message & "<!--" & Ex.StackTrace & "-->")
            Else
                RaiseComException("[16004]" & Ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Modification des flags de validité sur une regle par defaut
    ''' </summary>
    ''' <param name="p_objValues"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ImplMdfValDefRule(ByRef p_objValues As REQUESTDATA, p_lngIdDef As Long) As Boolean
        ' Builds an UPDATE for rule p_lngIdDef from the request keys, each named "COLUMN (s)" or
        ' "COLUMN (i)". (s) values become quote-doubled N'...' strings, (i) values go through
        ' CLng, and keys with any other suffix are skipped. No transaction is begun, so 0 goes to
        ' FreeDbContext on failure. Errors are raised as [16003], not returned as False.
        Dim l_oCn As New ADODB.Connection
        Dim l_oCmd As New ADODB.Command
        Dim l_oEnum As System.Collections.IEnumerator
        Dim l_strKeyValue() As String
        Dim l_strQuery As StringBuilder = New StringBuilder("", 512)
        '
        ImplMdfValDefRule = False
        Try
            InitCommand(l_oCmd, True)
            '
            l_oCn.CursorLocation = CursorLocationEnum.adUseClient
            l_oCn.Open(Dsn_Fi)
            InitConnection(l_oCn)
            l_oCmd.ActiveConnection = l_oCn
            '
            '-- Génération de la requete SQL
            l_strQuery.Append("UPDATE ORDERPAYDEF SET ")
            ' The enumeration order decides only the order of the assignments after SET.
            l_oEnum = p_objValues.Keys.GetEnumerator
            While l_oEnum.MoveNext
                ' A key without a space has no element 1, so the comparison below throws and the
                ' call ends in [16003].
                l_strKeyValue = l_oEnum.Current.ToString.Split(" ")
                If String.Compare(l_strKeyValue(1), "(s)") = 0 Then
                    ' A comma is added only once something follows "SET ", so the first assignment
                    ' gets none. Keys "VALID (i)"=1 and "NAME (s)"="x" give SET VALID=1,NAME=N'x'.
                    If Not l_strQuery.ToString.EndsWith("SET ") Then l_strQuery.Append(",")
                    l_strQuery.Append(l_strKeyValue(0))
                    l_strQuery.Append("=N'")
                    '-- 21 09 07
                    l_strQuery.Append(p_objValues.Item(l_oEnum.Current).ToString.Replace("'", "''"))
                    l_strQuery.Append("'")
                ElseIf String.Compare(l_strKeyValue(1), "(i)") = 0 Then
                    If Not l_strQuery.ToString.EndsWith("SET ") Then l_strQuery.Append(",")
                    l_strQuery.Append(l_strKeyValue(0))
                    l_strQuery.Append("=")
                    ' CLng rejects non-numeric text with an exception, and its result is written
                    ' without quotes.
                    l_strQuery.Append(CLng(p_objValues.Item(l_oEnum.Current).ToString).ToString)
                End If
            End While
            ' The WHERE clause targets a single rule by IDDEF, so at most that row is changed.
            l_strQuery.Append(" WHERE IDDEF = ")
            l_strQuery.Append(p_lngIdDef.ToString)
            '
            l_oCmd.CommandText = l_strQuery.ToString
            l_oCmd.Execute()
            l_oCmd.CommandText = l_strQuery.ToString
            l_oCmd.Execute()
            l_oCmd = Nothing
            l_oCn.Close()
            l_oCn = Nothing
            l_strQuery = Nothing
            '
            ImplMdfValDefRule = True
        Catch Ex As Exception
            l_strQuery = Nothing
            FreeDbContext(Nothing, l_oCmd, l_oCn, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16003]" & Ex.Message & "<!--" & Ex.StackTrace & "-->")
            Else
                RaiseComException("[16003]" & Ex.Message)
            End If
        End Try
    End Function
  
    ''' <summary>
    ''' Suppression des regles par defaut
    ''' </summary>
    ''' <param name="p_objValues"></param>
    ''' <remarks></remarks>
    Public Sub ImplDelDefRule(ByRef p_objValues As REQUESTDATA)
        ' Deletes default rules of type "trule" in the category named by "libcat". It removes
        ' either all rules chosen by a server-built query or an explicit list of ids taken from
        ' l_tabValues. In both branches, rows whose APPLICANT has an ORDERPAYACCESS entry for the
        ' same category are kept. goAsyncMode runs before BeginTrans, so only the deletes belong
        ' to the transaction.
        Dim l_strSQLQuery As StringBuilder = New StringBuilder("", 1024)
        Dim l_strNbRef As String = ""
        Dim l_strNbRefRmv As String = ""
        Dim l_strAll As String = ""
        Dim l_strNbRefRq As String = ""
        ' Holds comma-separated IDDEF values. In the ALL branch it serves as an exclusion list; in
        ' the other branch it is the current batch of ids to delete.
        Dim l_strNbRefUpd As StringBuilder = New StringBuilder("", 2048)
        Dim l_tabValues() As String = Nothing
        Dim l_oCn As New Connection
        Dim l_oCmd As New Command
        Dim i As Integer
        Dim l_idx As Integer
        Dim l_lngIdCat As Long
        Dim l_lngTResult As Integer = 0

        Try

            InitCommand(l_oCmd, True)
            '
            l_oCn.CursorLocation = CursorLocationEnum.adUseClient
            l_oCn.Open(Dsn_Fi)
            InitConnection(l_oCn)
            l_oCmd.ActiveConnection = l_oCn
            '
            '-- Récupération de l'identifiant de la catégorie
            l_lngIdCat = m_GetIdCat(l_oCmd, p_objValues.Item("libcat").ToString)
            '
            '-- Traitement Asynchronisme
            If Not p_objValues.Item("NB_REF") Is Nothing Then
                ' Each NB_REF key is optional, and a missing key leaves its variable empty.
                l_strNbRef = p_objValues.Item("NB_REF").ToString
            End If

            If Not p_objValues.Item("NB_REF_RMV") Is Nothing Then
                l_strNbRefRmv = p_objValues.Item("NB_REF_RMV").ToString
            End If

            If Not p_objValues.Item("NB_REF_ALL") Is Nothing Then
                l_strAll = p_objValues.Item("NB_REF_ALL").ToString
            End If

            If Not p_objValues.Item("NB_REF_RQ") Is Nothing Then
                ' The posted query text only signals that a selection query is in use. When it
                ' decodes to anything non-empty, it is replaced by a query selecting every IDDEF
                ' of this category, so the client's text is never executed.
                l_strNbRefRq = Base64ToTxt(p_objValues.Item("NB_REF_RQ").ToString)
                'La requete de selection est reconstruite cote serveur pour la categorie
                If Not String.IsNullOrEmpty(l_strNbRefRq) Then l_strNbRefRq = "select ORDERPAYDEF.IDDEF from ORDERPAYDEF where ORDERPAYDEF.IDCAT = " & l_lngIdCat.ToString
            End If

            '
            goAsyncMode(l_strAll, l_strNbRefRq, l_strNbRefRmv, l_strNbRef, l_strNbRefUpd, l_tabValues, l_oCmd, "ORDERPAYDEF", "ORDERPAYDEF.IDDEF", "", False)
            '
            l_lngTResult = l_oCn.BeginTrans()
            ' This branch reads l_strNbRefUpd and l_tabValues as goAsyncMode left them. The "ALL"
            ' marker selects bulk deletion by query; any other value deletes the ids listed in
            ' l_tabValues.
            If (String.Compare(l_strAll, "ALL") = 0) Then
                ' With ALL but no selection query, nothing is deleted, although the transaction is
                ' still committed.
                If Not String.IsNullOrEmpty(l_strNbRefRq) Then
                    '-- Suppression alldependant des regles existantes
                    l_strSQLQuery.Append("DELETE FROM ORDERPAYDEF ")
                    l_strSQLQuery.Append(" WHERE ORDERPAYDEF.IDDEF in (")
                    l_strSQLQuery.Append(l_strNbRefRq)
                    l_strSQLQuery.Append(") AND ORDERPAYDEF.TYPE = ")
                    ' trule must convert with CLng. It limits the delete to one rule type, so
                    ' rules of other types in the category remain.
                    l_strSQLQuery.Append(CLng(p_objValues.Item("trule").ToString).ToString)
                    l_strSQLQuery.Append(" AND ORDERPAYDEF.IDCAT = ")
                    l_strSQLQuery.Append(l_lngIdCat)
                    ' Ids already held in l_strNbRefUpd are excluded from the bulk delete.
                    If l_strNbRefUpd.Length <> 0 Then
                        l_strSQLQuery.Append(" and ORDERPAYDEF.IDDEF not in (")
                        l_strSQLQuery.Append(l_strNbRefUpd.ToString)
                        l_strSQLQuery.Append(")")
                    End If
                    ' Applicants that appear as VPNAME in ORDERPAYACCESS for this category keep
                    ' their rules.
                    l_strSQLQuery.Append(" AND ORDERPAYDEF.APPLICANT NOT IN (SELECT ORDERPAYACCESS.VPNAME FROM ORDERPAYACCESS WHERE ORDERPAYACCESS.IDCAT=")
                    l_strSQLQuery.Append(l_lngIdCat)
                    l_strSQLQuery.Append(")")
                    '
                    l_oCmd.CommandText = l_strSQLQuery.ToString
                    l_oCmd.Execute()
                    '
                End If
            Else
                ' Index 0 of l_tabValues is skipped, and each later entry holds an id after its
                ' first '=', so "x=42" yields 42. An entry with no '=' gives IndexOf -1, so the
                ' whole entry is taken. With a single element the loop does not run. The array
                ' starts as Nothing, so this branch depends on goAsyncMode setting it.
                For i = 1 To l_tabValues.GetLength(0) - 1
                    '-- On recupere l'identifiant
                    l_idx = l_tabValues(i).IndexOf("="c)
                    ' Any ids already in l_strNbRefUpd from goAsyncMode join the first batch.
                    If l_strNbRefUpd.Length = 0 Then
                        l_strNbRefUpd.Append(l_tabValues(i).Substring(l_idx + 1, l_tabValues(i).Length - 1 - l_idx))
                    Else
                        l_strNbRefUpd.Append(",")
                        l_strNbRefUpd.Append(l_tabValues(i).Substring(l_idx + 1, l_tabValues(i).Length - 1 - l_idx))
                    End If

                    ' Ids are sent in batches: a DELETE goes out once the list passes 2500
                    ' characters or at the last entry, which keeps each IN list bounded. For
                    ' entries "a=5" and "a=9" after index 0, the list reaches "5,9" at the last
                    ' index and one DELETE ... IN (5,9) is sent.
                    If l_strNbRefUpd.Length > 2500 OrElse i = l_tabValues.GetLength(0) - 1 Then
                        l_strSQLQuery.Append(" DELETE FROM ORDERPAYDEF WHERE ORDERPAYDEF.IDDEF in (")
                        l_strSQLQuery.Append(l_strNbRefUpd.ToString)
                        l_strSQLQuery.Append(") ")
                        '-- Suppression dependant des regles existantes
                        l_strSQLQuery.Append(" AND ORDERPAYDEF.TYPE = ")
                        l_strSQLQuery.Append(CLng(p_objValues.Item("trule").ToString).ToString)
                        l_strSQLQuery.Append(" AND ORDERPAYDEF.IDCAT = ")
                        l_strSQLQuery.Append(l_lngIdCat)
                        l_strSQLQuery.Append(" AND ORDERPAYDEF.APPLICANT NOT IN (SELECT ORDERPAYACCESS.VPNAME FROM ORDERPAYACCESS WHERE ORDERPAYACCESS.IDCAT=")
                        l_strSQLQuery.Append(l_lngIdCat)
                        l_strSQLQuery.Append(")")
                        '
                        l_oCmd.CommandText = l_strSQLQuery.ToString
                        l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
                        l_oCmd.Execute()
                        ' Emptying the id list starts the next batch from nothing; without it, ids
                        ' already deleted would be sent again.
                        l_strNbRefUpd.Remove(0, l_strNbRefUpd.Length)
                    End If
                Next i
            End If
            ' All batches share one transaction and are committed together here.
            l_oCn.CommitTrans()
            l_oCmd = Nothing
            l_oCn.Close()
            l_oCn = Nothing
            l_strSQLQuery = Nothing
            l_strNbRefUpd = Nothing
        Catch Ex As Exception
            l_strSQLQuery = Nothing
            l_strNbRefUpd = Nothing
            FreeDbContext(Nothing, l_oCmd, l_oCn, l_lngTResult)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16010]" & Ex.Message & "<!--" & Ex.StackTrace & "-->")
            Else
                RaiseComException("[16010]" & Ex.Message)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Liste des Catégories de virements
    ''' </summary>
    ''' <param name="p_strEntity"></param>
    ''' <param name="p_strCurrentPage"></param>
    ''' <param name="p_strPageSize"></param>
    ''' <param name="p_strNbRef"></param>
    ''' <param name="p_strNbRefRmv"></param>
    ''' <param name="p_NbRefAll"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ImplLstCatAccess(p_strEntity As String, _
                                     p_strCurrentPage As String, _
                                     p_strPageSize As String, _
                                     Optional p_strNbRef As String = "", _
                                     Optional p_strNbRefRmv As String = "", _
                                     Optional p_NbRefAll As String = "") As String
        ' Returns an XML fragment listing, page by page, the type-7 categories of the current
        ' entity that have a default rule whose APPLICANT equals p_strEntity. Each category is
        ' flagged with whether p_strEntity has an ORDERPAYACCESS row for it. Three statements
        ' share the same filters: a COUNT handed to GetPagination, the page query, and a copy
        ' returned Base64-encoded in nb_ref_rq. The NB_REF arguments are echoed back in CDATA.
        Dim l_strXMLOutput As StringBuilder = New StringBuilder("", 1024)
        Dim l_strTmpXML As StringBuilder = New StringBuilder("", 256)
        Dim l_strSQLQuery As StringBuilder = New StringBuilder("", 256)
        Dim l_oCn As New ADODB.Connection
        Dim l_oCmd As New ADODB.Command
        Dim l_oRs As ADODB.Recordset = Nothing
        Dim tabData As Array
        Dim i As Integer
        Dim l_strNbRefUpd As StringBuilder = New StringBuilder("", 256)
        ' A Nothing entity becomes an empty string, and quotes are doubled because the value is
        ' spliced into all three statements.
        Dim l_strEntity As String = If(p_strEntity, "").Replace("'", "''")
        '
        ImplLstCatAccess = ""
        Try
            InitCommand(l_oCmd, True)
            '
            l_oCn.CursorLocation = CursorLocationEnum.adUseClient
            l_oCn.Open(Dsn_Fi)
            InitConnection(l_oCn)
            l_oCmd.ActiveConnection = l_oCn
            '
            '-- Recherche du nombre d'éléments selectionés
            l_strTmpXML.Append(" select COUNT(distinct CAT_TRANS_PAY.IDCAT) AS NUMELMNT")
            ' l_strTmpXML holds SQL, not XML. It counts distinct categories under the same joins
            ' and filters as the page query, so the page count agrees with the rows listed.
            l_strTmpXML.Append(" from ORDERPAYDEF,CAT_TRANS_PAY ")
            ' The outer join keeps categories that have no access row for the entity. The comma
            ' join with ORDERPAYDEF repeats a category once per matching rule, and DISTINCT
            ' collapses the repeats.
            l_strTmpXML.Append("LEFT OUTER JOIN ORDERPAYACCESS ON ORDERPAYACCESS.IDCAT = CAT_TRANS_PAY.IDCAT AND ORDERPAYACCESS.VPNAME = '")
            l_strTmpXML.Append(l_strEntity)
            l_strTmpXML.Append("' where ")
            l_strTmpXML.Append(" CAT_TRANS_PAY.IDCAT = ORDERPAYDEF.IDCAT AND CAT_TRANS_PAY.VPNAME = '")
            l_strTmpXML.Append(Entity_Name)
            l_strTmpXML.Append("'")
            l_strTmpXML.Append(" AND CAT_TRANS_PAY.TYPETRANS = 7")
            l_strTmpXML.Append(" AND ORDERPAYDEF.APPLICANT = '")
            l_strTmpXML.Append(l_strEntity)
            l_strTmpXML.Append("'")
            '
            '-- Création de la requete de récupération des catgories
            l_strSQLQuery.Append(" select distinct CAT_TRANS_PAY.IDCAT,CAT_TRANS_PAY.LIBELLE,")
            ' ACC is 1 when an ORDERPAYACCESS row exists for the category and p_strEntity,
            ' otherwise 0; it becomes the a attribute of each row.
            l_strSQLQuery.Append(" CASE WHEN ORDERPAYACCESS.IDCAT IS NULL THEN 0 ELSE 1 END AS ACC")
            l_strSQLQuery.Append(" from ORDERPAYDEF,CAT_TRANS_PAY ")
            l_strSQLQuery.Append("LEFT OUTER JOIN ORDERPAYACCESS ON ORDERPAYACCESS.IDCAT = CAT_TRANS_PAY.IDCAT AND ORDERPAYACCESS.VPNAME = '")
            l_strSQLQuery.Append(l_strEntity)
            l_strSQLQuery.Append("' where ")
            l_strSQLQuery.Append(" CAT_TRANS_PAY.IDCAT = ORDERPAYDEF.IDCAT AND CAT_TRANS_PAY.VPNAME = '")
            l_strSQLQuery.Append(Entity_Name)
            l_strSQLQuery.Append("'")
            l_strSQLQuery.Append(" AND CAT_TRANS_PAY.TYPETRANS = 7")
            l_strSQLQuery.Append(" AND ORDERPAYDEF.APPLICANT = '")
            l_strSQLQuery.Append(l_strEntity)
            l_strSQLQuery.Append("'")
            '-- Traitement SyncMl
            l_strXMLOutput.Append("<values>")
            l_strXMLOutput.Append("<nb_ref><![CDATA[")
            l_strXMLOutput.Append(p_strNbRef)
            l_strXMLOutput.Append("]]></nb_ref>")
            l_strXMLOutput.Append("<nb_ref_rmv><![CDATA[")
            l_strXMLOutput.Append(p_strNbRefRmv)
            l_strXMLOutput.Append("]]></nb_ref_rmv>")
            l_strXMLOutput.Append("<nb_ref_all><![CDATA[")
            ' Trim is called on p_NbRefAll, so the argument must not be Nothing; its default is an
            ' empty string.
            l_strXMLOutput.Append(p_NbRefAll.Trim)
            l_strXMLOutput.Append("]]></nb_ref_all>")

            l_strXMLOutput.Append("<nb_ref_rq><![CDATA[")
            l_strNbRefUpd.Append("SELECT distinct CAT_TRANS_PAY.IDCAT FROM ORDERPAYDEF,")
            l_strNbRefUpd.Append("CAT_TRANS_PAY LEFT OUTER JOIN ORDERPAYACCESS")
            l_strNbRefUpd.Append(" ON ORDERPAYACCESS.IDCAT = CAT_TRANS_PAY.IDCAT AND ")
            l_strNbRefUpd.Append("ORDERPAYACCESS.VPNAME = '")
            l_strNbRefUpd.Append(l_strEntity)
            l_strNbRefUpd.Append("' where ")
            l_strNbRefUpd.Append(" CAT_TRANS_PAY.IDCAT = ORDERPAYDEF.IDCAT")
            l_strNbRefUpd.Append(" AND CAT_TRANS_PAY.VPNAME = '")
            l_strNbRefUpd.Append(Entity_Name)
            l_strNbRefUpd.Append("'")
            l_strNbRefUpd.Append(" AND CAT_TRANS_PAY.TYPETRANS = 7")
            l_strNbRefUpd.Append(" AND ORDERPAYDEF.APPLICANT = '")
            l_strNbRefUpd.Append(l_strEntity)
            l_strNbRefUpd.Append("'")
            ' Base64 text cannot contain "]]>", so the encoded query cannot end the CDATA section
            ' early.
            l_strXMLOutput.Append(TxtToBase64(l_strNbRefUpd.ToString))
            l_strXMLOutput.Append("]]></nb_ref_rq>")
            l_strXMLOutput.Append("</values>")
            '
            '-- Récupération de la pagination
            l_strXMLOutput.Append(GetPagination(p_strCurrentPage, p_strPageSize, l_strTmpXML.ToString, l_oCmd, ""))
            '
            '-- Récupération de la liste des Catégories de virements
            l_oCmd.CommandText = l_strSQLQuery.ToString
            ' GetPagination received the count query on this same shared command, which is why
            ' CommandText is set again here for the page query.
            l_strSQLQuery.Remove(0, l_strSQLQuery.Length)
            l_oRs = l_oCmd.Execute()
            '
            If Not l_oRs.EOF Then
                If Not String.IsNullOrEmpty(p_strCurrentPage) Then
                    ' Paging skips (page-1)*size rows and then reads at most size rows. Page 3
                    ' with size 20 moves past 40 rows, and GetRows returns rows 41 to 60, or fewer
                    ' at the end. An empty current page reads the first page; the page and size
                    ' must parse with CInt.
                    l_oRs.Move((CInt(p_strCurrentPage) - 1) * CInt(p_strPageSize))
                    tabData = l_oRs.GetRows(CInt(p_strPageSize))
                Else
                    tabData = l_oRs.GetRows(CInt(p_strPageSize))
                End If
                l_oRs.Close()
                l_oRs = Nothing
                l_strXMLOutput.Append("<cat>")
                ' GetRows returns a fields-by-rows array, so dimension 1 is the row count. Field
                ' indexes 0, 1 and 2 are IDCAT, LIBELLE and ACC, in the order of the select list.
                For i = 0 To tabData.GetLength(1) - 1
                    l_strXMLOutput.Append("<row a=")
                    l_strXMLOutput.Append(ControlChars.Quote)
                    l_strXMLOutput.Append(tabData.GetValue(2, i))
                    l_strXMLOutput.Append(ControlChars.Quote)
                    l_strXMLOutput.Append(">")

                    l_strXMLOutput.Append("<id>")
                    l_strXMLOutput.Append(tabData.GetValue(0, i))
                    l_strXMLOutput.Append("</id>")

                    l_strXMLOutput.Append("<desc>")
                    ' The label is free text and goes inside CDATA, while the id and ACC values
                    ' are numeric and written as they are.
                    l_strXMLOutput.Append("<![CDATA[")
                    l_strXMLOutput.Append(tabData.GetValue(1, i))
                    l_strXMLOutput.Append("]]>")
                    l_strXMLOutput.Append("</desc>")

                    l_strXMLOutput.Append("</row>")
                Next i
                l_strXMLOutput.Append("</cat>")
            Else
                ' With no matching category the cat element is left out, and only the values block
                ' and the pagination are returned.
                l_oRs = Nothing
            End If
            l_oCmd = Nothing
            l_oCn.Close()
            l_oCn = Nothing
            l_strTmpXML = Nothing
            l_strSQLQuery = Nothing
            l_strNbRefUpd = Nothing
            ImplLstCatAccess = l_strXMLOutput.ToString
        Catch Ex As Exception
            l_strXMLOutput = Nothing
            l_strTmpXML = Nothing
            l_strSQLQuery = Nothing
            l_strNbRefUpd = Nothing
            FreeDbContext(l_oRs, l_oCmd, l_oCn, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16011]" & Ex.Message & "<!--" & Ex.StackTrace & "-->")
            Else
                RaiseComException("[16011]" & Ex.Message)
            End If
        End Try
    End Function

End Class
