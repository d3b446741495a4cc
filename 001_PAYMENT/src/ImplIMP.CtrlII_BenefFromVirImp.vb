' Validates one imported beneficiary row from BENEF_TMP for a transfer or payment order, then
' inserts it into BENEF or updates the BENEF row with the same name for the current entity.
' m_CtrlIIBenefFromVirImp copies the staged row into a Hashtable through SetDataToHash and runs
' its field checks in a fixed order, filling defaults as it goes. It can then convert the account
' to IBAN form and check BIC and IBAN data against the database before building one INSERT or
' UPDATE. A failed check writes a reject entry through m_GenXmlRptRejet, sets p_blnError and
' returns without touching BENEF; success writes a report entry through m_GenXmlRptBenefSuccess.
' Every query runs on the caller's ADODB Command, and each step overwrites its CommandText, while
' m_SqlNumber normalises the numeric keys spliced into the SQL text.
Imports System.Runtime.InteropServices
Imports ADODB
Imports COMMONPAY
Imports System.IO
Imports System.Security.AccessControl
Imports System.Text


Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Data.OleDb

Partial Public Class ImplIMP
    Inherits BASE

#Region " Private Member "

#Region " Methodes privees "

    ''' <summary>
    ''' Turns a numeric key into text for splicing into SQL. The value is trimmed, parsed as a
    ''' Decimal with Float style and invariant culture, then written back with invariant culture, so
    ''' " 42 " becomes "42" and the decimal separator is always a point. Text that is not a number
    ''' throws FormatException, and a Nothing value throws NullReferenceException from ToString.
    ''' Neither is caught here, so inside m_CtrlIIBenefFromVirImp they reach its Catch and surface
    ''' as a [3009] COM error.
    ''' </summary>
    Private Shared Function m_SqlNumber(ByVal p_objValue As Object) As String
        ' The output holds only the characters of a decimal number, whatever spacing or
        ' culture-dependent form the input had.
        Return Decimal.Parse(p_objValue.ToString().Trim(), Globalization.NumberStyles.Float, _
                             Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Checks one staged beneficiary and writes it to BENEF. p_hashVal is the current transfer
    ''' line; its IDTRSVIR and IDCAT entries are read. p_i is the line index passed to both report
    ''' writers. p_iConvRIB and p_iDeductCodeBic enable IBAN conversion and BIC deduction when equal
    ''' to 1, and p_iThpnamemaxlength bounds BENEF_LABEL. On return p_blnError is True only after a
    ''' rejection. p_strResidentPaye and p_strBankCountryPaye receive the resident flag and the bank
    ''' country. Unexpected failures are raised as COM exceptions rather than reported through
    ''' p_blnError.
    ''' </summary>
    Private Sub m_CtrlIIBenefFromVirImp(ByRef p_hashVal As Hashtable, ByRef p_blnError As Boolean, ByRef p_oCmd As Command, _
                                        ByVal p_i As Integer, ByVal p_iConvRIB As Integer, ByVal p_iDeductCodeBic As Integer, ByRef p_hwdRjFile As StreamWriter, _
                                        ByVal p_strVirType As String, ByRef p_strResidentPaye As String, ByRef p_hwdRptFile As StreamWriter, _
                                        ByRef p_strBankCountryPaye As String, ByVal p_iThpnamemaxlength As Integer)

        ' Staged row keyed by column name. Checks read it, defaults and conversions write back
        ' into it, and its final content becomes the INSERT or UPDATE column list. Any key left in
        ' it must therefore be a BENEF column or one of the keys the build loops skip.
        Dim l_hshValToInsertUpdate As New Hashtable  'RIB du fichier à insérer / updater
        ' Column types recorded by SetDataToHash, looked up by the same key when each value is
        ' formatted for SQL. A value key with no entry here makes that lookup return Nothing, and
        ' the ToString call on it then throws.
        Dim l_hshFieldType As New Hashtable 'Contient le type des champs du BENEF
        ' Single recordset variable reused by every query; each query closes and clears it before
        ' the next so the Catch only ever sees the one still open.
        Dim l_sqlrstDB As Recordset = Nothing
        Dim l_strFieldValue As String = ""
        ' Read from m_GetModeStrict on the update path only; it decides how VALIDTIERS is written.
        Dim l_blnRibModeStrict As Boolean = False
        ' Conversion outcome handed to the success report: 0 when conversion did not run, -1 for
        ' an empty bank country, -2 for a country in the BIC-required group with no BIC at all,
        ' and 1 when an IBAN key was computed.
        Dim l_iIBANKey As Integer = 0
        ' RIB of the existing BENEF row, compared with the incoming RIB in strict mode.
        Dim l_strOldRIB As String = Nothing
        ' VALIDTIERS of the existing BENEF row, written back unchanged in strict mode unless the
        ' RIB changed.
        Dim l_strOldValidtiers As String = Nothing
        ' Enumerator over the staged row, used by both SQL build loops.
        Dim l_dctValToUpdate As IDictionaryEnumerator = Nothing
        ' Becomes False only when the lookup by name and entity finds an existing BENEF row.
        Dim l_blnBenefInsert As Boolean = True

        'object StringBuilder incorpore dans les requêtes SQL
        Dim l_stbSQL As New System.Text.StringBuilder("", 4096)
        ' Comma-separated column names for the INSERT; the UPDATE path leaves it unused.
        Dim l_stbChampsNames As New System.Text.StringBuilder("", 4096)
        ' Comma-separated values for the INSERT, or "column=value" pairs for the UPDATE.
        Dim l_stbChampsValues As New System.Text.StringBuilder("", 4096)

        'Variable contenant le nom du champ clé a utiliser
        Dim l_strKeyField As String = "IDTRSVIR"


        ' Every exit, whether a rejection, success or error, passes through the Finally below.
        Try
            ' Reset first so a caller reusing the flag across rows never sees a stale rejection.
            p_blnError = False

            'Select la virement dans la table BENEF_TMP 
            If String.Compare(p_strVirType, "op") = 0 Then
                ' Payment orders are staged under IDTRSOP, but the number matched is still taken
                ' from p_hashVal's IDTRSVIR entry.
                l_strKeyField = "IDTRSOP"
            End If
            l_stbSQL.Append("SELECT * FROM BENEF_TMP WHERE ")
            l_stbSQL.Append(l_strKeyField)
            l_stbSQL.Append(" = ")
            ' The key goes through m_SqlNumber, so a non-numeric IDTRSVIR throws here and becomes
            ' a [3009] error instead of a malformed query.
            l_stbSQL.Append(m_SqlNumber(p_hashVal.Item("IDTRSVIR")))
            ' The same Command object serves every query in this method, so CommandText is
            ' overwritten at each step.
            p_oCmd.CommandText = l_stbSQL.ToString
            l_sqlrstDB = p_oCmd.Execute
            '--
            'recuperer les informations de la table dans le hashtable
            SetDataToHash(l_hshValToInsertUpdate, l_hshFieldType, l_sqlrstDB, 1)
            ' The recordset is closed and the builder emptied right after the copy, because both
            ' are reused by each later query.
            l_sqlrstDB.Close()
            l_sqlrstDB = Nothing
            l_stbSQL.Remove(0, l_stbSQL.Length)

            '------------------------------------------------------------------
            'Controle sur le fichier d'import
            'Rejete les valeurs differentes de 1 ou 2 ou 3
            l_strFieldValue = l_hshValToInsertUpdate.Item("TYPE").ToString
            ' An empty TYPE is defaulted to "3" instead of rejected; any other value outside "1",
            ' "2" and "3" stops the row.
            If l_strFieldValue <> "" Then
                If l_strFieldValue <> "1" And l_strFieldValue <> "2" And l_strFieldValue <> "3" Then
                    'Rejet du type de tiers(beneficiaire) (champ non obligatoire)
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_PAY_TYPE_TIERS_IN", "", p_hwdRjFile, p_strVirType.ToString())
                    ' Each rejection follows the same pattern: one reject entry with a resource
                    ' key, the flag set, and an immediate exit. A row therefore reports only its
                    ' first failing field, and BENEF is left untouched.
                    p_blnError = True
                    Exit Sub
                End If
            Else
                'Par defaut
                l_hshValToInsertUpdate.Item("TYPE") = "3"
            End If

            '-------------------------------------------------------------------
            l_strFieldValue = l_hshValToInsertUpdate.Item("BENEF_NAME").ToString
            'controle Obligatoir
            If l_strFieldValue = "" Then
                'Rejet du nom du beneficiaire (champ obligatoire)
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_DU_BENE", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If
            If l_strFieldValue.Length > 35 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_CODEI", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            'Controle obligatoir
            l_strFieldValue = l_hshValToInsertUpdate.Item("BENEF_LABEL").ToString
            If l_strFieldValue = "" Then
                'Rejet de l'intitule libre du beneficiaire (champ obligatoire)
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NOM_DU_BENE", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If
            ' The limit comes from the caller and is passed as the extra reject argument so the
            ' message can state it, for example "40" when a 41-character label is rejected.
            If l_strFieldValue.Length > p_iThpnamemaxlength Then
                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_BENEF_LABEL_LEN", p_iThpnamemaxlength.ToString(), p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If


            '-------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("ID_NATIONAL").ToString.Length > 35 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_ID", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            l_strFieldValue = l_hshValToInsertUpdate.Item("BENEF_ID_OTHER_TYPE").ToString
            'Champ non obligatoire
            If l_strFieldValue <> "" Then
                ' Only the listed type codes are accepted. An empty type is stored as "0", which
                ' the next block treats as having no other identifier.
                Select Case l_strFieldValue
                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "15", "16", "17", "18", "19", "20", "21", "35", "36", "47", "48", "49"
                        'Ok
                    Case Else
                        'Type Autre Identifiant est incorrect
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_AUTRE_I", "", p_hwdRjFile, p_strVirType.ToString())
                        p_blnError = True
                        Exit Sub
                End Select
            Else
                l_hshValToInsertUpdate.Item("BENEF_ID_OTHER_TYPE") = "0"
            End If


            '-------------------------------------------------------------------
            'Champ autre identifiant est obligatoire uniquement si le Type autre identifiant est renseigne
            l_strFieldValue = l_hshValToInsertUpdate.Item("BENEF_ID_OTHER").ToString
            ' BENEF_ID_OTHER becomes mandatory only when its type is something other than "0".
            If String.Compare(l_hshValToInsertUpdate.Item("BENEF_ID_OTHER_TYPE").ToString, "0") <> 0 Then
                If l_strFieldValue = "" Then
                    'Champ Autre Identifiant obligatoire car le Type d'identifiant est renseigne
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AUTRE_IDENTIF", "", p_hwdRjFile, p_strVirType.ToString())
                    p_blnError = True
                    Exit Sub
                End If
                Select Case l_strFieldValue
                    Case "26", "28", "31", "33"
                        If l_strFieldValue.Length > 4 Then
                            'Contenu du champ AU trop long (4 car. max)
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AU", "", p_hwdRjFile, p_strVirType.ToString())
                            p_blnError = True
                            Exit Sub
                        End If
                    Case "23", "25", "29"
                        If l_strFieldValue.Length > 5 Then
                            'Contenu du champ AU trop long (5 car. max)
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AU", "", p_hwdRjFile, p_strVirType.ToString())
                            p_blnError = True
                            Exit Sub
                        End If
                    Case "13", "27"
                        If l_strFieldValue.Length > 6 Then
                            'Contenu du champ AU trop long (6 car. max)
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AU", "", p_hwdRjFile, p_strVirType.ToString())
                            p_blnError = True
                            Exit Sub
                        End If
                    Case "12"
                        If l_strFieldValue.Length > 8 Then
                            'Contenu du champ AU trop long (8 car. max)
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AU", "", p_hwdRjFile, p_strVirType.ToString())
                            p_blnError = True
                            Exit Sub
                        End If
                    Case Else
                        'Pour les autres types
                        If l_strFieldValue.Length > 35 Then
                            'Contenu du champ autre identifiant trop long (35 car. max)
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AU", "", p_hwdRjFile, p_strVirType.ToString())
                            p_blnError = True
                            Exit Sub
                        End If
                End Select
            End If

            '-------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("BENEF_ADDRESS").ToString.Length > 70 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AD", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("BENEF_POST_CODE").ToString.Length > 9 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_CO", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("BENEF_CODE_PROV").ToString.Length > 5 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_CP", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("BENEF_TOWN").ToString.Length > 35 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_VI", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("BENEF_STATE").ToString.Length > 35 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_ST", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            l_strFieldValue = l_hshValToInsertUpdate.Item("BENEF_COUNTRY").ToString
            ' A non-empty country must pass IsCountryCode.
            If l_strFieldValue <> "" Then
                If Not IsCountryCode(l_strFieldValue) Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_PAYS_D", "", p_hwdRjFile, p_strVirType.ToString())
                    p_blnError = True
                    Exit Sub
                End If
            Else
                'Par défaut
                l_hshValToInsertUpdate.Item("BENEF_COUNTRY") = ""
            End If

            '-------------------------------------------------------------------
            l_strFieldValue = l_hshValToInsertUpdate.Item("BENEF_NON_RESIDENT").ToString
            'Champ non obligatoire
            If l_strFieldValue <> "" Then
                ' Only "0" and "1" are accepted, and an empty value is defaulted to "0". The
                ' resulting flag is copied to p_strResidentPaye before the remaining checks run,
                ' so the caller receives it even when a later field rejects the row.
                If l_strFieldValue <> "0" And l_strFieldValue <> "1" Then
                    'Valeur du Non resident du beneficiaire incorrecte (0,1 ou vide)
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_VALEUR_NONR", "", p_hwdRjFile, p_strVirType.ToString())
                    p_blnError = True
                    Exit Sub
                End If
            Else
                'Par défaut
                l_hshValToInsertUpdate.Item("BENEF_NON_RESIDENT") = "0"
            End If
            'Retourner le résidence be si par défaut
            p_strResidentPaye = l_hshValToInsertUpdate.Item("BENEF_NON_RESIDENT").ToString

            '--------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("BENEF_INTERLOCUTEUR").ToString.Length > 20 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_IN", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("BENEF_SERVICE").ToString.Length > 6 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_SE", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("BENEF_TELEPHONE").ToString.Length > 20 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_TE", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("BENEF_FAX").ToString.Length > 20 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_FA", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("BENEF_EMAIL").ToString.Length > 70 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_EM", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            l_strFieldValue = l_hshValToInsertUpdate.Item("PROPRIO_COMPTE").ToString
            'Champ non obligatoire
            If l_strFieldValue <> "" Then
                ' Only "0" or "1" is accepted, and an empty value defaults to "1". Only the value
                ' "0" enables the owner detail checks below.
                If l_strFieldValue <> "0" And l_strFieldValue <> "1" Then
                    'Proprio compte est incorrect
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_VALEUR_ACCOUNTOWNER", "", p_hwdRjFile, p_strVirType.ToString())
                    p_blnError = True
                    Exit Sub
                End If
            Else
                l_hshValToInsertUpdate.Item("PROPRIO_COMPTE") = "1"
            End If

            'Si proprio compte est false alors controler les détails du compte
            If String.Compare(l_hshValToInsertUpdate.Item("PROPRIO_COMPTE").ToString, "0") = 0 Then
                '-------------------------------------------------------------------
                If l_hshValToInsertUpdate.Item("NOM_PROPRIO").ToString.Length > 40 Then
                    ' The owner name, address, postcode and town are bounded only when the account
                    ' is not held by the beneficiary; otherwise their content is carried to BENEF
                    ' unchecked.
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AON", "", p_hwdRjFile, p_strVirType.ToString())
                    p_blnError = True
                    Exit Sub
                End If

                '--------------------------------------------------------------------
                If l_hshValToInsertUpdate.Item("ADDR_PROPRIO").ToString.Length > 40 Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AOA", "", p_hwdRjFile, p_strVirType.ToString())
                    p_blnError = True
                    Exit Sub
                End If

                '-------------------------------------------------------------------
                If l_hshValToInsertUpdate.Item("CP_PROPRIO").ToString.Length > 9 Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AOCP", "", p_hwdRjFile, p_strVirType.ToString())
                    p_blnError = True
                    Exit Sub
                End If

                '--------------------------------------------------------------------
                If l_hshValToInsertUpdate.Item("VILLE_PROPRIO").ToString.Length > 35 Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AOV", "", p_hwdRjFile, p_strVirType.ToString())
                    p_blnError = True
                    Exit Sub
                End If
                '--------------------------------------------------------------------
            End If

            '-------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("AUTH_NUMBER").ToString.Length > 35 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AUN", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '--------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("BENEF_BANK_NAME").ToString.Length > 35 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_NOM", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            l_strFieldValue = l_hshValToInsertUpdate.Item("BANK_ID_OTHER_TYPE").ToString
            'Champ non obligatoire
            If l_strFieldValue <> "" Then
                ' The bank identifier type list differs from the beneficiary list above. An empty
                ' type is stored as "0" and means no bank identifier is expected.
                Select Case l_strFieldValue
                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30", "31", "32", "33", "34", "37", "38", "39", "40", "41", "42", "43", "44", "45", "46"
                        'Ok
                    Case Else
                        'Type Autre identifiant compte est incorrect
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_AUTRE_ID", "", p_hwdRjFile, p_strVirType.ToString())
                        p_blnError = True
                        Exit Sub
                End Select
            Else
                l_hshValToInsertUpdate.Item("BANK_ID_OTHER_TYPE") = "0"
            End If


            '-------------------------------------------------------------------
            'Champ autre identifiant est obligatoire uniquement si le Type autre identifiant est renseigne
            l_strFieldValue = l_hshValToInsertUpdate.Item("BANK_ID_OTHER").ToString
            ' BANK_ID_OTHER is mandatory once its type is not "0".
            If String.Compare(l_hshValToInsertUpdate.Item("BANK_ID_OTHER_TYPE").ToString, "0") <> 0 Then
                If l_strFieldValue = "" Then
                    'Champ autre identifiant obligatoire car le type d'identifiant est renseigne
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_AUTRE_IDENTIFI", "", p_hwdRjFile, p_strVirType.ToString())
                    p_blnError = True
                    Exit Sub
                End If
                ' Here the limit is chosen by the type code. Types 26, 28, 31 and 33 allow 4
                ' characters, 23, 25 and 29 allow 5, 13 and 27 allow 6, 12 allows 8, and every
                ' other type allows 35. For example, type "12" with a 9-character identifier is
                ' rejected.
                Select Case l_hshValToInsertUpdate.Item("BANK_ID_OTHER_TYPE").ToString
                    Case "26", "28", "31", "33"
                        If l_strFieldValue.Length > 4 Then
                            'Contenu du champ AU trop long (4 car. max)
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AU", "", p_hwdRjFile, p_strVirType.ToString())
                            p_blnError = True
                            Exit Sub
                        End If
                    Case "23", "25", "29"
                        If l_strFieldValue.Length > 5 Then
                            'Contenu du champ AU trop long (5 car. max)
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AU", "", p_hwdRjFile, p_strVirType.ToString())
                            p_blnError = True
                            Exit Sub
                        End If
                    Case "13", "27"
                        If l_strFieldValue.Length > 6 Then
                            'Contenu du champ AU trop long (6 car. max)
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AU", "", p_hwdRjFile, p_strVirType.ToString())
                            p_blnError = True
                            Exit Sub
                        End If
                    Case "12"
                        If l_strFieldValue.Length > 8 Then
                            'Contenu du champ AU trop long (8 car. max)
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AU", "", p_hwdRjFile, p_strVirType.ToString())
                            p_blnError = True
                            Exit Sub
                        End If
                    Case Else
                        'Pour les autres types
                        If l_strFieldValue.Length > 35 Then
                            'Contenu du champ autre identifiant trop long (35 car. max)
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_AU", "", p_hwdRjFile, p_strVirType.ToString())
                            p_blnError = True
                            Exit Sub
                        End If
                End Select
            End If

            '-------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("BENEF_BANK_ADDRESS").ToString.Length > 70 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_ADR", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("BENEF_BANK_POST_CO").ToString.Length > 9 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_COD", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("BANK_CODE_PROV").ToString.Length > 5 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_CPR", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("BENEF_BANK_TOWN").ToString.Length > 35 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_VIL", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------
            If l_hshValToInsertUpdate.Item("BANK_STATE").ToString.Length > 35 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_STA", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '--------------------------------------------------------------------
            l_strFieldValue = l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString
            ' The bank country is validated like the beneficiary country. It is copied to
            ' p_strBankCountryPaye before the BIC and IBAN checks, so the caller receives it even
            ' when one of those rejects the row.
            If l_strFieldValue <> "" Then
                If Not IsCountryCode(l_strFieldValue) Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_PAYS_DE", "", p_hwdRjFile, p_strVirType.ToString())
                    p_blnError = True
                    Exit Sub
                End If
            Else
                'Par défaut
                l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY") = ""
            End If
            'Retourner le pays de la banque
            p_strBankCountryPaye = l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString

            '-------------------------------------------------------------------
            l_strFieldValue = l_hshValToInsertUpdate.Item("BENEF_BIC_CODE").ToString
            'Champ Non obligatoire d'abord
            If l_strFieldValue <> "" Then
                ' A supplied BIC must be exactly 8 or 11 characters long; any other length is
                ' rejected before any database lookup.
                If Not (l_strFieldValue.Length = 8 Or l_strFieldValue.Length = 11) Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_CODE", "", p_hwdRjFile, p_strVirType.ToString())
                    p_blnError = True
                    Exit Sub
                End If
                'Controle de l'existence du code BIC si activé
                If m_iBicCtrl = 1 Then
                    l_stbSQL.Append("SELECT 1 FROM BIC WHERE BIC = ")
                    l_stbSQL.Append("N'" & l_strFieldValue.Replace("'", "''") & "'")
                    p_oCmd.CommandText = l_stbSQL.ToString
                    l_sqlrstDB = p_oCmd.Execute
                    ' An empty result means the BIC is not in the BIC table.
                    If l_sqlrstDB.EOF Then
                        'Code BIC inexistant
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_BIC_INEX", "", p_hwdRjFile, p_strVirType.ToString())
                        ' Both branches close the recordset and empty the builder, so the next
                        ' query starts from a clean buffer.
                        l_sqlrstDB.Close()
                        l_sqlrstDB = Nothing
                        l_stbSQL.Remove(0, l_stbSQL.Length)
                        p_blnError = True
                        Exit Sub
                    Else
                        l_sqlrstDB.Close()
                        l_sqlrstDB = Nothing
                        l_stbSQL.Remove(0, l_stbSQL.Length)
                    End If
                End If
            Else
                'deduire le code bic le cas echeant
                If p_iDeductCodeBic = 1 Then
                    ' Deduction needs an empty BIC, the switch on, and a RIB type already "1" as
                    ' staged. The later steps that default an empty type to "0" or convert to "1"
                    ' come after this point, so they never trigger a deduction.
                    If String.Compare(l_hshValToInsertUpdate.Item("BENEF_RIB_TYPE").ToString, "1") = 0 Then
                        ' The third argument joins country, "XX" and RIB; country "FR" with RIB
                        ' "1234" gives "FRXX1234". The deduced BIC is stored without the length
                        ' and existence checks above.
                        l_hshValToInsertUpdate.Item("BENEF_BIC_CODE") = DeduireBic("", l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString(), l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY") & "XX" & l_hshValToInsertUpdate.Item("BENEF_RIB"), p_oCmd)
                    End If
                End If
            End If

            '-------------------------------------------------------------------
            l_strFieldValue = l_hshValToInsertUpdate.Item("BENEF_BIC_CODE1").ToString
            'Champ Non obligatoire d'abord
            If l_strFieldValue <> "" Then
                ' BENEF_BIC_CODE1 allows 4 or 8 characters, unlike the 8 or 11 of BENEF_BIC_CODE.
                If Not (l_strFieldValue.Length = 4 Or l_strFieldValue.Length = 8) Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_CODE_BIC1", "", p_hwdRjFile, p_strVirType.ToString())
                    p_blnError = True
                    Exit Sub
                End If
                'Sur 8 caractères, le huitième caractère doit être à 1
                If l_strFieldValue.Length = 8 Then
                    ' Index 7 is the eighth character, so "ABCDEFG1" passes and "ABCDEFGH" is
                    ' rejected.
                    If String.Compare(l_strFieldValue.Substring(7, 1), "1") <> 0 Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_BIC1_INC", "", p_hwdRjFile, p_strVirType.ToString())
                        p_blnError = True
                        Exit Sub
                    End If
                End If
                'Controle de l'existence du code BIC1 si activé
                If m_iBicCtrl = 1 Then
                    l_stbSQL.Append("SELECT 1 FROM BIC WHERE BIC = ")
                    l_stbSQL.Append("N'" & l_strFieldValue.Replace("'", "''") & "'")
                    p_oCmd.CommandText = l_stbSQL.ToString
                    l_sqlrstDB = p_oCmd.Execute
                    If l_sqlrstDB.EOF Then
                        'Code BIC 1 inexistant
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_BIC1_INEX", "", p_hwdRjFile, p_strVirType.ToString())
                        l_sqlrstDB.Close()
                        l_sqlrstDB = Nothing
                        l_stbSQL.Remove(0, l_stbSQL.Length)
                        p_blnError = True
                        Exit Sub
                    Else
                        l_sqlrstDB.Close()
                        l_sqlrstDB = Nothing
                        l_stbSQL.Remove(0, l_stbSQL.Length)
                    End If
                End If
            End If

            '--------------------------------------------------------------------------
            l_strFieldValue = l_hshValToInsertUpdate.Item("POSTAL_ACCOUNT").ToString
            'Champ Non obligatoire d'abord
            If l_strFieldValue <> "" Then
                ' POSTAL_ACCOUNT is optional and capped at 34 characters.
                If l_strFieldValue.Length > 34 Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LE_CHAMP_POSTAL_ACCOUNT", "", p_hwdRjFile, p_strVirType.ToString())
                    p_blnError = True
                    Exit Sub
                End If
            End If

            '-------------------------------------------------------------------
            'Type de Rib
            l_strFieldValue = l_hshValToInsertUpdate.Item("BENEF_RIB_TYPE").ToString
            If l_strFieldValue <> "" Then
                ' Only "0", "1" and "2" are accepted. An empty type is stored as "0", which is
                ' still treated as not IBAN by the conversion and the checks that follow.
                If l_strFieldValue <> "0" And l_strFieldValue <> "1" And l_strFieldValue <> "2" Then
                    'Type Rib est incorrect 0,1 ou 2 possible
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_TYPE_RIB_IN", "", p_hwdRjFile, p_strVirType.ToString())
                    p_blnError = True
                    Exit Sub
                End If
            Else
                l_hshValToInsertUpdate.Item("BENEF_RIB_TYPE") = "0"
            End If 'Fin type de rib non obligatoire

            '-------------------------------------------------------------------
            'Regle de gestion de rejet de rib
            'Si la conversion du rib pour ces paramétres 
            'chaine vide --> Iban manquant
            'Iban invalide --> rejeter
            'Iban valide --> ok
            'Pour les autres conversion
            'Mode strict introduit dans le traitement
            'Iban manquant et base manquante
            If p_iConvRIB = 1 And String.Compare(l_hshValToInsertUpdate.Item("BENEF_RIB_TYPE").ToString, "1") <> 0 Then
                ' With no bank country nothing is converted and the type keeps its value, so the
                ' IBAN checks below are skipped for this row.
                If l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString = "" Then
                    l_iIBANKey = -1
                Else
                    ' For this group of country codes a key is computed only when a BIC is
                    ' present.
                    If String.Compare(l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, "BG") = 0 _
                        OrElse String.Compare(l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, "GI") = 0 _
                        OrElse String.Compare(l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, "IE") = 0 _
                        OrElse String.Compare(l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, "NL") = 0 _
                        OrElse String.Compare(l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, "RO") = 0 _
                        OrElse String.Compare(l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, "GB") = 0 _
                        OrElse String.Compare(l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, "MT") = 0 _
                        OrElse String.Compare(l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, "LV") = 0 _
                        Then
                        ' Neither BIC present: the row is reported with -2 and is not converted.
                        If l_hshValToInsertUpdate.Item("BENEF_BIC_CODE").ToString = "" _
                            AndAlso l_hshValToInsertUpdate.Item("BENEF_BIC_CODE1").ToString = "" Then
                            l_iIBANKey = -2
                        Else
                            l_hshValToInsertUpdate.Item("BENEF_RIB_TYPE") = "1"
                            ' BENEF_BIC_CODE1 takes precedence over BENEF_BIC_CODE when both are
                            ' filled.
                            If l_hshValToInsertUpdate.Item("BENEF_BIC_CODE1").ToString <> "" Then
                                l_hshValToInsertUpdate.Item("IBAN_KEY") = GetIBANKeyAccount(l_hshValToInsertUpdate.Item("BENEF_RIB").ToString _
                                                                                      , l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString _
                                                                                      , l_hshValToInsertUpdate.Item("BENEF_BIC_CODE1").ToString)
                            Else
                                l_hshValToInsertUpdate.Item("IBAN_KEY") = GetIBANKeyAccount(l_hshValToInsertUpdate.Item("BENEF_RIB").ToString _
                                                                                      , l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString _
                                                                                      , l_hshValToInsertUpdate.Item("BENEF_BIC_CODE").ToString)
                            End If
                            l_iIBANKey = 1
                        End If
                    Else
                        ' Countries outside the group get their key computed without a BIC.
                        l_hshValToInsertUpdate.Item("BENEF_RIB_TYPE") = "1"
                        l_hshValToInsertUpdate.Item("IBAN_KEY") = GetIBANKeyAccount(l_hshValToInsertUpdate.Item("BENEF_RIB").ToString _
                                                                              , l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString _
                                                                              , "")
                        l_iIBANKey = 1
                    End If
                End If
            End If
            '----------------------------------------------

            '-------------------------------------------------------------------
            l_strFieldValue = l_hshValToInsertUpdate.Item("BENEF_RIB").ToString
            ' The RIB is checked only after conversion, so an empty RIB still goes through
            ' GetIBANKeyAccount before it is rejected here.
            If l_strFieldValue = "" Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_IDENTIFIANT_B", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If
            ' The staged RIB is bounded at 30 characters; the country and key are held in separate
            ' fields.
            If l_strFieldValue.Length > 30 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_IDE", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            '-------------------------------------------------------------------

            'Controle du RIB pour les beneficiaires importés
            If String.Compare(l_hshValToInsertUpdate.Item("BENEF_RIB_TYPE").ToString, "1") = 0 Then
                'Si le BIC est seul
                l_strFieldValue = l_hshValToInsertUpdate.Item("BENEF_BIC_CODE1").ToString
                ' IBAN validation applies only to rows typed "1", whether staged that way or
                ' converted above. IBAN_KEY is the computed key, or the staged value when no
                ' conversion ran.
                If l_strFieldValue <> "" Then
                    ' For the BIC-required country group, a filled BENEF_BIC_CODE1 is the BIC
                    ' validated with the account.
                    If String.Compare(l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, "BG") = 0 _
                        OrElse String.Compare(l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, "GI") = 0 _
                        OrElse String.Compare(l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, "IE") = 0 _
                        OrElse String.Compare(l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, "NL") = 0 _
                        OrElse String.Compare(l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, "RO") = 0 _
                        OrElse String.Compare(l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, "GB") = 0 _
                        OrElse String.Compare(l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, "MT") = 0 _
                        OrElse String.Compare(l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, "LV") = 0 _
                        Then
                        If Not IsValidIBANAccount(l_hshValToInsertUpdate.Item("BENEF_RIB").ToString, _
                            l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, l_strFieldValue, l_hshValToInsertUpdate.Item("IBAN_KEY").ToString) Then
                            'Ligne Erreur 
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LE_NUMERO_DE", "", p_hwdRjFile, p_strVirType.ToString())
                            p_blnError = True
                            Exit Sub
                        End If
                    Else
                        ' Outside that group, BENEF_BIC_CODE is used even when BENEF_BIC_CODE1 is
                        ' filled.
                        If Not IsValidIBANAccount(l_hshValToInsertUpdate.Item("BENEF_RIB").ToString, _
                            l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, l_hshValToInsertUpdate.Item("BENEF_BIC_CODE").ToString, l_hshValToInsertUpdate.Item("IBAN_KEY").ToString) Then
                            'Ligne Erreur 
                            Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LE_NUMERO_DE", "", p_hwdRjFile, p_strVirType.ToString())
                            p_blnError = True
                            Exit Sub
                        End If
                    End If
                Else
                    ' Without BENEF_BIC_CODE1, validation always uses BENEF_BIC_CODE, which may be
                    ' empty or deduced.
                    If Not IsValidIBANAccount(l_hshValToInsertUpdate.Item("BENEF_RIB").ToString, _
                        l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString, l_hshValToInsertUpdate.Item("BENEF_BIC_CODE").ToString, l_hshValToInsertUpdate.Item("IBAN_KEY").ToString) Then
                        'Ligne Erreur 
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LE_NUMERO_DE", "", p_hwdRjFile, p_strVirType.ToString())
                        p_blnError = True
                        Exit Sub
                    End If
                End If
            End If


            '-------------------------------------------------------------------
            'Controle de l'identifiant banque dans le compte du Payé
            'Vérifier si la cle RIB respecte les regles de Gestion
            'Verifier si l'id banque existe

            If m_iCtrlIdBankCpteBenef = 1 Then
                ' Enabled by m_iCtrlIdBankCpteBenef and applied only to rows typed "1". The
                ' account is passed as country, key and RIB joined; "FR", "76" and "1234" give
                ' "FR761234".
                If String.Compare(l_hshValToInsertUpdate.Item("BENEF_RIB_TYPE").ToString, "1") = 0 Then
                    If Not ValIbanIdBank("", l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString _
                        , l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY") & l_hshValToInsertUpdate.Item("IBAN_KEY") & l_hshValToInsertUpdate.Item("BENEF_RIB"), p_oCmd) Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_ID_BANK_INVAL", "", p_hwdRjFile, p_strVirType.ToString())
                        p_blnError = True
                        Exit Sub
                    End If
                End If
            End If

            '-------------------------------------------------------------------
            If m_iCtrlCombiBicIban = 1 Then
                ' Enabled by m_iCtrlCombiBicIban. It pairs the same joined account with
                ' BENEF_BIC_CODE only, never BENEF_BIC_CODE1.
                If String.Compare(l_hshValToInsertUpdate.Item("BENEF_RIB_TYPE").ToString, "1") = 0 Then
                    If Not ValCombiBicIban("", l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY").ToString _
                        , l_hshValToInsertUpdate.Item("BENEF_BANK_COUNTRY") & l_hshValToInsertUpdate.Item("IBAN_KEY") & l_hshValToInsertUpdate.Item("BENEF_RIB") _
                        , l_hshValToInsertUpdate.Item("BENEF_BIC_CODE").ToString, p_oCmd) Then
                        Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_COMB_BICIBAN_INVAL", "", p_hwdRjFile, p_strVirType.ToString())
                        p_blnError = True
                        Exit Sub
                    End If
                End If
            End If

            '-------------------------------------------------------------------
            l_strFieldValue = l_hshValToInsertUpdate.Item("DEVISE_ACCT").ToString
            'Champ non obligatoire
            If l_strFieldValue <> "" Then
                ' A currency is optional, but a non-empty value must pass IsCurrencyCode.
                If Not IsCurrencyCode(l_strFieldValue) Then
                    Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_CODE_DEVISE", "", p_hwdRjFile, p_strVirType.ToString())
                    p_blnError = True
                    Exit Sub
                End If
            End If

            '-------------------------------------------------------------------
            l_strFieldValue = l_hshValToInsertUpdate.Item("DOM_ACCT").ToString
            ' DOM_ACCT is optional and capped at 24 characters.
            If l_strFieldValue.Length > 24 Then
                Call m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_DO", "", p_hwdRjFile, p_strVirType.ToString())
                p_blnError = True
                Exit Sub
            End If

            'Récupérer le Rib du Benef si nul alors inserer sinon update
            l_stbSQL.Append("SELECT BENEF_RIB,VALIDTIERS FROM BENEF WHERE BENEF_NAME = ")
            ' An existing beneficiary is matched by name within the current entity; only the first
            ' returned row is read.
            l_stbSQL.Append("N'" & l_hshValToInsertUpdate.Item("BENEF_NAME").ToString.Replace("'", "''") & "'")
            l_stbSQL.Append(" AND VPNAME = '")
            l_stbSQL.Append(Entity_Name.Replace("'", "''"))
            l_stbSQL.Append("'")
            p_oCmd.CommandText = l_stbSQL.ToString
            l_sqlrstDB = p_oCmd.Execute

            ' No match means the row will be inserted; any match means the matched row will be
            ' updated.
            If l_sqlrstDB.EOF Then
                l_blnBenefInsert = True
            Else
                l_blnBenefInsert = False

                ' An existing row with a null RIB is treated as having RIB "" and VALIDTIERS "0".
                If l_sqlrstDB.Fields.Item("BENEF_RIB").Value Is System.DBNull.Value Then
                    l_strOldRIB = ""
                    l_strOldValidtiers = "0"
                Else
                    ' Otherwise both old values are copied as text for the strict-mode comparison.
                    l_strOldRIB = l_sqlrstDB.Fields.Item("BENEF_RIB").Value.ToString
                    l_strOldValidtiers = l_sqlrstDB.Fields.Item("VALIDTIERS").Value.ToString
                End If

            End If
            ' The lookup recordset is released before the build starts, since the same variable
            ' and builder are reused.
            l_sqlrstDB.Close()
            l_sqlrstDB = Nothing
            l_stbSQL.Remove(0, l_stbSQL.Length)

            '---------------------------------------------------------------------------------------
            'Gestion du validtiers
            'Set ValidTiers en fonction de ActiveTiers et Inserer
            If l_blnBenefInsert Then

                ' A new beneficiary takes VALIDTIERS from ACTIVETIERS for this entity, transaction
                ' type and category.
                l_stbSQL.Append("Select ACTIVETIERS FROM OPT_IMPORT2 where VPNAME='")
                l_stbSQL.Append(Entity_Name.Replace("'", "''"))
                ' The transfer type maps to TYPETRANS: "vdom" 2, "vint" 3, "vcom" 4, "chq" 5,
                ' "prelev" 6 and "op" 7.
                If String.Compare(p_strVirType, "vdom") = 0 Then
                    l_stbSQL.Append("' and TYPETRANS=2 and IDCAT=")
                ElseIf String.Compare(p_strVirType, "vint") = 0 Then
                    l_stbSQL.Append("' and TYPETRANS=3 and IDCAT=")
                ElseIf String.Compare(p_strVirType, "vcom") = 0 Then
                    l_stbSQL.Append("' and TYPETRANS=4 and IDCAT=")
                ElseIf String.Compare(p_strVirType, "chq") = 0 Then
                    l_stbSQL.Append("' and TYPETRANS=5 and IDCAT=")
                ElseIf String.Compare(p_strVirType, "prelev") = 0 Then
                    l_stbSQL.Append("' and TYPETRANS=6 and IDCAT=")
                ElseIf String.Compare(p_strVirType, "op") = 0 Then
                    l_stbSQL.Append("' and TYPETRANS=7 and IDCAT=")
                End If
                ' The category comes from the transfer line and is normalised like the other
                ' numeric keys.
                l_stbSQL.Append(m_SqlNumber(p_hashVal.Item("IDCAT")))
                p_oCmd.CommandText = l_stbSQL.ToString
                l_sqlrstDB = p_oCmd.Execute
                ' When no option row exists, the new beneficiary gets VALIDTIERS "1".
                If Not l_sqlrstDB.EOF Then
                    l_hshValToInsertUpdate.Item("VALIDTIERS") = l_sqlrstDB.Fields.Item("ACTIVETIERS").Value.ToString()
                Else
                    l_hshValToInsertUpdate.Item("VALIDTIERS") = "1"
                End If

                l_sqlrstDB.Close()
                l_sqlrstDB = Nothing
                l_stbSQL.Remove(0, l_stbSQL.Length)

                ' A new beneficiary is stamped with STATUS_ACTION "0", the current user names and
                ' SOURCE "1".
                l_hshValToInsertUpdate.Item("STATUS_ACTION") = "0"
                l_hshValToInsertUpdate.Item("STATUS_VUNAME") = User_Name
                l_hshValToInsertUpdate.Item("STATUS_FULLVUNAME") = FullUser_Name
                'Ajout champs SOURCE
                l_hshValToInsertUpdate.Item("SOURCE") = "1"
                '----------------------------------------------------------
                'Si le rib n'existe pas
                l_dctValToUpdate = l_hshValToInsertUpdate.GetEnumerator()
                ' Every key except the five skipped ones becomes an INSERT column. Hashtable order
                ' is unspecified, but each name and its value are appended in the same pass, so
                ' the two lists always stay aligned.
                Do While l_dctValToUpdate.MoveNext() = True
                    'Ne pas prendre en compte la clé IDTRSVIR
                    'aucuns champs base ne le mappe
                    If String.Compare(l_dctValToUpdate.Key.ToString(), "IDTRSVIR") <> 0 Then
                        If String.Compare(l_dctValToUpdate.Key.ToString(), "IDTRSVIRPROD") <> 0 Then
                            If String.Compare(l_dctValToUpdate.Key.ToString(), "IDTRSOP") <> 0 Then
                                If String.Compare(l_dctValToUpdate.Key.ToString(), "IBAN_KEY") <> 0 Then
                                    If String.Compare(l_dctValToUpdate.Key.ToString(), "IS_TIERS_OCC") <> 0 Then
                                        l_strFieldValue = ""
                                        If l_stbChampsNames.Length = 0 Then
                                            l_stbChampsNames.Append(l_dctValToUpdate.Key.ToString())
                                        Else
                                            l_stbChampsNames.Append(",")
                                            l_stbChampsNames.Append(l_dctValToUpdate.Key.ToString())
                                        End If
                                        l_strFieldValue = l_dctValToUpdate.Value.ToString()
                                        ' The text appended is whatever l_strFieldValue holds
                                        ' after FormatValue, which receives the column type
                                        ' recorded for that key.
                                        FormatValue(l_strFieldValue, l_hshFieldType.Item(l_dctValToUpdate.Key.ToString()).ToString())
                                        If l_stbChampsValues.Length = 0 Then
                                            l_stbChampsValues.Append(l_strFieldValue.ToString())
                                        Else
                                            l_stbChampsValues.Append(",")
                                            l_stbChampsValues.Append(l_strFieldValue.ToString())
                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If

                Loop

                'Inserer si RIB inexistant
                l_stbSQL.Append(" INSERT INTO BENEF (")
                ' The INSERT is assembled from the two parallel lists built above.
                l_stbSQL.Append(l_stbChampsNames.ToString())
                l_stbSQL.Append(") VALUES (")
                l_stbSQL.Append(l_stbChampsValues)
                l_stbSQL.Append(")")
            Else
                ' Strict mode is read only when an existing beneficiary is updated.
                l_blnRibModeStrict = m_GetModeStrict(p_oCmd)

                ' In strict mode a changed RIB resets VALIDTIERS to "0". For example, old RIB "A"
                ' and new RIB "B" give "0", while an unchanged RIB keeps the stored value.
                If l_blnRibModeStrict AndAlso String.Compare(l_strOldRIB, l_hshValToInsertUpdate.Item("BENEF_RIB").ToString()) <> 0 Then
                    l_strOldValidtiers = "0"
                End If

                ' An update is stamped with STATUS_ACTION "3" and the current user names.
                l_hshValToInsertUpdate.Item("STATUS_ACTION") = "3"
                l_hshValToInsertUpdate.Item("STATUS_VUNAME") = User_Name
                l_hshValToInsertUpdate.Item("STATUS_FULLVUNAME") = FullUser_Name

                l_dctValToUpdate = l_hshValToInsertUpdate.GetEnumerator()
                ' The update also skips BENEF_NAME, which is the WHERE key, and SOURCE, so the
                ' stored source is kept.
                Do While l_dctValToUpdate.MoveNext() = True
                    'Ne pas prendre en compte la clé IDTRSVIR
                    'aucuns champs base ne le mappe
                    If String.Compare(l_dctValToUpdate.Key.ToString(), "IDTRSVIR") <> 0 Then
                        If String.Compare(l_dctValToUpdate.Key.ToString(), "BENEF_NAME") <> 0 Then
                            If String.Compare(l_dctValToUpdate.Key.ToString(), "SOURCE") <> 0 Then
                                If String.Compare(l_dctValToUpdate.Key.ToString(), "IDTRSVIRPROD") <> 0 Then
                                    If String.Compare(l_dctValToUpdate.Key.ToString(), "IDTRSOP") <> 0 Then
                                        If String.Compare(l_dctValToUpdate.Key.ToString(), "IBAN_KEY") <> 0 Then
                                            If String.Compare(l_dctValToUpdate.Key.ToString(), "IS_TIERS_OCC") <> 0 Then
                                                ' Outside strict mode VALIDTIERS is never written,
                                                ' and the stored value stands.
                                                If Not l_blnRibModeStrict Then
                                                    If String.Compare(l_dctValToUpdate.Key.ToString(), "VALIDTIERS") <> 0 Then
                                                        l_strFieldValue = l_dctValToUpdate.Value.ToString()
                                                        FormatValue(l_strFieldValue, l_hshFieldType.Item(l_dctValToUpdate.Key.ToString()).ToString())
                                                        If l_stbChampsValues.Length = 0 Then
                                                            l_stbChampsValues.Append(l_dctValToUpdate.Key.ToString())
                                                            l_stbChampsValues.Append("=")
                                                            l_stbChampsValues.Append(l_strFieldValue.ToString())
                                                        Else
                                                            l_stbChampsValues.Append(",")
                                                            l_stbChampsValues.Append(l_dctValToUpdate.Key.ToString())
                                                            l_stbChampsValues.Append("=")
                                                            l_stbChampsValues.Append(l_strFieldValue.ToString())
                                                        End If
                                                    End If
                                                Else
                                                    ' In strict mode VALIDTIERS is written from
                                                    ' l_strOldValidtiers as raw text, without
                                                    ' FormatValue. This happens only if the staged row
                                                    ' holds a VALIDTIERS key.
                                                    If String.Compare(l_dctValToUpdate.Key.ToString(), "VALIDTIERS") = 0 Then
                                                        If l_stbChampsValues.Length = 0 Then
                                                            l_stbChampsValues.Append(l_dctValToUpdate.Key.ToString())
                                                            l_stbChampsValues.Append("=")
                                                            l_stbChampsValues.Append(l_strOldValidtiers)
                                                        Else
                                                            l_stbChampsValues.Append(",")
                                                            l_stbChampsValues.Append(l_dctValToUpdate.Key.ToString())
                                                            l_stbChampsValues.Append("=")
                                                            l_stbChampsValues.Append(l_strOldValidtiers)
                                                        End If
                                                    Else
                                                        ' All other columns are formatted and written
                                                        ' exactly as in non-strict mode.
                                                        l_strFieldValue = l_dctValToUpdate.Value.ToString()
                                                        FormatValue(l_strFieldValue, l_hshFieldType.Item(l_dctValToUpdate.Key.ToString()).ToString())
                                                        If l_stbChampsValues.Length = 0 Then
                                                            l_stbChampsValues.Append(l_dctValToUpdate.Key.ToString())
                                                            l_stbChampsValues.Append("=")
                                                            l_stbChampsValues.Append(l_strFieldValue.ToString())
                                                        Else
                                                            l_stbChampsValues.Append(",")
                                                            l_stbChampsValues.Append(l_dctValToUpdate.Key.ToString())
                                                            l_stbChampsValues.Append("=")
                                                            l_stbChampsValues.Append(l_strFieldValue.ToString())
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Loop

                'RIB Benef existant
                l_stbSQL.Append(" UPDATE BENEF SET SOURCE = SOURCE,")
                ' The fixed "SOURCE = SOURCE," assignment opens the SET list, so the first
                ' collected pair, which carries no leading comma, follows the comma directly.
                l_stbSQL.Append(l_stbChampsValues.ToString)
                l_stbSQL.Append(" WHERE BENEF_NAME = ")
                ' The WHERE clause repeats the lookup's name and entity match, so every row that
                ' matched the name lookup receives the update.
                l_stbSQL.Append("N'" & l_hshValToInsertUpdate.Item("BENEF_NAME").ToString.Replace("'", "''") & "'")
                l_stbSQL.Append(" AND VPNAME = '")
                l_stbSQL.Append(Entity_Name.Replace("'", "''"))
                l_stbSQL.Append("'")
            End If

            ' One INSERT or UPDATE runs without a recordset.
            p_oCmd.CommandText = l_stbSQL.ToString
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            ' A success entry is written only after the statement has run, along with the
            ' conversion outcome.
            m_GenXmlRptBenefSuccess(l_hshValToInsertUpdate, p_hwdRptFile, p_i, p_strVirType, l_iIBANKey, 0)
        Catch ex As Exception
            ' Any exception, including the parse and missing-key errors above, arrives here after
            ' the recordset still open, if any, is handed to FreeDbContext.
            FreeDbContext(l_sqlrstDB, Nothing, Nothing, 0)
            'declenchement de l'erreur
            l_dctValToUpdate = Nothing
            ' WriteStackTrace is set here and never cleared in this method. Only the first error
            ' raised through this path carries the stack trace, embedded in an <!-- --> comment;
            ' later ones carry just the message.
            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                RaiseComException("[3009]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3009]" & ex.Message)
            End If
        Finally
            ' The Finally runs on every exit, including each Exit Sub after a rejection. It clears
            ' only locals; ByRef arguments keep the values already assigned to them.
            l_strOldRIB = Nothing
            l_strOldValidtiers = Nothing
            l_stbSQL = Nothing
            l_stbChampsValues = Nothing
            l_stbChampsNames = Nothing
            l_hshValToInsertUpdate = Nothing
            l_hshFieldType = Nothing
            l_dctValToUpdate = Nothing
        End Try

    End Sub

#End Region

#End Region

End Class
