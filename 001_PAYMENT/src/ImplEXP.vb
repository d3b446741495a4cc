Imports System.Data.SqlClient
Partial Public Class ImplEXP
	Inherits BASE

	''' <summary>
	''' Starts at 0; none of the query builders below read or write this field.
	''' </summary>
	Private m_intCol As Integer = 0
	Private m_blnHaveColFact As Boolean = False
	Private m_strVirTab As String = ""
	Private m_strStatusTab As String = ""
	''' <summary>
	''' Created with an initial capacity of 10; like the next table, it grows past that capacity on
	''' demand.
	''' </summary>
	Private m_HashTransco As New Hashtable(10)
	Private m_HashProfil As New Hashtable(50)

	'Liste des transactions sur compte
	Private Function m_GetSqlVircpteacpte(ByVal p_strField As String, ByVal p_strConstraint As String, _
							   ByVal p_intFact As Short, ByVal p_strRemiseTab As String, ByVal p_strRemiseWhere As String, ByVal p_strRemiseOrder As String) As String

		' Starts with 4096 characters of capacity so that most queries fit without reallocating;
		' the builder still grows if a caller passes long field lists or constraints.
		Dim m_strSql As New System.Text.StringBuilder("", 4096)

		' DISTINCT collapses duplicate rows that the joins can produce, for example when the
		' caller's remise tables or FACT_VIRCOM match one VIR row several times.
		m_strSql.Append("SELECT distinct ")
		' The caller's column list is inserted verbatim, so it must use the table aliases declared
		' below (CPTE_PAYEUR, AG_PAYEUR, ENT_PAYEUR, CPTE_PAYE, AG_PAYE, ENT_PAYE, VIR,
		' CAT_TRANS_PAY).
		m_strSql.Append(p_strField)

		' When p_intFact is 1, FACT_VIRCOM is left out of the FROM list. Any other value adds it,
		' and the matching join condition is added further down under p_intFact <> 1, so the two
		' tests must stay in step.
		If p_intFact = 1 Then
			m_strSql.Append(" FROM CPTE CPTE_PAYEUR,AGENCE AG_PAYEUR,SIGN_ENT ENT_PAYEUR,CPTE CPTE_PAYE,AGENCE AG_PAYE,SIGN_ENT ENT_PAYE,VIR,CAT_TRANS_PAY ")
			' No comma is added here, so a non-empty p_strRemiseTab must start with its own comma,
			' e.g. ",REMISE R" gives "... CAT_TRANS_PAY ,REMISE R WHERE ...".
			m_strSql.Append(p_strRemiseTab)
		Else
			m_strSql.Append(" FROM CPTE CPTE_PAYEUR,AGENCE AG_PAYEUR,SIGN_ENT ENT_PAYEUR,CPTE CPTE_PAYE,AGENCE AG_PAYE,SIGN_ENT ENT_PAYE,VIR,CAT_TRANS_PAY,FACT_VIRCOM ")
			m_strSql.Append(p_strRemiseTab)
		End If

		' Links the payer and payee accounts to their agencies and to VIR.ACCT_FROM and
		' VIR.ACCT_TO. The payer account must be owned by the paying entity or by the name in
		' VIR.DONORDRE. Names are compared after ODBC {fn rtrim} so trailing padding does not
		' break the match. VIR_TYPE = 1 keeps only this kind of transfer.
		m_strSql.Append(" WHERE CPTE_PAYEUR.CODEAGENCE = AG_PAYEUR.CODEAGENCE AND CPTE_PAYE.CODEAGENCE = AG_PAYE.CODEAGENCE AND CPTE_PAYEUR.COMPTE = VIR.ACCT_FROM AND CPTE_PAYE.COMPTE = VIR.ACCT_TO AND ENT_PAYEUR.VPNAME = VIR.PAYEUR AND {fn rtrim(ENT_PAYE.VPNAME)} = {fn rtrim(VIR.PAYE)} AND (CPTE_PAYEUR.VPNAME = ENT_PAYEUR.VPNAME OR {fn rtrim(CPTE_PAYEUR.VPNAME)} = {fn rtrim(VIR.DONORDRE)}) AND CPTE_PAYE.VPNAME = ENT_PAYE.VPNAME AND CAT_TRANS_PAY.IDCAT = VIR.IDCAT AND VIR.VIR_TYPE = 1 ")

		' The remise condition follows a complete condition, so it must be empty or begin with "
		' AND".
		m_strSql.Append(p_strRemiseWhere)

		If p_intFact <> 1 Then
			m_strSql.Append(" AND FACT_VIRCOM.IDTRSVIR = VIR.IDTRSVIR ")
		End If

		' Both ends of the transfer must be active accounts that the user reaches through USCPT or
		' AMITIE.
		m_strSql.Append(" AND CPTE_PAYEUR.COMPTE_ACTIF = 1 AND CPTE_PAYEUR.COMPTE IN ( select COMPTE as UCMPT from USCPT where VUNAME='")
		' Doubling single quotes keeps the user name inside its SQL string literal; the same
		' escaping is applied to every User_Name and Entity_Name concatenated below.
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("' Union select COMPTE as UCMPT from AMITIE where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("' )")
		m_strSql.Append(" AND CPTE_PAYE.COMPTE_ACTIF = 1 AND CPTE_PAYE.COMPTE IN ( select COMPTE as UCMPT from USCPT where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("' Union select COMPTE as UCMPT from AMITIE where VUNAME='" & Replace(User_Name, "'", "''") & "' )")
		' Excludes categories listed for the user in AUTOACCTRANS, and keeps only categories of
		' type 1 that belong to Entity_Name.
		m_strSql.Append(" and VIR.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("') and VIR.IDCAT=CAT_TRANS_PAY.IDCAT and CAT_TRANS_PAY.TYPETRANS=1 and CAT_TRANS_PAY.VPNAME='")
		m_StrSql.Append(Replace(Entity_Name, "'", "''"))
		m_strSql.Append("'")

		' The caller's extra filter follows the closing quote of the entity name, so like the
		' remise condition it must be empty or start with " AND".
		m_strSql.Append(p_strConstraint)
		' p_strRemiseOrder is placed directly before the fixed final key, so it must be empty or
		' end with a comma. For example, "R.IDREMISE ASC," yields "ORDER BY R.IDREMISE ASC,
		' VIR.IDTRSVIR ASC", while an empty string yields "ORDER BY VIR.IDTRSVIR ASC".
		m_strSql.Append(" ORDER BY ")
		m_strSql.Append(p_strRemiseOrder)
		m_strSql.Append(" VIR.IDTRSVIR ASC")

		Return m_strSql.ToString

	End Function
	''' <summary>
	''' Returns a derived table aliased BENEF for use inside a FROM list. It merges regular
	''' beneficiaries from BENEF, tagged IS_TIERS_OCC = 0, with the rows of BENEF_TMP flagged
	''' IS_TIERS_OCC = 1, tagged 1. Both SELECTs list the same columns in the same order, as UNION
	''' requires, and UNION also removes identical rows. Callers join VIR's tiers-occ flag to
	''' IS_TIERS_OCC, so each transfer matches only the source its flag names.
	''' </summary>
	Private Function GetBenefTable() As String
		Return "(SELECT 0 AS IS_TIERS_OCC,BENEF_NAME,VPNAME,BENEF_TYPE,BENEF_SIREN,BENEF_ADDRESS,BENEF_POST_CODE,BENEF_TOWN,BENEF_COUNTRY,BENEF_BANK_NAME,BENEF_BANK_ADDRESS,BENEF_BANK_POST_CO,BENEF_BANK_TOWN,BENEF_BANK_COUNTRY,BENEF_BIC_CODE,BENEF_RIB_TYPE,BENEF_RIB,BENEF_NON_RESIDENT,BENEF_TELEPHONE,BENEF_FAX,ID_NATIONAL,BENEF_ID_OTHER_TYPE,BENEF_ID_OTHER,BENEF_INTERLOCUTEUR,BENEF_SERVICE,BENEF_EMAIL,BANK_ID_OTHER_TYPE,BANK_ID_OTHER,DEVISE_ACCT,DOM_ACCT,BENEF_CODE_PROV,BANK_CODE_PROV,BENEF_STATE,BANK_STATE,SOURCE,TYPE,PROPRIO_COMPTE,NOM_PROPRIO,ADDR_PROPRIO,CP_PROPRIO,VILLE_PROPRIO,POSTAL_ACCOUNT,AUTH_NUMBER,VALIDTIERS,STATUS_VUNAME,STATUS_FULLVUNAME,STATUS_CAUSE,STATUS_ACTION,BENEF_LABEL,VPNAMEORI,BENEF_BIC_CODE1 FROM BENEF UNION SELECT 1 AS IS_TIERS_OCC,BENEF_NAME,VPNAME,BENEF_TYPE,BENEF_SIREN,BENEF_ADDRESS,BENEF_POST_CODE,BENEF_TOWN,BENEF_COUNTRY,BENEF_BANK_NAME,BENEF_BANK_ADDRESS,BENEF_BANK_POST_CO,BENEF_BANK_TOWN,BENEF_BANK_COUNTRY,BENEF_BIC_CODE,BENEF_RIB_TYPE,BENEF_RIB,BENEF_NON_RESIDENT,BENEF_TELEPHONE,BENEF_FAX,ID_NATIONAL,BENEF_ID_OTHER_TYPE,BENEF_ID_OTHER,BENEF_INTERLOCUTEUR,BENEF_SERVICE,BENEF_EMAIL,BANK_ID_OTHER_TYPE,BANK_ID_OTHER,DEVISE_ACCT,DOM_ACCT,BENEF_CODE_PROV,BANK_CODE_PROV,BENEF_STATE,BANK_STATE,SOURCE,TYPE,PROPRIO_COMPTE,NOM_PROPRIO,ADDR_PROPRIO,CP_PROPRIO,VILLE_PROPRIO,POSTAL_ACCOUNT,AUTH_NUMBER,VALIDTIERS,STATUS_VUNAME,STATUS_FULLVUNAME,STATUS_CAUSE,STATUS_ACTION,BENEF_LABEL,VPNAMEORI,BENEF_BIC_CODE1 FROM BENEF_TMP WHERE IS_TIERS_OCC = 1) BENEF "
	End Function

	'Liste des virements domestiques
	Private Function m_GetSqlVirdom(ByVal p_strField As String, ByVal p_strConstraint As String, _
									   ByVal p_intFact As Short, ByVal p_strRemiseTab As String, ByVal p_strRemiseWhere As String, ByVal p_strRemiseOrder As String) As String

		Dim m_strSql As New System.Text.StringBuilder("", 4096)

		m_strSql.Append("SELECT distinct ")
		m_strSql.Append(p_strField)

		' Unlike the account-to-account query, a comma follows the remise tables here because the
		' derived BENEF table is appended next. With an empty p_strRemiseTab the result is
		' "CAT_TRANS_PAY ,(SELECT ...) BENEF".
		If p_intFact = 1 Then
			m_strSql.Append(" FROM CPTE CPTE_PAYEUR,AGENCE AG_PAYEUR,SIGN_ENT ENT_PAYEUR,VIR,CAT_TRANS_PAY ")
			m_strSql.Append(p_strRemiseTab)
			m_strSql.Append(",")
		Else
			m_strSql.Append(" FROM CPTE CPTE_PAYEUR,AGENCE AG_PAYEUR,SIGN_ENT ENT_PAYEUR,VIR,CAT_TRANS_PAY,FACT_VIRCOM ")
			m_strSql.Append(p_strRemiseTab)
			m_strSql.Append(",")
		End If
		m_strSql.Append(GetBenefTable())
		' Domestic transfers (VIR_TYPE = 2) have no payee account row. Instead, VIR.PAYE is
		' matched to a beneficiary name of Entity_Name, taken from BENEF or BENEF_TMP according to
		' VIR.IS_PAYE_TIERS_OCC.
		m_strSql.Append(" WHERE CPTE_PAYEUR.CODEAGENCE = AG_PAYEUR.CODEAGENCE AND CPTE_PAYEUR.COMPTE = VIR.ACCT_FROM AND ENT_PAYEUR.VPNAME = VIR.PAYEUR AND (CPTE_PAYEUR.VPNAME = ENT_PAYEUR.VPNAME OR {fn rtrim(CPTE_PAYEUR.VPNAME)} = {fn rtrim(VIR.DONORDRE)}) AND VIR.IS_PAYE_TIERS_OCC = BENEF.IS_TIERS_OCC AND VIR.PAYE = BENEF.BENEF_NAME AND CAT_TRANS_PAY.IDCAT = VIR.IDCAT AND VIR.VIR_TYPE = 2 AND BENEF.VPNAME = '" & Replace(Entity_Name, "'", "''") & "'")

		m_strSql.Append(p_strRemiseWhere)
		If p_intFact <> 1 Then
			m_strSql.Append(" AND FACT_VIRCOM.IDTRSVIR = VIR.IDTRSVIR ")
		End If

		' Only the payer account is checked against the user's USCPT/AMITIE accounts, because the
		' payee is a beneficiary rather than a CPTE row.
		m_strSql.Append(" AND CPTE_PAYEUR.COMPTE_ACTIF = 1 AND CPTE_PAYEUR.COMPTE IN ( select COMPTE as UCMPT from USCPT where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("' Union select COMPTE as UCMPT from AMITIE where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("' )")
		' Same category filtering as the other builders, here for TYPETRANS = 2.
		m_strSql.Append(" and VIR.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("') and VIR.IDCAT=CAT_TRANS_PAY.IDCAT and CAT_TRANS_PAY.TYPETRANS=2 and CAT_TRANS_PAY.VPNAME='")
		m_StrSql.Append(Replace(Entity_Name, "'", "''"))
		m_strSql.Append("'")


		' Beneficiary visibility: the row passes if VIR.BENEF_NAME is null or empty, or names an
		' entity beneficiary that belongs to no group, or belongs to a group not excluded for the
		' user in AUTOACCBENE. Rows whose payee is flagged as a tiers occasionnel
		' (IS_PAYE_TIERS_OCC = 1) pass regardless of the group check.
		m_strSql.Append(" and ( (VIR.BENEF_NAME is null or VIR.BENEF_NAME='' or VIR.BENEF_NAME in (select distinct BENEF.BENEF_NAME AS BENEF from BENEF LEFT OUTER JOIN GRP_BENEF_LIST ON BENEF.BENEF_NAME = GRP_BENEF_LIST.BENEF_NAME AND GRP_BENEF_LIST.VPNAME='" & Replace(Entity_Name, "'", "''") & "' where BENEF.VPNAME='" & Replace(Entity_Name, "'", "''") & "' AND GRP_BENEF_LIST.IDGRP is null UNION ALL select distinct GRP_BENEF_LIST.BENEF_NAME AS BENEF FROM GRP_BENEF_LIST WHERE GRP_BENEF_LIST.IDGRP not in (select  IDGRP from  AUTOACCBENE where AUTOACCBENE.VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("') AND GRP_BENEF_LIST.VPNAME='")
		m_strSql.Append(Replace(Entity_Name, "'", "''"))
		m_strSql.Append("')) OR VIR.IS_PAYE_TIERS_OCC = 1 )")
		' Caller filter and ordering follow the same prefix/suffix conventions as in the
		' account-to-account builder.
		m_strSql.Append(p_strConstraint)
		m_strSql.Append(" ORDER BY ")
		m_strSql.Append(p_strRemiseOrder)
		m_strSql.Append(" VIR.IDTRSVIR ASC")

		Return m_strSql.ToString

	End Function

	'Liste des ordres de paiement
	Private Function m_GetSqlOp(ByVal p_strField As String, ByVal p_strConstraint As String,
									   ByVal p_intFact As Short, ByVal p_strRemiseTab As String, ByVal p_strRemiseWhere As String, ByVal p_strRemiseOrder As String, ByRef p_oCmd As ADODB.Command) As String

		Dim m_strSql As New System.Text.StringBuilder("", 4096)
		' Used only to resolve the entity name passed to the base class clause builder below; the
		' reference is released before returning.
		Dim oImplOP As New ImplORDERPAY

		m_strSql.Append("SELECT distinct ")
		m_strSql.Append(p_strField)

		If p_intFact = 1 Then
			' ORDERPAYDATA is aliased VIR and ORDERPAYFACT is aliased FACT_VIRCOM, so the shared
			' join and filter text written against VIR works unchanged for payment orders.
			m_strSql.Append(" FROM CPTE CPTE_PAYEUR,AGENCE AG_PAYEUR,SIGN_ENT ENT_PAYEUR,ORDERPAYDATA VIR,CAT_TRANS_PAY ")
			m_strSql.Append(p_strRemiseTab)
			' The plain BENEF table is used here, not GetBenefTable, so payment orders never match
			' BENEF_TMP rows.
			m_strSql.Append(",BENEF ")
		Else
			m_strSql.Append(" FROM CPTE CPTE_PAYEUR,AGENCE AG_PAYEUR,SIGN_ENT ENT_PAYEUR,ORDERPAYDATA VIR,CAT_TRANS_PAY,ORDERPAYFACT FACT_VIRCOM ")
			m_strSql.Append(p_strRemiseTab)
			m_strSql.Append(",BENEF ")
		End If

		' VIR_TYPE = 7 selects payment orders; the beneficiary is joined on VIR.PAYE alone, with
		' no tiers-occ flag.
		m_strSql.Append(" WHERE CPTE_PAYEUR.CODEAGENCE = AG_PAYEUR.CODEAGENCE AND CPTE_PAYEUR.COMPTE = VIR.ACCT_FROM AND ENT_PAYEUR.VPNAME = VIR.PAYEUR AND (CPTE_PAYEUR.VPNAME = ENT_PAYEUR.VPNAME OR {fn rtrim(CPTE_PAYEUR.VPNAME)} = {fn rtrim(VIR.DONORDRE)}) AND BENEF.BENEF_NAME = VIR.PAYE AND CAT_TRANS_PAY.IDCAT = VIR.IDCAT AND VIR.VIR_TYPE = 7 ")

		' When CP_Type is 1, the beneficiary must belong to Entity_Name; otherwise it must belong
		' to CP_Name.
		If CP_Type = 1 Then
			m_strSql.Append(" AND BENEF.VPNAME = '" & Replace(Entity_Name, "'", "''") & "'")
		Else
			m_strSql.Append(" AND BENEF.VPNAME = '" & Replace(CP_Name, "'", "''") & "'")
		End If


		m_strSql.Append(p_strRemiseWhere)
		If p_intFact <> 1 Then
			m_strSql.Append(" AND FACT_VIRCOM.IDTRSVIR = VIR.IDTRSVIR ")
		End If

		m_strSql.Append(" AND CPTE_PAYEUR.COMPTE_ACTIF = 1 AND CPTE_PAYEUR.COMPTE IN ( select COMPTE as UCMPT from USCPT where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("' Union select COMPTE as UCMPT from AMITIE where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("' )")
		m_strSql.Append(" and VIR.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("')")
		' No "and" is added after the base class clause, so GetCatTransPayClauseForOp must return
		' one complete condition. It receives the type "7", the alias to qualify, CP_Type, and the
		' entity name that ImplCPEntityName resolves through the caller's command object.
		m_strSql.Append(" and CAT_TRANS_PAY.TYPETRANS=7 and ")
		m_strSql.Append(MyBase.GetCatTransPayClauseForOp("7", "CAT_TRANS_PAY", CP_Type, oImplOP.ImplCPEntityName(Entity_Name, p_oCmd), Entity_Name))

		' With CP_Type 1, the group-based visibility check on VIR.BENEF_NAME applies, without the
		' tiers-occ escape used elsewhere. In the other case, the beneficiary must instead appear
		' in BENEFFIACCESS for Entity_Name.
		If CP_Type = 1 Then
			m_strSql.Append(" and (VIR.BENEF_NAME is null or VIR.BENEF_NAME='' or VIR.BENEF_NAME in (select distinct BENEF.BENEF_NAME AS BENEF from BENEF LEFT OUTER JOIN GRP_BENEF_LIST ON BENEF.BENEF_NAME = GRP_BENEF_LIST.BENEF_NAME AND GRP_BENEF_LIST.VPNAME='" & Replace(Entity_Name, "'", "''") & "' where BENEF.VPNAME='" & Replace(Entity_Name, "'", "''") & "' AND GRP_BENEF_LIST.IDGRP is null UNION ALL select distinct GRP_BENEF_LIST.BENEF_NAME AS BENEF FROM GRP_BENEF_LIST WHERE GRP_BENEF_LIST.IDGRP not in (select  IDGRP from  AUTOACCBENE where AUTOACCBENE.VUNAME='")
			m_strSql.Append(Replace(User_Name, "'", "''"))
			m_strSql.Append("') AND GRP_BENEF_LIST.VPNAME='")
			m_strSql.Append(Replace(Entity_Name, "'", "''"))
			m_strSql.Append("'))")
		Else
			m_strSql.Append(" AND BENEF.BENEF_NAME IN (SELECT BENEF_NAME FROM BENEFFIACCESS WHERE VPNAME = '")
			m_strSql.Append(Replace(Entity_Name, "'", "''"))
			m_strSql.Append("')")
		End If

		' Caller filter and ordering follow the same conventions as in the other builders.
		m_strSql.Append(p_strConstraint)
		m_strSql.Append(" ORDER BY ")
		m_strSql.Append(p_strRemiseOrder)
		m_strSql.Append(" VIR.IDTRSVIR ASC")

		oImplOP = Nothing
		Return m_strSql.ToString

	End Function

	'Liste des virements internationaux
	Private Function m_GetSqlVirint(ByVal p_strField As String, ByVal p_strConstraint As String, _
									ByVal p_intFact As Short, ByVal p_strRemiseTab As String, ByVal p_strRemiseWhere As String, ByVal p_strRemiseOrder As String) As String

		Dim m_strSql As New System.Text.StringBuilder("", 4096)

		m_strSql.Append("SELECT distinct ")
		m_strSql.Append(p_strField)

		' Same FROM layout as the domestic query: a comma after the remise tables, then the
		' derived BENEF table.
		If p_intFact = 1 Then
			m_strSql.Append(" FROM CPTE CPTE_PAYEUR,AGENCE AG_PAYEUR,SIGN_ENT ENT_PAYEUR,VIR,CAT_TRANS_PAY ")
			m_strSql.Append(p_strRemiseTab)
			m_strSql.Append(",")
		Else
			m_strSql.Append(" FROM CPTE CPTE_PAYEUR,AGENCE AG_PAYEUR,SIGN_ENT ENT_PAYEUR,VIR,CAT_TRANS_PAY,FACT_VIRCOM ")
			m_strSql.Append(p_strRemiseTab)
			m_strSql.Append(",")
		End If
		m_strSql.Append(GetBenefTable())
		' International transfers are VIR_TYPE = 3; the beneficiary is matched on VIR.PAYE and
		' VIR.IS_PAYE_TIERS_OCC.
		m_strSql.Append(" WHERE CPTE_PAYEUR.CODEAGENCE = AG_PAYEUR.CODEAGENCE AND CPTE_PAYEUR.COMPTE = VIR.ACCT_FROM AND ENT_PAYEUR.VPNAME = VIR.PAYEUR AND (CPTE_PAYEUR.VPNAME = ENT_PAYEUR.VPNAME OR {fn rtrim(CPTE_PAYEUR.VPNAME)} = {fn rtrim(VIR.DONORDRE)}) AND VIR.IS_PAYE_TIERS_OCC = BENEF.IS_TIERS_OCC AND VIR.PAYE = BENEF.BENEF_NAME AND CAT_TRANS_PAY.IDCAT = VIR.IDCAT AND VIR.VIR_TYPE = 3 AND BENEF.VPNAME = '" & Replace(Entity_Name, "'", "''") & "'")

		m_strSql.Append(p_strRemiseWhere)
		If p_intFact <> 1 Then
			m_strSql.Append(" AND FACT_VIRCOM.IDTRSVIR = VIR.IDTRSVIR ")
		End If

		m_strSql.Append(" AND CPTE_PAYEUR.COMPTE_ACTIF = 1 AND CPTE_PAYEUR.COMPTE IN ( select COMPTE as UCMPT from USCPT where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("' Union select COMPTE as UCMPT from AMITIE where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("' )")
		m_strSql.Append(" and VIR.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		' Only categories with TYPETRANS = 3 that belong to Entity_Name are kept.
		m_strSql.Append("') and VIR.IDCAT=CAT_TRANS_PAY.IDCAT and CAT_TRANS_PAY.TYPETRANS=3 and CAT_TRANS_PAY.VPNAME='")
		m_StrSql.Append(Replace(Entity_Name, "'", "''"))
		m_strSql.Append("'")

		' Visibility check on VIR.BENEF_NAME, with the IS_PAYE_TIERS_OCC = 1 escape, identical to
		' the domestic query.
		m_strSql.Append(" and ( (VIR.BENEF_NAME is null or VIR.BENEF_NAME='' or VIR.BENEF_NAME in (select distinct BENEF.BENEF_NAME AS BENEF from BENEF LEFT OUTER JOIN GRP_BENEF_LIST ON BENEF.BENEF_NAME = GRP_BENEF_LIST.BENEF_NAME AND GRP_BENEF_LIST.VPNAME='" & Replace(Entity_Name, "'", "''") & "' where BENEF.VPNAME='" & Replace(Entity_Name, "'", "''") & "' AND GRP_BENEF_LIST.IDGRP is null UNION ALL select distinct GRP_BENEF_LIST.BENEF_NAME AS BENEF FROM GRP_BENEF_LIST WHERE GRP_BENEF_LIST.IDGRP not in (select  IDGRP from  AUTOACCBENE where AUTOACCBENE.VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("') AND GRP_BENEF_LIST.VPNAME='")
		m_strSql.Append(Replace(Entity_Name, "'", "''"))
		m_strSql.Append("')) OR VIR.IS_PAYE_TIERS_OCC = 1 )")
		m_strSql.Append(p_strConstraint)
		m_strSql.Append(" ORDER BY ")
		m_strSql.Append(p_strRemiseOrder)
		m_strSql.Append(" VIR.IDTRSVIR ASC")

		Return m_strSql.ToString

	End Function
	'Liste des chéquiers
	Private Function m_GetSqlChq(ByVal p_strField As String, ByVal p_strConstraint As String, _
									   ByVal p_intFact As Short, ByVal p_strRemiseTab As String, ByVal p_strRemiseWhere As String, ByVal p_strRemiseOrder As String) As String

		Dim m_strSql As New System.Text.StringBuilder("", 4096)

		m_strSql.Append("SELECT distinct ")
		m_strSql.Append(p_strField)

		' Here p_strRemiseTab and the comma are appended after the If rather than in each branch;
		' the resulting text is the same as in the other builders.
		If p_intFact = 1 Then
			m_strSql.Append(" FROM CPTE CPTE_PAYEUR,AGENCE AG_PAYEUR,SIGN_ENT ENT_PAYEUR,VIR,CAT_TRANS_PAY ")
		Else
			m_strSql.Append(" FROM CPTE CPTE_PAYEUR,AGENCE AG_PAYEUR,SIGN_ENT ENT_PAYEUR,VIR,CAT_TRANS_PAY,FACT_VIRCOM ")
		End If
		m_strSql.Append(p_strRemiseTab)
		m_strSql.Append(",")
		m_strSql.Append(GetBenefTable())
		' Cheque-book rows (VIR_TYPE = 5) join the beneficiary through VIR.BENEF_NAME and
		' VIR.IS_BENEF_NAME_TIERS_OCC instead of the PAYE columns used by the transfer queries.
		m_strSql.Append(" WHERE CPTE_PAYEUR.CODEAGENCE = AG_PAYEUR.CODEAGENCE AND CPTE_PAYEUR.COMPTE = VIR.ACCT_FROM AND ENT_PAYEUR.VPNAME = VIR.PAYEUR AND (CPTE_PAYEUR.VPNAME = ENT_PAYEUR.VPNAME OR {fn rtrim(CPTE_PAYEUR.VPNAME)} = {fn rtrim(VIR.DONORDRE)}) AND VIR.IS_BENEF_NAME_TIERS_OCC = BENEF.IS_TIERS_OCC AND VIR.BENEF_NAME = BENEF.BENEF_NAME AND CAT_TRANS_PAY.IDCAT = VIR.IDCAT AND VIR.VIR_TYPE = 5 AND BENEF.VPNAME = '" & Replace(Entity_Name, "'", "''") & "'")

		m_strSql.Append(p_strRemiseWhere)
		If p_intFact <> 1 Then
			m_strSql.Append(" AND FACT_VIRCOM.IDTRSVIR = VIR.IDTRSVIR ")
		End If

		m_strSql.Append(" AND CPTE_PAYEUR.COMPTE_ACTIF = 1 AND CPTE_PAYEUR.COMPTE IN ( select COMPTE as UCMPT from USCPT where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("' Union select COMPTE as UCMPT from AMITIE where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("' )")
		m_strSql.Append(" and VIR.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		' Only categories with TYPETRANS = 5 that belong to Entity_Name are kept.
		m_strSql.Append("') and VIR.IDCAT=CAT_TRANS_PAY.IDCAT and CAT_TRANS_PAY.TYPETRANS=5 and CAT_TRANS_PAY.VPNAME='")
		m_StrSql.Append(Replace(Entity_Name, "'", "''"))
		m_strSql.Append("'")

		' Visibility check on VIR.BENEF_NAME; the escape tests IS_BENEF_NAME_TIERS_OCC, consistent
		' with the beneficiary join above.
		m_strSql.Append(" and ( (VIR.BENEF_NAME is null or VIR.BENEF_NAME='' or VIR.BENEF_NAME in (select distinct BENEF.BENEF_NAME AS BENEF from BENEF LEFT OUTER JOIN GRP_BENEF_LIST ON BENEF.BENEF_NAME = GRP_BENEF_LIST.BENEF_NAME AND GRP_BENEF_LIST.VPNAME='" & Replace(Entity_Name, "'", "''") & "' where BENEF.VPNAME='" & Replace(Entity_Name, "'", "''") & "' AND GRP_BENEF_LIST.IDGRP is null UNION ALL select distinct GRP_BENEF_LIST.BENEF_NAME AS BENEF FROM GRP_BENEF_LIST WHERE GRP_BENEF_LIST.IDGRP not in (select  IDGRP from  AUTOACCBENE where AUTOACCBENE.VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("') AND GRP_BENEF_LIST.VPNAME='")
		m_strSql.Append(Replace(Entity_Name, "'", "''"))
		m_strSql.Append("')) OR VIR.IS_BENEF_NAME_TIERS_OCC = 1 )")
		m_strSql.Append(p_strConstraint)
		m_strSql.Append(" ORDER BY ")
		m_strSql.Append(p_strRemiseOrder)
		m_strSql.Append(" VIR.IDTRSVIR ASC")

		Return m_strSql.ToString

	End Function

	'Liste des virements bilatéraux
	Private Function m_GetSqlVircom(ByVal p_strField As String, ByVal p_strConstraint As String, _
									   ByVal p_intFact As Short, ByVal p_strRemiseTab As String, ByVal p_strRemiseWhere As String, ByVal p_strRemiseOrder As String) As String

		Dim m_strSql As New System.Text.StringBuilder("", 4096)

		m_strSql.Append("SELECT distinct ")
		m_strSql.Append(p_strField)

		If p_intFact = 1 Then
			m_strSql.Append(" FROM CPTE CPTE_PAYEUR,AGENCE AG_PAYEUR,SIGN_ENT ENT_PAYEUR,VIR,CAT_TRANS_PAY ")
			m_strSql.Append(p_strRemiseTab)
			m_strSql.Append(",")
		Else
			m_strSql.Append(" FROM CPTE CPTE_PAYEUR,AGENCE AG_PAYEUR,SIGN_ENT ENT_PAYEUR,VIR,CAT_TRANS_PAY,FACT_VIRCOM ")
			m_strSql.Append(p_strRemiseTab)
			m_strSql.Append(",")
		End If
		m_strSql.Append(GetBenefTable())
		' Bilateral transfers are VIR_TYPE = 4, matched to the beneficiary through VIR.PAYE and
		' VIR.IS_PAYE_TIERS_OCC.
		m_strSql.Append(" WHERE CPTE_PAYEUR.CODEAGENCE = AG_PAYEUR.CODEAGENCE AND CPTE_PAYEUR.COMPTE = VIR.ACCT_FROM AND ENT_PAYEUR.VPNAME = VIR.PAYEUR AND (CPTE_PAYEUR.VPNAME = ENT_PAYEUR.VPNAME OR {fn rtrim(CPTE_PAYEUR.VPNAME)} = {fn rtrim(VIR.DONORDRE)}) AND VIR.IS_PAYE_TIERS_OCC = BENEF.IS_TIERS_OCC AND VIR.PAYE = BENEF.BENEF_NAME AND CAT_TRANS_PAY.IDCAT = VIR.IDCAT AND VIR.VIR_TYPE = 4 AND BENEF.VPNAME = '" & Replace(Entity_Name, "'", "''") & "'")

		m_strSql.Append(p_strRemiseWhere)
		If p_intFact <> 1 Then
			m_strSql.Append(" AND FACT_VIRCOM.IDTRSVIR = VIR.IDTRSVIR ")
		End If

		m_strSql.Append(" AND CPTE_PAYEUR.COMPTE_ACTIF = 1 AND CPTE_PAYEUR.COMPTE IN ( select COMPTE as UCMPT from USCPT where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("' Union select COMPTE as UCMPT from AMITIE where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("' )")
		m_strSql.Append(" and VIR.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		' Only categories with TYPETRANS = 4 that belong to Entity_Name are kept.
		m_strSql.Append("') and VIR.IDCAT=CAT_TRANS_PAY.IDCAT and CAT_TRANS_PAY.TYPETRANS=4 and CAT_TRANS_PAY.VPNAME='")
		m_StrSql.Append(Replace(Entity_Name, "'", "''"))
		m_strSql.Append("'")

		' Unlike the domestic and international queries, the group visibility check here tests
		' VIR.PAYE rather than VIR.BENEF_NAME, so an empty or null payee name passes.
		m_strSql.Append(" and ( (VIR.PAYE is null or VIR.PAYE='' or VIR.PAYE in (select distinct BENEF.BENEF_NAME AS BENEF from BENEF LEFT OUTER JOIN GRP_BENEF_LIST ON BENEF.BENEF_NAME = GRP_BENEF_LIST.BENEF_NAME AND GRP_BENEF_LIST.VPNAME='" & Replace(Entity_Name, "'", "''") & "' where BENEF.VPNAME='" & Replace(Entity_Name, "'", "''") & "' AND GRP_BENEF_LIST.IDGRP is null UNION ALL select distinct GRP_BENEF_LIST.BENEF_NAME AS BENEF FROM GRP_BENEF_LIST WHERE GRP_BENEF_LIST.IDGRP not in (select  IDGRP from  AUTOACCBENE where AUTOACCBENE.VUNAME='")
		m_strSql.Append(Replace(User_Name, "'", "''"))
		m_strSql.Append("') AND GRP_BENEF_LIST.VPNAME='")
		m_strSql.Append(Replace(Entity_Name, "'", "''"))
		m_strSql.Append("')) OR VIR.IS_PAYE_TIERS_OCC = 1 )")
		' Caller filter, then the remise ordering followed by VIR.IDTRSVIR, with the same comma
		' and " AND" conventions as the other builders.
		m_strSql.Append(p_strConstraint)
		m_strSql.Append(" ORDER BY ")
		m_strSql.Append(p_strRemiseOrder)
		m_strSql.Append(" VIR.IDTRSVIR ASC")

		Return m_strSql.ToString

	End Function


End Class
