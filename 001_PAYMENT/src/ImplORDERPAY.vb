#If Not DefineConstantsCOMMONPAY_CONFIG Then
#End If

Imports Sage.Eb.Sync.Data

#If Not DefineConstantsENTITLEMENT_MIDDLE_OFFICE Then
Imports ENTITLEMENT_MIDDLE_OFFICE
#End If
Imports System.Data.OleDb
Imports System.Globalization
Imports System.Text
Partial Public Class ImplORDERPAY
    Inherits BASE

    ''' <summary>
    ''' Declares the Win32 GetThreadLocale function through P/Invoke. It returns the calling
    ''' thread's locale identifier, and CharSet.Auto lets the runtime pick ANSI or Unicode
    ''' marshalling for the platform.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("kernel32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Private Shared Function GetThreadLocale() As Integer
    End Function

#Region "Web methods"
    ''' <summary>
    ''' Builds two SQL statements for a paged search list, chosen by the request's TYPE value. The
    ''' count statement goes into p_strSQLCount and the row statement into p_strSQLData, and
    ''' p_strFunc is set to client script text. The WORD value is quote-doubled, gets a trailing %
    ''' and becomes a case-insensitive prefix match through the ODBC {fn UCASE} escape. If TYPE is
    ''' none of CATEGTRANS, OBX_ACCOUNT, BENEF_NAME or PAYE, both builders and p_strFunc are left as
    ''' they came in.
    ''' </summary>
    Private Sub m_FormatSqlRequest(ByRef p_strSQLCount As Text.StringBuilder, ByRef p_strSQLData As Text.StringBuilder, _
        ByRef p_objValues As REQUESTDATA, ByRef p_strFunc As String, _
        ByRef p_oCmd As ADODB.Command)
        ' Filter fragments are built once and appended to both the count and the data statement,
        ' so the two statements filter the same rows and the total from the count agrees with the
        ' rows that are paged. l_strWhere1 serves accounts and l_strWhere2 serves beneficiaries.
        Dim l_strWhere1 = New Text.StringBuilder("", 256)
        Dim l_strWhere2 = New Text.StringBuilder("", 256)

        Try
            ' String.Compare with two arguments is case-sensitive, so TYPE must match exactly;
            ' "categtrans" falls through every branch.
            If String.Compare(p_objValues.Item("TYPE").ToString(), "CATEGTRANS") = 0 Then
                ' With CP_Type 1, only categories with RESCP=1 are listed. With any other CP_Type,
                ' RESCP=0 is required and the list is further limited to IDCAT values granted to
                ' Entity_Name in ORDERPAYACCESS. Both variants drop categories that already have
                ' an AUTOACCTRANS row for the current user.
                If CP_Type = 1 Then
                    p_strSQLCount.Append("select count(*) as NUMELMNT from CAT_TRANS_PAY where RESCP=1 AND TYPETRANS=7 AND GENERIC=0 AND VPNAME='")
                    ' The entity filter on CAT_TRANS_PAY uses the value returned by
                    ' ImplCPEntityName, while the ORDERPAYACCESS filter in the other branch uses
                    ' Entity_Name as it stands.
                    p_strSQLCount.Append(ImplCPEntityName(Entity_Name, p_oCmd))
                    p_strSQLCount.Append("' AND {fn UCASE(LIBELLE)} like {fn UCASE(N'")
                    ' Doubling single quotes keeps the word inside its N'...' literal. For
                    ' example, O'Neil becomes N'O''Neil%', which matches labels starting with
                    ' O'Neil in any case.
                    p_strSQLCount.Append(p_objValues.Item("WORD").ToString.Replace("'", "''"))
                    p_strSQLCount.Append("%')} ")
                    p_strSQLCount.Append(" and IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
                    p_strSQLCount.Append(User_Name)
                    p_strSQLCount.Append("')")
                    p_strSQLData.Append("select IDCAT,LIBELLE from CAT_TRANS_PAY where RESCP=1 AND TYPETRANS=7 AND GENERIC=0 AND VPNAME='")
                    p_strSQLData.Append(ImplCPEntityName(Entity_Name, p_oCmd))
                    p_strSQLData.Append("' AND {fn UCASE(LIBELLE)} like {fn UCASE(N'")
                    p_strSQLData.Append(p_objValues.Item("WORD").ToString.Replace("'", "''"))
                    p_strSQLData.Append("%')} ")
                    p_strSQLData.Append(" and IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
                    p_strSQLData.Append(User_Name)
                    p_strSQLData.Append("')")
                Else
                    p_strSQLCount.Append("select count(*) as NUMELMNT from CAT_TRANS_PAY where RESCP=0 AND TYPETRANS=7 AND GENERIC=0 AND VPNAME='")
                    p_strSQLCount.Append(ImplCPEntityName(Entity_Name, p_oCmd))
                    p_strSQLCount.Append("' AND {fn UCASE(LIBELLE)} like {fn UCASE(N'")
                    p_strSQLCount.Append(p_objValues.Item("WORD").ToString.Replace("'", "''"))
                    p_strSQLCount.Append("%')} AND IDCAT IN (select IDCAT from ORDERPAYACCESS where VPNAME='")
                    p_strSQLCount.Append(Entity_Name)
                    p_strSQLCount.Append("')")
                    p_strSQLCount.Append(" and IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
                    p_strSQLCount.Append(User_Name)
                    p_strSQLCount.Append("')")
                    p_strSQLData.Append("select IDCAT,LIBELLE from CAT_TRANS_PAY where RESCP=0 AND TYPETRANS=7 AND GENERIC=0 AND VPNAME='")
                    p_strSQLData.Append(ImplCPEntityName(Entity_Name, p_oCmd))
                    p_strSQLData.Append("' AND {fn UCASE(LIBELLE)} like {fn UCASE(N'")
                    p_strSQLData.Append(p_objValues.Item("WORD").ToString.Replace("'", "''"))
                    p_strSQLData.Append("%')} AND IDCAT IN (select IDCAT from ORDERPAYACCESS where VPNAME='")
                    p_strSQLData.Append(Entity_Name)
                    p_strSQLData.Append("')")
                    p_strSQLData.Append(" and IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME='")
                    p_strSQLData.Append(User_Name)
                    p_strSQLData.Append("')")
                End If
                ' This script text is later written unencoded into the <func> element of the
                ' response.
                p_strFunc = "top.Global.closeFrm()"
            ElseIf String.Compare(p_objValues.Item("TYPE").ToString(), "OBX_ACCOUNT") = 0 Then
                ' An acct value of "LABEL" searches account labels. Any other value, including the
                ' empty default supplied by ImplGetSelectPage, searches account numbers.
                If String.Compare(p_objValues.Item("acct").ToString(), "LABEL") = 0 Then
                    l_strWhere1.Append(" and {fn UCASE(CPTE.LIBELLE)} like {fn UCASE(N'")
                    l_strWhere1.Append(p_objValues.Item("WORD").ToString.Replace("'", "''"))
                    l_strWhere1.Append("%')} ")
                Else
                    l_strWhere1.Append(" and {fn UCASE(CPTE.COMPTE)} like {fn UCASE(N'")
                    l_strWhere1.Append(p_objValues.Item("WORD").ToString.Replace("'", "''"))
                    l_strWhere1.Append("%')} ")
                End If

                ' Lists active transition accounts (AS_TRANSITION_CPTE=1, COMPTE_ACTIF=1) whose
                ' account type has category 2 and transaction type 2 or 3. Results are limited to
                ' the current entity and to accounts listed for the user in USCPT. Account numbers
                ' are right-trimmed on both sides of the IN test so padding does not stop a match.
                p_strSQLCount.Append("select count(*) as NUMELMNT from CPTE,DEVISE,TYPE_CPTE,AGENCE where CPTE.DEVISE=DEVISE.DEVISE AND CPTE.AS_TRANSITION_CPTE = 1 and CPTE.COMPTE_ACTIF = 1 and TYPE_CPTE.CATEGORIE_COMPTE = 2 and TYPE_CPTE.NOM_COMPTE=CPTE.NOM_COMPTE and CPTE.CODEAGENCE=AGENCE.CODEAGENCE")
                ' The agency search is a case-insensitive prefix match. An empty agsearch gives
                ' LIKE '%', which matches every non-null agency code.
                p_strSQLCount.Append(" and {fn UCASE(CPTE.CODEAGENCE)} like {fn UCASE('")
                p_strSQLCount.Append(p_objValues.Item("agsearch").ToString.Replace("'", "''"))
                p_strSQLCount.Append("%')} ")
                p_strSQLCount.Append(l_strWhere1.ToString)
                p_strSQLCount.Append(" and (TYPE_CPTE.TYPE_TRANSACTION = 2 OR TYPE_CPTE.TYPE_TRANSACTION = 3) and VPNAME='")
                p_strSQLCount.Append(Entity_Name)
                p_strSQLCount.Append("'")
                p_strSQLCount.Append(" AND {fn RTRIM(COMPTE)} IN ( select {fn RTRIM(COMPTE)} as UCMPT from USCPT where VUNAME='")
                p_strSQLCount.Append(User_Name)
                p_strSQLCount.Append("'")
                p_strSQLCount.Append(" )")
                ' Column order here (COMPTE, LIBELLE, TYPE_DEVISE, CODEPAYS) is read by position 0
                ' to 3 in ImplGetSelectPage, so any change must be made in both places.
                p_strSQLData.Append("select {fn RTRIM(COMPTE)} AS COMPTE,CPTE.LIBELLE,TYPE_DEVISE,AGENCE.CODEPAYS from CPTE,DEVISE,TYPE_CPTE,AGENCE where CPTE.DEVISE=DEVISE.DEVISE AND CPTE.AS_TRANSITION_CPTE = 1 and CPTE.COMPTE_ACTIF = 1 and TYPE_CPTE.CATEGORIE_COMPTE = 2 and TYPE_CPTE.NOM_COMPTE=CPTE.NOM_COMPTE and CPTE.CODEAGENCE=AGENCE.CODEAGENCE")
                p_strSQLData.Append(" and {fn UCASE(CPTE.CODEAGENCE)} like {fn UCASE('")
                p_strSQLData.Append(p_objValues.Item("agsearch").ToString.Replace("'", "''"))
                p_strSQLData.Append("%')} ")
                p_strSQLData.Append(l_strWhere1.ToString)
                p_strSQLData.Append(" and (TYPE_CPTE.TYPE_TRANSACTION = 2 OR TYPE_CPTE.TYPE_TRANSACTION = 3) and VPNAME='")
                p_strSQLData.Append(Entity_Name)
                p_strSQLData.Append("'")
                p_strSQLData.Append(" AND {fn RTRIM(COMPTE)} IN ( select {fn RTRIM(COMPTE)} as UCMPT from USCPT where VUNAME='")
                p_strSQLData.Append(User_Name)
                p_strSQLData.Append("'")
                ' Only the data statement is ordered; the count statement needs no ordering.
                p_strSQLData.Append(" ) order by CPTE.LIBELLE ASC")
                p_strFunc = "top.Global.closeFrm()"
            ElseIf String.Compare(p_objValues.Item("TYPE").ToString(), "BENEF_NAME") = 0 OrElse String.Compare(p_objValues.Item("TYPE").ToString(), "PAYE") = 0 Then
                ' A benef value of "NAME" filters on the BENEF_LABEL column. Any other value,
                ' including the empty default, filters on BENEF_NAME.
                If String.Compare(p_objValues.Item("benef").ToString(), "NAME") = 0 Then
                    l_strWhere2.Append(" and {fn UCASE(BENEF.BENEF_LABEL)} like {fn UCASE(N'")
                    l_strWhere2.Append(p_objValues.Item("WORD").ToString.Replace("'", "''"))
                    l_strWhere2.Append("%')} ")
                Else
                    l_strWhere2.Append(" and {fn UCASE(BENEF.BENEF_NAME)} like {fn UCASE(N'")
                    l_strWhere2.Append(p_objValues.Item("WORD").ToString.Replace("'", "''"))
                    l_strWhere2.Append("%')} ")
                End If

                ' With CP_Type 1, the result combines two parts: beneficiaries that belong to no
                ' group, and members of groups that have no AUTOACCBENE row for the current user.
                ' With any other CP_Type, beneficiaries are limited to those granted to the entity
                ' in BENEFFIACCESS, with no group logic.
                If CP_Type = 1 Then
                    ' Partie avec action automatique
                    p_strSQLCount.Append("select count(*) as NUMELMNT from BENEF where VPNAME='")
                    p_strSQLCount.Append(Entity_Name)
                    p_strSQLCount.Append("'")
                    ' Every part requires a validated beneficiary (VALIDTIERS=1) with a non-null
                    ' BENEF_RIB and TYPE 1 or 3.
                    p_strSQLCount.Append(" AND BENEF.VALIDTIERS = 1 and not BENEF_RIB Is Null and (TYPE=1 Or TYPE=3) ")
                    p_strSQLCount.Append(l_strWhere2.ToString)
                    ' BENEF SEUL sans test sur les groupes avec action
                    ' automatique et sans action automatique
                    ' => au final on ne va pas chercher de benef
                    ' qui sont seuls mais qui appartiennent a un
                    ' groupe avec une action automatique
                    p_strSQLCount.Append(" and BENEF_NAME not in (")
                    ' The two halves of this NOT IN list select group members whose group is in,
                    ' and then not in, the user's AUTOACCBENE groups. Together they cover the
                    ' entity's grouped beneficiaries, so this first part keeps only beneficiaries
                    ' listed in no group.
                    p_strSQLCount.Append(" select distinct BENEF_NAME from GRP_BENEF_LIST where IDGRP in")
                    p_strSQLCount.Append(" (select IDGRP from AUTOACCBENE where AUTOACCBENE.VUNAME='")
                    p_strSQLCount.Append(User_Name)
                    p_strSQLCount.Append("')")
                    p_strSQLCount.Append(" and VPNAME='")
                    p_strSQLCount.Append(Entity_Name)
                    p_strSQLCount.Append("'")
                    p_strSQLCount.Append(" union")
                    p_strSQLCount.Append(" select distinct BENEF_NAME from GRP_BENEF_LIST where IDGRP not in")
                    p_strSQLCount.Append(" (select IDGRP from AUTOACCBENE where AUTOACCBENE.VUNAME='")
                    p_strSQLCount.Append(User_Name)
                    p_strSQLCount.Append("')")
                    p_strSQLCount.Append(" and VPNAME='")
                    p_strSQLCount.Append(Entity_Name)
                    p_strSQLCount.Append("'")
                    p_strSQLCount.Append(")")
                    ' GROUPES sans test sur les groupes avec action
                    ' automatique et sans action automatique
                    ' => au final on ne va pas chercher de benef
                    ' qui sont seuls mais qui appartiennent a un
                    ' groupe avec une action automatique
                    p_strSQLCount.Append(" ")
                    ' UNION ALL makes the count statement return two NUMELMNT rows, one per part.
                    ' Plain UNION would collapse them when both counts are equal, so 5 and 5 would
                    ' give a single row instead of two.
                    p_strSQLCount.Append("UNION ALL ")
                    ' The tab is only whitespace inside the statement text.
                    p_strSQLCount.Append(vbTab)
                    ' Counting DISTINCT BENEF_NAME means a beneficiary who sits in several
                    ' eligible groups is counted once in this part.
                    p_strSQLCount.Append("select count(distinct(GRP_BENEF_LIST.BENEF_NAME)) as NUMELMNT from GRP_BENEF,GRP_BENEF_LIST,BENEF ")
                    p_strSQLCount.Append(" where GRP_BENEF.VPNAME='")
                    p_strSQLCount.Append(Entity_Name)
                    p_strSQLCount.Append("' ")
                    p_strSQLCount.Append(l_strWhere2.ToString)
                    p_strSQLCount.Append(" AND BENEF.VALIDTIERS = 1 and GRP_BENEF_LIST.BENEF_NAME = BENEF.BENEF_NAME ")
                    p_strSQLCount.Append(" and GRP_BENEF.VPNAME = BENEF.VPNAME ")
                    p_strSQLCount.Append(" and GRP_BENEF_LIST.VPNAME = BENEF.VPNAME ")
                    p_strSQLCount.Append(" and not BENEF.BENEF_RIB Is Null and (BENEF.TYPE=1 Or BENEF.TYPE=3) ")
                    ' Members of groups that have an AUTOACCBENE row for the current user are
                    ' excluded here, which mirrors the exclusion in the first part.
                    p_strSQLCount.Append(" and GRP_BENEF_LIST.IDGRP NOT IN (Select IDGRP from AUTOACCBENE where AUTOACCBENE.VUNAME='")
                    p_strSQLCount.Append(User_Name)
                    p_strSQLCount.Append("')")
                    p_strSQLCount.Append(" and GRP_BENEF.IDGRP=GRP_BENEF_LIST.IDGRP ")

                    ' The column order (BN first, then label, country, bank name, bank country,
                    ' BIC, RIB type, RIB, town, bank town) is read by position 0 to 9 in
                    ' ImplGetSelectPage. The group part below must keep the same order.
                    p_strSQLData.Append("select BENEF_NAME AS BN,BENEF.BENEF_LABEL,BENEF_COUNTRY,BENEF_BANK_NAME,BENEF_BANK_COUNTRY,BENEF_BIC_CODE,BENEF_RIB_TYPE,BENEF_RIB,BENEF_TOWN,BENEF_BANK_TOWN from BENEF where VPNAME='")
                    p_strSQLData.Append(Entity_Name)
                    p_strSQLData.Append("'")
                    p_strSQLData.Append(" AND BENEF.VALIDTIERS = 1 and not BENEF_RIB Is Null and (TYPE=1 Or TYPE=3) ")
                    p_strSQLData.Append(l_strWhere2.ToString)
                    ' BENEF SEUL sans test sur les groupes avec action
                    ' automatique et sans action automatique
                    ' => au final on ne va pas chercher de benef
                    ' qui sont seuls mais qui appartiennent a un
                    ' groupe avec une action automatique
                    p_strSQLData.Append(" and BENEF_NAME not in (")
                    p_strSQLData.Append(" select distinct BENEF_NAME from GRP_BENEF_LIST where IDGRP in")
                    p_strSQLData.Append(" (select IDGRP from AUTOACCBENE where AUTOACCBENE.VUNAME='")
                    p_strSQLData.Append(User_Name)
                    p_strSQLData.Append("')")
                    p_strSQLData.Append(" and VPNAME='")
                    p_strSQLData.Append(Entity_Name)
                    p_strSQLData.Append("'")
                    p_strSQLData.Append(" union")
                    p_strSQLData.Append(" select distinct BENEF_NAME from GRP_BENEF_LIST where IDGRP not in")
                    p_strSQLData.Append(" (select IDGRP from AUTOACCBENE where AUTOACCBENE.VUNAME='")
                    p_strSQLData.Append(User_Name)
                    p_strSQLData.Append("')")
                    p_strSQLData.Append(" and VPNAME='")
                    p_strSQLData.Append(Entity_Name)
                    p_strSQLData.Append("'")
                    p_strSQLData.Append(")")
                    ' GROUPES sans test sur les groupes avec action
                    ' automatique et sans action automatique
                    ' => au final on ne va pas chercher de benef
                    ' qui sont seuls mais qui appartiennent a un
                    ' groupe avec une action automatique
                    p_strSQLData.Append(" ")
                    ' Unlike the count statement, the data statement uses UNION, so identical rows
                    ' from the two parts appear only once.
                    p_strSQLData.Append("UNION ")
                    p_strSQLData.Append("select distinct(GRP_BENEF_LIST.BENEF_NAME) AS BN,BENEF.BENEF_LABEL,BENEF_COUNTRY,BENEF_BANK_NAME,BENEF_BANK_COUNTRY,BENEF_BIC_CODE,BENEF_RIB_TYPE,BENEF_RIB,BENEF_TOWN,BENEF_BANK_TOWN from GRP_BENEF,GRP_BENEF_LIST,BENEF ")
                    p_strSQLData.Append(" where GRP_BENEF.VPNAME='")
                    p_strSQLData.Append(Entity_Name)
                    p_strSQLData.Append("' ")
                    p_strSQLData.Append(l_strWhere2.ToString)
                    p_strSQLData.Append(" AND BENEF.VALIDTIERS = 1 and GRP_BENEF_LIST.BENEF_NAME = BENEF.BENEF_NAME ")
                    p_strSQLData.Append(" and GRP_BENEF.VPNAME = BENEF.VPNAME ")
                    p_strSQLData.Append(" and GRP_BENEF_LIST.VPNAME = BENEF.VPNAME ")
                    p_strSQLData.Append(" and not BENEF.BENEF_RIB Is Null and (BENEF.TYPE=1 Or BENEF.TYPE=3) ")
                    p_strSQLData.Append(" and GRP_BENEF_LIST.IDGRP NOT IN (Select IDGRP from AUTOACCBENE where AUTOACCBENE.VUNAME='")
                    p_strSQLData.Append(User_Name)
                    p_strSQLData.Append("')")
                    ' ORDER BY BN applies to the whole union and relies on the BN alias given in
                    ' the first select.
                    p_strSQLData.Append(" and GRP_BENEF.IDGRP=GRP_BENEF_LIST.IDGRP ORDER BY BN ASC")
                Else
                    ' This variant takes VPNAME from ImplCPEntityName, called with Nothing instead
                    ' of the command. The BENEFFIACCESS grant is checked against Entity_Name as it
                    ' stands.
                    p_strSQLCount.Append("select count(*) as NUMELMNT from BENEF where VPNAME='")
                    p_strSQLCount.Append(ImplCPEntityName(Entity_Name, Nothing))
                    p_strSQLCount.Append("'")
                    p_strSQLCount.Append(" AND BENEF.VALIDTIERS = 1 and not BENEF_RIB Is Null and (TYPE=1 Or TYPE=3) ")
                    p_strSQLCount.Append(l_strWhere2.ToString)
                    p_strSQLCount.Append(" and BENEF_NAME in ( SELECT BENEF_NAME FROM BENEFFIACCESS WHERE VPNAME = '")
                    p_strSQLCount.Append(Entity_Name)
                    p_strSQLCount.Append("') ")
                    p_strSQLData.Append("select BENEF_NAME AS BN,BENEF.BENEF_LABEL,BENEF_COUNTRY,BENEF_BANK_NAME,BENEF_BANK_COUNTRY,BENEF_BIC_CODE,BENEF_RIB_TYPE,BENEF_RIB,BENEF_TOWN,BENEF_BANK_TOWN from BENEF where VPNAME='")
                    p_strSQLData.Append(ImplCPEntityName(Entity_Name, Nothing))
                    p_strSQLData.Append("'")
                    p_strSQLData.Append(" AND BENEF.VALIDTIERS = 1 and not BENEF_RIB Is Null and (TYPE=1 Or TYPE=3) ")
                    p_strSQLData.Append(l_strWhere2.ToString)
                    p_strSQLData.Append(" and BENEF_NAME in ( SELECT BENEF_NAME FROM BENEFFIACCESS WHERE VPNAME = '")
                    p_strSQLData.Append(Entity_Name)
                    p_strSQLData.Append("') ")
                    p_strSQLData.Append(" ORDER BY BN ASC")
                End If

                ' Only BENEF_NAME adds a SetPayee() call after closing the frame; PAYE just closes
                ' it.
                If String.Compare(p_objValues.Item("TYPE").ToString(), "BENEF_NAME") = 0 Then
                    p_strFunc = "top.Global.closeFrm();SetPayee();"
                Else
                    p_strFunc = "top.Global.closeFrm()"
                End If
            End If
        Catch e As Exception
            ' WriteStackTrace is shared state. The first exception reported embeds the stack trace
            ' in an HTML comment and sets the flag, and later ones carry only the message, because
            ' nothing shown here clears the flag.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16019]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[16019]" & e.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns an XML fragment for one page of a selection list. It fills in missing request keys,
    ''' opens an ADO connection, lets m_FormatSqlRequest build the count and data statements, and
    ''' prepends the pagination markup from GetPagination. It then skips to the requested page,
    ''' writes up to 20 &lt;item&gt; elements shaped by TYPE, and finally echoes the search state so
    ''' the client can ask for another page.
    ''' </summary>
    Public Function ImplGetSelectPage(ByRef p_objValues As REQUESTDATA) As String
        Dim l_strRes = New StringBuilder("", 1024)
        Dim l_strSQLStmt = New StringBuilder("", 256)
        Dim l_strWhere = New StringBuilder("", 256)
        Dim l_oCnx As ADODB.Connection = New ADODB.ConnectionClass()
        Dim l_oCmd As ADODB.Command = New ADODB.CommandClass()
        Dim l_oRecordset As ADODB.Recordset = Nothing
        Dim l_arrRes As System.Array
        Dim l_intItem As Integer
        Dim l_intPageSize As Integer
        Dim l_strFunc As String = ""

        ImplGetSelectPage = ""

        Try
            ' Every key read later is made present and non-null, so the .ToString calls that
            ' follow cannot fail on Nothing. TYPE is not defaulted here.
            If Not p_objValues.ContainsKey("WORD") Then p_objValues.Add("WORD", "")
            If Not p_objValues.ContainsKey("agsearch") Then p_objValues.Add("agsearch", "")
            If Not p_objValues.ContainsKey("GRP") Then p_objValues.Add("GRP", "")
            If Not p_objValues.ContainsKey("benef") Then p_objValues.Add("benef", "")
            If Not p_objValues.ContainsKey("acct") Then p_objValues.Add("acct", "")
            If Not p_objValues.ContainsKey("PG_CUR") Then p_objValues.Add("PG_CUR", "")
            If Not p_objValues.ContainsKey("OPENER_FORM_NAME") Then p_objValues.Add("OPENER_FORM_NAME", "")
            If p_objValues.Item("WORD") Is Nothing Then p_objValues.Item("WORD") = ""
            If p_objValues.Item("agsearch") Is Nothing Then p_objValues.Item("agsearch") = ""
            If p_objValues.Item("GRP") Is Nothing Then p_objValues.Item("GRP") = ""
            If p_objValues.Item("benef") Is Nothing Then p_objValues.Item("benef") = ""
            If p_objValues.Item("acct") Is Nothing Then p_objValues.Item("acct") = ""
            If p_objValues.Item("PG_CUR") Is Nothing Then p_objValues.Item("PG_CUR") = ""
            If p_objValues.Item("OPENER_FORM_NAME") Is Nothing Then p_objValues.Item("OPENER_FORM_NAME") = ""

            ' The page size is also written literally as <pagesize>20</pagesize> further down, so
            ' the two values must be kept in step.
            l_intPageSize = 20

            ' A "*" search is turned into an empty word. The statements then use LIKE '%', which
            ' matches every non-null value, and the empty word is what gets echoed back.
            If String.Compare(p_objValues.Item("WORD").ToString(), "*") = 0 Then
                p_objValues.Item("WORD") = ""
            End If

            InitCommand(l_oCmd, True)

            ' A client-side cursor gives a static recordset on which Move can jump forward to the
            ' requested page.
            l_oCnx.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            l_oCnx.Open(Dsn_Fi)

            ' Changement de contexte (EB/CP)
            InitConnection(l_oCnx)

            l_oCmd.ActiveConnection = l_oCnx
            ' l_strWhere receives the count statement and l_strSQLStmt receives the data
            ' statement, matching m_FormatSqlRequest's parameter order.
            m_FormatSqlRequest(l_strWhere, l_strSQLStmt, p_objValues, l_strFunc, l_oCmd)
            ' The pagination markup is built from the count statement and the current page, and it
            ' is placed ahead of the <select> element.
            l_strRes.Append(GetPagination(p_objValues.Item("PG_CUR").ToString(), l_intPageSize.ToString(), l_strWhere.ToString, l_oCmd, ""))
            l_oCmd.CommandText = l_strSQLStmt.ToString
            l_oRecordset = l_oCmd.Execute()

            If Not l_oRecordset.EOF Then
                If Not String.IsNullOrEmpty(p_objValues.Item("PG_CUR").ToString()) Then
                    ' A PG_CUR of 3 skips (3 - 1) * 20 = 40 rows, and GetRows(20) then returns
                    ' rows 41 to 60, or fewer if fewer remain. A non-numeric PG_CUR makes CInt
                    ' throw, which is reported as error 16018.
                    l_oRecordset.Move((CInt(p_objValues.Item("PG_CUR").ToString()) - 1) * l_intPageSize)
                    ' GetRows returns a two-dimensional array indexed as (field, row), which is
                    ' why the loop below runs over dimension 1 and reads fields by their first
                    ' index.
                    l_arrRes = l_oRecordset.GetRows(l_intPageSize)
                Else
                    l_arrRes = l_oRecordset.GetRows(l_intPageSize)
                End If
                ' The recordset is closed as soon as the rows are copied, so the loop works only
                ' on the array.
                l_oRecordset.Close()
                l_oRecordset = Nothing
                l_strRes.Append("<select>")
                For l_intItem = 0 To l_arrRes.GetLength(1) - 1
                    If String.Compare(p_objValues.Item("TYPE").ToString(), "CATEGTRANS") = 0 Then
                        l_strRes.Append("<item id=""")
                        ' A category item uses IDCAT as its id and the trimmed LIBELLE as its
                        ' label.
                        l_strRes.Append(l_arrRes.GetValue(0, l_intItem).ToString)
                        l_strRes.Append("""><label><![CDATA[")
                        l_strRes.Append(l_arrRes.GetValue(1, l_intItem).ToString.Trim)
                        l_strRes.Append("]]></label></item>")
                    ElseIf String.Compare(p_objValues.Item("TYPE").ToString(), "OBX_ACCOUNT") = 0 Then
                        l_strRes.Append("<item id=""")
                        l_strRes.Append(l_arrRes.GetValue(0, l_intItem).ToString)
                        l_strRes.Append(""">")
                        l_strRes.Append("<label><![CDATA[")
                        l_strRes.Append(l_arrRes.GetValue(1, l_intItem).ToString.Trim)
                        l_strRes.Append(" - (")
                        l_strRes.Append(l_arrRes.GetValue(0, l_intItem).ToString.Trim)
                        l_strRes.Append(" ")
                        l_strRes.Append(l_arrRes.GetValue(2, l_intItem).ToString)
                        l_strRes.Append(")]]></label>")
                        l_strRes.Append("<codepaysagence><![CDATA[")
                        l_strRes.Append(l_arrRes.GetValue(3, l_intItem).ToString.Trim)
                        l_strRes.Append("]]></codepaysagence>")
                        l_strRes.Append("<codepaysagencedevise><![CDATA[")
                        ' The currency code is derived from the agency's country code by
                        ' GetDeviseCodeFromCountryCode, not read from the row.
                        l_strRes.Append(GetDeviseCodeFromCountryCode(l_arrRes.GetValue(3, l_intItem).ToString.Trim))
                        l_strRes.Append("]]></codepaysagencedevise>")
                        l_strRes.Append("</item>")
                    ElseIf String.Compare(p_objValues.Item("TYPE").ToString(), "BENEF_NAME") = 0 OrElse String.Compare(p_objValues.Item("TYPE").ToString(), "PAYE") = 0 Then
                        ' The id is XML-encoded because it sits in an attribute, while the label
                        ' is protected by CDATA. The label joins the trimmed BN with the
                        ' beneficiary label.
                        l_strRes.Append("<item bn=""1"" id=""")
                        l_strRes.Append(XmlEncode(l_arrRes.GetValue(0, l_intItem).ToString))
                        l_strRes.Append(""">")
                        l_strRes.Append("<label><![CDATA[")
                        l_strRes.Append(l_arrRes.GetValue(0, l_intItem).ToString.Trim)
                        l_strRes.Append(" - ")
                        l_strRes.Append(l_arrRes.GetValue(1, l_intItem).ToString)
                        l_strRes.Append("]]></label>")
                        l_strRes.Append("<FormatToolTipPay>")
                        l_strRes.Append("<benef_country><![CDATA[")
                        ' Both country fields are turned from codes into names before output; the
                        ' other tooltip fields are written as stored.
                        l_strRes.Append(GetCountryNameFromCountryCode(l_arrRes.GetValue(2, l_intItem).ToString))
                        l_strRes.Append("]]></benef_country>")
                        l_strRes.Append("<benef_bank_name><![CDATA[")
                        l_strRes.Append(l_arrRes.GetValue(3, l_intItem).ToString)
                        l_strRes.Append("]]></benef_bank_name>")
                        l_strRes.Append("<benef_bank_country><![CDATA[")
                        l_strRes.Append(GetCountryNameFromCountryCode(l_arrRes.GetValue(4, l_intItem).ToString))
                        l_strRes.Append("]]></benef_bank_country>")
                        l_strRes.Append("<benef_bic_code><![CDATA[")
                        l_strRes.Append(l_arrRes.GetValue(5, l_intItem).ToString)
                        l_strRes.Append("]]></benef_bic_code>")
                        ' The RIB type is the only tooltip field written without a CDATA wrapper.
                        l_strRes.Append("<benef_rib_type>")
                        l_strRes.Append(l_arrRes.GetValue(6, l_intItem).ToString)
                        l_strRes.Append("</benef_rib_type>")
                        l_strRes.Append("<benef_rib><![CDATA[")
                        l_strRes.Append(l_arrRes.GetValue(7, l_intItem).ToString)
                        l_strRes.Append("]]></benef_rib>")
                        l_strRes.Append("<benef_town><![CDATA[")
                        l_strRes.Append(l_arrRes.GetValue(8, l_intItem).ToString)
                        l_strRes.Append("]]></benef_town>")
                        l_strRes.Append("<benef_bank_town><![CDATA[")
                        l_strRes.Append(l_arrRes.GetValue(9, l_intItem).ToString)
                        l_strRes.Append("]]></benef_bank_town>")
                        l_strRes.Append("</FormatToolTipPay>")
                        l_strRes.Append("</item>")
                    End If
                Next
                l_strRes.Append("</select>")
            Else
                ' When nothing matches, no <select> element is written, but the pagination markup
                ' and the echoed state below are still returned.
                l_oRecordset.Close()
                l_oRecordset = Nothing
            End If
            ' The search parameters are echoed back, XML-encoded, so the client can request the
            ' next page with the same filters.
            l_strRes.Append("<pagesize>20</pagesize>")
            l_strRes.Append("<word>")
            l_strRes.Append(XmlEncode(p_objValues.Item("WORD").ToString()))
            l_strRes.Append("</word>")
            l_strRes.Append("<agsearch>")
            l_strRes.Append(XmlEncode(p_objValues.Item("agsearch").ToString()))
            l_strRes.Append("</agsearch>")
            l_strRes.Append("<grp>")
            l_strRes.Append(XmlEncode(p_objValues.Item("GRP").ToString()))
            l_strRes.Append("</grp>")
            l_strRes.Append("<benef>")
            l_strRes.Append(XmlEncode(p_objValues.Item("benef").ToString()))
            l_strRes.Append("</benef>")
            l_strRes.Append("<acct>")
            l_strRes.Append(XmlEncode(p_objValues.Item("acct").ToString()))
            l_strRes.Append("</acct>")
            l_strRes.Append("<func>")
            ' The script text is inserted as is, without XML encoding.
            l_strRes.Append(l_strFunc)
            l_strRes.Append("</func>")
            l_strRes.Append("<type>")
            l_strRes.Append(XmlEncode(p_objValues.Item("TYPE").ToString()))
            l_strRes.Append("</type>")
            l_strRes.Append("<openerformname>")
            l_strRes.Append(XmlEncode(p_objValues.Item("OPENER_FORM_NAME").ToString()))
            l_strRes.Append("</openerformname>")
            ' The recordset was already closed in both branches above, so only the command and
            ' connection remain to release.
            l_oCmd = Nothing
            l_oCnx.Close()
            l_oCnx = Nothing
            l_strSQLStmt = Nothing
            l_strWhere = Nothing
            ImplGetSelectPage = l_strRes.ToString
        Catch e As Exception
            ' On failure, FreeDbContext receives the recordset, command and connection, whichever
            ' of them are still set. The error is reported with code 16018, and if
            ' RaiseComException returns, the function's result remains the empty string assigned
            ' at the top.
            l_strSQLStmt = Nothing
            l_strWhere = Nothing
            l_strRes = Nothing
            FreeDbContext(l_oRecordset, l_oCmd, l_oCnx, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16018]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[16018]" & e.Message)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Supplies a server-side value for a hidden form field, chosen by the database field name.
    ''' DATE_TIME_CREAT also returns the timestamp through p_strDateTime, and RANDOM also returns
    ''' the number through p_strRandomed. Any field name not listed leaves p_strValue unchanged.
    ''' </summary>
    Private Sub m_SetHiddenValue(ByRef p_strValue As String, ByVal p_strDbField As String, ByRef p_strDateTime As String, Optional ByRef p_strRandomed As String = "")
        Dim l_rndNewKey As Random
        Dim l_dtCurrent As Date

        Try
            If String.Compare(p_strDbField, "DATE_TIME_CREAT") = 0 Then
                l_dtCurrent = Date.Now()
                ' The backslashes make t and s literal and the \' sequences literal quotes, so the
                ' result has the shape {ts 'yyyy-MM-dd HH:mm:ss'}, an ODBC timestamp escape. The
                ' invariant culture keeps the separators fixed whatever the thread locale.
                p_strDateTime = l_dtCurrent.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
                p_strValue = String.Copy(p_strDateTime)
                l_dtCurrent = Nothing
            ElseIf String.Compare(p_strDbField, "RANDOM") = 0 Then
                l_rndNewKey = New Random
                ' Each call creates a new Random. Next(n) returns a value from 0 to n - 1, where n
                ' is the object's hash code masked to a non-negative value; a hash of 12345 gives
                ' a value from 0 to 12344, and a masked hash of 0 always gives 0.
                p_strRandomed = l_rndNewKey.Next(l_rndNewKey.GetHashCode() And Integer.MaxValue).ToString()
                p_strValue = String.Copy(p_strRandomed)
                l_rndNewKey = Nothing
            ElseIf String.Compare(p_strDbField, "STATUS") = 0 Then
                ' STATUS and VIR_TYPE receive fixed literals, while the user and entity fields
                ' copy the current session names.
                p_strValue = "1"
            ElseIf String.Compare(p_strDbField, "VUNAME") = 0 Then
                p_strValue = User_Name
            ElseIf String.Compare(p_strDbField, "VPNAME") = 0 Then
                p_strValue = Entity_Name
            ElseIf String.Compare(p_strDbField, "FULLVUNAME") = 0 Then
                p_strValue = FullUser_Name
            ElseIf String.Compare(p_strDbField, "VIR_TYPE") = 0 Then
                p_strValue = "7"
            ElseIf String.Compare(p_strDbField, "REC_DATE") = 0 Then
                ' REC_DATE receives the ODBC {fn now()} escape as text, so the database evaluates
                ' the current time rather than receiving a quoted value.
                p_strValue = "{fn now()}"
            End If
        Catch e As Exception
            ' Uses the same stack-trace-once pattern as the other methods, with error code 16023.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16023]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[16023]" & e.Message)
            End If
        End Try
    End Sub
#End Region
End Class
