' Checks one record of a payment batch, held as key/value pairs in p_hashVal, against database
' lookups and the switches of a payment profile, and on success inserts it into VIR and runs
' follow-up steps. The category query near the top yields the profile name m_strProfil, and almost
' every later rule reads a setting through GetValueProfilEx keyed by that name, so that query must
' stay ahead of the other checks. A failed check writes a reject entry through m_GenXmlRptRejet,
' tagged with the record index p_i, and leaves the sub at once, which skips the later checks, the
' insert and the follow-ups. Along the way p_hashVal is rewritten: defaults are filled in, the
' debit account is replaced by the stored one, unused reporting fields are blanked, and every
' remaining key becomes a column of the INSERT. One StringBuilder and one ADODB command serve all
' the SQL, and the class fields m_objDateTime, m_blnStrictCtrl and WriteStackTrace carry state
' from one record to the next.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Globalization
Imports System.Text

Partial Public Class ImplIMP
	Inherits BASE

#Region "Implémentation de l'interface"

    ''' <summary>
    ''' Parameters: p_hashVal maps column names to input text and is changed in place; p_hashType
    ''' maps the same names to the type names handed to FormatValue; p_oCmd is the command whose
    ''' CommandText is replaced before each Execute; p_blnSuccess is the result flag; p_hwdRjFile
    ''' receives reject entries; p_i identifies the record in them; p_lngIdBatch is used only to
    ''' find the inserted row again. Reading a key that p_hashVal lacks gives Nothing, and ToString
    ''' on it throws, so the error lands in the outer Catch as a [3001] error rather than as a
    ''' reject.
    ''' </summary>
    Private Sub m_CtrlII_vts(ByRef p_hashType As Hashtable, ByRef p_hashVal As Hashtable, ByRef p_oCmd As ADODB.Command, ByRef p_blnSuccess As Boolean, ByRef p_hwdRjFile As System.IO.StreamWriter, ByVal p_i As Integer, ByVal p_lngIdBatch As Long)
        ' One builder serves every query. Each successful Execute is followed by Remove(0,
        ' Length), so the next query starts from an empty buffer. A failed Execute leaves its text
        ' behind, but each such path exits the sub, so that text is not reused.
        Dim l_strSQL As New System.Text.StringBuilder("", 4096)
        Dim l_strInsColumns As New System.Text.StringBuilder("", 4096)
        Dim l_strInsVal As New System.Text.StringBuilder("", 4096)
        Dim m_strVal As String = ""
        Dim m_rs As ADODB.Recordset = Nothing
        Dim m_strProfil As String = Nothing
        Dim m_strBicDmde As String = Nothing
        Dim m_strLibBank As String = Nothing
        Dim m_strBicPaye As String = Nothing
        Dim m_strPaysPaye As String = Nothing
        Dim m_strPaysPayeur As String = Nothing
        ' Reused for each length limit read from the profile (reference, amount, reason, purchase
        ' reference, exchange rate, bilateral instruction, free text). Each check reloads it
        ' before use, so a limit from an earlier check does not carry into the next one.
        Dim m_LengthMax As Integer = Nothing
        Dim i As Integer = Nothing
        ' The Belgian block fills indexes 1 up to the VtBEseries setting to mark which
        ' motif/amount/date series carry any data; index 0 is not used.
        Dim l_blnProcess() As Boolean = New Boolean(12) {}
        Dim l_idvirement As Long = Nothing
        ' Enumerates p_hashVal when the INSERT column and value lists are built at the end.
        Dim hmTmp2 As IDictionaryEnumerator = Nothing
        Dim m_strBanqueEmetNom As String = ""
        Dim m_strBanqueEmetAdresse1 As String = ""
        Dim m_strBanqueEmetVille As String = ""

        Try
            ' VIR_TYPE must be exactly "1". An empty value and any other value are rejected with
            ' two distinct codes. The comparison is case-sensitive and untrimmed, so " 1" fails.
            m_strVal = p_hashVal.Item("VIR_TYPE").ToString
            If String.IsNullOrEmpty(m_strVal) Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_DE_TRANSA", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If

            If String.Compare(m_strVal, "1") <> 0 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_DE_TRANSAC", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If

            'get categorie de transaction and verify the permission
            m_strVal = p_hashVal.Item("BANKEMET").ToString
            ' The issuing bank BANKEMET must be an ENTITE row with TYPE_PARTENAIRE = 1. The name
            ' is trimmed and each single quote is doubled so that it stays inside the SQL literal;
            ' for example O'BANK is sent as 'O''BANK'.
            If Not String.IsNullOrEmpty(m_strVal) Then
                l_strSQL.Append("Select VPNAME from ENTITE where VPNAME = '")
                l_strSQL.Append(m_strVal.Trim.Replace("'", "''"))
                l_strSQL.Append("' and TYPE_PARTENAIRE = 1")
                Try
                    p_oCmd.CommandText = l_strSQL.ToString
                    m_rs = p_oCmd.Execute
                    l_strSQL.Remove(0, l_strSQL.Length)
                Catch e As Exception
                    ' A database error becomes a reject with code IDS_ERREUR_DE_R that carries the
                    ' driver's message, instead of reaching the outer Catch and its [3001] error.
                    ' m_rs is cleared so that the Finally block has nothing of this query to
                    ' release.
                    m_rs = Nothing
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", e.Message, p_hwdRjFile, "vts")
                    p_blnSuccess = False
                    Exit Sub
                End Try

                ' An empty recordset means the bank is unknown. When a row exists, none of its
                ' data is used: the query only proves that the bank exists.
                If m_rs.EOF = True Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BANQUE_EMET", "", p_hwdRjFile, "vts")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    m_rs.Close()
                    m_rs = Nothing
                End If
            Else
                ' An empty BANKEMET gets its own reject code, distinct from the unknown-bank code
                ' above.
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BANQUE_EMETT", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If

            ' A DBNull value turns into "" through ToString, so this stores a real empty string
            ' before IDCAT goes into the SQL below and later into the INSERT.
            If String.IsNullOrEmpty(p_hashVal.Item("IDCAT").ToString) Then
                p_hashVal.Item("IDCAT") = ""
            End If

            ' Looks for one row that joins the issuing entity ENTITY_NAME to category IDCAT
            ' (TYPETRANS 1) and to a PROFIL_PAY row for the issuing bank's CODEAGENCE. The
            ' profile's CATEGORIE must equal that category, and the category must not be listed in
            ' AUTOACCTRANS for USER_NAME. The WHERE clause tests columns of both outer-joined
            ' tables, so a missing category or profile yields no row rather than a row of NULLs.
            ' When several rows match, only the first is read.
            l_strSQL.Append("SELECT CAT_TRANS_PAY.IDCAT,PROFIL_PAY.IDPROFIL,PROFIL_PAY.PROFORMNAME FROM ENTITE LEFT OUTER JOIN CAT_TRANS_PAY ON (ENTITE.VPNAME=CAT_TRANS_PAY.VPNAME AND TYPETRANS=1 and IDCAT=N'")
            l_strSQL.Append(p_hashVal.Item("IDCAT").ToString.Replace("'", "''"))
            l_strSQL.Append("') LEFT OUTER JOIN PROFIL_PAY ON (PROFIL_PAY.TYPETRANS=1 and ENTITE.VPNAME=PROFIL_PAY.VPNAME AND CODEAGENCE=N'")
            l_strSQL.Append(p_hashVal.Item("BANKEMET").ToString.Trim.Replace("'", "''"))
            l_strSQL.Append("') WHERE ENTITE.VPNAME='")
            l_strSQL.Append(ENTITY_NAME)
            l_strSQL.Append("'AND PROFIL_PAY.CATEGORIE=CAT_TRANS_PAY.IDCAT AND CAT_TRANS_PAY.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
            l_strSQL.Append(USER_NAME)
            l_strSQL.Append("')")

            Try
                p_oCmd.CommandText = l_strSQL.ToString
                m_rs = p_oCmd.Execute
                l_strSQL.Remove(0, l_strSQL.Length)
            Catch e As Exception
                m_rs = Nothing
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", e.Message, p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End Try

            ' No row means the category is missing, not linked to a profile for this bank, or
            ' excluded for the user. A row whose PROFORMNAME is empty gets a separate code.
            If m_rs.EOF = True Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CATEGORIE_DE_TRA", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            ElseIf String.IsNullOrEmpty(m_rs.Fields("PROFORMNAME").Value.ToString) Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAS_DE_PROF", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            Else
                ' m_strProfil is the key for every GetValueProfilEx call from here on. IDPROFIL is
                ' written back into p_hashVal, so it also becomes a column of the INSERT.
                m_strProfil = m_rs.Fields("PROFORMNAME").Value.ToString
                p_hashVal.Item("IDPROFIL") = m_rs.Fields("IDPROFIL").Value.ToString
                m_rs.Close()
                m_rs = Nothing
            End If

            'Controle donneur d'ordre
            m_strVal = p_hashVal.Item("DONORDRE").ToString
            ' The ordering party DONORDRE is mandatory and must have a SIGN_ENT row. Its
            ' NONRESIDENT value is turned into integer text in m_strBicDmde, and a NULL or empty
            ' value is read as "0". This is the payer side of the later comparisons with
            ' m_strBicPaye, which decide whether the economic-reason and country checks apply.
            If Not String.IsNullOrEmpty(m_strVal) Then
                l_strSQL.Append("Select NONRESIDENT from SIGN_ENT where VPNAME = '")
                l_strSQL.Append(m_strVal.Trim.Replace("'", "''"))
                l_strSQL.Append("'")
                Try
                    p_oCmd.CommandText = l_strSQL.ToString
                    m_rs = p_oCmd.Execute
                    l_strSQL.Remove(0, l_strSQL.Length)
                Catch e As Exception
                    m_rs = Nothing
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", e.Message, p_hwdRjFile, "vts")
                    p_blnSuccess = False
                    Exit Sub
                End Try

                If m_rs.EOF = True Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DONNEUR_DOR", "", p_hwdRjFile, "vts")
                    p_blnSuccess = False
                    Exit Sub
                ElseIf String.IsNullOrEmpty(m_rs.Fields("NONRESIDENT").Value.ToString) Then
                    m_strBicDmde = "0"
                Else
                    ' CInt converts the field, so 1 becomes "1". A value that cannot be converted
                    ' throws and ends in the outer Catch.
                    m_strBicDmde = CInt(m_rs.Fields("NONRESIDENT").Value).ToString
                End If
                m_rs.Close()
                m_rs = Nothing
            Else
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DONNEUR_DORD", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If

            'Contrôle Payé (obligatoire)
            m_strVal = p_hashVal.Item("PAYE").ToString
            ' The payee PAYE is mandatory; the next query checks that it exists.
            If String.IsNullOrEmpty(m_strVal) Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYE_NON_RE", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If

            ' The payee must be an ENTITE that is not of TYPE_PARTENAIRE 1 and that has a SIGN_ENT
            ' row. The same row supplies the payee's name, first address line and city, which are
            ' kept for the USD/US length check further down.
            l_strSQL.Append("Select SIGN_ENT.NONRESIDENT,ENTITE.NOM,SIGN_ENT.ADRESSE1,SIGN_ENT.VILLE from ENTITE,SIGN_ENT where SIGN_ENT.VPNAME = ENTITE.VPNAME AND ENTITE.VPNAME = '")
            l_strSQL.Append(m_strVal.Trim.Replace("'", "''"))
            l_strSQL.Append("' and ENTITE.TYPE_PARTENAIRE <> 1")
            Try
                p_oCmd.CommandText = l_strSQL.ToString
                m_rs = p_oCmd.Execute
                l_strSQL.Remove(0, l_strSQL.Length)
            Catch e As Exception
                m_rs = Nothing
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", e.Message, p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End Try

            If m_rs.EOF = True Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYE_INEXIS", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If

            ' No CInt and no "0" default apply on this side. A NULL NONRESIDENT gives "" here,
            ' while the same NULL on the ordering party gives "0", and the later string
            ' comparisons treat "" and "0" as different.
            m_strBicPaye = m_rs.Fields("NONRESIDENT").Value.ToString
            ' Each of these three fields stays "" when its column is NULL, so the later length
            ' checks see zero length instead of throwing.
            If m_rs.Fields("NOM").Value IsNot DBNull.Value Then m_strBanqueEmetNom = m_rs.Fields("NOM").Value.ToString
            If m_rs.Fields("ADRESSE1").Value IsNot DBNull.Value Then m_strBanqueEmetAdresse1 = m_rs.Fields("ADRESSE1").Value.ToString
            If m_rs.Fields("VILLE").Value IsNot DBNull.Value Then m_strBanqueEmetVille = m_rs.Fields("VILLE").Value.ToString
            m_rs.Close()
            m_rs = Nothing

            'Controle payeur
            If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtonbehalfof", "NO"), "YES") = 0 Then
                ' With Vtonbehalfof set to YES, a separate payer may be given. A PAYEUR equal to
                ' DONORDRE after trimming needs no lookup. A different one must exist in SIGN_ENT,
                ' and its NONRESIDENT then overwrites m_strBicDmde, so the payer rather than the
                ' ordering party drives the later comparisons. In every other case PAYEUR is set
                ' to DONORDRE; when the setting is off, this overwrites any value supplied in the
                ' file.
                m_strVal = p_hashVal.Item("PAYEUR").ToString
                If Not String.IsNullOrEmpty(m_strVal) Then
                    If String.Compare(m_strVal.Trim, p_hashVal.Item("DONORDRE").ToString.Trim) <> 0 Then
                        l_strSQL.Append("Select NONRESIDENT from SIGN_ENT where VPNAME = '")
                        l_strSQL.Append(m_strVal.Trim.Replace("'", "''"))
                        l_strSQL.Append("'")
                        Try
                            p_oCmd.CommandText = l_strSQL.ToString
                            m_rs = p_oCmd.Execute
                            l_strSQL.Remove(0, l_strSQL.Length)
                        Catch e As Exception
                            m_rs = Nothing
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", e.Message, p_hwdRjFile, "vts")
                            p_blnSuccess = False
                            Exit Sub
                        End Try

                        If m_rs.EOF = True Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYEUR_INEX", "", p_hwdRjFile, "vts")
                            p_blnSuccess = False
                            Exit Sub
                        ElseIf String.IsNullOrEmpty(m_rs.Fields("NONRESIDENT").Value.ToString) Then
                            m_strBicDmde = "0"
                        Else
                            m_strBicDmde = CInt(m_rs.Fields("NONRESIDENT").Value).ToString
                        End If
                        m_rs.Close()
                        m_rs = Nothing
                    End If
                Else                    'payeur par défaut donneur d'ordre
                    p_hashVal.Item("PAYEUR") = p_hashVal.Item("DONORDRE").ToString
                End If
            Else        'payeur par défaut donneur d'ordre
                p_hashVal.Item("PAYEUR") = p_hashVal.Item("DONORDRE").ToString
            End If

            'Contrôle compte débiteur
            If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtdebitaccountholder", "NO"), "YES") = 0 Then
                ' The debit account is searched under DONORDRE when Vtdebitaccountholder is YES,
                ' otherwise under PAYEUR. ACCT_FROM may match either COMPTE or CRITERE_ECLATEMENT.
                ' Only the second comparison trims the input, so " 123" can match a
                ' CRITERE_ECLATEMENT of "123" but only a COMPTE of " 123".
                l_strSQL.Append("Select CODEPAYS,LIBBANK,TYPE_CPTE.TYPE_TRANSACTION,CPTE.COMPTE from CPTE,TYPE_CPTE,AGENCE where TYPE_CPTE.NOM_COMPTE=CPTE.NOM_COMPTE AND CPTE.CODEAGENCE=AGENCE.CODEAGENCE and VPNAME = '")
                l_strSQL.Append(p_hashVal.Item("DONORDRE").ToString.Replace("'", "''"))
                l_strSQL.Append("' and (COMPTE=N'")
                l_strSQL.Append(p_hashVal.Item("ACCT_FROM").ToString.Replace("'", "''"))
                l_strSQL.Append("' OR CRITERE_ECLATEMENT=N'")
                l_strSQL.Append(p_hashVal.Item("ACCT_FROM").ToString.Trim.Replace("'", "''"))
                l_strSQL.Append("')")
            Else
                l_strSQL.Append("Select CODEPAYS,LIBBANK,TYPE_CPTE.TYPE_TRANSACTION,CPTE.COMPTE from CPTE,TYPE_CPTE,AGENCE where TYPE_CPTE.NOM_COMPTE=CPTE.NOM_COMPTE AND CPTE.CODEAGENCE=AGENCE.CODEAGENCE and VPNAME = '")
                l_strSQL.Append(p_hashVal.Item("PAYEUR").ToString.Replace("'", "''"))
                l_strSQL.Append("' and (COMPTE=N'")
                l_strSQL.Append(p_hashVal.Item("ACCT_FROM").ToString.Replace("'", "''"))
                l_strSQL.Append("' OR CRITERE_ECLATEMENT=N'")
                l_strSQL.Append(p_hashVal.Item("ACCT_FROM").ToString.Trim.Replace("'", "''"))
                l_strSQL.Append("')")
            End If

            Try
                p_oCmd.CommandText = l_strSQL.ToString
                m_rs = p_oCmd.Execute
                l_strSQL.Remove(0, l_strSQL.Length)
            Catch e As Exception
                m_rs = Nothing
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", e.Message, p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End Try

            ' No row means the debit account is rejected. When several rows match, only the first
            ' is used.
            If m_rs.EOF = True Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_A_DEBIT", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            Else
                ' ACCT_FROM is replaced by the trimmed COMPTE, so an account given through its
                ' CRITERE_ECLATEMENT is stored, compared and inserted under its real number.
                ' CODEPAYS and LIBBANK are kept for the domestic-payment rule and the issuing-bank
                ' rule.
                p_hashVal.Item("ACCT_FROM") = m_rs.Fields("COMPTE").Value.ToString.Trim
                m_strPaysPayeur = m_rs.Fields("CODEPAYS").Value.ToString.Trim
                m_strLibBank = m_rs.Fields("LIBBANK").Value.ToString.Trim
                ' A debit account must have TYPE_TRANSACTION 2 or 3, and the credit account below
                ' must have 1 or 3, so only type 3 is accepted on both sides. When this check
                ' rejects, m_rs is still open and is handed to FreeDbContext in the Finally block.
                If Not (CInt(m_rs.Fields("TYPE_TRANSACTION").Value) = 2 Or CInt(m_rs.Fields("TYPE_TRANSACTION").Value) = 3) Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_TYPE", "", p_hwdRjFile, "vts")
                    p_blnSuccess = False
                    Exit Sub
                End If
                m_rs.Close()
                m_rs = Nothing
            End If

            'autorisation to debit to account not of the bank Emettrice of the user
            If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtalldebitaccount", "NO"), "NO") = 0 AndAlso String.Compare(m_strLibBank, p_hashVal.Item("BANKEMET").ToString.Trim) <> 0 Then
                ' Only a Vtalldebitaccount value of exactly "NO", which is also the default,
                ' restricts debiting: the account's LIBBANK must then equal the trimmed BANKEMET.
                ' Any other setting value lets an account of another bank be debited.
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_DEBITER_NOT_IN_THE_BANK", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If

            ' With Vtbeneficiary YES, an empty BENEF_NAME defaults to PAYE, and a name that
            ' differs from PAYE must be another ENTITE that is not of TYPE_PARTENAIRE 1. With the
            ' setting off, BENEF_NAME is forced to PAYE whatever the file held.
            If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtbeneficiary", "NO"), "YES") = 0 Then
                m_strVal = p_hashVal.Item("BENEF_NAME").ToString
                If String.IsNullOrEmpty(m_strVal) Then
                    p_hashVal.Item("BENEF_NAME") = p_hashVal.Item("PAYE").ToString
                Else
                    If String.Compare(m_strVal.Trim, p_hashVal.Item("PAYE").ToString.Trim) <> 0 Then
                        l_strSQL.Append("Select VPNAME from ENTITE where VPNAME = '")
                        l_strSQL.Append(m_strVal.Trim.Replace("'", "''"))
                        l_strSQL.Append("' and TYPE_PARTENAIRE <> 1")
                        Try
                            p_oCmd.CommandText = l_strSQL.ToString
                            m_rs = p_oCmd.Execute
                            l_strSQL.Remove(0, l_strSQL.Length)
                        Catch e As Exception
                            m_rs = Nothing
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", e.Message, p_hwdRjFile, "vts")
                            p_blnSuccess = False
                            Exit Sub
                        End Try

                        If m_rs.EOF = True Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAY_BENEF_INEXIST", "", p_hwdRjFile, "vts")
                            p_blnSuccess = False
                            Exit Sub
                        Else
                            m_rs.Close()
                            m_rs = Nothing
                        End If
                    End If
                End If
            Else
                p_hashVal.Item("BENEF_NAME") = p_hashVal.Item("PAYE").ToString
            End If

            'Contrôle "A l’ordre de" (O/N)
            If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtintermediary", "NO"), "YES") = 0 Then
                'Si Banque réceptrice de l’ordre Affiché en B : 
                If GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtintermediarybic", "NO") = "YES" Then
                    'Vérifier que le code BIC saisi est bien de 8 ou 11 caractéres max alphanumérique. 
                    '8 ou 11 caractéres
                    m_strVal = p_hashVal.Item("INT_BANK_BIC_CODE").ToString
                    ' The intermediary block runs only when Vtintermediary is YES. Only the length
                    ' of INT_BANK_BIC_CODE is tested: an empty value passes, otherwise it must
                    ' have 8 or 11 characters, so a 9-character code is rejected.
                    If m_strVal.Length > 0 AndAlso (m_strVal.Length <> 8 And m_strVal.Length <> 11) Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_CODE_", "", p_hwdRjFile, "vts")
                        Exit Sub
                    End If
                End If

                'controle Vtintermediaryadress YES 
                If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtintermediaryadress", "NO"), "YES") = 0 Then
                    'libellé Coordonnées bancaires maxi 140 caractères
                    If p_hashVal.Item("COORDONES").ToString.Length > 140 Then
                        ' With Vtintermediaryadress YES, COORDONES may hold up to 140 characters.
                        ' With that setting off the field is emptied before the insert. When
                        ' Vtintermediary itself is off, COORDONES is left as given.
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_COO", "", p_hwdRjFile, "vint")
                        Exit Sub
                    End If
                Else
                    p_hashVal.Item("COORDONES") = ""
                End If
            End If

            'Contrôle compte à créditer
            m_strVal = p_hashVal.Item("ACCT_TO").ToString
            ' The credit account ACCT_TO is mandatory and must belong to PAYE. Unlike the debit
            ' side, it is matched only on COMPTE, without trimming, and it is not rewritten in
            ' p_hashVal. Its CODEPAYS becomes m_strPaysPaye, the payee country used by the
            ' domestic rule and the USD/US rule.
            If String.IsNullOrEmpty(m_strVal) Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTE_ACREDIT_NR", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            Else
                l_strSQL.Append("Select CODEPAYS,LIBBANK,TYPE_CPTE.TYPE_TRANSACTION from CPTE,TYPE_CPTE,AGENCE where TYPE_CPTE.NOM_COMPTE=CPTE.NOM_COMPTE AND CPTE.CODEAGENCE=AGENCE.CODEAGENCE and VPNAME = '")
                l_strSQL.Append(p_hashVal.Item("PAYE").ToString.Replace("'", "''"))
                l_strSQL.Append("' and COMPTE=N'")
                l_strSQL.Append(m_strVal.Replace("'", "''"))
                l_strSQL.Append("'")
                Try
                    p_oCmd.CommandText = l_strSQL.ToString
                    m_rs = p_oCmd.Execute
                    l_strSQL.Remove(0, l_strSQL.Length)
                Catch e As Exception
                    m_rs = Nothing
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", e.Message, p_hwdRjFile, "vts")
                    p_blnSuccess = False
                    Exit Sub
                End Try

                If m_rs.EOF = True Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTE_ACREDIT_IN", "", p_hwdRjFile, "vts")
                    p_blnSuccess = False
                    Exit Sub
                ElseIf Not (CInt(m_rs.Fields("TYPE_TRANSACTION").Value) = 1 Or CInt(m_rs.Fields("TYPE_TRANSACTION").Value) = 3) Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_TYPE", "", p_hwdRjFile, "vts")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    m_strPaysPaye = m_rs.Fields("CODEPAYS").Value.ToString.Trim
                    m_rs.Close()
                    m_rs = Nothing
                End If
            End If

            'Contrôle compte débité diférent du compte à créditer
            If String.Compare(p_hashVal.Item("ACCT_FROM").ToString.Trim, m_strVal.Trim) = 0 Then
                ' ACCT_FROM now holds the stored account found above, so two different inputs that
                ' resolve to the same account are caught. For example, an ACCT_FROM matched
                ' through CRITERE_ECLATEMENT whose COMPTE equals ACCT_TO is rejected.
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_DIFF_CPTCR", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If

            'Contrôle caractéres domestique (type de paiement = domestique) (Non si OK / Oui sinon  (Arret du traitement))
            If (GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vttype", 0) = 0) Then
                ' Vttype 0, the default, marks the payment as domestic. Identical country codes
                ' pass at once. Different codes pass only if IsDomesticPayment accepts the pair
                ' under the VtDebitedCreditedAccountCountryRules text. With Option Strict Off, the
                ' profile value is compared with 0 through late binding.
                If (String.Compare(m_strPaysPayeur, m_strPaysPaye) <> 0) Then
                    If Not (IsDomesticPayment(m_strPaysPayeur, m_strPaysPaye, GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "VtDebitedCreditedAccountCountryRules", ""))) Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAY_CARACTERE_DOMESTIQUE_NON_RESPECTE", "", p_hwdRjFile, "vts")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If
            End If

            'Contrôle libellé réference si (max rapporté du profil) Longueur Oui
            m_LengthMax = GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtreference", 16)
            ' Vtreference (default 16) caps the length of REFERENCE and, when above 0, also makes
            ' it mandatory. With a limit of 0, an empty reference passes but any non-empty one
            ' exceeds 0 and is rejected. With the default 16, a 17-character reference is rejected
            ' and the limit is written into the reject entry.
            m_strVal = p_hashVal.Item("REFERENCE").ToString
            If m_LengthMax > 0 And String.IsNullOrEmpty(m_strVal) Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_REFERENCE_N", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If
            If m_strVal.Length > m_LengthMax Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_RE", m_LengthMax.ToString, p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If

            'Contrôle montant de transaction (Résultat S’il est inférieur à 0 : Oui)
            m_LengthMax = GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtamount", 0)
            ' Vtamount (default 0) is the largest allowed length of the amount's reformatted text,
            ' so with the default every amount is rejected. Only m_strVal is reformatted; AMOUNT
            ' in p_hashVal keeps the text from the file.
            m_strVal = p_hashVal.Item("AMOUNT").ToString
            If String.IsNullOrEmpty(m_strVal) Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If
            ' The length is measured on the Double's text, not on the raw input. Both the
            ' conversion and ToString use the current culture. Example with "." as the decimal
            ' sign: "0001500.50" becomes "1500.5", 6 characters. A non-numeric amount is rejected.
            If Not IsNumeric(m_strVal) Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If
            m_strVal = CType(m_strVal, Double).ToString
            If m_strVal.Length > m_LengthMax Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MO", m_LengthMax.ToString, p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If
            ' IsValidAmount receives the reformatted text, not the raw input, so leading zeros and
            ' trailing decimal zeros have already been dropped.
            If Not (IsValidAmount(m_strVal)) Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If

            'Contrôle devise compte débité 
            m_strVal = p_hashVal.Item("CURRENCY_AMOUNT").ToString
            ' CURRENCY_AMOUNT is mandatory and must pass IsCurrencyCode. The value is stored
            ' unchanged.
            If String.IsNullOrEmpty(m_strVal) Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DEVISE_NON_", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If
            If Not (IsCurrencyCode(m_strVal)) Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_DEVISE_", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If

            'libeller le compte a debiter le compte benef et le pays si un des paye ou carte est USD Ctrl AML
            If GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "VtcontrolUSthp", 0) = 1 Then
                ' With VtcontrolUSthp equal to 1, a transfer in "USD" (exact, case-sensitive) or
                ' to a payee account in country "US" needs a payee name of at least 4 characters,
                ' an address line of at least 3 and a city of at least 3. The tests run in that
                ' order and only the first failure is reported, so a name of "ABC" gives
                ' IDS_AML_ERR1 even when the city is also too short.
                If (String.Compare(p_hashVal.Item("CURRENCY_AMOUNT").ToString, "USD") = 0) OrElse (String.Compare(m_strPaysPaye, "US") = 0) Then
                    If m_strBanqueEmetNom.Length < 4 Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AML_ERR1", "", p_hwdRjFile, "vts")
                        p_blnSuccess = False
                        Exit Sub
                    ElseIf m_strBanqueEmetAdresse1.Length < 3 Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AML_ERR2", "", p_hwdRjFile, "vts")
                        p_blnSuccess = False
                        Exit Sub
                    ElseIf m_strBanqueEmetVille.Length < 3 Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AML_ERR3", "", p_hwdRjFile, "vts")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If
            End If

            ' Only a Vtcurrencytransfert value of "YES" lets MONTANTENDEVT through, and then the
            ' value must be "1" or "0"; an empty value is rejected too. For any other setting
            ' value, strict mode rejects anything other than empty or "0", and the field is then
            ' forced to "0".
            Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtcurrencytransfert", "NO")
                'Permission de virement pour devise compte debité <> devise compte à créditer

                Case "YES"
                    'contrôle devise compte débité <> devise compte à créditer,  montant transféré en devise du compte débité, seulement oui ou non1
                    Select Case p_hashVal.Item("MONTANTENDEVT").ToString
                        Case "1", "0"
                        Case Else
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_EXPRESSION_D", "", p_hwdRjFile, "vint")
                            Exit Sub
                    End Select
                Case Else
                    'pas de permission
                    If m_blnStrictCtrl = True Then
                        ' m_blnStrictCtrl is a class field. In strict mode, a value supplied for
                        ' an option the profile does not allow is rejected; otherwise it is
                        ' replaced or left alone.
                        If Not String.IsNullOrEmpty(p_hashVal.Item("MONTANTENDEVT").ToString) AndAlso String.Compare(p_hashVal.Item("MONTANTENDEVT").ToString, "0") <> 0 Then
                            'contrôle devise compte débité <> devise compte à créditer,  montant transféré en devise du compte débité, seulement oui ou non1
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_EXPRESSION_DU", "", p_hwdRjFile, "vint")
                            Exit Sub
                        End If
                    End If
                    p_hashVal.Item("MONTANTENDEVT") = "0"
            End Select

            'Contrôle date d’exécution obligatoire
            m_strVal = p_hashVal.Item("OP_DATE").ToString
            ' OP_DATE is mandatory and must pass IsValidDate before m_CtrlOpDate runs. That method
            ' receives the command, the record and the reject writer. A True result is treated as
            ' failure here, so p_blnSuccess is cleared without any reject being written at this
            ' level.
            If String.IsNullOrEmpty(m_strVal) Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DATE_DEXECUTION", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If
            If Not (IsValidDate(m_strVal)) Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            Else
                If m_CtrlOpDate(m_strVal, p_oCmd, p_hashVal, p_i, p_hwdRjFile, "vts") Then
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If

            'Contrôle date de valeur
            m_strVal = p_hashVal.Item("VAL_DATE").ToString
            ' VAL_DATE has no emptiness test, so a blank value goes straight to IsValidDate and is
            ' accepted only if that function accepts it.
            If Not (IsValidDate(m_strVal)) Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_VALDATE", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If

            'Contrôle finalité  
            m_strVal = p_hashVal.Item("FINALITY").ToString
            ' With Vtfinality YES, FINALITY must match one of the values enabled by the three
            ' sub-settings: "0" when Vtfinalitystandard is YES, "25" when Vtfinalitysecurities is
            ' YES, "26" when Vtfinalityforeignexchange is YES. If none of them is YES, every
            ' value, empty included, is rejected. With Vtfinality off, the field is not checked.
            If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtfinality", "NO"), "YES") = 0 Then
                'finalité
                Dim l_bPass As Boolean = False

                If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtfinalitystandard", "NO"), "YES") = 0 Then
                    If (String.Compare(m_strVal, "0") = 0) Then
                        l_bPass = True
                    End If
                End If

                If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtfinalitysecurities", "NO"), "YES") = 0 Then
                    If (String.Compare(m_strVal, "25") = 0) Then
                        l_bPass = True
                    End If
                End If

                If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtfinalityforeignexchange", "NO"), "YES") = 0 Then
                    If (String.Compare(m_strVal, "26") = 0) Then
                        l_bPass = True
                    End If
                End If

                If Not l_bPass Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "vts")
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If

            '"Contrôle Motif du paiement 
            m_strVal = p_hashVal.Item("MOTIF").ToString
            ' Vtreason (default 0) caps MOTIF. An empty motif is rejected only when
            ' Vtreasonmandatory is YES; otherwise it is stored as "". A non-empty motif longer
            ' than the cap is rejected, so with the default 0 any motif is refused.
            m_LengthMax = GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtreason", 0)
            If String.IsNullOrEmpty(m_strVal) Then
                'si facultative on vide le champs
                If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtreasonmandatory", "NO"), "YES") = 0 Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_OBLIG", "", p_hwdRjFile, "vts")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    p_hashVal.Item("MOTIF") = ""
                End If

            ElseIf m_strVal.Length > m_LengthMax Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MOT", m_LengthMax.ToString, p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If

            'Contrôle frais d’opération
            m_strVal = p_hashVal.Item("IMP_FRAIS").ToString
            ' With Vtfees YES, IMP_FRAIS must be "1", "2" or "3", and the matching sub-setting
            ' (Vtfeespayor, Vtfeespayee or Vtfeesshare) must differ from exactly "NO". For
            ' example, "2" with Vtfeespayee at its default "NO" is rejected, and so is "4".
            Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtfees", "NO")
                Case "YES"
                    'frais d’opération 
                    If String.IsNullOrEmpty(m_strVal) Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DE", "", p_hwdRjFile, "vts")
                        p_blnSuccess = False
                        Exit Sub
                    Else
                        ' An empty IMP_FRAIS never gets here because it was rejected just above,
                        ' so the Case Else catches only unknown codes.
                        Select Case m_strVal
                            Case "1"
                                'payeur
                                If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtfeespayor", "NO"), "NO") = 0 Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            Case "2"
                                'payé
                                If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtfeespayee", "NO"), "NO") = 0 Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            Case "3"
                                'partager
                                If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtfeesshare", "NO"), "NO") = 0 Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            Case Else
                                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "vts")
                                p_blnSuccess = False
                                Exit Sub
                        End Select
                    End If
                ' Without Vtfees YES, strict mode rejects any non-empty value, and then IMP_FRAIS
                ' is forced to "0".
                Case Else
                    ''pas de permission mais rempli dans le fichier : on passe en mode erreur
                    If m_blnStrictCtrl = True Then
                        If Not String.IsNullOrEmpty(m_strVal) Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES_", "", p_hwdRjFile, "vts")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                    p_hashVal.Item("IMP_FRAIS") = "0"
            End Select

            'Contrôle mode de règlement
            Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtpaymentmode", "NO")
                ' REG_MODE follows the same pattern, using Vtpaymentmodest, Vtpaymentmodechqour
                ' and Vtpaymentmodechqben for "1", "2" and "3". With Vtpaymentmode off, the value
                ' is forced to "0" and no strict-mode test is made.
                Case "YES"
                    'mode de règlement
                    m_strVal = p_hashVal.Item("REG_MODE").ToString
                    If String.IsNullOrEmpty(m_strVal) Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGL", "", p_hwdRjFile, "vts")
                        Exit Sub
                    Else
                        Select Case m_strVal
                            Case "1"
                                'virement
                                If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtpaymentmodest", "NO"), "NO") = 0 Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLE", "", p_hwdRjFile, "vts")
                                    Exit Sub
                                End If
                            Case "2"
                                'chèque au guichet
                                If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtpaymentmodechqour", "NO"), "NO") = 0 Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLE", "", p_hwdRjFile, "vts")
                                    Exit Sub
                                End If
                            Case "3"
                                'chèque à envoyer à bénéficiaire
                                If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtpaymentmodechqben", "NO"), "NO") = 0 Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLE", "", p_hwdRjFile, "vts")
                                    Exit Sub
                                End If

                            Case Else
                                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DE_REGLE", "", p_hwdRjFile, "vts")
                                Exit Sub
                        End Select
                    End If
                Case Else
                    'pas de permission
                    p_hashVal.Item("REG_MODE") = "0"
            End Select

            'Contrôle achat devise préalable
            Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtachatdevises", "NO")
                ' With Vtachatdevises YES, ACHAT_PREALABLE must be "0" or "1", and an empty value
                ' is rejected. Otherwise strict mode rejects any non-empty value. Without strict
                ' mode the value is kept, so a "1" still unlocks the three dependent fields below.
                Case "YES"
                    Select Case p_hashVal.Item("ACHAT_PREALABLE").ToString
                        Case "0", "1"
                        Case Else
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ACHAT_DE_DEV", "", p_hwdRjFile, "vts")
                            Exit Sub
                    End Select
                Case Else
                    'pas de permission
                    'Handle the const mode:
                    If m_blnStrictCtrl = True Then
                        If Not String.IsNullOrEmpty(p_hashVal.Item("ACHAT_PREALABLE").ToString) Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ACHAT_DE_DE", "", p_hwdRjFile, "vts")
                            Exit Sub
                        End If
                    End If
            End Select

            'Contrôle L’achat 
            Select Case p_hashVal.Item("ACHAT_PREALABLE").ToString
                ' The next three Select blocks switch on ACHAT_PREALABLE. With "1",
                ' REF_CONTRACTCHANGE, DATE_ACHAT and TAUX_CHANGE are validated. With any other
                ' value, each of the three must be empty or the record is rejected.
                Case "1"
                    ' Vtachatdevisesreference (default 0) caps REF_CONTRACTCHANGE. With the
                    ' default, any non-empty reference is rejected while an empty one passes.
                    m_LengthMax = GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtachatdevisesreference", 0)
                    'Longueur du Libellé Référence contrat/Avenant
                    If p_hashVal.Item("REF_CONTRACTCHANGE").ToString.Length > m_LengthMax Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_REFER", m_LengthMax.ToString, p_hwdRjFile, "vts")
                        Exit Sub
                    End If
                Case Else
                    If Not String.IsNullOrEmpty(p_hashVal.Item("REF_CONTRACTCHANGE").ToString) Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_REFERENCE_CON", "", p_hwdRjFile, "vts")
                        Exit Sub
                    End If
            End Select

            'logique d'incompatibilité
            'Contrôle date d'achat 
            Select Case p_hashVal.Item("ACHAT_PREALABLE").ToString
                Case "1"
                    'vérification de date non désactivée
                    m_strVal = p_hashVal.Item("DATE_ACHAT").ToString
                    ' DATE_ACHAT stays optional even when the purchase flag is "1"; only a
                    ' non-empty value must pass IsValidDate.
                    If Not String.IsNullOrEmpty(m_strVal) Then
                        If Not (IsValidDate(m_strVal)) Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE_D", "", p_hwdRjFile, "vts")
                            Exit Sub
                        End If
                    End If
                Case Else
                    If Not String.IsNullOrEmpty(p_hashVal.Item("DATE_ACHAT").ToString) Then
                        'vérification de date désactivée
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DATE_DACHAT_", "", p_hwdRjFile, "vts")
                        Exit Sub
                    End If
            End Select


            'Contrôle taux de change
            Select Case p_hashVal.Item("ACHAT_PREALABLE").ToString
                Case "1"
                    ' Vttauxdechange (default 0) caps the length of the rate's reformatted text,
                    ' so with the default every rate is rejected.
                    m_LengthMax = GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vttauxdechange", 0)
                    ' An empty or non-numeric rate is rejected, so a rate is mandatory here. Commas
                    ' are turned into "." before IsValidRate, so a culture with a decimal comma still
                    ' hands over a dot. Example: "1,2345" gives "1.2345". The length check counts the
                    ' converted text, commas included.
                    If Not IsNumeric(p_hashVal.Item("TAUX_CHANGE")) Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TAUX_DE_CHANG", "", p_hwdRjFile, "vts")
                        Exit Sub
                    End If
                    ' CDbl converts the raw object through late binding. TAUX_CHANGE in p_hashVal
                    ' keeps its original text; only m_strVal holds the converted form.
                    m_strVal = CDbl(p_hashVal.Item("TAUX_CHANGE")).ToString
                    'taux<> vide alors 
                    'taux numérique,signe décimal ".", signe séparateur de millier ",", 12chiffre avant virgule, 2 chiffre aprés la "virgule" arrondie
                    If m_strVal.Length > m_LengthMax Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_TA", m_LengthMax.ToString, p_hwdRjFile, "vts")
                        Exit Sub
                    Else
                        If Not IsValidRate(m_strVal.Replace(",", ".")) Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TAUX_DE_CHANG", "", p_hwdRjFile, "vts")
                            Exit Sub
                        End If
                    End If
                Case Else
                    If Not String.IsNullOrEmpty(p_hashVal.Item("TAUX_CHANGE").ToString) Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TAUX_DE_CHANGE", "", p_hwdRjFile, "vts")
                        Exit Sub
                    End If
            End Select

            'end-incompatibilité

            ''Contrôle Alerte du bénéficiaire
            Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtpayeenotice", "NO")
                ' With Vtpayeenotice YES, ALERTBENEF may be empty (stored as "0"), "0" or "1".
                ' With the setting off, strict mode rejects any non-empty value and the field is
                ' forced to "0".
                Case "YES"
                    'alerte paye
                    'pas de contrôler si AlertBenef à blanc
                    m_strVal = p_hashVal.Item("ALERTBENEF").ToString
                    If Not String.IsNullOrEmpty(m_strVal) Then
                        If String.Compare(m_strVal, "0") <> 0 AndAlso String.Compare(m_strVal, "1") <> 0 Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AVERTISSEME", "", p_hwdRjFile, "vts")
                            Exit Sub
                        End If
                    Else
                        p_hashVal.Item("ALERTBENEF") = "0"
                    End If
                Case Else
                    'pas de permission
                    If m_blnStrictCtrl = True Then
                        If Not String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEF").ToString) Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AVERTISSEMEN", "", p_hwdRjFile, "vts")
                            Exit Sub
                        End If
                    End If
                    p_hashVal.Item("ALERTBENEF") = "0"
            End Select

            ' An ALERTBENEF of "1" needs an ALERTBENEFMODE from "1" to "5". For any other
            ' ALERTBENEF, the mode must be empty and then becomes "0". For example, ALERTBENEF "1"
            ' with mode "6" gives IDS_MODE_AVERTI, and ALERTBENEF "0" with mode "2" gives
            ' IDS_MODE_DAVERT.
            If String.Compare(p_hashVal.Item("ALERTBENEF").ToString, "1") = 0 Then
                Select Case p_hashVal.Item("ALERTBENEFMODE").ToString
                    Case "1", "2", "3", "4", "5"
                    Case Else
                        'alerte paye, mode d'aviséso
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_AVERTI", "", p_hwdRjFile, "vts")
                        Exit Sub
                End Select
            Else
                If Not String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEFMODE").ToString) Then
                    'alerte paye, mode d'aviséso blanc si alerte est 0
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_DAVERT", "", p_hwdRjFile, "vts")
                    Exit Sub
                Else
                    p_hashVal.Item("ALERTBENEFMODE") = "0"
                End If
            End If

            ' At this point the mode is "0" exactly when ALERTBENEF is not "1", so ALERTBENEFWITH
            ' is required exactly when an alert is requested. For example, ALERTBENEF "1", mode
            ' "3" and an empty ALERTBENEFWITH give IDS_NUMERO_DAVE, while ALERTBENEF "0" with
            ' ALERTBENEFWITH filled gives IDS_NUMERO_DAVER.
            If String.Compare(p_hashVal.Item("ALERTBENEFMODE").ToString, "0") <> 0 Then
                'alerte paye, numero avis si alerte est bien coché, numéro courrier
                If String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEFWITH").ToString) Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NUMERO_DAVE", "", p_hwdRjFile, "vts")
                    Exit Sub
                End If
            Else
                If Not String.IsNullOrEmpty(p_hashVal.Item("ALERTBENEFWITH").ToString) Then
                    'alerte paye, numero avis si alerte est à blanc ou t 0
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NUMERO_DAVER", "", p_hwdRjFile, "vts")
                    Exit Sub
                End If
            End If

            'Contrôle Instruction bilatérale 
            If GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vttype", 0) = 1 Then
                ' Vttype 1 enables the bilateral instruction, capped by Vtinstrbilaterale. That
                ' limit defaults to 0, in which case any non-empty text is rejected. Vttype 0
                ' triggers the domestic rule instead, so at most one of the two checks applies.
                m_strVal = p_hashVal.Item("INSTBILAT").ToString
                m_LengthMax = GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtinstrbilaterale", 0)
                If Not String.IsNullOrEmpty(m_strVal) Then
                    If m_strVal.Length > m_LengthMax Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_INS", m_LengthMax.ToString, p_hwdRjFile, "vts")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If
            End If

            'Contrôle Règlement en contrepartie paiement im 
            m_strVal = p_hashVal.Item("REGINCONTRAT").ToString
            ' With Vtintracompanypayment YES, REGINCONTRAT may be empty (stored as "0"), "0" or
            ' "1". Otherwise strict mode rejects any value other than "0", and an empty value also
            ' differs from "0" and is rejected. Outside strict mode the value is kept as given.
            Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtintracompanypayment", "NO")
                Case "YES"
                    If Not String.IsNullOrEmpty(m_strVal) Then
                        'instruction de paiement immediate
                        If String.Compare(m_strVal, "0") <> 0 AndAlso String.Compare(m_strVal, "1") <> 0 Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_P", "", p_hwdRjFile, "vts")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Else
                        p_hashVal.Item("REGINCONTRAT") = "0"
                    End If
                Case Else
                    If m_blnStrictCtrl = True AndAlso String.Compare(m_strVal, "0") <> 0 Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_PA", "", p_hwdRjFile, "vts")
                        p_blnSuccess = False
                        Exit Sub
                    End If
            End Select

            'Contrôle  Paiement à la compensation  
            m_strVal = p_hashVal.Item("PAYACOMPENS").ToString
            ' PAYACOMPENS follows the same rule with Vtacompenser. When that option is off, the
            ' field is forced to "0" after the strict test.
            Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtacompenser", "NO")
                Case "YES"
                    If Not String.IsNullOrEmpty(m_strVal) Then
                        'Ne peut pas etre à blanc
                        If String.Compare(m_strVal, "0") <> 0 AndAlso String.Compare(m_strVal, "1") <> 0 Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_PAI", "", p_hwdRjFile, "vts")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Else
                        p_hashVal.Item("PAYACOMPENS") = "0"
                    End If
                Case Else
                    If m_blnStrictCtrl AndAlso String.Compare(m_strVal, "0") <> 0 Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_PAIE", "", p_hwdRjFile, "vts")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    'Handle the const mode: force to 0 
                    p_hashVal.Item("PAYACOMPENS") = "0"
            End Select

            'Contrôle exécution prioritaire
            m_strVal = p_hashVal.Item("EXECPRIORIT").ToString
            ' EXECPRIORIT follows the same rule with Vtexecutionprioritary and is also forced to
            ' "0" when the option is off.
            Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtexecutionprioritary", "NO")
                Case "YES"
                    If Not String.IsNullOrEmpty(m_strVal) Then
                        'Ne peut pas etre à blanc
                        If String.Compare(m_strVal, "0") <> 0 AndAlso String.Compare(m_strVal, "1") <> 0 Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_E", "", p_hwdRjFile, "vts")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Else
                        p_hashVal.Item("EXECPRIORIT") = "0"
                    End If
                Case Else
                    If m_blnStrictCtrl AndAlso String.Compare(m_strVal, "0") <> 0 Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_EX", "", p_hwdRjFile, "vts")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    'Handle the const mode: force to 0 
                    p_hashVal.Item("EXECPRIORIT") = "0"
            End Select

            'Contrôle Règlement à contrat "29-8-2014
            m_strVal = p_hashVal.Item("REGCONTRAT").ToString
            ' For REGCONTRAT, strict mode tests only non-empty values, so a blank value passes
            ' here. The field is forced to "0" when Vtcorptrade is off.
            Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtcorptrade", "NO")
                Case "YES"
                    If Not String.IsNullOrEmpty(m_strVal) Then
                        If String.Compare(m_strVal, "0") <> 0 AndAlso String.Compare(m_strVal, "1") <> 0 Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_D", "", p_hwdRjFile, "vts")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Else
                        p_hashVal.Item("REGCONTRAT") = "0"
                    End If
                Case Else
                    If m_blnStrictCtrl = True Then
                        If Not String.IsNullOrEmpty(m_strVal) Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_DE", "", p_hwdRjFile, "vts")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                    p_hashVal.Item("REGCONTRAT") = "0"
            End Select



            'Contrôle Execution "RTGS 29-8-2014
            'pas de contrôler si exécution RTGS à blanc
            m_strVal = p_hashVal.Item("EXECRTGS").ToString
            ' EXECRTGS follows the same pattern with VtexecutionRTGS, but the field is not forced
            ' to "0" when the option is off.
            Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "VtexecutionRTGS", "NO")
                Case "YES"
                    If Not String.IsNullOrEmpty(m_strVal) Then
                        If String.Compare(m_strVal, "0") <> 0 AndAlso String.Compare(m_strVal, "1") <> 0 Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_EXE", "", p_hwdRjFile, "vts")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Else
                        p_hashVal.Item("EXECRTGS") = "0"
                    End If
                Case Else
                    If m_blnStrictCtrl AndAlso String.Compare(m_strVal, "0") <> 0 Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_EXEC", "", p_hwdRjFile, "vts")
                        p_blnSuccess = False
                        Exit Sub
                    End If
            End Select

            ' m_strVal still holds EXECRTGS as read from the file, before any default was applied.
            ' PAYACOMPENS can only be "1" here when Vtacompenser is YES, because it is forced to
            ' "0" otherwise. A record with both values set to "1" gives IDS_INSTRUCTION_A.
            If String.Compare(m_strVal, "1") = 0 And String.Compare(p_hashVal.Item("PAYACOMPENS").ToString, "1") = 0 Then 'EXECRTGS et PAYACOMPENS a oui
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_INSTRUCTION_A", "", p_hwdRjFile, "vts")
                p_blnSuccess = False
                Exit Sub
            End If

            'Contrôle Eco Motif 
            If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "VtPAYMULmode", ""), "CRG") <> 0 Then
                ' This branch runs when VtPAYMULmode is anything but "CRG", the default ""
                ' included. A single ECO_MOTIF, COUNTRY and TEXTELIBRE are checked, and then the
                ' per-country reporting fields are blanked. "CRG" leads to the Else branch, whose
                ' checks depend on the payer account's country.
                m_strVal = p_hashVal.Item("ECO_MOTIF").ToString
                Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtecoreason", "NO")
                    Case "YES"
                        ' The economic reason is checked only when m_strBicDmde and m_strBicPaye
                        ' differ, for example "0" against "1"; with equal values any ECO_MOTIF
                        ' passes unchecked. A payer account in "ES" is checked with IsEcomotifES,
                        ' others with IsEcomotif, and both receive the vtopenecoreason setting.
                        If String.Compare(m_strBicDmde, m_strBicPaye) <> 0 Then
                            If Not String.IsNullOrEmpty(m_strVal) Then 'controle de motif national
                                If String.Compare(m_strPaysPayeur, "ES") = 0 Then
                                    If Not IsEcomotifES(m_strVal, GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "vtopenecoreason", "NO")) Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                Else
                                    If Not IsEcomotif(m_strVal, GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "vtopenecoreason", "NO")) Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                    Case Else
                        If m_blnStrictCtrl AndAlso Not String.IsNullOrEmpty(m_strVal) Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOMI", "", p_hwdRjFile, "vts")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                End Select

                'Contrôle Pays 
                m_strVal = p_hashVal.Item("COUNTRY").ToString
                Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtcountry", "NO")
                    Case "YES"
                        ' COUNTRY goes to IsCountryCode only when it is non-empty and the two
                        ' NONRESIDENT values differ.
                        If Not String.IsNullOrEmpty(m_strVal) AndAlso String.Compare(m_strBicDmde, m_strBicPaye) <> 0 AndAlso Not IsCountryCode(m_strVal) Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vts")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Case Else
                        If m_blnStrictCtrl AndAlso Not String.IsNullOrEmpty(p_hashVal.Item("COUNTRY").ToString) Then
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLARA", "", p_hwdRjFile, "vts")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                End Select

                '"Contrôle Texte libre (Résultat S’il dépasse le maxxx caractéres : Oui)"
                m_strVal = p_hashVal.Item("TEXTELIBRE").ToString
                ' Vtfreetext (default 0) caps TEXTELIBRE. With the default, any non-empty text is
                ' rejected while an empty one passes.
                m_LengthMax = GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtfreetext", 0)
                If Not String.IsNullOrEmpty(m_strVal) Then
                    If m_strVal.Length > m_LengthMax Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_TEX", m_LengthMax.ToString, p_hwdRjFile, "vts")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If

                ' Assigning through Item adds a missing key to the Hashtable, so each field named
                ' below becomes a column of the INSERT with an empty value. DIRECT_DECLARANT
                ' becomes "0". The loop starts at 2, so MOTIF_ECO1 survives while AMOUNT1 and
                ' DATE1 are cleared one by one.
                p_hashVal.Item("DIRECT_DECLARANT") = "0"
                p_hashVal.Item("AMOUNT1") = ""
                p_hashVal.Item("DATE1") = ""
                For i = 2 To 12 'reinitialisation des champs inutil
                    p_hashVal.Item("MOTIF_ECO" & i.ToString) = ""
                    p_hashVal.Item("AMOUNT" & i.ToString) = ""
                    p_hashVal.Item("DATE" & i.ToString) = ""
                Next
                p_hashVal.Item("ID_LZB") = ""
                p_hashVal.Item("BRANCH_ID_LZB") = ""
                p_hashVal.Item("PAYOR_ID_LZB") = ""
                p_hashVal.Item("BUY_TEXT") = ""
                p_hashVal.Item("BUY_CODE") = ""
                p_hashVal.Item("BUY_COUNTRY_CODE") = ""
                p_hashVal.Item("BUY_AMOUNT") = ""
                p_hashVal.Item("SELL_TEXT") = ""
                p_hashVal.Item("SELL_CODE") = ""
                p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                p_hashVal.Item("SELL_AMOUNT") = ""
                p_hashVal.Item("STOCKING_PLACE") = ""
                p_hashVal.Item("SELL_PLACE") = ""
                p_hashVal.Item("EXPIRATION_DATE") = ""
                p_hashVal.Item("ACTION_TYPE") = ""
                p_hashVal.Item("ACTION_CODE") = ""
                p_hashVal.Item("CAPITAL_ORIG_COUNTRY") = ""
                p_hashVal.Item("CAPITAL_DEST_COUNTRY") = ""
            Else
                ''''''''''''''''''''''' liste DE_CRL '''''''''''''''''''''''
                'Contrôle déclarant direct  (O/N)
                If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtdecdirect", "NO"), "YES") = 0 Then
                    ' With Vtdecdirect YES, DIRECT_DECLARANT may be "0" or "1", and an empty value
                    ' means "0". With the option off, it is forced to "0".
                    If Not String.IsNullOrEmpty(p_hashVal.Item("DIRECT_DECLARANT").ToString) Then
                        Select Case p_hashVal.Item("DIRECT_DECLARANT").ToString
                            Case "0", "1"
                            Case Else
                                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_VALEUR_DECLARANT_DIRECT_INCORRECTE", "", p_hwdRjFile, "vts")
                                p_blnSuccess = False
                                Exit Sub
                        End Select
                    Else
                        p_hashVal.Item("DIRECT_DECLARANT") = "0"
                    End If
                Else
                    p_hashVal.Item("DIRECT_DECLARANT") = "0"
                End If


                ' "0" leads to the checks chosen by the payer account's country m_strPaysPayeur:
                ' FR, ES, BE, DE, NL or any other. "1" skips all of them and goes to the final
                ' Else, which blanks every reporting field.
                If String.Compare(p_hashVal.Item("DIRECT_DECLARANT").ToString, "0") = 0 Then
                    'pas de vérification si déclarant direct est O

                    If String.Compare(m_strPaysPayeur, "FR") = 0 Then
                        'Contrôle Eco Motif 
                        Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtecoreason", "NO")
                            ' FR: MOTIF_ECO1 is checked with IsEcomotif and COUNTRY with
                            ' IsCountryCode. Afterwards every reporting field except MOTIF_ECO1
                            ' and COUNTRY is cleared, TEXTELIBRE included.
                            Case "YES"
                                'motif E0
                                If String.Compare(m_strBicDmde, m_strBicPaye) <> 0 Then
                                    If Not String.IsNullOrEmpty(p_hashVal.Item("MOTIF_ECO1").ToString) Then
                                        If Not IsEcomotif(p_hashVal.Item("MOTIF_ECO1").ToString, GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "vtopenecoreason", "NO")) Then
                                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vts")
                                            p_blnSuccess = False
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            Case Else
                                If m_blnStrictCtrl AndAlso Not String.IsNullOrEmpty(p_hashVal.Item("MOTIF_ECO1").ToString) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOMI", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                        End Select

                        'controle Pays
                        Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtcountry", "NO")
                            Case "YES"
                                If Not String.IsNullOrEmpty(p_hashVal.Item("COUNTRY").ToString) Then
                                    If String.Compare(m_strBicDmde, m_strBicPaye) <> 0 Then
                                        If Not IsCountryCode(p_hashVal.Item("COUNTRY").ToString) Then
                                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vts")
                                            p_blnSuccess = False
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            Case Else
                                If m_blnStrictCtrl AndAlso Not String.IsNullOrEmpty(p_hashVal.Item("COUNTRY").ToString) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLARA", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                        End Select

                        For i = 2 To 12 'reinitialisation des champs inutil
                            p_hashVal.Item("MOTIF_ECO" & i.ToString) = ""
                            p_hashVal.Item("AMOUNT" & i.ToString) = ""
                            p_hashVal.Item("DATE" & i.ToString) = ""
                        Next
                        p_hashVal.Item("ID_LZB") = ""
                        p_hashVal.Item("BRANCH_ID_LZB") = ""
                        p_hashVal.Item("PAYOR_ID_LZB") = ""
                        p_hashVal.Item("BUY_TEXT") = ""
                        p_hashVal.Item("BUY_CODE") = ""
                        p_hashVal.Item("BUY_COUNTRY_CODE") = ""
                        p_hashVal.Item("BUY_AMOUNT") = ""
                        p_hashVal.Item("SELL_TEXT") = ""
                        p_hashVal.Item("SELL_CODE") = ""
                        p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                        p_hashVal.Item("SELL_AMOUNT") = ""
                        p_hashVal.Item("STOCKING_PLACE") = ""
                        p_hashVal.Item("SELL_PLACE") = ""
                        p_hashVal.Item("EXPIRATION_DATE") = ""
                        p_hashVal.Item("ACTION_TYPE") = ""
                        p_hashVal.Item("ACTION_CODE") = ""
                        p_hashVal.Item("CAPITAL_ORIG_COUNTRY") = ""
                        p_hashVal.Item("CAPITAL_DEST_COUNTRY") = ""
                        p_hashVal.Item("TEXTELIBRE") = ""

                    ElseIf String.Compare(m_strPaysPayeur, "ES") = 0 Then
                        ' ES: only MOTIF_ECO1 is checked, with IsEcomotifES. COUNTRY and
                        ' TEXTELIBRE are then cleared along with series 2 to 12.
                        Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtecoreason", "NO")
                            Case "YES"
                                'motif E0 et type ES
                                If String.Compare(m_strBicDmde, m_strBicPaye) <> 0 Then
                                    If Not String.IsNullOrEmpty(p_hashVal.Item("MOTIF_ECO1").ToString) Then
                                        If Not IsEcomotifES(p_hashVal.Item("MOTIF_ECO1").ToString, GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "vtopenecoreason", "NO")) Then
                                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vts")
                                            p_blnSuccess = False
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            Case Else
                                If m_blnStrictCtrl AndAlso Not String.IsNullOrEmpty(p_hashVal.Item("MOTIF_ECO1").ToString) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOMI", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                        End Select

                        For i = 2 To 12 'reinitialisation des champs inutil
                            p_hashVal.Item("MOTIF_ECO" & i.ToString) = ""
                            p_hashVal.Item("AMOUNT" & i.ToString) = ""
                            p_hashVal.Item("DATE" & i.ToString) = ""
                        Next
                        p_hashVal.Item("COUNTRY") = ""
                        p_hashVal.Item("ID_LZB") = ""
                        p_hashVal.Item("BRANCH_ID_LZB") = ""
                        p_hashVal.Item("PAYOR_ID_LZB") = ""
                        p_hashVal.Item("BUY_TEXT") = ""
                        p_hashVal.Item("BUY_CODE") = ""
                        p_hashVal.Item("BUY_COUNTRY_CODE") = ""
                        p_hashVal.Item("BUY_AMOUNT") = ""
                        p_hashVal.Item("SELL_TEXT") = ""
                        p_hashVal.Item("SELL_CODE") = ""
                        p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                        p_hashVal.Item("SELL_AMOUNT") = ""
                        p_hashVal.Item("STOCKING_PLACE") = ""
                        p_hashVal.Item("SELL_PLACE") = ""
                        p_hashVal.Item("EXPIRATION_DATE") = ""
                        p_hashVal.Item("ACTION_TYPE") = ""
                        p_hashVal.Item("ACTION_CODE") = ""
                        p_hashVal.Item("CAPITAL_ORIG_COUNTRY") = ""
                        p_hashVal.Item("CAPITAL_DEST_COUNTRY") = ""
                        p_hashVal.Item("TEXTELIBRE") = ""
                        p_hashVal.Item("COUNTRY") = ""

                    ElseIf String.Compare(m_strPaysPayeur, "BE") = 0 Then

                        'Contrôle motif éco BELGIQUE----------------------------------------------------------------------------
                        Dim m_intBseries As Integer = GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "VtBEseries", 0)
                        ' BE: VtBEseries (default 0) gives the number of motif/amount/date series.
                        ' A series is processed when any of its three fields is non-empty; with 3
                        ' series and only DATE2 filled, series 2 is checked and series 1 and 3 are
                        ' skipped. All three keys are read for each series, so a missing key
                        ' throws into the outer Catch.
                        For i = 1 To m_intBseries
                            'économique S'il n'est pas numérique 2 Entier (Motif, Montant, Date)
                            If String.IsNullOrEmpty(p_hashVal.Item("MOTIF_ECO" & i.ToString).ToString) And String.IsNullOrEmpty(p_hashVal.Item("AMOUNT" & i.ToString).ToString) And String.IsNullOrEmpty(p_hashVal.Item("DATE" & i.ToString).ToString) Then
                                l_blnProcess(i) = False
                            Else
                                l_blnProcess(i) = True
                            End If
                        Next

                        For i = 1 To GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "VtBEseries", 0)
                            If l_blnProcess(i) = True Then
                                'motif E0 et type BE
                                Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtecoreason", "NO")
                                    Case "YES"
                                        'motif E0 et type BE
                                        If String.Compare(m_strBicDmde, m_strBicPaye) <> 0 Then
                                            ' Same NONRESIDENT condition as elsewhere: when the
                                            ' two differ, a non-empty motif must pass
                                            ' IsEcomotifBLIC.
                                            m_strVal = p_hashVal.Item("MOTIF_ECO" & i.ToString).ToString
                                            If Not String.IsNullOrEmpty(m_strVal) Then
                                                If Not IsEcomotifBLIC(m_strVal) Then
                                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vts")
                                                    p_blnSuccess = False
                                                    Exit Sub
                                                End If
                                            End If
                                        End If
                                    ' In the BE block, a motif supplied while Vtecoreason is not
                                    ' YES is rejected whether or not strict mode is on.
                                    Case Else
                                        If Not String.IsNullOrEmpty(p_hashVal.Item("MOTIF_ECO" & i.ToString).ToString) Then
                                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOMI", "", p_hwdRjFile, "vts")
                                            p_blnSuccess = False
                                            Exit Sub
                                        End If
                                End Select

                                'contrôle montant éco (MONTANT) 1
                                If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "VtBEamount", "NO"), "YES") = 0 Then
                                    ' With VtBEamount YES, each processed series needs an amount
                                    ' that passes IsValidAmount on its raw text, unlike the main
                                    ' amount, which is reformatted first.
                                    m_strVal = p_hashVal.Item("AMOUNT" & i.ToString).ToString
                                    If String.IsNullOrEmpty(m_strVal) Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If

                                    If Not (IsValidAmount(m_strVal)) Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                End If

                                'contrôle date  (DATE) 1
                                If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "VtBEdate", "NO"), "YES") = 0 Then
                                    ' With VtBEdate YES, each processed series needs a non-empty
                                    ' date that passes IsValidDate. With the setting off, the date
                                    ' of a processed series is blanked.
                                    m_strVal = p_hashVal.Item("DATE" & i.ToString).ToString
                                    If String.IsNullOrEmpty(m_strVal) Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DATE_DEXECUTION", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                    If Not (IsValidDate(m_strVal)) Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                Else
                                    'Null date veulent tendence à avoir un autre format than vide
                                    p_hashVal.Item("DATE" & i.ToString) = ""
                                End If
                            End If
                        Next

                        ' Series beyond the configured count are blanked. i runs from the setting
                        ' to 11 and clears series i + 1, so with 3 series the fields of 4 to 12
                        ' are cleared, and with 0 the fields of 1 to 12. From 12 upward the test
                        ' is false and no series is cleared here.
                        If GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "VtBEseries", 0) - 1 < 11 Then
                            For i = GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "VtBEseries", 0) To 11
                                p_hashVal.Item("MOTIF_ECO" & (i + 1).ToString) = ""
                                p_hashVal.Item("AMOUNT" & (i + 1).ToString) = ""
                                p_hashVal.Item("DATE" & (i + 1).ToString) = ""
                            Next
                        End If
                        p_hashVal.Item("ID_LZB") = ""
                        p_hashVal.Item("BRANCH_ID_LZB") = ""
                        p_hashVal.Item("PAYOR_ID_LZB") = ""
                        p_hashVal.Item("BUY_TEXT") = ""
                        p_hashVal.Item("BUY_CODE") = ""
                        p_hashVal.Item("BUY_COUNTRY_CODE") = ""
                        p_hashVal.Item("BUY_AMOUNT") = ""
                        p_hashVal.Item("SELL_TEXT") = ""
                        p_hashVal.Item("SELL_CODE") = ""
                        p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                        p_hashVal.Item("SELL_AMOUNT") = ""
                        p_hashVal.Item("STOCKING_PLACE") = ""
                        p_hashVal.Item("SELL_PLACE") = ""
                        p_hashVal.Item("EXPIRATION_DATE") = ""
                        p_hashVal.Item("ACTION_TYPE") = ""
                        p_hashVal.Item("ACTION_CODE") = ""
                        p_hashVal.Item("CAPITAL_ORIG_COUNTRY") = ""
                        p_hashVal.Item("CAPITAL_DEST_COUNTRY") = ""
                        p_hashVal.Item("TEXTELIBRE") = ""

                    ElseIf String.Compare(m_strPaysPayeur, "DE") = 0 Then
                        ' DE: series 2 to 12 are cleared first, so only MOTIF_ECO1 counts, and it
                        ' is checked with IsEcomotifDE. When it is non-empty, COUNTRY and the
                        ' three LZB identifiers are checked (at most 2, 3 and 5 characters),
                        ' followed by a block chosen by the motif "U", "V" or "W". Any other
                        ' non-empty motif stops after the LZB checks and keeps the remaining
                        ' fields as given.
                        For i = 2 To 12 'reinitialisation des champs inutil
                            p_hashVal.Item("MOTIF_ECO" & i.ToString) = ""
                            p_hashVal.Item("AMOUNT" & i.ToString) = ""
                            p_hashVal.Item("DATE" & i.ToString) = ""
                        Next

                        Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtecoreason", "NO")
                            Case "YES"
                                'motif E0 et type DE
                                If String.Compare(m_strBicDmde, m_strBicPaye) <> 0 Then
                                    m_strVal = p_hashVal.Item("MOTIF_ECO1").ToString
                                    If Not String.IsNullOrEmpty(m_strVal) Then
                                        If Not IsEcomotifDE(m_strVal) Then
                                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vts")
                                            p_blnSuccess = False
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            Case Else
                                If m_blnStrictCtrl AndAlso Not String.IsNullOrEmpty(p_hashVal.Item("MOTIF_ECO1").ToString) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOMI", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                        End Select

                        If String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "") <> 0 Then
                            'Contrôle Pays 
                            Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtcountry", "NO")
                                Case "YES"
                                    m_strVal = p_hashVal.Item("COUNTRY").ToString
                                    If Not String.IsNullOrEmpty(m_strVal) AndAlso String.Compare(m_strBicDmde, m_strBicPaye) <> 0 Then
                                        If Not IsCountryCode(m_strVal) Then
                                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vts")
                                            p_blnSuccess = False
                                            Exit Sub
                                        End If
                                    End If
                                Case Else
                                    If m_blnStrictCtrl AndAlso Not String.IsNullOrEmpty(p_hashVal.Item("COUNTRY").ToString) Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLARA", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                            End Select

                            m_strVal = p_hashVal.Item("ID_LZB").ToString
                            If Not (String.IsNullOrEmpty(m_strVal)) AndAlso (m_strVal.Length > 2) Then
                                Call m_GenXmlRptRejet(p_i, p_hashVal, "LZB_number", "", p_hwdRjFile, "vts")
                                p_blnSuccess = False
                                Exit Sub
                            End If

                            m_strVal = p_hashVal.Item("BRANCH_ID_LZB").ToString
                            If Not (String.IsNullOrEmpty(m_strVal)) AndAlso (m_strVal.Length > 3) Then
                                Call m_GenXmlRptRejet(p_i, p_hashVal, "Branchcode_LZB", "", p_hwdRjFile, "vts")
                                p_blnSuccess = False
                                Exit Sub
                            End If

                            m_strVal = p_hashVal.Item("PAYOR_ID_LZB").ToString
                            If Not (String.IsNullOrEmpty(m_strVal)) AndAlso (m_strVal.Length > 5) Then
                                Call m_GenXmlRptRejet(p_i, p_hashVal, "Payor_LZBnumber", "", p_hwdRjFile, "vts")
                                p_blnSuccess = False
                                Exit Sub
                            End If

                            ' "U": BUY_COUNTRY_CODE and BUY_AMOUNT are validated when present, and
                            ' the other buy/sell, capital and free-text fields are blanked.
                            If String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "U") = 0 Then
                                m_strVal = p_hashVal.Item("BUY_COUNTRY_CODE").ToString
                                If Not String.IsNullOrEmpty(m_strVal) Then
                                    If Not IsCountryCode(m_strVal) Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                End If

                                m_strVal = p_hashVal.Item("BUY_AMOUNT").ToString
                                If Not String.IsNullOrEmpty(m_strVal) Then
                                    If Not IsValidAmount(m_strVal) Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                End If

                                p_hashVal.Item("BUY_TEXT") = ""
                                p_hashVal.Item("BUY_CODE") = ""
                                p_hashVal.Item("SELL_TEXT") = ""
                                p_hashVal.Item("SELL_CODE") = ""
                                p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                                p_hashVal.Item("SELL_AMOUNT") = ""
                                p_hashVal.Item("STOCKING_PLACE") = ""
                                p_hashVal.Item("SELL_PLACE") = ""
                                p_hashVal.Item("EXPIRATION_DATE") = ""
                                p_hashVal.Item("ACTION_TYPE") = ""
                                p_hashVal.Item("ACTION_CODE") = ""
                                p_hashVal.Item("CAPITAL_ORIG_COUNTRY") = ""
                                p_hashVal.Item("CAPITAL_DEST_COUNTRY") = ""
                                p_hashVal.Item("TEXTELIBRE") = ""

                            ElseIf String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "V") = 0 Then
                                ' "V": buying and selling texts may have up to 27 characters and
                                ' codes up to 9, and country codes and amounts are validated; a
                                ' 28-character BUY_TEXT gives Buyingside_text.
                                m_strVal = p_hashVal.Item("BUY_TEXT").ToString
                                If Not String.IsNullOrEmpty(m_strVal) AndAlso (m_strVal.Length > 27) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "Buyingside_text", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If

                                m_strVal = p_hashVal.Item("BUY_CODE").ToString
                                If Not String.IsNullOrEmpty(m_strVal) AndAlso (m_strVal.Length > 9) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "Buyingside_code", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If

                                m_strVal = p_hashVal.Item("BUY_COUNTRY_CODE").ToString
                                If Not String.IsNullOrEmpty(m_strVal) AndAlso Not IsCountryCode(m_strVal) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If

                                m_strVal = p_hashVal.Item("BUY_AMOUNT").ToString
                                If Not String.IsNullOrEmpty(m_strVal) AndAlso Not IsValidAmount(m_strVal) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If

                                m_strVal = p_hashVal.Item("SELL_TEXT").ToString
                                If Not String.IsNullOrEmpty(m_strVal) AndAlso (m_strVal.Length > 27) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "Sellingside_text", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If

                                m_strVal = p_hashVal.Item("SELL_CODE").ToString
                                If Not String.IsNullOrEmpty(m_strVal) AndAlso (m_strVal.Length > 9) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "Sellingside_code", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If

                                m_strVal = p_hashVal.Item("SELL_COUNTRY_CODE").ToString
                                If Not String.IsNullOrEmpty(m_strVal) AndAlso Not IsCountryCode(m_strVal) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If

                                m_strVal = p_hashVal.Item("SELL_AMOUNT").ToString
                                ' SELL_AMOUNT has no emptiness test, unlike the buying side. It
                                ' may have up to 14 characters, and an empty value goes straight
                                ' to IsValidAmount.
                                If m_strVal.Length > 14 Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "Sellingside_amount", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                                If Not IsValidAmount(m_strVal) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                                m_strVal = p_hashVal.Item("STOCKING_PLACE").ToString
                                ' STOCKING_PLACE and, below, SELL_PLACE accept empty, "0" or "1".
                                If Not String.IsNullOrEmpty(m_strVal) AndAlso m_strVal <> "0" AndAlso m_strVal <> "1" Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_STOCKAGE_INCORRECT", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If

                                m_strVal = p_hashVal.Item("SELL_PLACE").ToString
                                If Not String.IsNullOrEmpty(m_strVal) AndAlso m_strVal <> "0" AndAlso m_strVal <> "1" Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MODE_VENTE_INCORRECT", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If

                                m_strVal = p_hashVal.Item("EXPIRATION_DATE").ToString
                                If Not String.IsNullOrEmpty(m_strVal) Then
                                    If Not (IsValidDate(m_strVal)) Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                End If

                                ' "V" keeps all the buy/sell data and clears only TEXTELIBRE.
                                p_hashVal.Item("TEXTELIBRE") = ""

                            ElseIf String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "W") = 0 Then
                                ' "W": ACTION_TYPE must be empty, "0" or "1", and ACTION_CODE may
                                ' have up to 3 characters. The capital countries, BUY_AMOUNT and
                                ' TEXTELIBRE (a fixed limit of 140 characters) are validated next,
                                ' and then the buy/sell fields other than BUY_AMOUNT are blanked.
                                m_strVal = p_hashVal.Item("ACTION_TYPE").ToString
                                If Not String.IsNullOrEmpty(m_strVal) AndAlso m_strVal <> "0" AndAlso m_strVal <> "1" Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_ACTION_INCORRECT", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                                m_strVal = p_hashVal.Item("ACTION_CODE").ToString
                                If Not String.IsNullOrEmpty(m_strVal) AndAlso m_strVal.Length > 3 Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "Action_code", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If

                                m_strVal = p_hashVal.Item("CAPITAL_ORIG_COUNTRY").ToString
                                If Not String.IsNullOrEmpty(m_strVal) AndAlso Not IsCountryCode(m_strVal) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                                m_strVal = p_hashVal.Item("CAPITAL_DEST_COUNTRY").ToString
                                If Not String.IsNullOrEmpty(m_strVal) AndAlso Not IsCountryCode(m_strVal) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYS_DECLAR", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If

                                m_strVal = p_hashVal.Item("BUY_AMOUNT").ToString
                                If Not String.IsNullOrEmpty(m_strVal) AndAlso Not IsValidAmount(m_strVal) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If

                                m_strVal = p_hashVal.Item("TEXTELIBRE").ToString
                                If Not String.IsNullOrEmpty(m_strVal) AndAlso p_hashVal.Item("TEXTELIBRE").ToString.Length > 140 Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_TEX", 140, p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If

                                p_hashVal.Item("BUY_TEXT") = ""
                                p_hashVal.Item("BUY_CODE") = ""
                                p_hashVal.Item("BUY_COUNTRY_CODE") = ""
                                p_hashVal.Item("SELL_TEXT") = ""
                                p_hashVal.Item("SELL_CODE") = ""
                                p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                                p_hashVal.Item("SELL_AMOUNT") = ""
                                p_hashVal.Item("STOCKING_PLACE") = ""
                                p_hashVal.Item("SELL_PLACE") = ""
                                p_hashVal.Item("EXPIRATION_DATE") = ""
                            End If

                        Else

                            ' An empty DE motif blanks all series, COUNTRY and the other reporting
                            ' fields.
                            For i = 1 To 12 'reinitialisation des champs inutil
                                p_hashVal.Item("MOTIF_ECO" & i.ToString) = ""
                                p_hashVal.Item("AMOUNT" & i.ToString) = ""
                                p_hashVal.Item("DATE" & i.ToString) = ""
                            Next

                            p_hashVal.Item("COUNTRY") = ""
                            p_hashVal.Item("ID_LZB") = ""
                            p_hashVal.Item("BRANCH_ID_LZB") = ""
                            p_hashVal.Item("PAYOR_ID_LZB") = ""
                            p_hashVal.Item("BUY_TEXT") = ""
                            p_hashVal.Item("BUY_CODE") = ""
                            p_hashVal.Item("BUY_COUNTRY_CODE") = ""
                            p_hashVal.Item("BUY_AMOUNT") = ""
                            p_hashVal.Item("SELL_TEXT") = ""
                            p_hashVal.Item("SELL_CODE") = ""
                            p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                            p_hashVal.Item("SELL_AMOUNT") = ""
                            p_hashVal.Item("STOCKING_PLACE") = ""
                            p_hashVal.Item("SELL_PLACE") = ""
                            p_hashVal.Item("EXPIRATION_DATE") = ""
                            p_hashVal.Item("ACTION_TYPE") = ""
                            p_hashVal.Item("ACTION_CODE") = ""
                            p_hashVal.Item("CAPITAL_ORIG_COUNTRY") = ""
                            p_hashVal.Item("CAPITAL_DEST_COUNTRY") = ""
                            p_hashVal.Item("TEXTELIBRE") = ""
                        End If

                    ElseIf String.Compare(m_strPaysPayeur, "NL") = 0 Then
                        'motif E0 et type NL
                        Select Case GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtecoreason", "NO")
                            ' NL: MOTIF_ECO1 is checked with IsEcomotifNL. A non-empty motif then
                            ' governs PRODUCT_CODE: "GO" requires a code that passes
                            ' IsProductCode, "DK" clears it, and any other motif validates it only
                            ' when present.
                            Case "YES"
                                If String.Compare(m_strBicDmde, m_strBicPaye) <> 0 Then
                                    If Not String.IsNullOrEmpty(p_hashVal.Item("MOTIF_ECO1").ToString) Then
                                        If Not IsEcomotifNL(p_hashVal.Item("MOTIF_ECO1").ToString) Then
                                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOM", "", p_hwdRjFile, "vts")
                                            p_blnSuccess = False
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            Case Else
                                If m_blnStrictCtrl AndAlso Not String.IsNullOrEmpty(p_hashVal.Item("MOTIF_ECO1").ToString) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOMI", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                        End Select

                        If String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "") <> 0 Then
                            m_strVal = p_hashVal.Item("PRODUCT_CODE").ToString
                            If String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "GO") = 0 Then
                                If Not String.IsNullOrEmpty(m_strVal) Then
                                    If Not IsProductCode(m_strVal) Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LE_CODE_PRODUIT_INVALIDE", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                Else
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LE_CODE_PRODUIT_INVALIDE", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            ElseIf String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "DK") = 0 Then 'ECO4
                                p_hashVal.Item("PRODUCT_CODE") = ""
                            Else
                                If (Not String.IsNullOrEmpty(m_strVal)) AndAlso (Not IsProductCode(m_strVal)) Then
                                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LE_CODE_PRODUIT_INVALIDE", "", p_hwdRjFile, "vts")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If
                            End If

                            ' For motifs other than "GO", the three DNB codes are capped at 4, 8
                            ' and 2 characters. "TR" requires the trading and goods transit codes,
                            ' and "OV" and "ER" require the record number; "TR" with an empty
                            ' DNB_GOODS_TRANSIT_CODE gives DNB_goods_transit_code2. "GO" clears
                            ' all three codes.
                            If String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "GO") <> 0 Then
                                m_strVal = p_hashVal.Item("DNB_TRADING_TRANSIT_CODE").ToString
                                If Not String.IsNullOrEmpty(m_strVal) Then
                                    If m_strVal.Length > 4 Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "DNB_trading_transit_code1", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                Else
                                    If String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "TR") = 0 Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "DNB_trading_transit_code2", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                End If
                                m_strVal = p_hashVal.Item("DNB_RECORD_NUMBER_CODE").ToString
                                If Not String.IsNullOrEmpty(m_strVal) Then
                                    If m_strVal.Length > 8 Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "DNB_record_number_code1", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                Else
                                    If String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "OV") = 0 Or String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "ER") = 0 Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "DNB_record_number_code2", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                End If
                                m_strVal = p_hashVal.Item("DNB_GOODS_TRANSIT_CODE").ToString
                                If Not String.IsNullOrEmpty(m_strVal) Then
                                    If m_strVal.Length > 2 Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "DNB_goods_transit_code1", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                Else
                                    If String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "TR") = 0 Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "DNB_goods_transit_code2", "", p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                End If
                            Else
                                p_hashVal.Item("DNB_TRADING_TRANSIT_CODE") = ""
                                p_hashVal.Item("DNB_RECORD_NUMBER_CODE") = ""
                                p_hashVal.Item("DNB_GOODS_TRANSIT_CODE") = ""
                            End If

                            'contrôle texte libre (ECO4)
                            If String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "DK") = 0 Then
                                ' "DK" gets a free-text limit of 80 characters, so 90 characters
                                ' with "DK" are rejected and the reject carries "80".
                                m_LengthMax = 80
                            ElseIf String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "TR") <> 0 Or String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "SE") <> 0 Then
                                m_LengthMax = 40
                            Else
                                m_LengthMax = GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtfreetext", 0)
                            End If

                            ' "TR" and "SE" blank TEXTELIBRE. Other motifs have a non-empty text
                            ' checked against the limit chosen above.
                            If String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "TR") <> 0 And String.Compare(p_hashVal.Item("MOTIF_ECO1").ToString, "SE") <> 0 Then
                                m_strVal = p_hashVal.Item("TEXTELIBRE").ToString
                                If Not String.IsNullOrEmpty(m_strVal) Then
                                    If m_strVal.Length > m_LengthMax Then
                                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_TEX", m_LengthMax.ToString, p_hwdRjFile, "vts")
                                        p_blnSuccess = False
                                        Exit Sub
                                    End If
                                End If
                            Else
                                p_hashVal.Item("TEXTELIBRE") = ""
                            End If
                        Else
                            ' An empty NL motif blanks the series and the other reporting fields,
                            ' TEXTELIBRE included.
                            For i = 1 To 12 'reinitialisation des champs inutil
                                p_hashVal.Item("MOTIF_ECO" & i.ToString) = ""
                                p_hashVal.Item("AMOUNT" & i.ToString) = ""
                                p_hashVal.Item("DATE" & i.ToString) = ""
                            Next
                            p_hashVal.Item("COUNTRY") = ""
                            p_hashVal.Item("ID_LZB") = ""
                            p_hashVal.Item("BRANCH_ID_LZB") = ""
                            p_hashVal.Item("PAYOR_ID_LZB") = ""
                            p_hashVal.Item("BUY_TEXT") = ""
                            p_hashVal.Item("BUY_CODE") = ""
                            p_hashVal.Item("BUY_COUNTRY_CODE") = ""
                            p_hashVal.Item("BUY_AMOUNT") = ""
                            p_hashVal.Item("SELL_TEXT") = ""
                            p_hashVal.Item("SELL_CODE") = ""
                            p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                            p_hashVal.Item("SELL_AMOUNT") = ""
                            p_hashVal.Item("STOCKING_PLACE") = ""
                            p_hashVal.Item("SELL_PLACE") = ""
                            p_hashVal.Item("EXPIRATION_DATE") = ""
                            p_hashVal.Item("ACTION_TYPE") = ""
                            p_hashVal.Item("ACTION_CODE") = ""
                            p_hashVal.Item("CAPITAL_ORIG_COUNTRY") = ""
                            p_hashVal.Item("CAPITAL_DEST_COUNTRY") = ""
                            p_hashVal.Item("TEXTELIBRE") = ""
                        End If
                    Else
                        ' Payer countries other than FR, ES, BE, DE and NL get only the Vtfreetext
                        ' length check (default 0, so any non-empty text is rejected). Their
                        ' reporting fields keep the values from the file.
                        m_LengthMax = GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "Vtfreetext", 0)
                        m_strVal = p_hashVal.Item("TEXTELIBRE").ToString
                        If Not String.IsNullOrEmpty(m_strVal) Then
                            If m_strVal.Length > m_LengthMax Then
                                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_TEX", m_LengthMax.ToString, p_hwdRjFile, "vts")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                    End If
                Else
                    ' Reached when DIRECT_DECLARANT is "1". No reporting check runs, and every
                    ' reporting field is blanked, PRODUCT_CODE and the DNB codes included.
                    For i = 1 To 12 'reinitialisation des champs inutil
                        p_hashVal.Item("MOTIF_ECO" & i.ToString) = ""
                        p_hashVal.Item("AMOUNT" & i.ToString) = ""
                        p_hashVal.Item("DATE" & i.ToString) = ""
                    Next
                    p_hashVal.Item("COUNTRY") = ""
                    p_hashVal.Item("ID_LZB") = ""
                    p_hashVal.Item("BRANCH_ID_LZB") = ""
                    p_hashVal.Item("PAYOR_ID_LZB") = ""
                    p_hashVal.Item("BUY_TEXT") = ""
                    p_hashVal.Item("BUY_CODE") = ""
                    p_hashVal.Item("BUY_COUNTRY_CODE") = ""
                    p_hashVal.Item("BUY_AMOUNT") = ""
                    p_hashVal.Item("SELL_TEXT") = ""
                    p_hashVal.Item("SELL_CODE") = ""
                    p_hashVal.Item("SELL_COUNTRY_CODE") = ""
                    p_hashVal.Item("SELL_AMOUNT") = ""
                    p_hashVal.Item("STOCKING_PLACE") = ""
                    p_hashVal.Item("SELL_PLACE") = ""
                    p_hashVal.Item("EXPIRATION_DATE") = ""
                    p_hashVal.Item("ACTION_TYPE") = ""
                    p_hashVal.Item("ACTION_CODE") = ""
                    p_hashVal.Item("CAPITAL_ORIG_COUNTRY") = ""
                    p_hashVal.Item("CAPITAL_DEST_COUNTRY") = ""
                    p_hashVal.Item("PRODUCT_CODE") = ""
                    p_hashVal.Item("DNB_TRADING_TRANSIT_CODE") = ""
                    p_hashVal.Item("DNB_RECORD_NUMBER_CODE") = ""
                    p_hashVal.Item("DNB_GOODS_TRANSIT_CODE") = ""
                    p_hashVal.Item("TEXTELIBRE") = ""
                End If
            End If

            ' m_objDateTime is a class field advanced by one second per record that reaches this
            ' point, so such records of the same run get distinct DATE_TIME_CREAT values. Together
            ' with RANDOM and the batch id, this value locates the inserted row below. The format
            ' yields an ODBC timestamp escape {ts 'yyyy-MM-dd HH:mm:ss'} with invariant digits;
            ' the backslashes stop t, s and the quotes from being read as format characters.
            m_objDateTime = m_objDateTime.AddSeconds(1)
            p_hashVal.Item("DATE_TIME_CREAT") = m_objDateTime.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)

            ' Every key left in p_hashVal becomes a column, except IDTRSVIR, NUMTRN and
            ' LIB_REMISE. Hashtable order is unspecified, but each key's column and value are
            ' appended in the same pass, so the two lists stay aligned. A key absent from
            ' p_hashType throws into the outer Catch.
            hmTmp2 = p_hashVal.GetEnumerator
            While (hmTmp2.MoveNext)
                If String.Compare(hmTmp2.Key.ToString, "IDTRSVIR") <> 0 And String.Compare(hmTmp2.Key.ToString, "NUMTRN") <> 0 And String.Compare(hmTmp2.Key.ToString, "LIB_REMISE") <> 0 Then
                    m_strVal = ""
                    ' The first item is appended without a comma, so keys A then B give "A,B"; the
                    ' value list below follows the same rule.
                    If l_strInsColumns.Length = 0 Then
                        l_strInsColumns.Append(hmTmp2.Key.ToString)
                    Else
                        l_strInsColumns.Append(",")
                        l_strInsColumns.Append(hmTmp2.Key.ToString)
                    End If
                    If String.Compare(hmTmp2.Key.ToString, "REC_DATE") = 0 Then
                        ' REC_DATE ignores whatever p_hashVal holds and takes the database clock
                        ' through the ODBC function {fn now()}. DATE_TIME_CREAT is already an
                        ' escape literal and skips FormatValue; every other value goes through
                        ' FormatValue with its type name from p_hashType.
                        m_strVal = "{fn now()}"
                    ElseIf String.Compare(hmTmp2.Key.ToString, "DATE_TIME_CREAT") = 0 Then
                        m_strVal = hmTmp2.Value.ToString
                    Else
                        m_strVal = hmTmp2.Value.ToString
                        FormatValue(m_strVal, p_hashType.Item(hmTmp2.Key.ToString).ToString)
                    End If
                    If l_strInsVal.Length = 0 Then
                        l_strInsVal.Append(m_strVal.ToString)
                    Else
                        l_strInsVal.Append(",")
                        l_strInsVal.Append(m_strVal.ToString)
                    End If
                End If
            End While

            l_strSQL.Append(" INSERT INTO VIR (")
            l_strSQL.Append(l_strInsColumns.ToString)
            l_strSQL.Append(") VALUES (")
            l_strSQL.Append(l_strInsVal)
            l_strSQL.Append(")")

            'insert téte
            p_oCmd.CommandText = l_strSQL.ToString
            ' adExecuteNoRecords tells ADO that the statement returns no rows. An error here is
            ' not caught locally and ends in the outer Catch as [3001].
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            l_strSQL.Remove(0, l_strSQL.Length)


            ' The new row is found by RANDOM (formatted as in the INSERT), IDBATCH and
            ' DATE_TIME_CREAT, and its IDTRSVIR is read from the first row returned. If nothing
            ' matches, reading Fields at EOF raises an ADO error that reaches the outer Catch.
            l_strSQL.Append("select IDTRSVIR from VIR where RANDOM = ")
            m_strVal = p_hashVal.Item("RANDOM").ToString
            FormatValue(m_strVal, p_hashType.Item("RANDOM").ToString)
            l_strSQL.Append(m_strVal)
            l_strSQL.Append(" AND IDBATCH = ")
            l_strSQL.Append(p_lngIdBatch.ToString)
            l_strSQL.Append(" AND DATE_TIME_CREAT = ")
            l_strSQL.Append(p_hashVal.Item("DATE_TIME_CREAT").ToString)

            p_oCmd.CommandText = l_strSQL.ToString
            m_rs = p_oCmd.Execute()
            l_strSQL.Remove(0, l_strSQL.Length)

            l_idvirement = CType(m_rs.Fields("IDTRSVIR").Value, Long)
            m_rs.Close()
            m_rs = Nothing

            ' m_UpdateStatus receives the new id and the values as rewritten above, including the
            ' resolved ACCT_FROM and the defaulted BENEF_NAME.
            Call m_UpdateStatus(p_oCmd, l_idvirement.ToString, p_hashVal.Item("STATUS").ToString, p_hashVal.Item("ACCT_FROM").ToString, p_hashVal.Item("AMOUNT").ToString, p_hashVal.Item("CURRENCY_AMOUNT").ToString, p_hashVal.Item("OP_DATE").ToString, p_hashVal.Item("BENEF_NAME").ToString, p_hashVal.Item("PAYE").ToString, p_hashVal.Item("OP_DATE_INIT").ToString, "")

            'Get URL DOcument
            If GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "vturldoc", 0) = 1 Then
                ' p_blnSuccess is set True before each follow-up, so the called method only has to
                ' clear it. A False result ends the sub before the invoice step; this sub issues
                ' no delete for the row already inserted.
                p_blnSuccess = True
                Call m_CtrlII_urlvir(p_oCmd, p_hashVal, "vts", l_idvirement, p_hwdRjFile, p_blnSuccess, p_i)
                If p_blnSuccess = False Then Exit Sub
            End If

            'Handle structured invoices
            If String.Compare(GetValueProfilEx(SERVICE_NAME, DSN_APP, m_strProfil, "vtinvoicestructuredmode", "NO"), "YES") = 0 Then
                ' l_hmInv pairs each vx setting name with its vt counterpart. It is passed to
                ' m_CtrlII_invoices together with "vts", the profile name and the new IDTRSVIR.
                Dim l_hmInv As New Hashtable

                l_hmInv.Add("vxinvoicelibstructured", "vtinvoicelibstructured")
                l_hmInv.Add("vxinvoicerefstructured", "vtinvoicerefstructured")
                l_hmInv.Add("vxinvoicedatestructured", "vtinvoicedatestructured")
                l_hmInv.Add("vxinvoiceamountstructured", "vtinvoiceamountstructured")
                l_hmInv.Add("vxinvoicexmltype", "vtinvoicexmltype")
                l_hmInv.Add("vxurldoc", "vturldoc")

                p_blnSuccess = True
                m_CtrlII_invoices(l_hmInv, p_hashVal, p_oCmd, p_blnSuccess, p_hwdRjFile, p_i, p_lngIdBatch, "vts", m_strProfil, l_idvirement)
                l_hmInv = Nothing

                If p_blnSuccess = False Then Exit Sub
            End If
            ' Reached only when every check, the insert and any enabled follow-up have succeeded.
            p_blnSuccess = True
        Catch ex As Exception
            ' Unexpected errors are reported through RaiseComException with code [3001] instead of
            ' a reject entry. These include a key missing from p_hashVal or p_hashType and a
            ' failed INSERT. WriteStackTrace lets only the first such error carry its stack
            ' trace, wrapped in an XML comment.
            Call FreeDbContext(m_rs, Nothing, Nothing, 0)
            If WriteStackTrace = False Then
                WriteStackTrace = True
                Call RaiseComException("[3001]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                Call RaiseComException("[3001]" & ex.Message)
            End If
            Exit Sub
        Finally
            ' The Finally block runs on every exit, early Exit Sub included, so a recordset left
            ' open by a reject path is handed to FreeDbContext here. On the error path,
            ' FreeDbContext has already run once in the Catch.
            Call FreeDbContext(m_rs, Nothing, Nothing, 0)
            hmTmp2 = Nothing
            l_strInsColumns = Nothing
            l_strInsVal = Nothing
            m_strVal = Nothing
            m_strProfil = Nothing
            m_strBicDmde = Nothing
            m_strBicPaye = Nothing
            m_strPaysPayeur = Nothing
            m_strLibBank = Nothing
            m_strPaysPaye = Nothing
            m_strBanqueEmetNom = Nothing
            m_strBanqueEmetAdresse1 = Nothing
            m_strBanqueEmetVille = Nothing
        End Try
    End Sub
#End Region

End Class
