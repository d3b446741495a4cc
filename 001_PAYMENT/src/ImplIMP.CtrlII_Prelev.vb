' Validates one direct-debit import record (transaction type 6) held in p_hashVal against the
' database and its payment profile, then inserts it into VIR and passes the new row to
' m_UpdateStatus. The checks run in a fixed order: type, category, issuing bank, then the
' category/bank profile. That profile sets l_strProName, which every later GetValueProfilEx call
' reads, and it is followed by payer, beneficiary, account and per-field profile rules. The first
' check that fails writes a reject through m_GenXmlRptRejet to p_hwdRjFile, sets p_blnSuccess to
' False and leaves; an exception outside the local Try blocks goes to RaiseComException instead.
' Lookups that pass are remembered in the class-level m_Hash* tables, so later records with the
' same keys skip those queries. Several checks also rewrite fields of p_hashVal, such as IDPROFIL,
' DONORDRE, FINALITY, STATUS, DOCREF and IMP_FRAIS, before the fields become insert columns.
Imports System.Text
Imports ADODB

Partial Public Class ImplIMP
    Inherits BASE

#Region "Membres privés"

#End Region

#Region "OpEn"

#Region "Prélèvement"
    '----------------------------
    'Function       : m_CtrlII_prelev
    'Description    :
    'Paramétres In  :
    'Paramétres Out :
    'Retour         :
    '   Object      : Information
    'Remarques      :
    '   N°           Ticket          Date        Auteur          Object
    '----------------------------------------------------------------------------------------------------------
    Private Sub m_CtrlII_prelev(ByRef p_hashType As Hashtable, ByRef p_hashVal As Hashtable, ByRef p_oCmd As Command, ByRef p_blnSuccess As Boolean, ByRef p_hwdRjFile As IO.StreamWriter, ByRef p_hwdRptFile As IO.StreamWriter, ByVal p_i As Integer, ByVal p_lngIdBatch As Long)
        ' l_strSQL is one buffer reused by every query below. Each block appends its text,
        ' executes it, then empties the buffer with Remove, so the next block starts from an empty
        ' string. l_strLev and l_strVal stay empty until the final loop, where they collect the
        ' column list and the value list of the VIR insert.
        Dim l_strSQL As New StringBuilder("", 4096)
        Dim l_strLev As New StringBuilder("", 4096)
        Dim l_strVal As New StringBuilder("", 4096)
        ' Scratch value reused by almost every check for the field being examined. In the
        ' beneficiary section it carries the RIB read from BENEF_TMP or BENEF until that RIB is
        ' compared or tested for emptiness.
        Dim l_strTemp As String = ""
        ' Set once, from PROFIL_PAY or from the profile cache. Every GetValueProfilEx call
        ' afterwards passes it, so it must be set before any profile rule is read.
        Dim l_strProName As String = Nothing    'Nom du profil 
        ' Both non-resident flags stay Nothing unless their lookups run. The eco-reason check near
        ' the end compares them with "1", so Nothing counts as resident there.
        Dim l_strNonresBenef As String = Nothing    'Non résident du bénéficiaire
        Dim l_strNonresPaye As String = Nothing     'Non résident du payé
        ' Set from BENEF only in the path where the beneficiary must already exist. The
        ' domestic-payment check compares it with the credited bank country.
        Dim l_strPaysBnqBenef As String = Nothing   'Code pays de la banque
        Dim l_strPaysBnqPaye As String = Nothing    'Code pays de la banque
        Dim l_strLibBnqPaye As String = Nothing     'Libelle banque de l'agence
        Dim l_strRIBBenefDB As String = Nothing     'Rib benef de la table benef
        Dim l_rs As Recordset = Nothing
        ' These four options come from OPT_IMPORT2 per category, or from its cache. They choose
        ' between checking an existing beneficiary and handing creation or update to
        ' m_CtrlIIBenefFromVirImp. They also choose between the BENEF_TMP comparison and the
        ' BENEF-only check.
        Dim l_intMajBenefOnly As Integer        'Mise à jour beneficiare seulement
        ' Passed to m_CtrlIIBenefFromVirImp and tested right after the call. True makes this
        ' method fail the record without writing a reject line of its own.
        Dim l_blnIsInvalidRetCodeBankId As Boolean = False      'TRUE:CodeBanque destinataire invalide
        ' Holds the profile's maximum beneficiary label length; 35 is the default passed to
        ' GetValueProfilEx. It is used by every label length test below.
        Dim l_intPrThpNameMaxLength As Integer = 0              'Valeur max longueur du libellé du bénéficiare
        Dim l_intError As Integer
        Dim l_intCreaMajBenef As Integer        'Création, MAJ beneficiaire 
        Dim l_intConvRibTiers As Integer        'Conversion code banque du tiers
        Dim l_intCodeBicTiers As Integer        'Déduction code bic du tiers
        ' Only receives TryParse output. The parse result alone decides, and the parsed number is
        ' never read.
        Dim l_lngNumCheck As Long
        ' Used once, to walk p_hashVal when building the insert.
        Dim l_hashIndex As IDictionaryEnumerator = Nothing
        Try

            ' p_hashVal must hold every key this method reads: a missing key returns Nothing, and
            ' the ToString that follows raises into the outer Catch instead of producing a reject.
            ' An empty type and a type other than "6" get different reject keys, so the reject
            ' file tells them apart.
            l_strTemp = p_hashVal("VIR_TYPE").ToString
            If String.IsNullOrEmpty(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_DE_TRANSA", "", p_hwdRjFile, "prelev")
                p_blnSuccess = False
                Exit Sub
            End If
            ' String.Compare is case-sensitive and does not trim, so " 6" and "06" are rejected
            ' like any other type.
            If String.Compare(l_strTemp, "6") <> 0 Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_DE_TRANSAC", "", p_hwdRjFile, "prelev")
                p_blnSuccess = False
                Exit Sub
            End If
            ' A DBNull category gives "" through ToString and is stored back as "". The cache
            ' lookup and the numeric test then work on a plain string, and an empty category fails
            ' TryParse and is rejected.
            If String.IsNullOrEmpty(p_hashVal("IDCAT").ToString) Then p_hashVal("IDCAT") = ""

            'IDCAT validity check and at the same time check if the corresponding transaction is assigned to the current user
            If Not m_HashTrnCat.ContainsKey(p_hashVal("IDCAT").ToString) Then
                ' The category is appended to the SQL without quotes, so it must parse as a Long
                ' first. A value such as "12a" is rejected before any query is built.
                If Not Long.TryParse(p_hashVal("IDCAT").ToString, l_lngNumCheck) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CATEGORIE_DE_TRA", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If
                ' A category passes only if it is of type 6 for the current entity and is not
                ' listed in AUTOACCTRANS for the current user. A listing there returns the same
                ' empty result as a category that does not exist.
                l_strSQL.Append("Select IDCAT from CAT_TRANS_PAY where TYPETRANS=6 and IDCAT= ")
                l_strSQL.Append(p_hashVal("IDCAT").ToString)
                l_strSQL.Append(" and VPNAME ='")
                l_strSQL.Append(Entity_Name)
                l_strSQL.Append("' and IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
                l_strSQL.Append(User_Name)
                l_strSQL.Append("')")

                Try
                    ' An execution error is caught here and becomes an IDS_ERREUR_DE_R reject
                    ' carrying the driver message. A failing query therefore rejects just this
                    ' record instead of reaching the outer Catch.
                    p_oCmd.CommandText = l_strSQL.ToString
                    l_rs = p_oCmd.Execute
                    l_strSQL.Remove(0, l_strSQL.Length)
                Catch ex As Exception
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End Try
                ' No row covers an unknown category, one of another entity or type, or one
                ' excluded for this user; all of these share one reject key.
                If l_rs.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CATEGORIE_DE_TRA", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If
                l_rs.Close()
                l_rs = Nothing
                ' A category is cached only after it passes, so later records with the same
                ' category skip the query, while an invalid category is queried again each time it
                ' appears.
                m_HashTrnCat.Add(p_hashVal("IDCAT").ToString, "")
            End If

            ' The issuing bank is mandatory; an empty value takes the Else branch, which has its
            ' own reject key.
            l_strTemp = p_hashVal("BANKEMET").ToString
            If Not String.IsNullOrEmpty(l_strTemp) Then
                If Not m_HashIsCtrlBk.ContainsKey(l_strTemp) Then
                    ' The bank must exist in ENTITE with TYPE_PARTENAIRE = 1. The query uses the
                    ' trimmed value with quotes doubled, but the cache is keyed on the raw text,
                    ' so "BK1" and "BK1 " are checked separately and get the same answer from the
                    ' database.
                    l_strSQL.Append("Select VPNAME from ENTITE where VPNAME = '")
                    l_strSQL.Append(l_strTemp.Replace("'", "''").Trim)
                    l_strSQL.Append("' and TYPE_PARTENAIRE = 1")

                    Try
                        p_oCmd.CommandText = l_strSQL.ToString
                        l_rs = p_oCmd.Execute
                        l_strSQL.Remove(0, l_strSQL.Length)
                    Catch ex As Exception
                        l_rs = Nothing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End Try
                    If l_rs.EOF Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BANQUE_EMET", "", p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    l_rs.Close()
                    l_rs = Nothing
                    m_HashIsCtrlBk.Add(l_strTemp, "")
                End If
            Else
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BANQUE_EMETT", "", p_hwdRjFile, "prelev")
                p_blnSuccess = False
                Exit Sub
            End If


            'Controle sur le couple categorie-Banque
            If Not m_HashIsCtrlProf.ContainsKey(p_hashVal("IDCAT").ToString & " - " & p_hashVal("BANKEMET").ToString & " / ") Then
                'profil de transaction == Nom du profil
                l_strSQL.Append("Select IDPROFIL,PROFORMNAME from PROFIL_PAY where TYPETRANS=6 and VPNAME='")
                ' The profile is found from the entity, the issuing bank used as CODEAGENCE, and
                ' the category for type 6. The cache key joins category and bank, so category 12
                ' with bank BK1 gives "12 - BK1 / ", which holds {IDPROFIL, PROFORMNAME}.
                l_strSQL.Append(Entity_Name)
                l_strSQL.Append("' AND CODEAGENCE=N'")
                l_strSQL.Append(p_hashVal("BANKEMET").ToString.Replace("'", "''").Trim)
                l_strSQL.Append("' AND CATEGORIE=")
                l_strSQL.Append(p_hashVal("IDCAT").ToString)

                Try
                    p_oCmd.CommandText = l_strSQL.ToString
                    l_rs = p_oCmd.Execute
                    l_strSQL.Remove(0, l_strSQL.Length)
                Catch ex As Exception
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End Try
                ' Without a profile none of the later profile rules can be read, so a missing
                ' profile ends the check here.
                If l_rs.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAS_DE_PROF", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If
                ' If several rows match, only the first row returned is used. IDPROFIL is written
                ' into p_hashVal and therefore becomes a column of the final insert.
                l_strProName = l_rs.Fields("PROFORMNAME").Value.ToString
                p_hashVal("IDPROFIL") = l_rs.Fields("IDPROFIL").Value.ToString
                m_HashIsCtrlProf.Add(p_hashVal("IDCAT").ToString & " - " & p_hashVal("BANKEMET").ToString & " / ", New String() {p_hashVal("IDPROFIL").ToString, l_strProName})
                l_rs.Close()
                l_rs = Nothing
            Else
                ' On a cache hit the two values are read back by position: index 1 is the profile
                ' name and index 0 is IDPROFIL. Both paths therefore leave l_strProName and
                ' p_hashVal in the same state.
                l_strProName = CType(m_HashIsCtrlProf(p_hashVal("IDCAT").ToString & " - " & p_hashVal("BANKEMET").ToString & " / "), String())(1)
                p_hashVal("IDPROFIL") = CType(m_HashIsCtrlProf(p_hashVal("IDCAT").ToString & " - " & p_hashVal("BANKEMET").ToString & " / "), String())(0)
            End If

            'prdebitor
            'Longueur max du libelle du bénéficiaire  ==> PrThpNameMaxLength
            l_intPrThpNameMaxLength = GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "Prthpnamemaxlength", 35)

            'presentation
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prpresentation", "NO"), "YES") = 0 Then

                'But ==> DONORDRE
                l_strTemp = p_hashVal("DONORDRE").ToString
                ' When the profile's prpresentation setting is "YES", DONORDRE must be filled and
                ' must exist as a VPNAME in SIGN_ENT. Only its existence is tested; the
                ' NONRESIDENT column it selects is not read. Otherwise the Else branch overwrites
                ' DONORDRE with PAYE.
                If Not String.IsNullOrEmpty(l_strTemp) Then
                    If Not m_HashIsCtrlDon.ContainsKey(l_strTemp) Then
                        l_strSQL.Append("Select NONRESIDENT from SIGN_ENT where VPNAME = '")
                        l_strSQL.Append(l_strTemp.Replace("'", "''").Trim)
                        l_strSQL.Append("'")

                        Try
                            p_oCmd.CommandText = l_strSQL.ToString
                            l_rs = p_oCmd.Execute
                            l_strSQL.Remove(0, l_strSQL.Length)
                        Catch ex As Exception
                            l_rs = Nothing
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End Try
                        If l_rs.EOF Then
                            'Erreur
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NOTEXIST_PRESENTATIONNAME", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                        l_rs.Close()
                        l_rs = Nothing
                        ' Only names found in SIGN_ENT are cached, so a missing name is queried
                        ' and rejected again on each record that carries it.
                        m_HashIsCtrlDon.Add(l_strTemp, "")
                    End If
                Else
                    'Erreur
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MISSING_PRESENTATIONNAME", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If
            Else
                ' With the presentation rule off, any DONORDRE supplied in the file is discarded
                ' and replaced by the payer name.
                p_hashVal("DONORDRE") = p_hashVal("PAYE").ToString
            End If

            'precoreason
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "precoreason", "NO"), "YES") = 0 Then
                'création des variables qui vont servire à la verificationd de la nature de paiement
                'débiteur --> PAYE , créditeur-->DONORDRE, créditée-->ACCT_FROM, débitée-->ACCT_IBAN
                'nonresident au niveau du débiteur PAYE 
                If Not m_HashIsCtrlPayeRes.ContainsKey(p_hashVal("PAYE").ToString) Then
                    ' Under precoreason the payer's non-resident flag is looked up. Unlike the
                    ' DONORDRE check, a PAYE absent from SIGN_ENT is not an error and counts as
                    ' "0". The flag itself is cached per PAYE, so a repeat record gets it back in
                    ' the Else branch.
                    l_strSQL.Append("Select NONRESIDENT from SIGN_ENT where VPNAME = '")
                    l_strSQL.Append(p_hashVal("PAYE").ToString.Replace("'", "''").Trim)
                    l_strSQL.Append("'")

                    Try
                        p_oCmd.CommandText = l_strSQL.ToString
                        l_rs = p_oCmd.Execute
                        l_strSQL.Remove(0, l_strSQL.Length)
                    Catch ex As Exception
                        l_rs = Nothing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End Try
                    If Not l_rs.EOF Then
                        l_strNonresPaye = l_rs.Fields("NONRESIDENT").Value.ToString
                    Else
                        l_strNonresPaye = "0"
                    End If
                    m_HashIsCtrlPayeRes.Add(p_hashVal("PAYE").ToString, l_strNonresPaye)
                    l_rs.Close()
                    l_rs = Nothing
                Else
                    l_strNonresPaye = m_HashIsCtrlPayeRes(p_hashVal("PAYE").ToString).ToString
                End If
            End If

            'prpresentationbranch
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prpresentationbranch", "NO"), "YES") = 0 Then

                'agencement ==> PRESENTATION_AGENCE 
                l_strTemp = p_hashVal("PRESENTATION_AGENCE").ToString
                ' The branch cache is consulted before the emptiness test, but only non-empty
                ' codes found in AGENCE are added. An empty or unknown code therefore never enters
                ' the cache and is rejected each time it appears.
                If Not m_HashIsCtrlAg.ContainsKey(l_strTemp) Then
                    If Not String.IsNullOrEmpty(l_strTemp) Then
                        ' The N prefix makes the literal a Unicode string, as in the other lookups
                        ' on code and name columns.
                        l_strSQL.Append("Select CODEAGENCE from AGENCE where CODEAGENCE = N'")
                        l_strSQL.Append(l_strTemp.Replace("'", "''").Trim)
                        l_strSQL.Append("'")

                        Try
                            p_oCmd.CommandText = l_strSQL.ToString
                            l_rs = p_oCmd.Execute
                            l_strSQL.Remove(0, l_strSQL.Length)
                        Catch ex As Exception
                            l_rs = Nothing
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End Try
                        If l_rs.EOF Then
                            'Agence inexistante.
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NOTEXIST_PRESENTATIONBRANCH", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                        l_rs.Close()
                        l_rs = Nothing
                    Else
                        'Vous devez ecrire le nom de l'agence.
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MISSING_PRESENTATIONBRANCH", "", p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    m_HashIsCtrlAg.Add(l_strTemp, "")
                End If

            End If

            'Création ou non, Mise à jour du beneficiare seulement
            If Not m_HashIsCtrlCreaMajBenef.ContainsKey(p_hashVal("IDCAT").ToString) Then
                ' OPT_IMPORT2 holds import options per entity and category. MAJAUTBENEF is
                ' converted directly, while CONVRIBTIERS, DEDUCTCODEBIC and CODEBENEFONLY turn an
                ' empty value into 0. When no row exists all four are 0, which selects the
                ' existing-beneficiary checks with the BENEF_TMP comparison.
                l_strSQL.Append("Select MAJAUTBENEF,CONVRIBTIERS,DEDUCTCODEBIC,CODEBENEFONLY from OPT_IMPORT2 where VPNAME = '")
                l_strSQL.Append(Entity_Name)
                l_strSQL.Append("' and IDCAT=")
                l_strSQL.Append(p_hashVal("IDCAT").ToString)

                Try
                    p_oCmd.CommandText = l_strSQL.ToString
                    l_rs = p_oCmd.Execute
                    l_strSQL.Remove(0, l_strSQL.Length)
                Catch ex As Exception
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End Try
                If Not l_rs.EOF Then
                    l_intCreaMajBenef = CInt(l_rs.Fields("MAJAUTBENEF").Value)

                    If String.IsNullOrEmpty(l_rs.Fields("CONVRIBTIERS").Value.ToString) Then
                        l_intConvRibTiers = 0
                    Else
                        l_intConvRibTiers = CInt(l_rs.Fields("CONVRIBTIERS").Value)
                    End If

                    If String.IsNullOrEmpty(l_rs.Fields("DEDUCTCODEBIC").Value.ToString) Then
                        l_intCodeBicTiers = 0
                    Else
                        l_intCodeBicTiers = CInt(l_rs.Fields("DEDUCTCODEBIC").Value)
                    End If

                    If String.IsNullOrEmpty(l_rs.Fields("CODEBENEFONLY").Value.ToString) Then
                        l_intMajBenefOnly = 0
                    Else
                        l_intMajBenefOnly = CInt(l_rs.Fields("CODEBENEFONLY").Value)
                    End If
                Else
                    l_intCreaMajBenef = 0
                    l_intConvRibTiers = 0
                    l_intCodeBicTiers = 0
                    l_intMajBenefOnly = 0
                End If

                l_rs.Close()
                l_rs = Nothing
                ' The cache array order is fixed: 0 MAJAUTBENEF, 1 CONVRIBTIERS, 2 DEDUCTCODEBIC,
                ' 3 CODEBENEFONLY. The Else branch reads the values back by these indexes, so both
                ' must change together.
                m_HashIsCtrlCreaMajBenef.Add(p_hashVal("IDCAT").ToString, New Integer() {l_intCreaMajBenef, l_intConvRibTiers, l_intCodeBicTiers, l_intMajBenefOnly})
            Else
                l_intCreaMajBenef = CType(m_HashIsCtrlCreaMajBenef(p_hashVal("IDCAT").ToString), Integer())(0)
                l_intConvRibTiers = CType(m_HashIsCtrlCreaMajBenef(p_hashVal("IDCAT").ToString), Integer())(1)
                l_intCodeBicTiers = CType(m_HashIsCtrlCreaMajBenef(p_hashVal("IDCAT").ToString), Integer())(2)
                l_intMajBenefOnly = CType(m_HashIsCtrlCreaMajBenef(p_hashVal("IDCAT").ToString), Integer())(3)
            End If

            ' With MAJAUTBENEF 0 the beneficiary must already exist in BENEF and is only checked.
            ' Any other value sends the record to m_CtrlIIBenefFromVirImp in the Else branch.
            If l_intCreaMajBenef = 0 Then
                'Controle sur le nom du beneficiare
                'prdebitor
                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prdebtor", "NO"), "YES") = 0 Then
                    ' Under prdebtor "YES", an empty DESTINATAIRE is filled from BENEF_LABEL cut
                    ' to a fixed 35 characters, not to the profile maximum; a 40-character label
                    ' keeps its first 35. The filled value is then looked up as a BENEF_NAME, so
                    ' it passes only if it also names a beneficiary.
                    If String.IsNullOrEmpty(p_hashVal("DESTINATAIRE").ToString) Then
                        If p_hashVal("BENEF_LABEL").ToString.Length <= 35 Then
                            p_hashVal("DESTINATAIRE") = p_hashVal("BENEF_LABEL").ToString
                        Else
                            p_hashVal("DESTINATAIRE") = p_hashVal("BENEF_LABEL").ToString.Substring(0, 35)
                        End If
                    End If
                    l_strTemp = p_hashVal("DESTINATAIRE").ToString
                    If String.IsNullOrEmpty(l_strTemp) Then
                        ' Reached when both DESTINATAIRE and BENEF_LABEL were empty, or when the
                        ' label was DBNull.
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DEST_INEX", "", p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End If

                    l_strSQL.Append("Select BENEF_LABEL from BENEF where BENEF_NAME = N'")
                    l_strSQL.Append(l_strTemp.Replace("'", "''").Trim)
                    l_strSQL.Append("' and VPNAME = '")
                    l_strSQL.Append(Entity_Name)
                    l_strSQL.Append("'")

                    Try
                        p_oCmd.CommandText = l_strSQL.ToString
                        l_rs = p_oCmd.Execute
                        l_strSQL.Remove(0, l_strSQL.Length)
                    Catch ex As Exception
                        l_rs = Nothing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End Try

                    If l_rs.EOF Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DEST_INEX", "", p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End If

                    ' The stored label must fit the profile maximum: with a maximum of 35, a
                    ' 36-character BENEF_LABEL is rejected and 35 is passed as the reject detail.
                    ' A DBNull label reads as "" here and passes.
                    If l_rs.Fields("BENEF_LABEL").Value.ToString.Length > l_intPrThpNameMaxLength Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BENEF_LABEL_LEN", l_intPrThpNameMaxLength.ToString, p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End If

                    l_rs.Close()
                    l_rs = Nothing
                End If

                'prdirdebmode
                l_strTemp = p_hashVal("BENEF_NAME").ToString
                ' BENEF_NAME names the payer of this debit and is mandatory in this path.
                If String.IsNullOrEmpty(l_strTemp) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYEUR_INEX", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                ' This second BENEF read supplies the non-resident flag and the bank country used
                ' later by the domestic-payment and eco-reason checks. It also repeats the label
                ' length test, skipping it when the label is DBNull.
                l_strSQL.Append("Select BENEF_NON_RESIDENT,BENEF_BANK_COUNTRY,BENEF_LABEL from BENEF where BENEF_NAME = N'")
                l_strSQL.Append(l_strTemp.Replace("'", "''").Trim)
                l_strSQL.Append("' and VPNAME = '")
                l_strSQL.Append(Entity_Name)
                l_strSQL.Append("'")

                Try
                    p_oCmd.CommandText = l_strSQL.ToString
                    l_rs = p_oCmd.Execute
                    l_strSQL.Remove(0, l_strSQL.Length)
                Catch ex As Exception
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End Try

                If l_rs.EOF Then
                    'Erreur
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAYEUR_INEX", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                Else
                    ' An empty non-resident flag counts as "0", so only a stored "1" marks the
                    ' beneficiary as non-resident later.
                    l_strNonresBenef = l_rs.Fields("BENEF_NON_RESIDENT").Value.ToString
                    If String.IsNullOrEmpty(l_strNonresBenef) Then l_strNonresBenef = "0"
                    l_strPaysBnqBenef = l_rs.Fields("BENEF_BANK_COUNTRY").Value.ToString

                    If Not (l_rs.Fields("BENEF_LABEL").Value Is System.DBNull.Value) Then
                        If l_rs.Fields("BENEF_LABEL").Value.ToString.Length > l_intPrThpNameMaxLength Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BENEF_LABEL_LEN", l_intPrThpNameMaxLength.ToString, p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                End If

                l_rs.Close()
                l_rs = Nothing

                ' With CODEBENEFONLY 0, the RIB sent with this transaction in BENEF_TMP, found by
                ' IDTRSVIR, must equal the RIB already stored in BENEF. With any other value only
                ' the BENEF record itself is checked, in the Else branch.
                If l_intMajBenefOnly = 0 Then

                    'COORDONNEE BANCAIRE
                    'Vérifier nul input
                    'après valider code banque seulement


                    'Code banque du payeur
                    l_strSQL.Append("SELECT BENEF_BANK_COUNTRY,BENEF_RIB_TYPE,BENEF_BIC_CODE,BENEF_RIB,BENEF_LABEL FROM BENEF_TMP WHERE IDTRSVIR = ")
                    Try
                        ' IDTRSVIR is parsed with the invariant culture and rendered again before
                        ' it enters the SQL, so " 42 " becomes 42. A non-numeric value throws
                        ' inside this Try and becomes an IDS_ERREUR_DE_R reject.
                        l_strSQL.Append(Long.Parse(p_hashVal("IDTRSVIR").ToString.Trim, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture))
                        p_oCmd.CommandText = l_strSQL.ToString
                        l_rs = p_oCmd.Execute
                        l_strSQL.Remove(0, l_strSQL.Length)
                    Catch ex As Exception
                        l_rs = Nothing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End Try
                    ' No BENEF_TMP row leaves the RIB empty. The test run after the recordset is
                    ' closed then rejects the record as having no bank identifier.
                    If l_rs.EOF Then
                        '###28.file containing problems with the RIB
                        '###If the debtor bank identification number is not transmitted 
                        l_strTemp = ""
                    Else
                        l_strTemp = l_rs.Fields("BENEF_RIB").Value.ToString
                        'If country debtor is a sepa country bank identifier is forced
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prdirdebmode", ""), "SEPA") = 0 Then
                            If Not IsCountryInSEPAZone(l_rs.Fields("BENEF_BANK_COUNTRY").Value.ToString) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_ZONE_SEPA", "", p_hwdRjFile, "prelev")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                            If CInt(l_rs.Fields("BENEF_RIB_TYPE").Value) <> 1 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_TYPE_IBAN", "", p_hwdRjFile, "prelev")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                            If l_rs.Fields("BENEF_BIC_CODE").Value Is System.DBNull.Value OrElse String.IsNullOrEmpty(l_rs.Fields("BENEF_BIC_CODE").Value.ToString) Then
                                If IsBicMandatory(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prbiccontrol", 0), "DEBTOR") Then
                                    '###prbiccontrol contrôle obligatoire du code bic de la banque du TIERS
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "prelev")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If

                            ElseIf Not (l_rs.Fields("BENEF_BIC_CODE").Value.ToString.Length = 8 OrElse l_rs.Fields("BENEF_BIC_CODE").Value.ToString.Length = 11) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "prelev")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                        ' This label test runs in every mode, on the label stored in BENEF_TMP.
                        If Not (l_rs.Fields("BENEF_LABEL").Value Is System.DBNull.Value) Then
                            If l_rs.Fields("BENEF_LABEL").Value.ToString.Length > l_intPrThpNameMaxLength Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BENEF_LABEL_LEN", l_intPrThpNameMaxLength.ToString, p_hwdRjFile, "prelev")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                    End If

                    l_rs.Close()
                    l_rs = Nothing

                    ' Covers both a missing BENEF_TMP row and a row whose RIB is empty or DBNull.
                    If String.IsNullOrEmpty(l_strTemp) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IDENTIFIANT_BANC2", "", p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End If

                    'Code banque payeur table BENEF
                    l_strSQL.Append("SELECT BENEF_RIB FROM BENEF WHERE BENEF_NAME = N'")
                    l_strSQL.Append(p_hashVal("BENEF_NAME").ToString.Replace("'", "''"))
                    l_strSQL.Append("' AND VPNAME = '")
                    l_strSQL.Append(Entity_Name)
                    l_strSQL.Append("'")

                    Try
                        p_oCmd.CommandText = l_strSQL.ToString
                        l_rs = p_oCmd.Execute
                        l_strSQL.Remove(0, l_strSQL.Length)
                    Catch ex As Exception
                        l_rs = Nothing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End Try
                    ' A missing BENEF row gives an empty stored RIB. Since the BENEF_TMP RIB is
                    ' known to be non-empty by now, the comparison below then fails with
                    ' IDS_IDENTIFIANT_BANCA2.
                    If l_rs.EOF Then
                        l_strRIBBenefDB = ""
                    Else
                        l_strRIBBenefDB = l_rs.Fields("BENEF_RIB").Value.ToString
                    End If

                    l_rs.Close()
                    l_rs = Nothing

                    'Comparer deux code banque si identique --> ok non --> erreur
                    If String.Compare(l_strTemp, l_strRIBBenefDB) <> 0 Then
                        ' The comparison is exact and case-sensitive with no trimming, so two RIBs
                        ' that differ only in spacing or letter case are treated as different.
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IDENTIFIANT_BANCA2", "", p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                Else
                    '###seulement six champs
                    'Vérifier nul input

                    'Code banque payeur table BENEF
                    l_strSQL.Append("SELECT BENEF_BANK_COUNTRY,BENEF_RIB_TYPE,BENEF_BIC_CODE,BENEF_RIB,BENEF_LABEL FROM BENEF WHERE BENEF_NAME = N'")
                    ' This branch has no BENEF_TMP comparison. The BENEF record must exist with a
                    ' non-empty RIB and pass the same SEPA and label tests as above.
                    l_strSQL.Append(p_hashVal("BENEF_NAME").ToString.Replace("'", "''"))
                    l_strSQL.Append("' AND VPNAME = '")
                    l_strSQL.Append(Entity_Name)
                    l_strSQL.Append("'")

                    Try
                        p_oCmd.CommandText = l_strSQL.ToString
                        l_rs = p_oCmd.Execute
                        l_strSQL.Remove(0, l_strSQL.Length)
                    Catch ex As Exception
                        l_rs = Nothing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End Try
                    If l_rs.EOF Then
                        l_strTemp = ""
                    Else
                        l_strTemp = l_rs.Fields("BENEF_RIB").Value.ToString
                        'If country debtor is a sepa country bank identifier is forced
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prdirdebmode", ""), "SEPA") = 0 Then
                            If Not IsCountryInSEPAZone(l_rs.Fields("BENEF_BANK_COUNTRY").Value.ToString) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_ZONE_SEPA", "", p_hwdRjFile, "prelev")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                            If CInt(l_rs.Fields("BENEF_RIB_TYPE").Value) <> 1 Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_TYPE_IBAN", "", p_hwdRjFile, "prelev")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                            If l_rs.Fields("BENEF_BIC_CODE").Value Is System.DBNull.Value OrElse String.IsNullOrEmpty(l_rs.Fields("BENEF_BIC_CODE").Value.ToString) Then
                                If IsBicMandatory(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prbiccontrol", 0), "DEBTOR") Then
                                    '###prbiccontrol contrôle obligatoire du code bic de la banque du TIERS
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "prelev")
                                    p_blnSuccess = False
                                    Exit Sub
                                End If

                            ElseIf Not (l_rs.Fields("BENEF_BIC_CODE").Value.ToString.Length = 8 OrElse l_rs.Fields("BENEF_BIC_CODE").Value.ToString.Length = 11) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "prelev")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                        If Not (l_rs.Fields("BENEF_LABEL").Value Is System.DBNull.Value) Then
                            If l_rs.Fields("BENEF_LABEL").Value.ToString.Length > l_intPrThpNameMaxLength Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BENEF_LABEL_LEN", l_intPrThpNameMaxLength.ToString, p_hwdRjFile, "prelev")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                    End If

                    l_rs.Close()
                    l_rs = Nothing

                    ' A missing BENEF row and an empty RIB lead to the same reject here.
                    If String.IsNullOrEmpty(l_strTemp) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IDENTIFIANT_BANC2", "", p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If

            Else
                '###vérifier si BeneficiaryId existed déja dans fichier batch si non créer
                m_CtrlIIBenefFromVirImp(p_hashVal, l_blnIsInvalidRetCodeBankId, p_oCmd, p_i, l_intConvRibTiers, l_intCodeBicTiers, p_hwdRjFile, "prelev", l_strNonresBenef, p_hwdRptFile, l_strPaysBnqBenef, l_intPrThpNameMaxLength)

                ' m_CtrlIIBenefFromVirImp receives the RIB-conversion and BIC-deduction options,
                ' both writers and the label maximum. When it reports an invalid bank code through
                ' l_blnIsInvalidRetCodeBankId, the record fails here without a second reject line.
                If l_blnIsInvalidRetCodeBankId Then
                    p_blnSuccess = False
                    Exit Sub
                End If

                'If country debtor is a sepa country bank identifier is forced
                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prdirdebmode", ""), "SEPA") = 0 Then
                    ' In SEPA mode the BENEF row is read again after m_CtrlIIBenefFromVirImp and
                    ' checked with the same zone, RIB type and BIC rules. If no row is found these
                    ' checks are skipped, not rejected.
                    l_strSQL.Append("SELECT BENEF_BANK_COUNTRY,BENEF_RIB_TYPE,BENEF_BIC_CODE,BENEF_RIB FROM BENEF WHERE BENEF_NAME = N'")
                    l_strSQL.Append(p_hashVal("BENEF_NAME").ToString.Replace("'", "''"))
                    l_strSQL.Append("' AND VPNAME = '")
                    l_strSQL.Append(Entity_Name)
                    l_strSQL.Append("'")
                    Try
                        p_oCmd.CommandText = l_strSQL.ToString
                        l_rs = p_oCmd.Execute
                        l_strSQL.Remove(0, l_strSQL.Length)
                    Catch ex As Exception
                        l_rs = Nothing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End Try

                    If Not l_rs.EOF Then
                        If Not IsCountryInSEPAZone(l_rs.Fields("BENEF_BANK_COUNTRY").Value.ToString) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_ZONE_SEPA", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                        If CInt(l_rs.Fields("BENEF_RIB_TYPE").Value) <> 1 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTDB_TYPE_IBAN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                        If l_rs.Fields("BENEF_BIC_CODE").Value Is System.DBNull.Value OrElse String.IsNullOrEmpty(l_rs.Fields("BENEF_BIC_CODE").Value.ToString) Then
                            If IsBicMandatory(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prbiccontrol", 0), "DEBTOR") Then
                                '###prbiccontrol contrôle obligatoire du code bic de la banque du TIERS
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "prelev")
                                p_blnSuccess = False
                                Exit Sub
                            End If

                        ElseIf Not (l_rs.Fields("BENEF_BIC_CODE").Value.ToString.Length = 8 OrElse l_rs.Fields("BENEF_BIC_CODE").Value.ToString.Length = 11) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_BK_TIERS", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If

                    l_rs.Close()
                    l_rs = Nothing
                End If
            End If


            l_strTemp = p_hashVal("PAYOR_GROUP").ToString
            ' PAYOR_GROUP is optional. When given, the group is looked up by label within the
            ' entity, and groups listed in AUTOACCBENE for the current user count as not found.
            If Not String.IsNullOrEmpty(l_strTemp) Then
                'Groupe de benef
                l_strSQL.Append("Select IDGRP from GRP_BENEF where LIBELLE =N'")
                l_strSQL.Append(l_strTemp.Replace("'", "''").Trim)
                l_strSQL.Append("' and VPNAME='")
                l_strSQL.Append(Entity_Name)
                l_strSQL.Append("' and IDGRP not in (select IDGRP from AUTOACCBENE where VUNAME='")
                l_strSQL.Append(User_Name)
                l_strSQL.Append("')")

                Try
                    p_oCmd.CommandText = l_strSQL.ToString
                    l_rs = p_oCmd.Execute
                    l_strSQL.Remove(0, l_strSQL.Length)
                Catch ex As Exception
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End Try

                If l_rs.EOF Then
                    '###Groupe de bénéficiaire invalide 
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_GROUPE_DE_BE", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                ' The beneficiary is added to the group. Any error from this insert is ignored and
                ' only clears the buffer, so the record goes on. Option 128 is ADO's
                ' adExecuteNoRecords, and the group recordset stays open until afterwards because
                ' IDGRP is read from it.
                l_strSQL.Append("insert into GRP_BENEF_LIST (IDGRP,VPNAME,BENEF_NAME) values (")
                l_strSQL.Append(l_rs.Fields("IDGRP").Value.ToString)
                l_strSQL.Append(", '")
                l_strSQL.Append(Entity_Name)
                l_strSQL.Append("',N'")
                l_strSQL.Append(p_hashVal("BENEF_NAME").ToString.Replace("'", "''"))
                l_strSQL.Append("' )")
                Try
                    p_oCmd.CommandText = l_strSQL.ToString
                    p_oCmd.Execute(, , 128)
                    l_strSQL.Remove(0, l_strSQL.Length)
                Catch ex As Exception
                    l_strSQL.Remove(0, l_strSQL.Length)
                End Try
                l_rs.Close()
                l_rs = Nothing
            End If

            'Compte de paiement
            If Not m_HashIsCtrlPaye.ContainsKey(p_hashVal("PAYE").ToString & " - " & p_hashVal("ACCT_FROM").ToString & " - " & l_strProName & " / ") Then
                ' ACCT_FROM must exist in CPTE, joined to its account type, branch and currency.
                ' When pralldebitaccount is "NO", it must also belong to PAYE through VPNAME. The
                ' cache key is "PAYE - ACCT_FROM - profile / " and holds {CODEPAYS, LIBBANK}; the
                ' profile is part of the key because the SEPA checks below depend on its settings.
                l_strSQL.Append("Select AGENCE.IDBIC,FORMAT_COMPTE,CODEPAYS,TYPE_DEVISE,LIBBANK,TYPE_CPTE.TYPE_TRANSACTION from CPTE,TYPE_CPTE,AGENCE,DEVISE where TYPE_CPTE.NOM_COMPTE=CPTE.NOM_COMPTE and CPTE.DEVISE=DEVISE.DEVISE and CPTE.CODEAGENCE=AGENCE.CODEAGENCE ")
                'check debit account if belongs to PAYE MAP
                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "pralldebitaccount", "NO"), "NO") = 0 Then
                    l_strSQL.Append(" and VPNAME = '")
                    l_strSQL.Append(p_hashVal("PAYE").ToString.Replace("'", "''"))
                    l_strSQL.Append("'")
                End If
                l_strSQL.Append(" and COMPTE=N'")
                l_strSQL.Append(p_hashVal("ACCT_FROM").ToString.Replace("'", "''"))
                l_strSQL.Append("'")

                Try
                    p_oCmd.CommandText = l_strSQL.ToString
                    l_rs = p_oCmd.Execute
                    l_strSQL.Remove(0, l_strSQL.Length)
                Catch ex As Exception
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End Try

                If l_rs.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_A_CR", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If
                ' Only account transaction types 1 and 3 are accepted. And does not short-circuit,
                ' so both CInt conversions run.
                If CInt(l_rs.Fields("TYPE_TRANSACTION").Value) <> 1 And CInt(l_rs.Fields("TYPE_TRANSACTION").Value) <> 3 Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_TYPE", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If
                ' Country code and branch bank label are trimmed before they are compared or
                ' cached.
                l_strPaysBnqPaye = l_rs.Fields("CODEPAYS").Value.ToString.Trim
                l_strLibBnqPaye = l_rs.Fields("LIBBANK").Value.ToString.Trim

                'If country creditor is a sepa country bank identifier is forced
                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prdirdebmode", ""), "SEPA") = 0 Then
                    ' In SEPA mode the credited account must be in the SEPA zone and have
                    ' FORMAT_COMPTE 2. Its branch BIC must be either empty, with IsBicMandatory
                    ' for "ENTITY" returning False, or 8 or 11 characters after trimming.
                    If Not IsCountryInSEPAZone(l_strPaysBnqPaye) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_ZONE_SEPA", "", p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    If CInt(l_rs.Fields("FORMAT_COMPTE").Value) <> 2 Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CPTCR_TYPE_IBAN", "", p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    If l_rs.Fields("IDBIC").Value Is System.DBNull.Value OrElse String.IsNullOrEmpty(l_rs.Fields("IDBIC").Value.ToString) Then
                        If IsBicMandatory(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prbiccontrol", 0), "ENTITY") Then
                            '###We check the code bic entity only if the identifier is not empty in sagoria
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_AG_CPTE_CRE", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    Else
                        If l_rs.Fields("IDBIC").Value.ToString.Trim.Length <> 8 AndAlso l_rs.Fields("IDBIC").Value.ToString.Trim.Length <> 11 Then
                            '###We check the code bic entity only if the identifier is not empty in sagoria
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODEBIC_AG_CPTE_CRE", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If

                End If
                l_rs.Close()
                l_rs = Nothing

                ' The account is cached only after all of its checks pass. A later hit skips the
                ' account and SEPA checks and restores only the country and the bank label.
                m_HashIsCtrlPaye.Add(p_hashVal("PAYE").ToString & " - " & p_hashVal("ACCT_FROM").ToString & " - " & l_strProName & " / ", New String() {l_strPaysBnqPaye, l_strLibBnqPaye})

            Else
                l_strPaysBnqPaye = CType(m_HashIsCtrlPaye(p_hashVal("PAYE").ToString & " - " & p_hashVal("ACCT_FROM").ToString & " - " & l_strProName & " / "), String())(0)
                l_strLibBnqPaye = CType(m_HashIsCtrlPaye(p_hashVal("PAYE").ToString & " - " & p_hashVal("ACCT_FROM").ToString & " - " & l_strProName & " / "), String())(1)
            End If

            ' The trimmed LIBBANK must equal BANKEMET exactly as sent, untrimmed and
            ' case-sensitive. A BANKEMET of "BK1 " fails against a LIBBANK of "BK1", even though
            ' it passed the bank check above.
            If String.Compare(l_strLibBnqPaye, p_hashVal("BANKEMET").ToString) <> 0 Then
                '###compte a crediter is belong to batch bank
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMPTE_CREDITER_NOT_IN_THE_BANK", "", p_hwdRjFile, "prelev")
                p_blnSuccess = False
                Exit Sub
            End If

            'Caractère
            '###TEC_FR_20110930_INVOICE-ECO

            If GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prnature", 0) = 0 Then
                ' When prnature is 0 and the two bank countries differ, IsDomesticPayment decides
                ' with the profile's country rules. A beneficiary country still Nothing compares
                ' as different from any country, so the rule check runs in that case as well.
                If String.Compare(l_strPaysBnqPaye, l_strPaysBnqBenef) <> 0 Then
                    'A contrôler uniquement, si les compte crédité et débité n'appartiennent pas à la même contrée.
                    If Not IsDomesticPayment(l_strPaysBnqBenef, l_strPaysBnqPaye, GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "PrDebitedCreditedAccountCountryRules", "")) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAY_CARACTERE_DOMESTIQUE_NON_RESPECTE", "", p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If
            End If

            'prreference
            l_intError = GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prreference", 0)
            ' prreference gives both the mandatory flag and the maximum length. With 16, an empty
            ' reference and a 17-character one are both rejected. With the default 0, any
            ' non-empty reference is longer than 0 and is rejected, so only an empty reference
            ' passes.
            l_strTemp = p_hashVal("REFERENCE").ToString
            If l_intError > 0 And String.IsNullOrEmpty(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_REFERENCE_N", "", p_hwdRjFile, "prelev")
                p_blnSuccess = False
                Exit Sub
            End If
            If l_strTemp.Length > l_intError Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_RE", l_intError.ToString, p_hwdRjFile, "prelev")
                p_blnSuccess = False
                Exit Sub
            End If

            'pramount
            l_intError = GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "pramount", 12)
            ' pramount sets the maximum amount length, 12 by default; an empty amount is rejected
            ' before the numeric test.
            l_strTemp = p_hashVal("AMOUNT").ToString
            If String.IsNullOrEmpty(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_", "", p_hwdRjFile, "prelev")
                p_blnSuccess = False
                Exit Sub
            End If

            ' The length limit applies to the number as reformatted by CDbl in the current
            ' culture, not to the raw text. For example, with "." as decimal separator,
            ' "000150.50" becomes "150.5", length 5, against the default limit of 12. A
            ' non-numeric amount is rejected. IsValidAmount checks the reformatted text, while
            ' the original AMOUNT text is what gets inserted.
            If Not IsNumeric(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "prelev")
                p_blnSuccess = False
                Exit Sub
            End If
            l_strTemp = CDbl(l_strTemp).ToString
            If l_strTemp.Length > l_intError Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MO", l_intError.ToString, p_hwdRjFile, "prelev")
                p_blnSuccess = False
                Exit Sub
            End If

            If Not IsValidAmount(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_DE_T", "", p_hwdRjFile, "prelev")
                p_blnSuccess = False
                Exit Sub
            End If
            'AMOUNT     

            l_strTemp = p_hashVal("CURRENCY_AMOUNT").ToString
            ' The currency is mandatory and must satisfy IsCurrencyCode.
            If String.IsNullOrEmpty(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DEVISE_NON_", "", p_hwdRjFile, "prelev")
                p_blnSuccess = False
                Exit Sub
            End If
            If Not IsCurrencyCode(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_DEVISE_", "", p_hwdRjFile, "prelev")
                p_blnSuccess = False
                Exit Sub
            End If

            'prdirdebmode
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prdirdebmode", ""), "SEPA") = 0 Then
                ' In SEPA mode only the exact text "EUR" passes; the comparison is case-sensitive,
                ' so "eur" is rejected.
                If String.Compare(l_strTemp, "EUR") <> 0 Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CURRENCY_AMOUNT_SEPA", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If

            'OP_Date
            l_strTemp = p_hashVal("OP_DATE").ToString
            ' The operation date is mandatory, and a present value must also pass IsValidDate.
            If String.IsNullOrEmpty(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAY_DATE_DECHEANCE", "", p_hwdRjFile, "prelev")
                p_blnSuccess = False
                Exit Sub
            End If
            If Not IsValidDate(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE", "", p_hwdRjFile, "prelev")
                p_blnSuccess = False
                Exit Sub
            End If

            'VAL_DATE 
            l_strTemp = p_hashVal("VAL_DATE").ToString
            ' VAL_DATE has no emptiness test of its own, so whether an empty value date passes
            ' depends only on IsValidDate.
            If Not IsValidDate(l_strTemp) Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_VALDATE", "", p_hwdRjFile, "prelev")
                p_blnSuccess = False
                Exit Sub
            End If

            'prfinality
            '###A traiter pour maintenant comme 1 = Y , 0 ou N
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinality", "NO"), "YES") = 0 And (String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prdirdebmode", "NO"), "DB") = 0 And String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalityPT", "NO"), "YES") = 0 And l_strPaysBnqPaye = "PT" Or String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prdirdebmode", "NO"), "DB") <> 0) Then
                ' And binds tighter than Or, so the finality check runs when prfinality is "YES"
                ' and one of two cases holds. Either the mode is not "DB", or the mode is "DB",
                ' prfinalityPT is "YES" and the credited bank country is "PT". In every other case
                ' FINALITY is forced to "0".
                l_strTemp = p_hashVal("FINALITY").ToString
                ' Codes "1" to "33" each map to one profile switch, and a code passes unless its
                ' switch reads "NO", so any other setting enables it. An empty or unlisted code,
                ' such as "34" or "01", goes to Case Else and is rejected.
                Select Case l_strTemp
                    Case "1"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitystandard", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "2"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitybluenumber", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "3"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitycollection", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "4"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitydatacommunicationservice", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "5"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitydigitalnetwork", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "6"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitydiverseservices", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "7"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalityearthstateservice", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "8"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalityelectricity", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "9"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalityfirstcustumerCLIP", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "10"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitygas", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "11"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitygasandelectricity", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "12"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitygreennumber", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "13"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitygreennumberIN", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "14"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalityhouselease", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "15"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalityinsurance", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "16"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalityletsystem", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "17"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitymobileletsystem", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "18"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitymobilephone", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "19"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalityphone", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "20"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalityquota", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "21"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitysaneamento", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "22"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitysupplier", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "23"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitytelebip", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "24"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitytelecommunicationsandpost", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "25"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitytelevision", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "26"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitytelex", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "27"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitytransfert", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "28"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalityvatcollection", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "29"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalityvideotex", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "30"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitywater", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "31"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitywaterandelectricity", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "32"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalitywaterandsaneamento", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case "33"
                        If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfinalityrent", "NO"), "NO") = 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    Case Else
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FINALITE_IN", "", p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                End Select
            Else
                ' When the finality check does not apply, any FINALITY from the file is discarded.
                p_hashVal("FINALITY") = "0"
            End If

            'Motif
            l_intError = GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prreason", 0)
            ' prreason is the motif's maximum length. An empty or DBNull motif becomes "" and is
            ' accepted. With the default 0, any non-empty motif is rejected; with 140, a
            ' 141-character motif is rejected.
            l_strTemp = p_hashVal("MOTIF").ToString
            If String.IsNullOrEmpty(l_strTemp) Then
                p_hashVal("MOTIF") = ""
            ElseIf l_strTemp.Length > l_intError Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_MOT", l_intError.ToString, p_hwdRjFile, "prelev")
                p_blnSuccess = False
                Exit Sub
            End If

            'Mandate
            'prmandate
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prmandate", "NO"), "YES") = 0 Then
                ' Under prmandate "YES", IDMANDAT is mandatory and must parse as a Long, because
                ' it is appended to the SQL unquoted.
                l_strTemp = p_hashVal("IDMANDAT").ToString
                If String.IsNullOrEmpty(l_strTemp) Then
                    '###If paymoderef in (%, 1) the mandate id must be existed otherwise file rejected %
                    '###Check that the mandate number is specified 
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPMANDAT_ERR1", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                If Not Long.TryParse(l_strTemp, l_lngNumCheck) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPMANDAT_ERR2", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                ' The mandate must match both PAYE and the payer BENEF_NAME. A mandate held by
                ' another payer therefore reads as nonexistent and gets IDS_IMPMANDAT_ERR2, the
                ' same key as a non-numeric id.
                l_strSQL.Append("SELECT IDMANDAT,STATUS FROM MANDAT WHERE IDMANDAT = ")
                l_strSQL.Append(l_strTemp)
                l_strSQL.Append(" AND PAYE = N'")
                l_strSQL.Append(p_hashVal("PAYE").ToString.Replace("'", "''"))
                l_strSQL.Append("'")
                l_strSQL.Append(" AND PAYEUR = N'")
                l_strSQL.Append(p_hashVal("BENEF_NAME").ToString.Replace("'", "''"))
                l_strSQL.Append("'")

                Try
                    p_oCmd.CommandText = l_strSQL.ToString
                    l_rs = p_oCmd.Execute
                    l_strSQL.Remove(0, l_strSQL.Length)
                Catch ex As Exception
                    l_rs = Nothing
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ERREUR_DE_R", ex.Message, p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End Try
                If l_rs.EOF Then
                    '###Mandate inexisted  
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPMANDAT_ERR2", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                ' STATUS 1 passes unchanged. STATUS 0 does not reject but sets the record's STATUS
                ' to "10", which then goes into the insert and is passed to m_UpdateStatus. Any
                ' other status is rejected.
                If CInt(l_rs.Fields("STATUS").Value) <> 1 Then
                    '###If paymoderef in (%, 1) the mandate must be active (status=1) otherwise file rejected %
                    '###If the mandate is not active (status=0) there are two choices % 
                    If CInt(l_rs.Fields("STATUS").Value) = 0 Then
                        '### If mandate is unactive status ==> %
                        p_hashVal("STATUS") = "10"
                    Else
                        '###Mandate must be active  
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPMANDAT_ERR3", "", p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                End If

                l_rs.Close()
                l_rs = Nothing
            End If

            'Document Reference
            'prdocref
            l_intError = GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prdocref", 0)
            ' A positive prdocref caps the length of DOCREF and still allows an empty value. At 0
            ' or below, DOCREF is cleared whatever the file contained.
            If l_intError > 0 Then
                l_strTemp = p_hashVal("DOCREF").ToString
                If Not String.IsNullOrEmpty(l_strTemp) AndAlso l_strTemp.Length > l_intError Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DOCREF_ERR", l_intError.ToString, p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If
            Else
                p_hashVal("DOCREF") = ""
            End If

            'Imputation de frais
            'prfees
            Select Case GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfees", "NO")
                ' With prfees "YES", IMP_FRAIS is mandatory. It must be "1", "2" or "3", and the
                ' matching switch (prfeespayor, prfeespayee or prfeesshare) must not read "NO"; a
                ' value such as "4" is rejected.
                Case "YES"
                    l_strTemp = p_hashVal("IMP_FRAIS").ToString
                    If String.IsNullOrEmpty(l_strTemp) Then
                        'Imputation de frais is missing
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DE", "", p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End If

                    Select Case l_strTemp
                        Case "1"
                            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfeespayor", "NO"), "NO") = 0 Then
                                '###This field must not be filled 
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "prelev")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Case "2"
                            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfeespayee", "NO"), "NO") = 0 Then
                                '###This field must not be filled 
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "prelev")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Case "3"
                            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfeesshare", "NO"), "NO") = 0 Then
                                '###This field must not be filled 
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "prelev")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Case Else
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IMPUTATION_DES", "", p_hwdRjFile, "prelev")
                            p_blnSuccess = False
                            Exit Sub
                    End Select
                ' For any other prfees setting, strict control rejects a supplied value; otherwise
                ' the value is forced to "0".
                Case Else
                    'If m_blnStrictCtrl = TRUE is used so if IMP_FRAIS is different of empty the file is rejected
                    If m_blnStrictCtrl AndAlso Not String.IsNullOrEmpty(p_hashVal("IMP_FRAIS").ToString) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IMPUTATION_DES_", "", p_hwdRjFile, "prelev")
                        p_blnSuccess = False
                        Exit Sub
                    End If
                    'If m_blnStrictCtrl = FALSE is used so if IMP_FRAIS is filled with any value it is set to the default value = 0 '  '###BIU_TICKET=PAYBATCH-2879_2880_2891_2904
                    p_hashVal("IMP_FRAIS") = "0"
            End Select


            'Début FirstPresentationDay
            'Uniquement Debit With Acceptance (TCI 1.9)
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prdirdebmode", ""), "DB") = 0 And String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prfirstpresentationdayIE", "NO"), "YES") = 0 And l_strPaysBnqPaye = "IE" Then
                ' FIRSTPRESENTATIONDAY is mandatory only for mode "DB" with
                ' prfirstpresentationdayIE "YES" and credited country "IE". Only its presence is
                ' tested, not its format; in every other case it is cleared.
                If String.IsNullOrEmpty(p_hashVal("FIRSTPRESENTATIONDAY").ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FIRSTDAYPRESENTATION_MISSING", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If
            Else
                p_hashVal("FIRSTPRESENTATIONDAY") = ""
            End If
            'fin FirstPresentationDay

            'prtype
            'Vir Type
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prtype", "NO"), "YES") = 0 Then
                ' Under prtype "YES", VIR_MODE is mandatory. Codes "0" to "6" are each rejected
                ' when their switch reads "NO", and codes "7" to "12" are also tied to a country.
                ' A code outside "0" to "12" matches no test and passes.
                l_strTemp = p_hashVal("VIR_MODE").ToString
                If String.IsNullOrEmpty(l_strTemp) Then
                    '###If prelev type is empty the file is rejected  
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_TYPE_INCORRECT", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prtypestandard", "NO"), "NO") = 0 And l_strTemp = "0" Then
                    '###If paymode != base standard prelev => Cannot be Prevalident 0  
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_TYPE_INCORRECT", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prtypeaccelerated", "NO"), "NO") = 0 And l_strTemp = "1" Then
                    '###If paymode != base prelev acceleré => Cannot be Prevalident 1 
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_TYPE_INCORRECT", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prtypepreauthorized", "NO"), "NO") = 0 And l_strTemp = "2" Then
                    '###If paymode != base prelev sur autorisation préalable => Cannot be Prevalident 2 
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_TYPE_INCORRECT", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prtypenonpreauthorized", "NO"), "NO") = 0 And l_strTemp = "3" Then
                    '###If paymode != base prelev sans autorisation préalable => Cannot be Prevalident 3 
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_TYPE_INCORRECT", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prtypepreauthorizedrequest", "NO"), "NO") = 0 And l_strTemp = "4" Then
                    '###If paymode != base prelev sur demande préalable => Cannot be Prevalident 4 
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_TYPE_INCORRECT%", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prtypenonpreauthorizedrequest", "NO"), "NO") = 0 And l_strTemp = "5" Then
                    '###If paymode != base prelev sans demande préalable => Cannot be Prevalident 5 
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_TYPE_INCORRECT", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prtypecollectionorder", "NO"), "NO") = 0 And l_strTemp = "6" Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_TYPE_INCORRECT", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                ' Codes "7" and "8" pass only for country "AT" with its AT switch "YES", or for
                ' "DE" with its DE switch "YES". For example, country DE with
                ' prtypeDEmoveauthorization "YES" and code "7" makes the inner test True, so Not
                ' gives False and the record passes; the same code with country FR is rejected.
                If Not (String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prtypeATmoveauthorization", "NO"), "YES") = 0 And l_strPaysBnqPaye = "AT" Or String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prtypeDEmoveauthorization", "NO"), "YES") = 0 And l_strPaysBnqPaye = "DE") And l_strTemp = "7" Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_TYPE_INCORRECT", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                If Not (String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prtypeATdebitorder", "NO"), "YES") = 0 And l_strPaysBnqPaye = "AT" Or String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prtypeDEdebitorder", "NO"), "YES") = 0 And l_strPaysBnqPaye = "DE") And l_strTemp = "8" Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_TYPE_INCORRECT", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                ' Codes "9" and "10" need country "IT", and codes "11" and "12" need "ES". Each is
                ' rejected when its switch reads "NO" or the credited country differs.
                If (String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prtypeITrid", "NO"), "NO") = 0 Or l_strPaysBnqPaye <> "IT") And l_strTemp = "9" Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_TYPE_INCORRECT", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                If (String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prtypeITriba", "NO"), "NO") = 0 Or l_strPaysBnqPaye <> "IT") And l_strTemp = "10" Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_TYPE_INCORRECT", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                If (String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prtypeESaeb19", "NO"), "NO") = 0 Or l_strPaysBnqPaye <> "ES") And l_strTemp = "11" Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_TYPE_INCORRECT", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If

                If (String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prtypeESaeb58", "NO"), "NO") = 0 Or l_strPaysBnqPaye <> "ES") And l_strTemp = "12" Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_TYPE_INCORRECT", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If
            End If

            'prinvoicedate
            If String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prinvoicedate", "NO"), "YES") = 0 Then
                ' Under prinvoicedate "YES" the invoice date is mandatory and must pass
                ' IsValidDate; otherwise it is cleared.
                l_strTemp = p_hashVal("INVOICEDATE").ToString
                If String.IsNullOrEmpty(l_strTemp) Then
                    ' ###If INVOICE_DATE is missing the file is rejected
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DATE_FACTURE_NON_SAISIE", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If
                If Not IsValidDate(l_strTemp) Then
                    '###If INVOICE_DATE has incorrect format the file is rejected
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE_FACTURE_INCORRECT", "", p_hwdRjFile, "prelev")
                    p_blnSuccess = False
                    Exit Sub
                End If
            Else
                'Echeance supplementaire ou Date facture à '' 
                p_hashVal("INVOICEDATE") = ""
            End If

            'eco-motif
            'precoreason
            Select Case GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "precoreason", "NO")
                ' A supplied eco-motif is checked with IsEcomotifES when the credited country is
                ' "ES" and the mode is not SEPA, and with IsEcomotif otherwise; both receive the
                ' viopenecoreason setting. A missing eco-motif is rejected only when the
                ' beneficiary or the payer is flagged "1". The payer flag was filled earlier under
                ' this same precoreason setting.
                Case "YES" 'Visible et OBLIGATOIRE
                    l_strTemp = p_hashVal("ECO_MOTIF").ToString
                    If Not String.IsNullOrEmpty(l_strTemp) Then
                        'viopenecoreason yes, open wording
                        'viopenecoreason no, closed wording
                        'ES prelev SEPA special case
                        If String.Compare(l_strPaysBnqPaye, "ES") = 0 AndAlso String.Compare(GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "prdirdebmode", ""), "SEPA") <> 0 Then
                            If Not IsEcomotifES(l_strTemp, GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "viopenecoreason", "NO")) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_ECO_MOT_INC", "", p_hwdRjFile, "vint")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        Else
                            If Not IsEcomotif(l_strTemp, GetValueProfilEx(Service_Name, Dsn_App, l_strProName, "viopenecoreason", "NO")) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_ECO_MOT_INC", "", p_hwdRjFile, "vint")
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If
                    Else
                        'l_strNonres need control under beneficiary rigth bank
                        If l_strNonresBenef = "1" OrElse l_strNonresPaye = "1" Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PRELEV_ECO_MOT_NON", "", p_hwdRjFile, "vint")
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    End If
                ' With precoreason not "YES", strict control rejects a supplied eco-motif;
                ' otherwise it is cleared.
                Case Else  'non visible ou invisible
                    'If strictCtrl is true, configuration param, throw exception.
                    If m_blnStrictCtrl AndAlso Not String.IsNullOrEmpty(p_hashVal("ECO_MOTIF").ToString) Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MOTIF_ECONOMI", "", p_hwdRjFile, "vint")
                        p_blnSuccess = False
                        Exit Sub
                    Else
                        p_hashVal("ECO_MOTIF") = ""
                    End If
            End Select


            'Date de creation de batch
            m_objDateTime = m_objDateTime.AddSeconds(1)
            ' m_objDateTime is shared by all records and moves forward one second before each use,
            ' so each record this object handles gets a distinct creation time, for example
            ' HH:mm:05 and then HH:mm:06. The escaped format yields the literal ODBC text {ts
            ' 'yyyy-MM-dd HH:mm:ss'} in the invariant culture. That text is inserted as is and
            ' reused in the ID lookup below.
            p_hashVal("DATE_TIME_CREAT") = m_objDateTime.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", Globalization.DateTimeFormatInfo.InvariantInfo)

            '------------------------------------------------------------------
            '                   Insertion des données
            '------------------------------------------------------------------
            l_hashIndex = p_hashVal.GetEnumerator
            ' Hashtable order is not defined, but each column name and its value are appended in
            ' the same pass, so the two lists stay aligned. The five keys skipped below are left
            ' out of the insert.
            While l_hashIndex.MoveNext

                If String.Compare(l_hashIndex.Key.ToString, "IDTRSVIR") = 0 Then
                    Continue While
                End If

                If String.Compare(l_hashIndex.Key.ToString, "PAYOR_GROUP") = 0 Then
                    Continue While
                End If

                If String.Compare(l_hashIndex.Key.ToString, "NUMTRN") = 0 Then
                    Continue While
                End If

                If String.Compare(l_hashIndex.Key.ToString, "LIB_REMISE") = 0 Then
                    Continue While
                End If

                If String.Compare(l_hashIndex.Key.ToString, "BENEF_LABEL") = 0 Then
                    Continue While
                End If

                l_strTemp = ""

                ' The first entry gets no leading comma; every later one is preceded by ",". The
                ' value list below follows the same rule.
                If l_strLev.Length = 0 Then
                    l_strLev.Append(l_hashIndex.Key.ToString)
                Else
                    l_strLev.Append(",")
                    l_strLev.Append(l_hashIndex.Key.ToString)
                End If

                ' REC_DATE is replaced by the ODBC function {fn now()}, so the database supplies
                ' the time and the file value is ignored. DATE_TIME_CREAT is already an SQL
                ' literal and bypasses FormatValue. Every other value goes through FormatValue
                ' with its type from p_hashType, which must hold every key not skipped.
                If String.Compare(l_hashIndex.Key.ToString, "REC_DATE") = 0 Then
                    l_strTemp = "{fn now()}"
                ElseIf String.Compare(l_hashIndex.Key.ToString, "DATE_TIME_CREAT") = 0 Then
                    l_strTemp = l_hashIndex.Value.ToString
                Else
                    l_strTemp = l_hashIndex.Value.ToString
                    FormatValue(l_strTemp, p_hashType(l_hashIndex.Key.ToString).ToString)
                End If

                If l_strVal.Length = 0 Then
                    l_strVal.Append(l_strTemp.ToString)
                Else
                    l_strVal.Append(",")
                    l_strVal.Append(l_strTemp.ToString)
                End If
            End While

            'Insertion 
            l_strSQL.Append(" INSERT INTO VIR (")
            ' The insert runs outside any local Try. A failure here reaches the outer Catch and
            ' RaiseComException, and no reject line is written.
            l_strSQL.Append(l_strLev.ToString)
            l_strSQL.Append(") VALUES (")
            l_strSQL.Append(l_strVal)
            l_strSQL.Append(")")
            p_oCmd.CommandText = l_strSQL.ToString
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            l_strSQL.Remove(0, l_strSQL.Length)

            ' The new IDTRSVIR is found by RANDOM, IDBATCH and DATE_TIME_CREAT. If several rows
            ' match, the descending order puts the highest id first. RANDOM is parsed with the
            ' invariant culture, like IDTRSVIR earlier.
            l_strSQL.Append("select IDTRSVIR from VIR where RANDOM = ")
            l_strSQL.Append(Long.Parse(p_hashVal("RANDOM").ToString.Trim, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture))
            l_strSQL.Append(" AND IDBATCH = ")
            l_strSQL.Append(p_lngIdBatch.ToString)
            l_strSQL.Append(" AND DATE_TIME_CREAT = ")
            l_strSQL.Append(p_hashVal("DATE_TIME_CREAT").ToString)
            l_strSQL.Append(" ORDER BY IDTRSVIR DESC ")

            p_oCmd.CommandText = l_strSQL.ToString
            l_rs = p_oCmd.Execute
            l_strSQL.Remove(0, l_strSQL.Length)

            ' Only the first row is read. If no row matched, reading the field raises into the
            ' outer Catch.
            Dim l_lngIDTRSVIR As Long = CLng(l_rs.Fields("IDTRSVIR").Value)
            l_rs.Close()
            l_rs = Nothing

            ' m_UpdateStatus receives the new id together with STATUS, which may be "10" from the
            ' mandate check, and the account, amount, currency, dates and party names of the
            ' record.
            m_UpdateStatus(p_oCmd, l_lngIDTRSVIR.ToString, p_hashVal("STATUS").ToString, p_hashVal("ACCT_FROM").ToString, p_hashVal("AMOUNT").ToString,
                           p_hashVal("CURRENCY_AMOUNT").ToString, p_hashVal("OP_DATE").ToString, p_hashVal("BENEF_NAME").ToString, p_hashVal("PAYE").ToString, p_hashVal("OP_DATE_INIT").ToString, "")

            ' Success is set only here, after both the insert and the status update have
            ' completed.
            p_blnSuccess = True
            Exit Sub

        Catch ex As Exception
            Dim l_cmd As Command = Nothing
            Dim l_cnn As Connection = Nothing

            ' FreeDbContext gets only the recordset here, with Nothing for the command and
            ' connection. WriteStackTrace is shared state: only the first exception carries the
            ' stack trace, inside "<!--" and "-->" after the [3021] prefix, and later ones carry
            ' only the message.
            FreeDbContext(l_rs, l_cmd, l_cnn, 0)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3021]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3021]" & ex.Message)
            End If
            'Page fichier rejet exception
            Exit Sub
        Finally
            ' Finally runs on every exit, including the reject exits taken before l_rs.Close, so
            ' FreeDbContext receives whatever recordset l_rs still holds.
            FreeDbContext(l_rs, Nothing, Nothing, 0)
            l_hashIndex = Nothing
            l_strLev = Nothing
            l_strVal = Nothing
            l_strTemp = Nothing
            l_strProName = Nothing
            l_strNonresBenef = Nothing
            l_strPaysBnqBenef = Nothing
            l_strPaysBnqPaye = Nothing
            l_strLibBnqPaye = Nothing

        End Try
    End Sub

#End Region

#End Region

End Class
