' Fills a caller-supplied Hashtable that maps field keys to IDS_ resource identifiers, choosing
' the set of pairs from a transfer-type code. A single If/ElseIf chain checks the code against
' "vts", "vdom", "vint", "vcom", "chq" and "prelev", and only the first matching branch runs. No
' state is kept between calls: the table passed in is the only thing changed, and the method
' returns nothing. REFERENCE, IMP_FRAIS and TEXTELIBRE are added in every branch. Many other keys
' recur across branches, so a change to one field's label often has to be repeated in several
' branches.
#Region "Imports"

#End Region

Partial Public Class ImplIMP
    Inherits BASE


#Region "Private Methodes"
#Region "m_SetFieldMod"

    ''' <summary>
    ''' Elle est disponible à partir de la vue "Virements régulier"
    ''' </summary>
    Private Sub m_SetFieldMod(ByRef p_hashDesc As Hashtable, ByVal p_strVirType As String)

        ' String.Compare(String, String) is case-sensitive and returns 0 only on an exact match,
        ' so "VTS" or " vts" fall through every branch. When p_strVirType is Nothing, Compare
        ' returns a negative value and no branch matches. An unknown code such as "sepa" behaves
        ' the same way: the method returns with the table unchanged and no error.
        If String.Compare(p_strVirType, "vts") = 0 Then

            'accéder seulement en cration à partir de la vue "Virements régulier"

            p_hashDesc.Add("INT_BANK_BIC_CODE", "IDS_CEX_BIC_CODE")
            ' Hashtable.Add throws ArgumentException when the key is already present. So within a
            ' branch each key may appear only once, and the table passed in must not already hold
            ' any key the chosen branch adds. For example, calling this twice with "vts" on the
            ' same table fails on the first Add of the second call. Because earlier Adds are not
            ' undone, an exception part-way through leaves the table holding a partial set.
            p_hashDesc.Add("COORDONES", "IDS_COORDONNEES_")
            p_hashDesc.Add("MONTANTENDEVT", "IDS_MONTANT_EN_")
            p_hashDesc.Add("ACHAT_PREALABLE", "IDS_ACHAT_PREAL")
            p_hashDesc.Add("REF_CONTRACTCHANGE", "IDS_REFERENCE_D")
            p_hashDesc.Add("TAUX_CHANGE", "IDS_TAUX_DE_CHA")
            p_hashDesc.Add("REG_MODE", "IDS_MODE_DE_REG")
            ' The three ALERTBENEF keys share one resource ID. Values in this table are not
            ' unique, so it cannot be inverted to find a field key from a resource ID.
            p_hashDesc.Add("ALERTBENEF", "IDS_AVERTIR_LE_")
            p_hashDesc.Add("ALERTBENEFMODE", "IDS_AVERTIR_LE_")
            p_hashDesc.Add("ALERTBENEFWITH", "IDS_AVERTIR_LE_")
            p_hashDesc.Add("REFERENCE", "IDS_CEX_REFERENCE")
            p_hashDesc.Add("IMP_FRAIS", "IDS_IMPUTATION_D")
            p_hashDesc.Add("FRAIS_ACCOUNT", "IDS_COMPTE_DE_FR")
            p_hashDesc.Add("NBR_FACTURE", "IDS_NOMBRE_DE_F")
            p_hashDesc.Add("ECO_MOTIF", "IDS_MOTIF_ECONO")
            'Déclarant direct 
            p_hashDesc.Add("DIRECT_DECLARANT", "IDS_DECLARANT_D")
            p_hashDesc.Add("FINALITY", "IDS_FINALITE__1")
            p_hashDesc.Add("MOTIF", "IDS_MOTIF__1")
            ' COUNTRY and BUY_COUNTRY_CODE (added a few lines below) both map to IDS_CEX_COUNTRY,
            ' so both fields get the same label.
            p_hashDesc.Add("COUNTRY", "IDS_CEX_COUNTRY")
            p_hashDesc.Add("ID_LZB", "IDS_IDENTIFIANT_LZB")
            p_hashDesc.Add("BRANCH_ID_LZB", "IDS_CODE_AGENCE_LZB")
            p_hashDesc.Add("PAYOR_ID_LZB", "IDS_IDENTIFIANT_PAYEUR_LZB")
            'Déclarant direct 
            p_hashDesc.Add("BUY_COUNTRY_CODE", "IDS_CEX_COUNTRY")
            p_hashDesc.Add("BUY_TEXT", "IDS_ACHAT_TEXTE_LIBRE")
            p_hashDesc.Add("BUY_CODE", "IDS_ACHAT_CODE")
            p_hashDesc.Add("SELL_TEXT", "IDS_VENTE_TEXTE_LIBRE")
            p_hashDesc.Add("SELL_CODE", "IDS_VENTE_CODE")
            p_hashDesc.Add("SELL_COUNTRY_CODE", "IDS_VENTE_CODE_PAYS")
            p_hashDesc.Add("STOCKING_PLACE", "IDS_STOCKAGE")
            p_hashDesc.Add("SELL_PLACE", "IDS_VENTE")
            p_hashDesc.Add("ACTION_TYPE", "IDS_TYPE_ACTION")
            p_hashDesc.Add("ACTION_CODE", "IDS_CODE_ACTION")
            p_hashDesc.Add("CAPITAL_ORIG_COUNTRY", "IDS_PAYS_ORIGINE_DES_CAPITAUX")
            p_hashDesc.Add("CAPITAL_DEST_COUNTRY", "IDS_PAYS_DESTINATION_DES_CAPITAUX")
            ' The numbered keys pair with resource IDs carrying the same suffix. For example,
            ' MOTIF_ECO7 maps to IDS_CODE_MOTIF_ECONOMIQUE7, and the series runs from 1 through 12
            ' here and in the "vint" branch.
            p_hashDesc.Add("MOTIF_ECO1", "IDS_CODE_MOTIF_ECONOMIQUE1")
            p_hashDesc.Add("MOTIF_ECO2", "IDS_CODE_MOTIF_ECONOMIQUE2")
            p_hashDesc.Add("MOTIF_ECO3", "IDS_CODE_MOTIF_ECONOMIQUE3")
            p_hashDesc.Add("MOTIF_ECO4", "IDS_CODE_MOTIF_ECONOMIQUE4")
            p_hashDesc.Add("MOTIF_ECO5", "IDS_CODE_MOTIF_ECONOMIQUE5")
            p_hashDesc.Add("MOTIF_ECO6", "IDS_CODE_MOTIF_ECONOMIQUE6")
            p_hashDesc.Add("MOTIF_ECO7", "IDS_CODE_MOTIF_ECONOMIQUE7")
            p_hashDesc.Add("MOTIF_ECO8", "IDS_CODE_MOTIF_ECONOMIQUE8")
            p_hashDesc.Add("MOTIF_ECO9", "IDS_CODE_MOTIF_ECONOMIQUE9")
            p_hashDesc.Add("MOTIF_ECO10", "IDS_CODE_MOTIF_ECONOMIQUE10")
            p_hashDesc.Add("MOTIF_ECO11", "IDS_CODE_MOTIF_ECONOMIQUE11")
            p_hashDesc.Add("MOTIF_ECO12", "IDS_CODE_MOTIF_ECONOMIQUE12")
            p_hashDesc.Add("PRODUCT_CODE", "IDS_CODE_PRODUIT")

            ' Key and resource ID names do not always mirror each other. DNB_GOODS_TRANSIT_CODE
            ' maps to an ID containing MERCHANDISES, so match the exact strings rather than
            ' deriving one from the other.
            p_hashDesc.Add("DNB_TRADING_TRANSIT_CODE", "IDS_DNB_TRADING_TRANSIT_CODE")
            p_hashDesc.Add("DNB_RECORD_NUMBER_CODE", "IDS_DNB_RECORD_NUMBER_CODE")
            p_hashDesc.Add("DNB_GOODS_TRANSIT_CODE", "IDS_DNB_MERCHANDISES_TRANSIT_CODE")


            ' 04/03/2009 Ajout des cles de contrôle
            p_hashDesc.Add("REGCONTRAT", "IDS_REGLEMENT_C")   'Règlement conforme au contrat
            ' Together with REGCONTRAT above, these control keys appear with the same resource IDs
            ' in the "vint" branch. REGEXCLUSIF and IDNECBENEF exist only in "vdom".
            p_hashDesc.Add("REGINCONTRAT", "IDS_REGLEMENT_INTR")
            p_hashDesc.Add("PAYACOMPENS", "IDS_PAIEMENT_A_")
            p_hashDesc.Add("EXECPRIORIT", "IDS_EXECUTION_P")
            p_hashDesc.Add("EXECRTGS", "IDS_EXECUTION_RT")
            p_hashDesc.Add("INSTBILAT", "IDS_INSTRUCTION_")    '--- Bilatéral
            p_hashDesc.Add("TEXTELIBRE", "IDS_TEXTE_LIBRE")


        ElseIf String.Compare(p_strVirType, "vdom") = 0 Then

            ' The "vdom" branch omits the LZB identifiers and the buy/sell declaration fields of
            ' "vts". Instead it adds invoice keys, a second alert trio, BONIF_CURRENCY,
            ' REGEXCLUSIF and IDNECBENEF.
            p_hashDesc.Add("REFERENCE", "IDS_CEX_REFERENCE")
            p_hashDesc.Add("IMP_FRAIS", "IDS_IMPUTATION_D")
            p_hashDesc.Add("FRAIS_ACCOUNT", "IDS_COMPTE_DE_FR")


            p_hashDesc.Add("REG_MODE", "IDS_MODE_DE_REG")
            p_hashDesc.Add("FINALITY", "IDS_FINALITE___1")
            p_hashDesc.Add("ECO_MOTIF", "IDS_MOTIF_ECONO")

            p_hashDesc.Add("INVOICEREF", "IDS_REFERENCE_FACTURE")
            p_hashDesc.Add("INVOICEDETAIL", "IDS_DETAIL_DES_FACTURES")


            p_hashDesc.Add("ALERTBENEF", "IDS_AVERTIR_LE_")
            p_hashDesc.Add("ALERTBENEFMODE", "IDS_AVERTIR_LE_")
            p_hashDesc.Add("ALERTBENEFWITH", "IDS_AVERTIR_LE_")
            ' The ALERTBENEFBQ trio maps to IDS_AVERTIR_LA_, a different ID from the
            ' IDS_AVERTIR_LE_ used by the ALERTBENEF trio just above. Keep the two trios apart
            ' when editing labels.
            p_hashDesc.Add("ALERTBENEFBQ", "IDS_AVERTIR_LA_")
            p_hashDesc.Add("ALERTBENEFBQMODE", "IDS_AVERTIR_LA_")
            p_hashDesc.Add("ALERTBENEFBQWITH", "IDS_AVERTIR_LA_")

            p_hashDesc.Add("BONIF_CURRENCY", "IDS_DEVISE_DE_BONIFICATION")

            p_hashDesc.Add("MOTIF", "IDS_MOTIF__1")
            p_hashDesc.Add("REGCONTRAT", "IDS_REGLEMENT_C")
            p_hashDesc.Add("REGEXCLUSIF", "IDS_REGLEMENT_E")
            p_hashDesc.Add("IDNECBENEF", "IDS_IDENTIFICATI")
            p_hashDesc.Add("EXECPRIORIT", "IDS_EXECUTION_P")
            p_hashDesc.Add("EXECRTGS", "IDS_EXECUTION_RT")

            p_hashDesc.Add("COUNTRY", "IDS_CEX_COUNTRY")

            'Ajout du champ réference bénéficiaire
            p_hashDesc.Add("TEXTELIBRE", "IDS_TEXTE_LIBRE")

            'Ajout de la traduction Référence bénéficiaire au niveau du PaymentCCC
            p_hashDesc.Add("REFERENCE_BENEF", "IDS_REFERENCE_BENEF")
            'Ajout de la traduction PaymentCCC au niveau du PaymentCCC
            p_hashDesc.Add("PAYMENT_CCC", "IDS_PAYMENT_CCC")

            ' Ajout des libellés des nouvelles clés dans la zone repère
            p_hashDesc.Add("GOODS_BUY", "IDS_GOODS_BUY")
            ' NIF, NOF and ISIN are added only in this branch and the "vint" branch, with
            ' identical resource IDs in both.
            p_hashDesc.Add("NIF", "IDS_DECLARATION_NIF")
            p_hashDesc.Add("NOF", "IDS_DECLARATION_NOF")
            p_hashDesc.Add("ISIN", "IDS_DECLARATION_ISIN")

            ' Les champs des Avis de Paiement (Ticket T11177)
            p_hashDesc.Add("AVP_REF", "IDS_PAYMENT_ADVICE_REF")
            ' All six AVP_MISD_ keys share one resource ID, while AVP_REF has its own. The "vint"
            ' branch repeats the same seven pairs.
            p_hashDesc.Add("AVP_MISD_TYPE", "IDS_PAYMENT_ADVICE_MISD")
            p_hashDesc.Add("AVP_MISD_TEXT", "IDS_PAYMENT_ADVICE_MISD")
            p_hashDesc.Add("AVP_MISD_NAME", "IDS_PAYMENT_ADVICE_MISD")
            p_hashDesc.Add("AVP_MISD_ADDR1", "IDS_PAYMENT_ADVICE_MISD")
            p_hashDesc.Add("AVP_MISD_ADDR2", "IDS_PAYMENT_ADVICE_MISD")
            p_hashDesc.Add("AVP_MISD_ISOPAYS", "IDS_PAYMENT_ADVICE_MISD")

        ElseIf String.Compare(p_strVirType, "vint") = 0 Then '+ "Virements internationnaux" de la vue "Virements règliers"


            'accéder seulement en cration à partir de la vue "Virements régulier"

            ' Ordre de sortie
            p_hashDesc.Add("REFERENCE", "IDS_CEX_REFERENCE")
            ' The "vint" branch is the broadest. It combines the declaration, LZB and
            ' economic-motive fields of "vts" with the invoice keys and both alert trios of
            ' "vdom", plus BANK_INTER_COUNTRY_CODE, which no other branch adds.
            p_hashDesc.Add("IMP_FRAIS", "IDS_IMPUTATION_D")
            p_hashDesc.Add("FRAIS_ACCOUNT", "IDS_COMPTE_DE_FR")

            p_hashDesc.Add("ACHAT_PREALABLE", "IDS_ACHAT_PREAL")
            p_hashDesc.Add("REF_CONTRACTCHANGE", "IDS_REFERENCE_D")
            p_hashDesc.Add("TAUX_CHANGE", "IDS_TAUX_DE_CHA")
            p_hashDesc.Add("REG_MODE", "IDS_MODE_DE_REG")


            p_hashDesc.Add("INVOICEDETAIL", "IDS_DETAIL_DES_FACTURES")
            p_hashDesc.Add("INVOICEREF", "IDS_REFERENCE_FACTURE")
            p_hashDesc.Add("ALERTBENEF", "IDS_AVERTIR_LE_")
            p_hashDesc.Add("ALERTBENEFMODE", "IDS_AVERTIR_LE_")
            p_hashDesc.Add("ALERTBENEFWITH", "IDS_AVERTIR_LE_")
            p_hashDesc.Add("ALERTBENEFBQ", "IDS_AVERTIR_LA_")
            p_hashDesc.Add("ALERTBENEFBQMODE", "IDS_AVERTIR_LA_")
            p_hashDesc.Add("ALERTBENEFBQWITH", "IDS_AVERTIR_LA_")
            p_hashDesc.Add("MOTIF", "IDS_MOTIF__1")
            p_hashDesc.Add("COUNTRY", "IDS_CEX_COUNTRY")
            p_hashDesc.Add("ID_LZB", "IDS_IDENTIFIANT_LZB")
            p_hashDesc.Add("BRANCH_ID_LZB", "IDS_CODE_AGENCE_LZB")
            p_hashDesc.Add("PAYOR_ID_LZB", "IDS_IDENTIFIANT_PAYEUR_LZB")
            p_hashDesc.Add("BUY_COUNTRY_CODE", "IDS_CEX_COUNTRY")
            p_hashDesc.Add("BUY_TEXT", "IDS_ACHAT_TEXTE_LIBRE")
            p_hashDesc.Add("BUY_CODE", "IDS_ACHAT_CODE")
            p_hashDesc.Add("SELL_TEXT", "IDS_VENTE_TEXTE_LIBRE")
            p_hashDesc.Add("SELL_CODE", "IDS_VENTE_CODE")
            p_hashDesc.Add("SELL_COUNTRY_CODE", "IDS_VENTE_CODE_PAYS")
            p_hashDesc.Add("STOCKING_PLACE", "IDS_STOCKAGE")
            p_hashDesc.Add("SELL_PLACE", "IDS_VENTE")
            p_hashDesc.Add("ACTION_TYPE", "IDS_TYPE_ACTION")
            p_hashDesc.Add("ACTION_CODE", "IDS_CODE_ACTION")
            p_hashDesc.Add("CAPITAL_ORIG_COUNTRY", "IDS_PAYS_ORIGINE_DES_CAPITAUX")
            p_hashDesc.Add("CAPITAL_DEST_COUNTRY", "IDS_PAYS_DESTINATION_DES_CAPITAUX")
            ' Here ECO_MOTIF maps to the unsuffixed IDS_CODE_MOTIF_ECONOMIQUE, as in the "prelev"
            ' branch. The "vts", "vdom" and "vcom" branches map the same key to IDS_MOTIF_ECONO.
            p_hashDesc.Add("ECO_MOTIF", "IDS_CODE_MOTIF_ECONOMIQUE")
            p_hashDesc.Add("MOTIF_ECO1", "IDS_CODE_MOTIF_ECONOMIQUE1")
            p_hashDesc.Add("MOTIF_ECO2", "IDS_CODE_MOTIF_ECONOMIQUE2")
            p_hashDesc.Add("MOTIF_ECO3", "IDS_CODE_MOTIF_ECONOMIQUE3")
            p_hashDesc.Add("MOTIF_ECO4", "IDS_CODE_MOTIF_ECONOMIQUE4")
            p_hashDesc.Add("MOTIF_ECO5", "IDS_CODE_MOTIF_ECONOMIQUE5")
            p_hashDesc.Add("MOTIF_ECO6", "IDS_CODE_MOTIF_ECONOMIQUE6")
            p_hashDesc.Add("MOTIF_ECO7", "IDS_CODE_MOTIF_ECONOMIQUE7")
            p_hashDesc.Add("MOTIF_ECO8", "IDS_CODE_MOTIF_ECONOMIQUE8")
            p_hashDesc.Add("MOTIF_ECO9", "IDS_CODE_MOTIF_ECONOMIQUE9")
            p_hashDesc.Add("MOTIF_ECO10", "IDS_CODE_MOTIF_ECONOMIQUE10")
            p_hashDesc.Add("MOTIF_ECO11", "IDS_CODE_MOTIF_ECONOMIQUE11")
            p_hashDesc.Add("MOTIF_ECO12", "IDS_CODE_MOTIF_ECONOMIQUE12")
            p_hashDesc.Add("PRODUCT_CODE", "IDS_CODE_PRODUIT")

            p_hashDesc.Add("DNB_TRADING_TRANSIT_CODE", "IDS_DNB_TRADING_TRANSIT_CODE")
            p_hashDesc.Add("DNB_RECORD_NUMBER_CODE", "IDS_DNB_RECORD_NUMBER_CODE")
            p_hashDesc.Add("DNB_GOODS_TRANSIT_CODE", "IDS_DNB_MERCHANDISES_TRANSIT_CODE")

            ' 04/03/2009 Ajout des cles de contrôle
            p_hashDesc.Add("REGCONTRAT", "IDS_REGLEMENT_C")   'Règlement conforme au contrat
            p_hashDesc.Add("REGINCONTRAT", "IDS_REGLEMENT_INTR")
            p_hashDesc.Add("PAYACOMPENS", "IDS_PAIEMENT_A_")
            p_hashDesc.Add("EXECPRIORIT", "IDS_EXECUTION_P")
            p_hashDesc.Add("EXECRTGS", "IDS_EXECUTION_RT")
            p_hashDesc.Add("INSTBILAT", "IDS_INSTRUCTION_")    '--- Bilatéral

            ' BANK_INTER_COUNTRY_CODE is added in this branch only.
            p_hashDesc.Add("BANK_INTER_COUNTRY_CODE", "IDS_INT_COUNTRY_CODE")

            '' Entrée 
            p_hashDesc.Add("INT_BANK_BIC_CODE", "IDS_CEX_BIC_CODE")
            ' A Hashtable does not enumerate in insertion order, so where an Add sits in the
            ' branch does not affect how entries are later iterated. It only affects which Add
            ' throws if a duplicate key is introduced.
            p_hashDesc.Add("COORDONES", "IDS_COORDONNEES_")

            p_hashDesc.Add("TEXTELIBRE", "IDS_TEXTE_LIBRE")

            'Déclarant direct 
            p_hashDesc.Add("DIRECT_DECLARANT", "IDS_DECLARANT_D")
            'Ajout du champ réference bénéficiaire
            p_hashDesc.Add("REFERENCE_BENEF", "IDS_REFERENCE_BENEF")
            'Ajout de la traduction PaymentCCC au niveau du PaymentCCC
            p_hashDesc.Add("PAYMENT_CCC", "IDS_PAYMENT_CCC")

            ' Ajout des libellés des nouvelles clés dans la zone repère
            p_hashDesc.Add("GOODS_BUY", "IDS_GOODS_BUY")
            ' NIF, NOF and ISIN take the same resource IDs as in "vdom"; GOODS_BUY, just above,
            ' also appears in both branches.
            p_hashDesc.Add("NIF", "IDS_DECLARATION_NIF")
            p_hashDesc.Add("NOF", "IDS_DECLARATION_NOF")
            p_hashDesc.Add("ISIN", "IDS_DECLARATION_ISIN")

            ' Form B for Korea
            p_hashDesc.Add("MONTANTENDEVT", "IDS_MONTANT_EN_")
            ' Form B for Korea 13/07/2010
            p_hashDesc.Add("FINALITY", "IDS_FINALITE___1")

            ' Les champs des Avis de Paiement (Ticket T11177)
            p_hashDesc.Add("AVP_REF", "IDS_PAYMENT_ADVICE_REF")
            ' The same seven payment-advice pairs as in "vdom", six of them sharing
            ' IDS_PAYMENT_ADVICE_MISD.
            p_hashDesc.Add("AVP_MISD_TYPE", "IDS_PAYMENT_ADVICE_MISD")
            p_hashDesc.Add("AVP_MISD_TEXT", "IDS_PAYMENT_ADVICE_MISD")
            p_hashDesc.Add("AVP_MISD_NAME", "IDS_PAYMENT_ADVICE_MISD")
            p_hashDesc.Add("AVP_MISD_ADDR1", "IDS_PAYMENT_ADVICE_MISD")
            p_hashDesc.Add("AVP_MISD_ADDR2", "IDS_PAYMENT_ADVICE_MISD")
            p_hashDesc.Add("AVP_MISD_ISOPAYS", "IDS_PAYMENT_ADVICE_MISD")

        ElseIf String.Compare(p_strVirType, "vcom") = 0 Then
            ' Ordre de sortie
            p_hashDesc.Add("REFERENCE", "IDS_CEX_REFERENCE")
            ' The "vcom" branch adds neither MOTIF nor FINALITY. Its specific keys are
            ' BENEF_LETCHQ, INDIC_PAIEMENT, ACTION_PAIEMENT, INDEX_VCC and MARGE, and none of them
            ' is added by any other branch.
            p_hashDesc.Add("IMP_FRAIS", "IDS_IMPUTATION_D")
            p_hashDesc.Add("FRAIS_ACCOUNT", "IDS_COMPTE_DE_FR")

            p_hashDesc.Add("REG_MODE", "IDS_MODE_DE_REG")

            p_hashDesc.Add("BENEF_LETCHQ", "IDS_BENEFICIAIRE")

            p_hashDesc.Add("INDIC_PAIEMENT", "IDS_INDICATEUR_")
            p_hashDesc.Add("ACTION_PAIEMENT", "IDS_ACTION_PAIE")
            ' INDEX_VCC and MARGE map to IDS_INDEX__1 and IDS_MARGE__1; the double underscore and
            ' suffix are part of the identifiers and must be kept exactly.
            p_hashDesc.Add("INDEX_VCC", "IDS_INDEX__1")
            p_hashDesc.Add("MARGE", "IDS_MARGE__1")
            p_hashDesc.Add("TEXTELIBRE", "IDS_TEXTE_LIBRE")
            p_hashDesc.Add("ECO_MOTIF", "IDS_MOTIF_ECONO")
            p_hashDesc.Add("COUNTRY", "IDS_CEX_COUNTRY")


            ' 20080225 Ajout des zones si c'est un chèque
        ElseIf String.Compare(p_strVirType, "chq") = 0 Then

            ' The "chq" branch adds five keys: REFERENCE, FINALITY, MOTIF, IMP_FRAIS and
            ' TEXTELIBRE. It has no account, alert or declaration fields.
            p_hashDesc.Add("REFERENCE", "IDS_CEX_REFERENCE")
            p_hashDesc.Add("FINALITY", "IDS_FINALITE___1")
            p_hashDesc.Add("MOTIF", "IDS_MOTIF__1")
            p_hashDesc.Add("IMP_FRAIS", "IDS_IMPUTATION_D")
            p_hashDesc.Add("TEXTELIBRE", "IDS_TEXTE_LIBRE")

        ElseIf String.Compare(p_strVirType, "prelev") = 0 Then

            ' The "prelev" branch starts from the same four keys as "chq" (all but IMP_FRAIS,
            ' which it adds a little later) and then adds its own keys. That gives ten keys in
            ' total.
            p_hashDesc.Add("REFERENCE", "IDS_CEX_REFERENCE")
            p_hashDesc.Add("FINALITY", "IDS_FINALITE___1")
            p_hashDesc.Add("MOTIF", "IDS_MOTIF__1")
            p_hashDesc.Add("TEXTELIBRE", "IDS_TEXTE_LIBRE")

            ' 20160621 : On rajoute la zone Imputation des frais sur le debit (Tickets 7422 et 8169)
            p_hashDesc.Add("IMP_FRAIS", "IDS_IMPUTATION_D")

            ' 20140901 : On ajoute les zones de l'ordre définitif (Ticket T7034)
            p_hashDesc.Add("VIR_MODE", "IDS_PAY_TYPE_DE_PRELE")
            ' VIR_MODE, REF_AUTORISATION, IMPAID_CODE and IMPAID_REF are added only in this
            ' branch, so labels for these fields exist only when the type is "prelev".
            p_hashDesc.Add("REF_AUTORISATION", "IDS_PAY_REFERENCE_AUTORISATION")
            p_hashDesc.Add("IMPAID_CODE", "IDS_PAY_IMPAID_CODE")
            p_hashDesc.Add("IMPAID_REF", "IDS_PAY_IMPAID_REF")

            ' ECO_MOTIF uses the same unsuffixed resource ID as in the "vint" branch. After this
            ' last Add the chain ends, and any code not listed above leaves the table as it was.
            p_hashDesc.Add("ECO_MOTIF", "IDS_CODE_MOTIF_ECONOMIQUE")

        End If
    End Sub

#End Region
#End Region

End Class
