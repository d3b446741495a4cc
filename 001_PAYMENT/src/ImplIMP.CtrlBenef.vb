#Region "Imports"
Option Explicit On

Imports System
Imports System.IO
Imports System.Text
Imports System.Collections
Imports ADODB
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Security.Cryptography
Imports CommonTools

#End Region

Partial Public Class ImplIMP
    Inherits BASE

#Region "Voids into ctrlListTrx1"

    '-------------------------------------------------------------------------------
    ' PURPOSE: Control the beneficiary data before import                             
    '-------------------------------------------------------------------------------
    Private Function m_CtrlBenef(ByRef p_oHashBenefValue As Hashtable, _
                                            ByRef p_hwdRptRejectFile As StreamWriter, _
                                            ByVal p_intI As Integer, _
                                            ByVal p_iConvRIB As Integer, _
                                            ByRef p_oCmd As Command, _
                                            ByRef p_iMode As Integer, _
                                            ByRef p_iNbOfRej As Integer, _
                                            ByRef p_iIbanMod As Integer, _
                                            ByRef p_strOldCpte As String) As Boolean
        Dim sTmp As String
        Dim oSB As New StringBuilder("", 256)
        Dim rsTmp As Recordset = Nothing

        ' The result stays False unless every check passes. Each rejection logs through
        ' m_BenefRptRej and then leaves with Exit Try or Exit Function, and both leave this False.
        ' Every key read below must be present in the hashtable. A missing key returns Nothing,
        ' and the ToString call then throws into the outer Catch instead of producing a rejection.
        m_CtrlBenef = False
        Try
            '********************************************************************************************
            ' Control and formatting of beneficiary data                                                                        
            '********************************************************************************************

            '----------------------------------------------------------------------------- 
            '   - BENEF_TYPE (Type tiers)
            '   Norme enregistrement agrément 55
            '   S'il est vide, valeur par défaut = 3
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("TYPE").ToString
            ' An empty type defaults to "3" (credit and debit). Any text other than the three
            ' accepted values rejects the record.
            If (Not String.IsNullOrEmpty(sTmp)) Then
                Select Case sTmp
                    Case "CREDIT"
                        p_oHashBenefValue("TYPE") = "1"
                    Case "DEBIT"
                        p_oHashBenefValue("TYPE") = "2"
                    Case "CREDIT AND DEBIT"
                        p_oHashBenefValue("TYPE") = "3"
                    Case Else
                        ' Erreur de type de tiers
                        Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_PAY_TYPE_TIERS_IN", "", p_iNbOfRej)
                        Exit Try
                End Select
            Else
                p_oHashBenefValue("TYPE") = "3"
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_NAME (Code du bénéficiaire)
            '   Norme enregistrement agrément 55
            '   Obligatoire, normal, alphanumérique, long max 35 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_NAME").ToString
            If String.IsNullOrEmpty(sTmp) Then
                ' Nom du bénéficiaire non renseigné
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_CODE_DU_BENE", "", p_iNbOfRej)
                Exit Try
            Else
                ' Lengths are counted in .NET characters (UTF-16 units), not bytes.
                If (sTmp.Length > 35) Then
                    ' Longueur du nom du bénéficiaire supérieure à 35
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_CODEI", "", p_iNbOfRej)
                    Exit Try
                End If
            End If
            '----------------------------------------------------------------------------- 
            '   - BENEF_LABEL (Nom du bénéficiaire)
            '   Norme enregistrement agrément 55
            '   Obligatoire, IBM-PC, alphanumérique, long max 140 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_LABEL").ToString
            If String.IsNullOrEmpty(sTmp) Then
                ' Libellé du bénéficiaire non renseigné
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_NOM_DU_BENE", "", p_iNbOfRej)
                Exit Try
            Else
                '14/01/2005 - Longueur du libellé passée de 70 à 140 
                If (sTmp.Length > 140) Then
                    ' Longueur du libellé du bénéficiaire supérieure à 140
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_NO", "", p_iNbOfRej)
                    Exit Try
                End If
            End If

            '----------------------------------------------------------------------------- 
            '   - ID_NATIONAL (Identifiant national du bénéficiaire) (Ajouté a l'agrément 54 le 20/01/2004)
            '   Norme enregistrement agrément 55
            '   Optionnel, non saisi en gestion, IBM-PC, alphanumérique, long max 35 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("ID_NATIONAL").ToString
            ' Optional fields are only limited in length. An empty value passes, and ToString of a
            ' DBNull value gives "".
            If (sTmp.Length > 35) Then
                ' Longueur de l'ID du bénéficiaire supérieure à 35
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_ID", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_ID_OTHER_TYPE (Type d'identifiant autre du bénéficiaire) (Agrément 56 v3)
            '   Optionnel, non saisi en gestion, IBM-PC, alphanumérique.
            '   BE, DUNS, GB, ISO, NIF, SIREN, ZZZ, ... 0 si cette valeur n'est pas en base
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_ID_OTHER_TYPE").ToString
            If (Not String.IsNullOrEmpty(sTmp)) Then
                Select Case sTmp
                    Case ""
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "0"
                    ' The numeric codes written back are what the record carries from here on.
                    ' They are not consecutive (12 to 14 and 22 to 34 are unused in this table),
                    ' so a new type needs its number chosen on purpose.
                    Case "BE"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "1"
                    Case "DUNS"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "2"
                    Case "GB"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "3"
                    Case "ISO"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "4"
                    Case "SIREN"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "5"
                    Case "ZZZ"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "6"
                    Case "NIF"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "7"
                    Case "ABA"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "8"
                    Case "CHIPS"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "9"
                    Case "CHAPS"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "10"
                    Case "OTHER"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "11"
                    Case "SIA"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "15"
                    Case "ABI"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "16"
                    Case "MATRICOLA"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "17"
                    Case "CODFISCALE"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "18"
                    Case "CODCLIENTE"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "19"
                    Case "CODFORNITORE"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "20"
                    Case "NIE"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "21"
                    Case "BEI"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "35"
                    Case "IBEI"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "36"
                    Case "CUC"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "37"
                    Case "VATNUMBER"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "38"
                    Case "TAXCODE"
                        p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "39"
                    Case Else
                        ' Type d'identifiant autre du bénéficiaire non supporté
                        Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_TYPE_AUTRE_I", "", p_iNbOfRej)
                        Exit Try
                End Select
            Else
                p_oHashBenefValue("BENEF_ID_OTHER_TYPE") = "0"
            End If

            '-------------------------------------------------------------------------------
            ' Controle pour voir si le Type identifiant autre est renseigné pour l'identifiant autre
            '-------------------------------------------------------------------------------
            If ((Not String.IsNullOrEmpty(p_oHashBenefValue("BENEF_ID_OTHER_TYPE").ToString)) And _
                (String.Compare(p_oHashBenefValue("BENEF_ID_OTHER_TYPE").ToString, "0") <> 0)) Then
                '----------------------------------------------------------------------------- 
                '   - BENEF_ID_OTHER (Identifiant autre du bénéficiaire) (Agrément 56 v3)
                '   Optionnel, non saisi en gestion, IBM-PC, alphanumérique, long max 35 car.
                '----------------------------------------------------------------------------- 
                sTmp = p_oHashBenefValue("BENEF_ID_OTHER").ToString
                If (String.IsNullOrEmpty(sTmp)) Then
                    ' Identifiant autre d'un type d'identifiant autre renseigné (different de 0)
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_AUTRE_IDENTIF", "", p_iNbOfRej)
                    Exit Try
                End If
                If (sTmp.Length > 35) Then
                    ' Longueur de l'identifiant autre supérieure à 35
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_AU", "", p_iNbOfRej)
                    Exit Try
                End If
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_ADDRESS (Adresse du bénéficiaire)
            '   Norme enregistrement agrément 55
            '   Optionnel, IBM-PC, alphanumérique, long max 70 car.
            '----------------------------------------------------------------------------
            sTmp = p_oHashBenefValue("BENEF_ADDRESS").ToString
            If (sTmp.Length > 70) Then
                ' Longueur de l'adresse du bénéficiaire supérieure à 70
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_AD", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_POST_CODE (Code postal du bénéficiaire)
            '   Optionnel, IBM-PC, alphanumérique, long max 9 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_POST_CODE").ToString
            If (sTmp.Length > 9) Then
                ' Longueur du code postal du bénéficiaire supérieure à 9
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_CO", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_CODE_PROV (Code province du bénéficiaire). (Ajouté le 14/03/2007 - agrément 56 v03)
            '   Optionnel, IBM-PC, alphanumérique, long max 5 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_CODE_PROV").ToString
            If (sTmp.Length > 5) Then
                ' Longueur du code province du bénéficiaire supérieure à 5
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_CP", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_TOWN (Ville du bénéficiaire)
            '   Optionnel, IBM-PC, alphanumérique, long max 35 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_TOWN").ToString
            If (sTmp.Length > 35) Then
                ' Longueur de la ville du bénéficiaire supérieure à 35
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_VI", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_STATE (Etat / Departement du bénéficiaire)
            '   Optionnel, IBM-PC, alphanumérique, long max 35 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_STATE").ToString
            If (sTmp.Length > 35) Then
                ' Longueur de l'état du bénéficiaire supérieure à 35
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_ST%", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_COUNTRY (Code pays du bénéficiaire)
            '   Norme enregistrement agrément 55
            '   Optionnel, normal, alphanumérique, long de 2 caractéres.
            '   Longueur max 2 positions. Code pays determiné norme ISO 3166-1960.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_COUNTRY").ToString
            If Not String.IsNullOrEmpty(sTmp) Then
                If Not Me.IsCountryCode(sTmp) Then
                    ' Code pays du bénéficiaire non contenu dans la liste des codes pays
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_CODE_PAYS_D", "", p_iNbOfRej)
                    Exit Try
                End If
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_NON_RESIDENT (Non résident) ajouté à l'agrément 54 le 20/01/2004
            '   Norme enregistrement agrément 55
            '   Optionnel, normal, alphanumérique, long de 1 caractére
            '   Usage : 0 ou 1
            '           n'est pas saisi en gestion (champ est vide)
            '           0 : residant,  SEPA europeen, pays IBAN, prélèvement possible, conv RIB OU idBanque
            '           1 : non residant, non SEPA, pays nonIBAN, pas de prélèvement possible, pas de conv RIB et pas de idBanque
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_NON_RESIDENT").ToString
            If (Not String.IsNullOrEmpty(sTmp)) Then
                ' Only "0" or "1" is accepted. An empty value becomes "0" (resident).
                If (sTmp <> "0") And (sTmp <> "1") Then
                    ' Valeur du Non résident différent de 0 ou de 1.
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_VALEUR_NONR", "", p_iNbOfRej)
                    Exit Try
                End If
            Else
                ' Par défaut, non saisi en gestion donc recu vide, on considere alors que c'est un residant SEPA
                p_oHashBenefValue("BENEF_NON_RESIDENT") = "0"
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_INTERLOCUTEUR (Interlocuteur du bénéficiaire)
            '   Norme enregistrement agrément 55
            '   Optionnel, IBM-PC, alphanumérique, long max 20 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_INTERLOCUTEUR").ToString
            If (sTmp.Length > 20) Then
                ' Longueur de l'interlocuteur du bénéficiaire supérieure à 20
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_IN", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_SERVICE (Service du bénéficiaire) (Ajouté à l'agrément 54 le 20/01/2004)
            '   Norme enregistrement agrément 55
            '   Optionnel, IBM-PC, alphanumérique, long max 6 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_SERVICE").ToString
            If (sTmp.Length > 6) Then
                ' Longueur du service du bénéficiaire supérieure à 6
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_SE", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_TELEPHONE (Téléphone du bénéficiaire)
            '   Norme enregistrement agrément 55
            '   Optionnel, IBM-PC, alphanumérique, long max 20 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_TELEPHONE").ToString
            If (sTmp.Length > 20) Then
                ' Longueur du téléphone du bénéficiaire supérieure à 20
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_TE", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_FAX (Fax du bénéficiaire)
            '   Norme enregistrement agrément 55
            '   Optionnel, IBM-PC, alphanumérique, long max 20 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_FAX").ToString
            If (sTmp.Length > 20) Then
                'Longueur du Fax du bénéficiaire supérieure à 20
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_FA", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_EMAIL (E-mail du bénéficiaire)
            '   Norme enregistrement agrément 55
            '   Optionnel, IBM-PC, alphanumérique, long max 70 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_EMAIL").ToString
            If (sTmp.Length > 70) Then
                ' Longueur de l'e-mail du bénéficiaire supérieure à 70
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_EM", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - PROPRIO_COMPTE (Proprietaire du compte) ajouté à l'agrément 54 le 20/01/2004
            '   Norme enregistrement agrément 55
            '   Optionnel, non saisi en gestion, normal, alphanumérique, long de 1 caractére.
            '   Usage : Composé d'un 0 ou d'un 1
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("PROPRIO_COMPTE").ToString
            If (Not String.IsNullOrEmpty(sTmp)) Then
                ' Only "0" or "1" is accepted. An empty value becomes "1".
                If (sTmp <> "0") And (sTmp <> "1") Then
                    ' Valeur du proprio compte différente de 0 ou de 1.
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_VALEUR_ACCOUNTOWNER", "", p_iNbOfRej)
                    Exit Try
                End If
            Else
                ' Par défaut : 1 = Banque.
                p_oHashBenefValue("PROPRIO_COMPTE") = "1"
            End If

            '----------------------------------------------------------------------------- 
            '   - NOM_PROPRIO (Nom du proprietaire du compte) ajouté à l'agrément 54 le 20/01/2004
            '   Norme enregistrement agrément 55
            '   Optionnel, non saisi en gestion, normal, alphanumérique, 40 caract maximum
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("NOM_PROPRIO").ToString
            If (sTmp.Length > 40) Then
                ' Longueur du Nom du proprietaire supérieure à 40
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_AON", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - ADDR_PROPRIO (Adresse du proprietaire du compte) ajouté à l'agrément 54 le 20/01/2004
            '   Norme enregistrement agrément 55
            '   Optionnel, non saisi en gestion, normal, alphanumérique, 40 caract maximum
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("ADDR_PROPRIO").ToString
            If (sTmp.Length > 40) Then
                ' Longueur de l'Adresse du proprietaire supérieure à 40
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_AOA", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - CP_PROPRIO (Code postal du proprietaire du compte) ajouté à l'agrément 54 le 20/01/2004
            '   Norme enregistrement agrément 55
            '   Optionnel, non saisi en gestion, normal, alphanumérique, 9 caract maximum
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("CP_PROPRIO").ToString
            If (sTmp.Length > 9) Then
                ' Longueur du code postal du propriétaire supérieure à 9
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_AOCP", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - VILLE_PROPRIO (Ville du proprietaire du compte) ajouté à l'agrément 54 le 20/01/2004
            '   Norme enregistrement agrément 55
            '   Optionnel, non saisi en gestion, normal, alphanumérique, 35 caract maximum
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("VILLE_PROPRIO").ToString
            If (sTmp.Length > 35) Then
                ' Longueur de la ville du Propriétaire supérieure à 35
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_AOV", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - AUTH_NUMBER (Numéro d'agrément du bénéficiaire) ajouté à l'agrément 54 le 20/01/2004
            '   Norme enregistrement agrément 55
            '   Optionnel, non saisi en gestion, normal, alphanumérique, 35 caract maximum
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("AUTH_NUMBER").ToString
            If (sTmp.Length > 35) Then
                ' Longueur du numéro d'agrément supérieure à 35
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_AUN", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_BANK_NAME (Nom de la banque du bénéficiaire)
            '   Norme enregistrement agrément 55
            '   ATTENTION le caractère | dans ce champ pose problème pour l'import
            '   Optionnel en gestion 
            '   BANQUE_CAISSE  => GAB / POSTE   et Autre pour office 
            '   GAB / POSTE  => BANQUE_CAISSE et Autre pour office
            '   Autre pour office => Banque Caisse et GAB / POSTE
            '   Uniquement si BENEF_RIB_TYPE à LOCAL
            
            '   IBAN - BBAN  Champ de saisie Libre 
            '   Normal, alphanumérique, long max 35 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_BANK_NAME").ToString
            If (sTmp.Length > 35) Then
                ' Longueur du nom de la banque du bénéficiaire supérieure à 35
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_NOM", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BANK_ID_OTHER_TYPE (Type d'identifiant autre de la banque) (Agrément 56 v3)
            '   Optionnel, non saisi en gestion, IBM-PC, alphanumérique.
            '   BE, ISO, NIF, OTHER, SIREN, ZZZ, ... 0 si cette valeur n'est pas en base
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BANK_ID_OTHER_TYPE").ToString
            If (Not String.IsNullOrEmpty(sTmp)) Then
                Select Case sTmp
                    Case ""
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "0"
                    ' The numbers 1 to 11 and 15 to 21 match the beneficiary identifier table
                    ' above, but 37, 38 and 39 do not. Here they mean BSB, CANPAYRTG and HEBIC,
                    ' while above they mean CUC, VATNUMBER and TAXCODE. Numbers 12 to 14 and 22
                    ' onward exist only for banks.
                    Case "BE"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "1"
                    Case "DUNS"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "2"
                    Case "GB"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "3"
                    Case "ISO"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "4"
                    Case "SIREN"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "5"
                    Case "ZZZ"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "6"
                    Case "NIF"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "7"
                    Case "ABA"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "8"
                    Case "CHIPS"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "9"
                    Case "CHAPS"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "10"
                    Case "OTHER"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "11"
                    Case "BLZCODE"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "12" 'GERMANY
                    Case "SORTCODE"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "13" 'UK
                    Case "NUMCLEARING"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "14" 'SWEDEN
                    Case "SIA"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "15"
                    Case "ABI"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "16"
                    Case "MATRICOLA"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "17"
                    Case "CODFISCALE"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "18"
                    Case "CODCLIENTE"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "19"
                    Case "CODFORNITORE"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "20"
                    Case "NIE"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "21"
                    Case "FEDWIRE"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "22" 'USA
                    Case "CODBKFR"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "23" 'FRANCE
                    Case "NUMCLEARINGSE"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "24" 'SWEDEN
                    Case "CODBKIT"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "25" 'ITALY
                    Case "CODBKNO"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "26" 'NORWAY
                    Case "CODBKFI"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "27" 'FINLAND
                    Case "CODBKDK"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "28" 'DENMARK
                    Case "BLZCODEAT"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "29" 'AUSTRIA
                    Case "CODBKNL"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "30" 'NETHERLAND
                    Case "CODBKPT"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "31" 'PORTUGAL
                    Case "NUMCLEARINGPT"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "32" 'PORTUGAL
                    Case "CODBKES"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "33" 'SPAIN
                    Case "CODBKCN"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "34" 'CHINA
                    Case "BSB"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "37" 'AUSTRALIA
                    Case "CANPAYRTG"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "38" 'CANADA
                    Case "HEBIC"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "39" 'Hong Kong
                    Case "BKCDHK"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "40" 'Hong Kong
                    Case "NSC"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "41" 'Ireland
                    Case "IFCS"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "42" 'UK
                    Case "NZBKCD"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "43" 'New Zealand
                    Case "KNR"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "44" 'POLAND
                    Case "RUBKCD"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "45" 'RussianFederation
                    Case "CHIPSUNID"
                        p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "46" 'USA
                    Case Else
                        ' Type d'identifiant autre de la banque non supporté
                        Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_TYPE_AUTRE_ID", "", p_iNbOfRej)
                        Exit Try
                End Select
            Else
                p_oHashBenefValue("BANK_ID_OTHER_TYPE") = "0"
            End If

            '-------------------------------------------------------------------------------
            ' Controle pour voir si le Type identifiant autre est renseigné pour l'identifiant autre
            '-------------------------------------------------------------------------------
            If ((Not String.IsNullOrEmpty(p_oHashBenefValue("BANK_ID_OTHER_TYPE").ToString)) And _
                (String.Compare(p_oHashBenefValue("BANK_ID_OTHER_TYPE").ToString, "0") <> 0)) Then
                '----------------------------------------------------------------------------- 
                '   - BANK_ID_OTHER (Identifiant autre de la banque) (Agrément 56 v3)
                '   Optionnel, non saisi en gestion, IBM-PC, alphanumérique, long max 35 car.
                '----------------------------------------------------------------------------- 
                sTmp = p_oHashBenefValue("BANK_ID_OTHER").ToString
                If (String.IsNullOrEmpty(sTmp)) Then
                    ' Identifiant autre d'un type d'identifiant autre renseigné (different de 0)
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_AUTRE_IDENTIFI", "", p_iNbOfRej)
                    Exit Try
                End If
                If (sTmp.Length > 35) Then
                    ' Longueur de l'identifiant autre supérieure à 35
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_AUT", "", p_iNbOfRej)
                    Exit Try
                End If
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_BANK_ADDRESS (Adresse de la banque du bénéficiaire)
            '   Norme enregistrement agrément 55
            '   Optionnel, IBM-PC, alphanumérique, long max 70 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_BANK_ADDRESS").ToString
            If (sTmp.Length > 70) Then
                ' Longueur de l'adresse de la banque du bénéficiaire supérieure à 70
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_ADR", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_BANK_POST_CODE (Code postal de la banque du bénéficiaire)
            '   Norme enregistrement agrément 55
            '   Optionnel, IBM-PC, alphanumérique, long max 9 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_BANK_POST_CO").ToString
            If (sTmp.Length > 9) Then
                ' Longueur du code postal de la banque du bénéficiaire supérieure à 9
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_COD", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BANK_CODE_PROV (Code province de la banque du bénéficiaire). (Ajouté le 14/03/2007 - agrément 56 v03)
            '   Optionnel, IBM-PC, alphanumérique, long max 5 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BANK_CODE_PROV").ToString
            If (sTmp.Length > 5) Then
                ' Longueur du code province de la banque du bénéficiaire supérieure à 5
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_CPR", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_BANK_TOWN (Ville de la banque du bénéficiaire)
            '   Norme enregistrement agrément 55
            '   Optionnel, IBM-PC, alphanumérique, long max 35 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_BANK_TOWN").ToString
            If (sTmp.Length > 35) Then
                ' Longueur de la ville de la banque du bénéficiaire supérieure à 35
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_VIL", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BANK_STATE (Etat de la banque du bénéficiaire). (Ajouté le 14/03/2007 - agrément 56 v03)
            '     Pour le Canada : BENEF_BANK_STATE
            '   Optionnel, IBM-PC, alphanumérique, long max 35 car.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BANK_STATE").ToString
            If (sTmp.Length > 35) Then
                ' Longueur de l'état de la banque du bénéficiaire supérieure à 35
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_STA", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_BANK_COUNTRY (Code pays de la banque du bénéficiaire)
            '   Norme enregistrement agrément 55
            '   Optionnel mais si besoin d'un calcul d'IBAN obligatoire, normal, alphanumérique, long de 2 caractéres.
            '   Longueur max 2 positions. Code pays determiné norme ISO 3166-1960.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString
            ' The bank country is optional unless strict IBAN mode is on, and is normalised to ""
            ' when absent.
            If (Not String.IsNullOrEmpty(sTmp)) Then
                If Not Me.IsCountryCode(sTmp) Then
                    ' Code pays de la banque du bénéficiaire non contenu dans la liste des codes pays
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_CODE_PAYS_DE", "", p_iNbOfRej)
                    Exit Try
                End If
            Else
                p_oHashBenefValue("BENEF_BANK_COUNTRY") = ""
            End If

            ' In strict IBAN mode the bank country is required. This must come after the country
            ' step, which turns an empty value into "".
            If (m_iIBANStrict = 1 And String.IsNullOrEmpty(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString)) Then
                ' Pays de la banque non renseigné alors que IBAN strict
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_CODE_PAYS_BANQUE_VIDE", "", p_iNbOfRej)
                Exit Try
            End If


            '----------------------------------------------------------------------------- 
            '   - BENEF_BIC_CODE (Code BIC de la banque du beneficiaire)
            '   Norme enregistrement agrément 55
            '   Optionnel mais si besoin d'un calcul d'IBAN obligatoire, normal, alphanumérique, long de 8 à 11 caractéres.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_BIC_CODE").ToString
            If Not String.IsNullOrEmpty(sTmp) Then
                ' Only 8 or 11 characters are accepted. Other lengths are rejected before any
                ' lookup or deduction.
                If Not ((sTmp.Length = 8) Or (sTmp.Length = 11)) Then
                    ' Longueur du code BIC de la banque du bénéficiaire pas valide (8 OU 11)
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_CODE", "", p_iNbOfRej)
                    Exit Try
                ElseIf m_iBicCtrl = 1 Then
                    ' Controle du code BIC
                    ' Appel de la base BIC
                    oSB.Append("SELECT 1 FROM BIC WHERE BIC = N'")
                    ' Quotes are doubled so the value stays inside the SQL literal. The N prefix
                    ' makes it a Unicode literal.
                    oSB.Append(sTmp.Replace("'", "''"))
                    oSB.Append("'")

                    p_oCmd.CommandText = oSB.ToString
                    ' oSB is one buffer shared by every query in this method. Each query assumes
                    ' it starts empty, so it must be cleared once CommandText is set. Otherwise
                    ' the next Append would be added to this SELECT.
                    oSB.Remove(0, oSB.Length)
                    rsTmp = p_oCmd.Execute()

                    If rsTmp.EOF Then
                        ' Le code BIC de la banque du bénéficiaire doit exister dans la base de données BIC
                        Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_CODE_BIC_INEX", "", p_iNbOfRej)
                        rsTmp.Close()
                        rsTmp = Nothing
                        Exit Try
                    End If
                    ' Test si la recherche BIC à nécessité une connexion via DBPAY
                    FreeDbContext(rsTmp, Nothing, Nothing, BaseCnx.impBdd)
                End If
            ElseIf m_iDeductBic = 1 Then 'Si BIC non renseigné le déduire
                ' When no BIC is given and deduction is on, the BIC is deduced from a pseudo IBAN
                ' made of the bank country, the letters "XX" in place of the check digits, and the
                ' raw BENEF_RIB. For example, country "FR" and RIB "30001007941234567890185" give
                ' "FRXX30001007941234567890185". The 30-character limit on BENEF_RIB is only
                ' checked further down, so the RIB is used here as received. If the bank country
                ' is empty, the string starts with "XX".
                p_oHashBenefValue("BENEF_BIC_CODE") = DeduireBic("", p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, _
                                                                 String.Concat(p_oHashBenefValue("BENEF_BANK_COUNTRY"), "XX", p_oHashBenefValue("BENEF_RIB")), p_oCmd)
                'Si le a déduction à échoué le BIC calculé sera une chaine vide
                If m_iIBANStrict = 1 And String.IsNullOrEmpty(p_oHashBenefValue("BENEF_BIC_CODE").ToString) Then
                    ' BIC non déduit alors que IBAN strict
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_CODE_BIC_NOTFOUND", "", p_iNbOfRej)
                    Exit Try
                End If
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_BIC_CODE1 (Code BIC 1 de la banque du beneficiaire)
            '   Norme enregistrement agrément 55
            '   Optionnel mais si besoin d'un calcul d'IBAN obligatoire, normal, alphanumérique, long de 4 à 8 caractéres 
            '   pour l'Allemagne, l'Autriche et les Pays-Bas (8 caractéres avec le caractére 8e a 1).
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_BIC_CODE1").ToString
            If Not String.IsNullOrEmpty(sTmp) Then
                If Not ((sTmp.Length = 4) Or (sTmp.Length = 8)) Then
                    ' Longueur du code BIC 1 pas valide (4 ou 8)
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_CODE_BIC1", "", p_iNbOfRej)
                    Exit Try
                Else
                    ' An 8-character BIC1 must end in "1" (index 7). A 4-character BIC1 has no
                    ' such check.
                    If sTmp.Length = 8 Then
                        ' Controle du 8ème caractère (1)
                        If String.Compare(sTmp.Substring(7, 1), "1") <> 0 Then
                            ' le BIC1 n'est pas conforme  
                            Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_CODE_BIC1_INC", "", p_iNbOfRej)
                            Exit Try
                        End If
                    End If
                    If m_iBicCtrl = 1 Then
                        ' Controle du code BIC
                        ' Appel de la base BIC
                        oSB.Append("SELECT 1 FROM BIC WHERE BIC = N'")
                        oSB.Append(sTmp.Replace("'", "''"))
                        oSB.Append("'")

                        p_oCmd.CommandText = oSB.ToString
                        ' Here the buffer is cleared in both branches below rather than straight
                        ' after setting CommandText. Each branch must keep doing so.
                        rsTmp = p_oCmd.Execute()

                        If rsTmp.EOF Then
                            ' Le code BIC 1 de la banque du bénéficiaire n'existe pas dans la database BIC
                            Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_CODE_BIC1_INEX", "", p_iNbOfRej)
                            rsTmp.Close()
                            rsTmp = Nothing
                            oSB.Remove(0, oSB.Length)
                            Exit Try
                        Else
                            rsTmp.Close()
                            rsTmp = Nothing
                            oSB.Remove(0, oSB.Length)
                        End If
                    End If
                End If
            End If

            '-------------------------------------------------------------------------------------------------
            '   - POSTAL_ACCOUNT  (compte postal) ajouté en agrément 59v1
            '   Def Norme ：Facultatif ( encore que cette information ne peut être omî se sur un projet clairement
            '   identifié de i gestion des Titres/ Clients). Couvrir uniquement sur la 'France.
            '   IBm-PC, alphanumérique, long 34 max
            '-----------------------------------------------------------------------------------------------
            sTmp = p_oHashBenefValue("POSTAL_ACCOUNT").ToString
            If (Not String.IsNullOrEmpty(sTmp) AndAlso sTmp.Length > 34) Then
                ' Longueur du champ POSTAL_ACCOUNT supérieure à 34
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LE_CHAMP_POSTAL_ACCOUNT", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_RIB_TYPE (Type de RIB du Benéficiaire)
            '   Norme enregistrement agrément 55
            '   Obligatoire, normal, alphanumérique, long de 1 caractére. Usage :  0 ou 1 ou 2
            '   Code saisie par l'utilisateur dans l'application (comme à l'habitude). On rajoute deux valeurs (0 pour les RIB de type Local, 
            '   1 pour les RIB de type IBAN , et 2 pour les RIB de type BBAN).
            '   A priori, les RIB locaux et les RIB de type BBAN auront la même signification : 0. Donc à partir du côté client ou serveur OBR
            '   on ne sera pas capable de savoir quand on saisie un RIB local oui ou non. Il faudra attendre pour vérifier 
            '   la longueur du RIB par rapport au pays saisie.
            '   5/7/2005 Si l'import ne comprends pas les conversions, la version 54 ne sera pas rétro-compatible sur le champ Type RIB 
            '   avec les versions inférieures à 54. Le champ RIB_TYPE sera à local pour les versions inférieures et à IBAN sur la version 
            '   54, l'utilisation de banco sera presque obligatoire pour conserver le type IBAN-BBAN et local.
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_RIB_TYPE").ToString
            If (Not String.IsNullOrEmpty(sTmp)) Then
                Select Case sTmp
                    Case "Local"
                        p_oHashBenefValue("BENEF_RIB_TYPE") = "0"
                    Case "IBAN"
                        ' Declaring IBAN requires an IBAN key in the same record. The other types
                        ' carry no key requirement here.
                        If String.IsNullOrEmpty(p_oHashBenefValue("IBAN_KEY").ToString) Then
                            ' Code clé IBAN non renseigné
                            Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_CLE_IBAN_NO", "", p_iNbOfRej)
                            Exit Try
                        Else
                            p_oHashBenefValue("BENEF_RIB_TYPE") = "1"
                        End If
                    Case "BBAN"
                        p_oHashBenefValue("BENEF_RIB_TYPE") = "2"
                    Case Else
                        ' Type de RIB du bénéficiaire invalide
                        Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_TYPE_RIB_IN", "", p_iNbOfRej)
                        Exit Try
                End Select
            Else
                ' An empty type defaults to local ("0"). This lets the conversion step below turn
                ' it into an IBAN.
                p_oHashBenefValue("BENEF_RIB_TYPE") = "0"
            End If

            'Construction de l'IBAN FO et GARDE DES RIBS LOCAUX POUR LA FRANCE
            'Selon la valeur de VRAIE ou Fausse pour la case à case du menu configuration payment rubrique
            'l'option Conversion du RIB et construction de l'IBAN dans la base BIC - paramétrage
            '06/01/2004.
            If (p_iConvRIB = 1) And (String.Compare(p_oHashBenefValue("BENEF_RIB_TYPE").ToString, "1") <> 0) Then
                If (String.IsNullOrEmpty(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString)) Then
                    If (Not String.IsNullOrEmpty(p_oHashBenefValue("BENEF_BIC_CODE").ToString)) Then
                        p_oHashBenefValue("BENEF_RIB_TYPE") = "1"
                        ' With no bank country, the country is taken from characters 5 and 6 of
                        ' the BIC. For example, "ABCDFRPP" gives "FR". The length check above only
                        ' lets through a BIC of 8 or 11 characters, so Substring(4, 2) always has
                        ' enough characters.
                        p_oHashBenefValue("IBAN_KEY") = Me.GetIBANKeyAccount(p_oHashBenefValue("BENEF_RIB").ToString, p_oHashBenefValue("BENEF_BIC_CODE").ToString.Substring(4, 2), p_oHashBenefValue("BENEF_BIC_CODE").ToString)
                        p_iIbanMod = 1
                    Else
                        p_iIbanMod = -1
                    End If
                Else
                    ' These eight bank countries (BG, GI, IE, NL, RO, GB, MT, LV) compute the IBAN
                    ' key from BIC1 when it is present, and from BIC otherwise. The same list
                    ' appears again in the validation step below, and both lists must name the
                    ' same countries.
                    If String.Compare(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "BG") = 0 OrElse _
                        String.Compare(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "GI") = 0 OrElse _
                        String.Compare(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "IE") = 0 OrElse _
                        String.Compare(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "NL") = 0 OrElse _
                        String.Compare(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "RO") = 0 OrElse _
                        String.Compare(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "GB") = 0 OrElse _
                        String.Compare(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "MT") = 0 OrElse _
                        String.Compare(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "LV") = 0 Then
                        ' A listed country with neither BIC nor BIC1 gets no key, and its type is
                        ' left unchanged.
                        If ((String.IsNullOrEmpty(p_oHashBenefValue("BENEF_BIC_CODE").ToString)) AndAlso (String.IsNullOrEmpty(p_oHashBenefValue("BENEF_BIC_CODE1").ToString))) Then
                            p_iIbanMod = -2
                        Else
                            p_oHashBenefValue("BENEF_RIB_TYPE") = "1"
                            If (Not String.IsNullOrEmpty(p_oHashBenefValue("BENEF_BIC_CODE1").ToString)) Then
                                p_oHashBenefValue("IBAN_KEY") = Me.GetIBANKeyAccount(p_oHashBenefValue("BENEF_RIB").ToString, p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, p_oHashBenefValue("BENEF_BIC_CODE1").ToString)
                            Else
                                p_oHashBenefValue("IBAN_KEY") = Me.GetIBANKeyAccount(p_oHashBenefValue("BENEF_RIB").ToString, p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, p_oHashBenefValue("BENEF_BIC_CODE").ToString)
                            End If
                            p_iIbanMod = 1

                        End If
                    Else
                        ' For any other bank country the key is computed from the account and
                        ' country alone, with no BIC.
                        p_oHashBenefValue("BENEF_RIB_TYPE") = "1"
                        p_oHashBenefValue("IBAN_KEY") = Me.GetIBANKeyAccount(p_oHashBenefValue("BENEF_RIB").ToString, p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "")
                        p_iIbanMod = 1
                    End If
                End If
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEF_RIB (RIB du bénéficiaire)
            '   Norme enregistrement agrément 55
            '   Obligatoire, normal, alphanumérique, long max 30 car. 
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEF_RIB").ToString
            If (Not String.IsNullOrEmpty(sTmp)) Then
                ' An empty account passes this step. Only the 30-character limit is enforced here.
                If sTmp.Length > 30 Then
                    ' Longueur maximum du RIB du bénéficiaire supérieure à 30
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_IDE", "", p_iNbOfRej)
                    Exit Try
                End If
            End If

            '-------------------------------------------------------------------------------------------------
            '   - Validate IBAN number 
            '-------------------------------------------------------------------------------------------------
            sTmp = p_oHashBenefValue("BENEF_BIC_CODE1").ToString
            ' Which check applies depends on the country. For a listed country with BIC1 present,
            ' the account is checked against BIC1 whatever its type. Otherwise only IBAN-type
            ' accounts ("1") are checked, against the BIC. Local ("0") and BBAN ("2") accounts are
            ' not checked here.
            If Not String.IsNullOrEmpty(sTmp) AndAlso _
                (String.Compare(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "BG") = 0 OrElse _
                 String.Compare(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "GI") = 0 OrElse _
                 String.Compare(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "IE") = 0 OrElse _
                 String.Compare(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "NL") = 0 OrElse _
                 String.Compare(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "RO") = 0 OrElse _
                 String.Compare(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "GB") = 0 OrElse _
                 String.Compare(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "MT") = 0 OrElse _
                 String.Compare(p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, "LV") = 0) Then

                If Not (Me.IsValidIBANAccount(p_oHashBenefValue("BENEF_RIB").ToString, p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, sTmp, p_oHashBenefValue("IBAN_KEY").ToString)) Then
                    '-------------------------------------------------------------------------------------
                    ' Si le pays de la banque est un pays ayant un BIC1 alors c'est sur cette base que 
                    ' l'on vérifie le RIB
                    'Le numéro de compte ne correspond pas au pays et au BIC [%1] [%2]
                    '-------------------------------------------------------------------------------------
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LE_NUMERO_DE", "", p_iNbOfRej)
                    Exit Try
                End If
            Else
                ' Contrôle de cohérence compte / pays
                'Traitement de l'IBAN
                If String.Compare(p_oHashBenefValue("BENEF_RIB_TYPE").ToString, "1") = 0 Then
                    If Not (Me.IsValidIBANAccount(p_oHashBenefValue("BENEF_RIB").ToString, p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, p_oHashBenefValue("BENEF_BIC_CODE").ToString, p_oHashBenefValue("IBAN_KEY").ToString)) Then
                        '------------------------------------------------------------------------------------------
                        'Le numéro de compte ne correspond pas au pays et au BIC [%1] [%2]
                        '------------------------------------------------------------------------------------------
                        Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LE_NUMERO_DE", "", p_iNbOfRej)
                        Exit Try
                    End If
                End If
            End If

            If m_iCtrlIdBankCpteBenef = 1 Then
                If String.Compare(p_oHashBenefValue("BENEF_RIB_TYPE").ToString, "1") = 0 Then
                    ' The full IBAN is assembled as bank country + IBAN_KEY + BENEF_RIB. For
                    ' example, "FR" + "76" + "30001007941234567890185" gives
                    ' "FR7630001007941234567890185". This runs after the conversion above, so a
                    ' converted local account is also checked here.
                    If Not Me.ValIbanIdBank(String.Empty, p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, String.Concat(p_oHashBenefValue("BENEF_BANK_COUNTRY"), p_oHashBenefValue("IBAN_KEY"), p_oHashBenefValue("BENEF_RIB")), p_oCmd) Then
                        'Le système ne parvient pas à identifier la banque beneficiaire avec les transactions saisies. Vérifier les données
                        Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_ID_BANK_INVAL", "", p_iNbOfRej)
                        Exit Try
                    End If
                End If
            End If

            If m_iCtrlCombiBicIban = 1 Then
                If String.Compare(p_oHashBenefValue("BENEF_RIB_TYPE").ToString, "1") = 0 Then
                    ' The BIC/IBAN pairing check only runs when it is enabled and the account type
                    ' is IBAN. It uses the same assembled IBAN as the bank-identifier check.
                    If Not Me.ValCombiBicIban(String.Empty, p_oHashBenefValue("BENEF_BANK_COUNTRY").ToString, String.Concat(p_oHashBenefValue("BENEF_BANK_COUNTRY"), p_oHashBenefValue("IBAN_KEY"), p_oHashBenefValue("BENEF_RIB")), p_oHashBenefValue("BENEF_BIC_CODE").ToString, p_oCmd) Then
                        'Combinaison BIC IBAN Invalide.
                        Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_COMB_BICIBAN_INVAL", "", p_iNbOfRej)
                        Exit Try
                    End If
                End If
            End If

            '-------------------------------------------------------------------------------------------------
            '   - DEVISE_COMPTE : code devise du compte bénéficiaire
            '   Norme enregistrement agrément 55
            '   Optionnel, normal, alphanumérique, long max 3 car.
            '------------------------------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("DEVISE_ACCT").ToString
            ' The currency is optional. When present it must be a known currency code.
            If Not (String.IsNullOrEmpty(sTmp)) Then
                If Not Me.IsCurrencyCode(sTmp) Then
                    ' Code devise du compte bénéficiaire non contenu dans la liste des codes devises
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_CODE_DEVISE", "", p_iNbOfRej)
                    Exit Try
                End If
            End If

            '----------------------------------------------------------------------------- 
            '   - DOM_COMPTE : domiciliation du compte du bénéficiaire
            '   Norme enregistrement agrément 55
            '   Optionnel, normal, alphanumérique, long de 1 à 24 car.
            '          Obligatoire si RIB_TYPE = 2 
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("DOM_ACCT").ToString
            ' The limit is 24 characters. Presence is not enforced here for any account type.
            If sTmp.Length > 24 Then
                ' Longueur de la domiciliation du compte supérieure à 24
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_LONGUEUR_DO", "", p_iNbOfRej)
                Exit Try
            End If

            '----------------------------------------------------------------------------- 
            '   - BENEFICIARY_GROUP (Groupe de bénéficiaires) (ajouté à l'agrément 54 le 24/02/2004)
            '   Norme enregistrement agrément 55
            '   Optionnel, non saisi en gestion, normal, alphanumérique, long max 113 car.
            '   LE LIBELLE DOIT EXISTER DANS LA BASE
            '----------------------------------------------------------------------------- 
            sTmp = p_oHashBenefValue("BENEFICIARY_GROUP").ToString
            If (Not String.IsNullOrEmpty(sTmp)) Then
                ' Libellé des groupes
                oSB.Append("Select IDGRP from GRP_BENEF where LIBELLE = N'")
                ' Quotes are doubled before trimming, and the trimmed label is what must match
                ' LIBELLE for this entity.
                oSB.Append(sTmp.Replace("'", "''").Trim())
                oSB.Append("' and VPNAME = '")
                oSB.Append(Me.Entity_Name)
                oSB.Append("'")
                Try
                    p_oCmd.CommandText = oSB.ToString
                    rsTmp = p_oCmd.Execute
                    oSB.Remove(0, oSB.Length)
                Catch AdoErr As Exception
                    'Message d’erreur Détail " Erreur de requête :%1 "
                    rsTmp = Nothing
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_ERREUR_DE_R", AdoErr.Message, p_iNbOfRej)
                    ' A query failure is logged with the database message and returns False.
                    Exit Function
                End Try

                If rsTmp.EOF Then
                    ' Libellé de Groupe donné valide inexistant
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_GROUPE_DE_B", "", p_iNbOfRej)
                    FreeDbContext(rsTmp, Nothing, Nothing, BaseCnx.impBdd)
                    Exit Try
                Else
                    ' The group label is replaced by its IDGRP taken from the database, so from
                    ' here on the record holds the group identifier, not the text.
                    p_oHashBenefValue("BENEFICIARY_GROUP") = rsTmp.Fields("IDGRP").Value
                End If
                rsTmp.Close()
                rsTmp = Nothing
            End If

            ' Récupération du centre de paiement de connexion
            If (Not String.IsNullOrEmpty(Me.CP_Name)) Then
                ' Ajout d'un controle si l'utilisateur a le niveau de droit de créer un bénéficiaire (dans ce centre de paiement) en mode ADMIN
                ' si oui on continue sinon on renvoi un reject niveau de droit insuffisant

                sTmp = p_oHashBenefValue("LOCAL_OR_CENTRAL").ToString
                If (Not String.IsNullOrEmpty(sTmp)) AndAlso (String.Compare(sTmp, "LOCAL") <> 0) Then
                    If (String.Compare(sTmp, "GLOBAL") = 0) Then
                        oSB.Append("SELECT VUNAME FROM BENEFUSRCREA WHERE VPNAME = '")
                        oSB.Append(Me.Entity_Name)
                        oSB.Append("' AND VUNAME = '")
                        oSB.Append(Me.User_Name)
                        oSB.Append("'")
                        Try
                            p_oCmd.CommandText = oSB.ToString
                            rsTmp = p_oCmd.Execute
                            oSB.Remove(0, oSB.Length)
                            If rsTmp.EOF Then
                                ' Niveau de droit utilisateur insuffisant
                                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_NIV_DROIT_INSU", "", p_iNbOfRej)
                                FreeDbContext(rsTmp, Nothing, Nothing, BaseCnx.impBdd)
                                ' With insufficient rights the method returns False straight away,
                                ' skipping the remaining checks.
                                Exit Function
                            Else
                                FreeDbContext(rsTmp, Nothing, Nothing, BaseCnx.impBdd)
                            End If
                        Catch AdoErr As Exception
                            rsTmp = Nothing
                            Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_ERREUR_DE_R", AdoErr.Message, p_iNbOfRej)
                            Exit Function
                        End Try
                    Else
                        ' Valeur différente de LOCAL ou GLOBAL
                        Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_VALUE_NOT_SUP", "", p_iNbOfRej)
                        Exit Try
                    End If
                End If
            End If

            ' Si on est un centre de paiement, contrôle du champ AVAILABLE_FOR
            If ((Me.CP_Type = 1)) Then

                '----------------------------------------------------------------------------- 
                '   - AVAILABLE_FOR (Disponible pour les centre de paiement autres que le sien)
                '   Norme enregistrement nouvel agrément
                '   Optionnel, non saisi en gestion, normal, alphanumérique, long max 128 car.
                '----------------------------------------------------------------------------- 
                sTmp = p_oHashBenefValue("AVAILABLE_FOR").ToString
                ' An empty value or "*" skips the check. Otherwise each semicolon-separated code
                ' must exist in ENTITE and be attached to this entity through NAME_CP. For
                ' example, "A;B" runs two lookups. Split keeps empty entries, so "A;B;" also looks
                ' up an empty code.
                If (Not String.IsNullOrEmpty(sTmp)) AndAlso (String.Compare(sTmp, "*") <> 0) Then
                    For Each strCodeCP As String In sTmp.Split(";"c)
                        oSB.Append("Select NAME_CP from ENTITE where VPNAME = '")
                        oSB.Append(strCodeCP.Replace("'", "''"))
                        oSB.Append("'")
                        Try
                            p_oCmd.CommandText = oSB.ToString
                            rsTmp = p_oCmd.Execute
                            oSB.Remove(0, oSB.Length)
                        Catch AdoErr As Exception
                            'Message d’erreur Détail " Erreur de requête :%1 "
                            rsTmp = Nothing
                            Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_ERREUR_DE_R", AdoErr.Message, p_iNbOfRej)
                            Exit Function
                        End Try
                        If rsTmp.EOF Then
                            ' Le centre de paiement disponible valide est inexistant
                            Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_ENTITE_INEX", "", p_iNbOfRej)
                            FreeDbContext(rsTmp, Nothing, Nothing, BaseCnx.impBdd)
                            Exit Try
                        ElseIf rsTmp.Fields("NAME_CP").Value Is DBNull.Value Then
                            ' Le centre de paiement disponible valide n'est pas rattaché à un centre de paiement
                            Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_ENTITE_RATTACH", "", p_iNbOfRej)
                            FreeDbContext(rsTmp, Nothing, Nothing, BaseCnx.impBdd)
                            Exit Try
                        ElseIf String.Compare(Me.Entity_Name, rsTmp.Fields("NAME_CP").Value.ToString.Trim) <> 0 Then
                            ' Le centre de paiement disponible valide n'est pas rattaché à ce centre de paiement
                            Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_ENTITE_RATTACH", "", p_iNbOfRej)
                            FreeDbContext(rsTmp, Nothing, Nothing, BaseCnx.impBdd)
                            Exit Try
                        End If
                        ' The recordset is released before the next code in the list reuses rsTmp.
                        FreeDbContext(rsTmp, Nothing, Nothing, BaseCnx.impBdd)

                    Next strCodeCP

                End If
            End If


            ' recherche si le bénéficiaire est déjà présent en base dans un CP auquel on a accès
            '--------------------------------------------------------------------------------------------------
            if  me.m_iImpBenefReplaceMode=1 then
				'= mode remplacement = on supprime tous les beneficiaires de la structure
                oSB.Append("DELETE FROM BENEF WHERE VPNAME='")
                oSB.Append(Me.Entity_Name)
                oSB.Append("'")
                p_oCmd.CommandText = oSB.ToString
                p_oCmd.Execute()
                oSB.remove(0,osb.length)
                p_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)

            end if
            ' The existing-record lookup matches how the record will be scoped. A payment centre,
            ' or a LOCAL or empty scope, searches by VPNAME = entity. A GLOBAL scope on a site
            ' searches for rows created by this entity (VPNAMEORI) under the connected payment
            ' centre (VPNAME = CP_Name).
            If Me.CP_Type = 1 OrElse String.IsNullOrEmpty(p_oHashBenefValue("LOCAL_OR_CENTRAL").ToString) OrElse String.Compare(p_oHashBenefValue("LOCAL_OR_CENTRAL").ToString, "LOCAL") = 0 Then
                ' S'il s'agit d'un CP ou d'une site avec Benef Global au niveau INSTALL
                oSB.Append("Select BENEF_RIB from BENEF where BENEF_NAME = N'")
                oSB.Append(p_oHashBenefValue("BENEF_NAME").ToString.Replace("'", "''").Trim)
                oSB.Append("' and VPNAME = '")
                oSB.Append(Me.Entity_Name)
                oSB.Append("'")
            Else
                ' S'il s'agit d'un site avec Benef Local au niveau SITE Site
                oSB.Append("Select BENEF_RIB from BENEF where BENEF_NAME = N'")
                oSB.Append(p_oHashBenefValue("BENEF_NAME").ToString.Replace("'", "''").Trim)
                oSB.Append("' and VPNAMEORI = '")
                oSB.Append(Me.Entity_Name)
                oSB.Append("' and VPNAME = '")
                oSB.Append(Me.CP_Name)
                oSB.Append("'")
            End If

            Try
                p_oCmd.CommandText = oSB.ToString
                rsTmp = p_oCmd.Execute
                oSB.Remove(0, oSB.Length)
            Catch AdoErr As Exception
                'Message d’erreur Détail " Erreur de requête :%1 "
                rsTmp = Nothing
                Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_ERREUR_DE_R", AdoErr.Message, p_iNbOfRej)
                Exit Function
            End Try

            ' SI BENEFICAIRE EXISTE DEJA 
            If Not rsTmp.EOF Then
                ' Finding a row makes this an update (p_iMode = 2). Otherwise it is a create
                ' (p_iMode = 1). p_iMode is set before the restriction checks, so it is already
                ' set even when the record is then rejected.
                p_iMode = 2                           'UPDATE
                'RESTRICTION A L UPDATE D UN BENEF CREE N UTILISANT PAS L AGREMENT
                If m_iCanUpdateBenefFromMdtheque = 3 Then
                    'This beneficiary already exists, only an update is possible using KYC module
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_UPDATE_FROM_MDTHEQUE", "", p_iNbOfRej)
                    FreeDbContext(rsTmp, Nothing, Nothing, BaseCnx.impBdd)
                    Exit Try
                End If

                ' p_strOldCpte returns the stored account number of the existing record, with a
                ' database null turned into "".
                If rsTmp.Fields("BENEF_RIB").Value Is DBNull.Value Then
                    p_strOldCpte = ""
                Else
                    p_strOldCpte = rsTmp.Fields("BENEF_RIB").Value.ToString
                End If
            Else
                p_iMode = 1                           'CREATE
                'RESTRICTION A LA CREATION  D UN BENEF NON CREE NE PASSANT PAS PAR L AGREMENT
                If m_iCanCreateBenefFromMdtheque = 3 Then
                    'This beneficiary does not exists, only an update is possible using KYC module
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_CREATE_FROM_MDTHEQUE", "", p_iNbOfRej)
                    FreeDbContext(rsTmp, Nothing, Nothing, BaseCnx.impBdd)
                    Exit Try
                ElseIf m_iCanUpdateBenefFromRCD = 1 Then
                    Me.m_BenefRptRej(p_oHashBenefValue, p_hwdRptRejectFile, p_intI, "IDS_CREATE_FROM_RCD", "", p_iNbOfRej)
                    FreeDbContext(rsTmp, Nothing, Nothing, BaseCnx.impBdd)
                    Exit Try
                End If
            End If

            '******* FIN TRAITEMENT BENEFICIAIRES *********
            FreeDbContext(rsTmp, Nothing, Nothing, BaseCnx.impBdd)
            ' The method reaches this point only when every check has passed.
            oSB = Nothing
            m_CtrlBenef = True

        Catch AppExcept As Exception
            oSB = Nothing
            ' The stack trace is sent only with the first exception of the run, inside comment
            ' markers. Later exceptions report just the message. The shared flag controls this.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                Me.RaiseComException("[14004]" & AppExcept.Message & "<!--" & AppExcept.StackTrace & "-->")
            Else
                Me.RaiseComException("[14004]" & AppExcept.Message)
            End If
        End Try
    End Function
#End Region

End Class

   
