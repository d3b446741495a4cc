#Region "Option"

Option Strict Off
Option Explicit On

#End Region

#Region " Imports"

Imports System
Imports System.Collections
Imports System.IO
Imports System.Text
Imports ADODB
Imports Sage.Eb.Sync.Data

#End Region

Partial Public Class ImplEXP
    Inherits BASE

#Region " Structures"

#End Region

#Region " Attributes"
#End Region

    '***************************************************************
    '* Traitements pour les requete normales
    '* - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -
    '*
    '***************************************************************
    Private Sub m_RunRequest( _
                ByRef p_hwdXmlFile As StreamWriter,
                       ByVal p_strConstraint As String,
                       ByVal p_strField As String,
         ByVal p_strXmlId As String,
              ByRef p_HashXmlId As Hashtable,
                ByRef p_oCmd As Command,
           ByRef p_oValues As REQUESTDATA)
        ' Holds the main result set. It is closed once its rows are written, or handed to
        ' FreeDbContext if an error is raised.
        Dim l_oRs_Imp As Recordset = Nothing

        Dim l_strSql As StringBuilder = New StringBuilder("", 2048)
        Dim l_strSqlColSql As StringBuilder = New StringBuilder("", 1024)
        Dim l_strSqlColFact As StringBuilder = New StringBuilder("", 1024)
        Dim l_intI As Integer
        Dim l_blnAlreadyWriteId As Boolean = False
        Dim l_blnRemiseAlreadyWriteId As Boolean = False
        Dim l_strFromClause As String = ""
        Dim l_strWhereClause As String = ""
        Dim l_strSelectRemise As String = ""
        Dim l_strOrderExt As String = ""
        ' Holds the values for the ? markers, in the order they appear in the SQL. m_NewCmd binds
        ' them by position, so each Add must come right after the Append that holds its marker.
        ' This method adds no values in the TYPETRANS 1 to 5 and 7 branches.
        Dim l_arrValues As New ArrayList

        Try
            ' The remise extension applies only when typetransact is present and non-blank and
            ' TYPETRANS is not "7". TYPETRANS itself must be present, because ToString on a
            ' missing item throws and ends up as error 9007.
            If Not p_oValues.Item("typetransact") Is Nothing AndAlso _
                String.Compare(p_oValues.Item("TYPETRANS").ToString(), "7") <> 0 AndAlso _
                Not String.IsNullOrEmpty(p_oValues.Item("typetransact").ToString().Trim()) Then
                ' These four strings are given to the SQL builders below. They add REMISE to the
                ' select, the FROM and the join. They also put REMISE.IDREMISE first in the sort,
                ' so rows of one remise come out together. When the extension does not apply, they
                ' stay empty and change nothing.
                l_strSelectRemise = "REMISE.IDREMISE"
                l_strFromClause = " ,REMISE "
                l_strWhereClause = " AND VIR.IDREMISE = REMISE.IDREMISE "
                l_strOrderExt = " REMISE.IDREMISE ASC, "
            End If

            ' The compares are exact and ordinal, so " 1" or "01" match no branch. They fall to
            ' the final Else, which leaves without writing anything, not even the colspan.
            If String.Compare(p_oValues.Item("TYPETRANS").ToString(), "1") = 0 Then 'ordre de virements
                ' m_InitSqlField fills l_strSqlColSql and l_strSqlColFact from the select list and
                ' the remise column. The first builder feeds the main query and the second feeds
                ' m_GetFactVir.
                Call m_InitSqlField(l_strSqlColSql, l_strSqlColFact, l_strSelectRemise, p_strField)
                l_strSql.Append(m_GetSqlVircpteacpte(l_strSqlColSql.ToString, p_strConstraint, 1, l_strFromClause, l_strWhereClause, l_strOrderExt))
                ' Under Option Strict Off the Length converts to Boolean, so any nonzero length is
                ' True. m_GetFactVir gets the writer before the main rows block is written.
                If l_strSqlColFact.Length Then
                    Call m_GetFactVir(l_strSqlColFact.ToString, p_strConstraint, l_strFromClause, l_strWhereClause, l_strOrderExt, p_hwdXmlFile, p_HashXmlId, "1", p_oCmd)
                End If
            ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "2") = 0 Then 'virement domestique
                Call m_InitSqlField(l_strSqlColSql, l_strSqlColFact, l_strSelectRemise, p_strField)
                l_strSql.Append(m_GetSqlVirdom(l_strSqlColSql.ToString, p_strConstraint, 1, l_strFromClause, l_strWhereClause, l_strOrderExt))
                If l_strSqlColFact.Length Then
                    Call m_GetFactVir(l_strSqlColFact.ToString, p_strConstraint, l_strFromClause, l_strWhereClause, l_strOrderExt, p_hwdXmlFile, p_HashXmlId, "2", p_oCmd)
                End If
            ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "3") = 0 Then 'virement inter
                Call m_InitSqlField(l_strSqlColSql, l_strSqlColFact, l_strSelectRemise, p_strField)
                l_strSql.Append(m_GetSqlVirint(l_strSqlColSql.ToString, p_strConstraint, 1, l_strFromClause, l_strWhereClause, l_strOrderExt))
                If l_strSqlColFact.Length Then
                    Call m_GetFactVir(l_strSqlColFact.ToString, p_strConstraint, l_strFromClause, l_strWhereClause, l_strOrderExt, p_hwdXmlFile, p_HashXmlId, "3", p_oCmd)
                End If
            ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "4") = 0 Then 'virement commercial
                Call m_InitSqlField(l_strSqlColSql, l_strSqlColFact, l_strSelectRemise, p_strField)
                l_strSql.Append(m_GetSqlVircom(l_strSqlColSql.ToString, p_strConstraint, 1, l_strFromClause, l_strWhereClause, l_strOrderExt))
                If l_strSqlColFact.Length Then
                    Call m_GetFactVir(l_strSqlColFact.ToString, p_strConstraint, l_strFromClause, l_strWhereClause, l_strOrderExt, p_hwdXmlFile, p_HashXmlId, "4", p_oCmd)
                End If
            ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "5") = 0 Then 'Cheque
                Call m_InitSqlField(l_strSqlColSql, l_strSqlColFact, l_strSelectRemise, p_strField)
                l_strSql.Append(m_GetSqlChq(l_strSqlColSql.ToString, p_strConstraint, 1, l_strFromClause, l_strWhereClause, l_strOrderExt))
                If l_strSqlColFact.Length Then
                    Call m_GetFactVir(l_strSqlColFact.ToString, p_strConstraint, l_strFromClause, l_strWhereClause, l_strOrderExt, p_hwdXmlFile, p_HashXmlId, "5", p_oCmd)
                End If
            ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "6") = 0 Then 'transfer

                ' The transfer query is built inline instead of through a builder. It has nine ?
                ' markers, bound in order as Entity, User, User, User, Entity, Entity, Entity,
                ' User, Entity.
                l_strSql.Append("SELECT ")
                l_strSql.Append(p_strField)
                l_strSql.Append(" FROM CPTE CPTE_PAYE,AGENCE AG_PAYE,VIR,SIGN_ENT ENT_PAYE,CAT_TRANS_PAY ")
                l_strSql.Append(l_strFromClause)
                l_strSql.Append(",")
                ' The WHERE clause refers to BENEF.*, so the table text returned here must expose
                ' that name.
                l_strSql.Append(GetBenefTable())
                ' Both entity names are right-trimmed before the compare, so trailing padding in
                ' either column does not stop the join.
                l_strSql.Append(" WHERE CPTE_PAYE.CODEAGENCE = AG_PAYE.CODEAGENCE AND CPTE_PAYE.COMPTE = VIR.ACCT_FROM AND {fn rtrim(ENT_PAYE.VPNAME)} = {fn rtrim(VIR.PAYE)} AND VIR.IS_BENEF_NAME_TIERS_OCC = BENEF.IS_TIERS_OCC AND VIR.BENEF_NAME = BENEF.BENEF_NAME AND CAT_TRANS_PAY.IDCAT = VIR.IDCAT AND VIR.VIR_TYPE = 6 AND BENEF.VPNAME = ?")
                l_arrValues.Add(Entity_Name)
                l_strSql.Append(l_strWhereClause)
                ' Only active paying accounts qualify, and only those linked to the user through
                ' USCPT or AMITIE.
                l_strSql.Append(" AND CPTE_PAYE.COMPTE_ACTIF = 1 AND CPTE_PAYE.COMPTE IN ( select COMPTE as UCMPT from USCPT where VUNAME=?")
                l_arrValues.Add(User_Name)
                l_strSql.Append(" Union select COMPTE as UCMPT from AMITIE where VUNAME=?")
                l_arrValues.Add(User_Name)
                l_strSql.Append(" )")
                ' Categories listed in AUTOACCTRANS for the user are excluded.
                l_strSql.Append(" and VIR.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME=?")
                l_arrValues.Add(User_Name)
                l_strSql.Append(") and VIR.IDCAT=CAT_TRANS_PAY.IDCAT and CAT_TRANS_PAY.TYPETRANS=6 and CAT_TRANS_PAY.VPNAME=?")
                l_arrValues.Add(Entity_Name)
                ' A beneficiary passes in several cases: when the name is blank; when it is in no
                ' group of the entity; or when it is in a group not listed in AUTOACCBENE for the
                ' user. The IS_BENEF_NAME_TIERS_OCC = 1 test at the end lets such rows through
                ' whatever their group. UNION ALL duplicates do not matter inside IN.
                l_strSql.Append(" and ( " & _
                                "(VIR.BENEF_NAME is null or VIR.BENEF_NAME='' or VIR.BENEF_NAME in (select distinct BENEF.BENEF_NAME AS BENEF from BENEF LEFT OUTER JOIN GRP_BENEF_LIST ON BENEF.BENEF_NAME = GRP_BENEF_LIST.BENEF_NAME AND GRP_BENEF_LIST.VPNAME=? where BENEF.VPNAME=? AND GRP_BENEF_LIST.IDGRP is null UNION ALL select distinct GRP_BENEF_LIST.BENEF_NAME AS BENEF FROM GRP_BENEF_LIST WHERE GRP_BENEF_LIST.IDGRP not in (select  IDGRP from  AUTOACCBENE where AUTOACCBENE.VUNAME=?")
                l_arrValues.Add(Entity_Name)
                l_arrValues.Add(Entity_Name)
                l_arrValues.Add(User_Name)
                l_strSql.Append(") AND GRP_BENEF_LIST.VPNAME=?")
                l_arrValues.Add(Entity_Name)
                l_strSql.Append(")) OR VIR.IS_BENEF_NAME_TIERS_OCC = 1 )")
                ' The constraint is appended as raw text and must begin with " AND", as
                ' m_GetFilterConstraint produces. An empty string adds nothing.
                l_strSql.Append(p_strConstraint)
                l_strSql.Append(" ORDER BY ")
                ' l_strOrderExt is either empty or ends with ", ", so VIR.IDTRSVIR always follows
                ' as the last sort key.
                l_strSql.Append(l_strOrderExt)
                l_strSql.Append(" VIR.IDTRSVIR ASC")

            ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "0") = 0 OrElse _
                String.Compare(p_oValues.Item("TYPETRANS").ToString(), "-5") = 0 Then 'benef
                ' TYPETRANS "0" and "-5" both read beneficiaries and use the same group rule as
                ' transfers, without the third-party exception.
                l_strSql.Append("SELECT ")
                l_strSql.Append(p_strField)
                l_strSql.Append(" FROM BENEF WHERE BENEF.VPNAME = ?")
                l_arrValues.Add(Entity_Name)
                l_strSql.Append(" and (BENEF.BENEF_NAME in (select distinct BENEF.BENEF_NAME AS BENEF from BENEF LEFT OUTER JOIN GRP_BENEF_LIST ON BENEF.BENEF_NAME = GRP_BENEF_LIST.BENEF_NAME AND GRP_BENEF_LIST.VPNAME=? where BENEF.VPNAME=? AND GRP_BENEF_LIST.IDGRP is null UNION ALL select distinct GRP_BENEF_LIST.BENEF_NAME AS BENEF FROM GRP_BENEF_LIST WHERE GRP_BENEF_LIST.IDGRP not in (select  IDGRP from  AUTOACCBENE where AUTOACCBENE.VUNAME=?")
                l_arrValues.Add(Entity_Name)
                l_arrValues.Add(Entity_Name)
                l_arrValues.Add(User_Name)
                l_strSql.Append(") AND GRP_BENEF_LIST.VPNAME=?")
                l_arrValues.Add(Entity_Name)
                l_strSql.Append("))")
                l_strSql.Append(p_strConstraint)
                l_strSql.Append(" ORDER BY ")
                l_strSql.Append(" BENEF.BENEF_NAME ASC")
            ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "-2") = 0 Then 'mandats
                l_strSql.Append("SELECT ")
                l_strSql.Append(p_strField)
                l_strSql.Append(" FROM MANDAT ")
                l_strSql.Append(" WHERE MANDAT.VPNAME = ?")
                l_arrValues.Add(Entity_Name)
                l_strSql.Append(" ")
                l_strSql.Append(p_strConstraint)
                l_strSql.Append(" ORDER BY ")
                l_strSql.Append(" MANDAT.IDMANDAT ASC")

            ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "20") = 0 Then 'mangrp
                l_strSql.Append("SELECT ")
                l_strSql.Append(p_strField)
                l_strSql.Append(" FROM MANDAT ")
                l_strSql.Append(" LEFT OUTER JOIN ENTITE ON MANDAT.PAYE = ENTITE.VPNAME")
                l_strSql.Append(" LEFT OUTER JOIN SIGN_ENT ON SIGN_ENT.VPNAME = ENTITE.VPNAME")
                l_strSql.Append(" LEFT OUTER JOIN BENEF ON BENEF.BENEF_NAME = MANDAT.PAYEUR AND BENEF.VPNAME = MANDAT.VPNAME")
                ' The subquery takes MAX(IDMANDATHST) per mandate, so at most one history row, the
                ' latest, joins to each mandate. Its ? comes before the WHERE one, which fixes the
                ' order of the two Entity values.
                l_strSql.Append(" LEFT OUTER JOIN MANDATHST ON MANDATHST.IDMANDAT = MANDAT.IDMANDAT AND MANDATHST.IDMANDATHST IN (SELECT MDTLASTMDF.IDMANDATHST FROM (SELECT MAX(IDMANDATHST) AS IDMANDATHST,IDMANDAT FROM MANDATHST WHERE MANDATHST.VPNAME = ?")
                l_arrValues.Add(Entity_Name)
                l_strSql.Append(" GROUP BY IDMANDAT) MDTLASTMDF)")
                l_strSql.Append(" WHERE MANDAT.VPNAME = ?")
                l_arrValues.Add(Entity_Name)
                l_strSql.Append(" ")
                l_strSql.Append(p_strConstraint)
                l_strSql.Append(" ORDER BY ")
                l_strSql.Append(" MANDAT.IDMANDAT ASC")
            ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "-4") = 0 Then 'ics
                l_strSql.Append("SELECT ")
                l_strSql.Append(p_strField)
                l_strSql.Append(" FROM ICS ")
                l_strSql.Append(" WHERE ")
                ' -1 marks an entity type not yet read. The looked-up value is stored in
                ' Entity_Type, so later calls skip the query. Type 2 widens the ICS rows to
                ' entities whose ATTACH_ENTITY is this entity.
                If Entity_Type = -1 Then Entity_Type = MyBase.GetEntityType(p_oCmd, Entity_Name)
                If Entity_Type = 2 Then
                    l_strSql.Append(" ( ICS.VPNAME = ?")
                    l_arrValues.Add(Entity_Name)
                    l_strSql.Append(" OR ICS.VPNAME in (SELECT VPNAME FROM ENTITE WHERE ATTACH_ENTITY = ?")
                    l_arrValues.Add(Entity_Name)
                    l_strSql.Append(")) ")
                Else
                    l_strSql.Append(" ICS.VPNAME = ?")
                    l_arrValues.Add(Entity_Name)
                    l_strSql.Append(" ")
                End If
                l_strSql.Append(p_strConstraint)
                l_strSql.Append(" ORDER BY ")
                l_strSql.Append(" ICS.IDICS ASC")
            ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "3000") = 0 Then 'opaie  (dblcptage)
                ' Same filter and order as the "-4" branch, plus a join of ENTITE on ICS.CREAN so
                ' its columns can be selected.
                l_strSql.Append("SELECT ")
                l_strSql.Append(p_strField)
                l_strSql.Append(" FROM ICS ")
                l_strSql.Append(" LEFT OUTER JOIN ENTITE ON ICS.CREAN = ENTITE.VPNAME")
                l_strSql.Append(" WHERE ")
                If Entity_Type = -1 Then Entity_Type = MyBase.GetEntityType(p_oCmd, Entity_Name)
                If Entity_Type = 2 Then
                    l_strSql.Append(" ( ICS.VPNAME = ?")
                    l_arrValues.Add(Entity_Name)
                    l_strSql.Append(" OR ICS.VPNAME in (SELECT VPNAME FROM ENTITE WHERE ATTACH_ENTITY = ?")
                    l_arrValues.Add(Entity_Name)
                    l_strSql.Append(")) ")
                Else
                    l_strSql.Append(" ICS.VPNAME = ?")
                    l_arrValues.Add(Entity_Name)
                    l_strSql.Append(" ")
                End If
                l_strSql.Append(p_strConstraint)
                l_strSql.Append(" ORDER BY ")
                l_strSql.Append(" ICS.IDICS ASC")
            ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "-3") = 0 Then 'mdtmaster
                ' Mandate master rows of the entity. The ICS and BENEF joins are outer, so a
                ' master row with no match still appears with empty values.
                l_strSql.Append("SELECT ")
                l_strSql.Append(p_strField)
                l_strSql.Append(" FROM MDTMASTER")
                l_strSql.Append(" LEFT OUTER JOIN ICS ON MDTMASTER.VPNAME = ICS.VPNAME AND ICS.IDICS = MDTMASTER.IDICS")
                l_strSql.Append(" LEFT OUTER JOIN BENEF ON BENEF.BENEF_NAME = MDTMASTER.PAYEUR AND BENEF.VPNAME = MDTMASTER.VPNAME")
                l_strSql.Append(" WHERE MDTMASTER.VPNAME = ?")
                l_arrValues.Add(Entity_Name)
                l_strSql.Append(" ")
                l_strSql.Append(p_strConstraint)
                l_strSql.Append(" ORDER BY ")
                l_strSql.Append(" MDTMASTER.IDMANDAT ASC")
            ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "3001") = 0 Then 'Crossview - Mandat Master - Detail
                ' Adds outer joins to ENTITE, SIGN_ENT and MDTEUTILSDDLAST to the master query.
                ' Each mandate is matched on both VPNAME and IDMANDAT.
                l_strSql.Append("SELECT ")
                l_strSql.Append(p_strField)
                l_strSql.Append(" FROM MDTMASTER")
                l_strSql.Append(" LEFT OUTER JOIN ENTITE ON MDTMASTER.PAYE = ENTITE.VPNAME")
                l_strSql.Append(" LEFT OUTER JOIN SIGN_ENT ON MDTMASTER.PAYE = SIGN_ENT.VPNAME")
                l_strSql.Append(" LEFT OUTER JOIN ICS ON MDTMASTER.VPNAME = ICS.VPNAME AND ICS.IDICS = MDTMASTER.IDICS")
                l_strSql.Append(" LEFT OUTER JOIN BENEF ON BENEF.BENEF_NAME = MDTMASTER.PAYEUR AND BENEF.VPNAME = MDTMASTER.VPNAME")
                l_strSql.Append(" LEFT OUTER JOIN MDTEUTILSDDLAST ON MDTEUTILSDDLAST.VPNAME = MDTMASTER.VPNAME AND MDTEUTILSDDLAST.IDMANDAT = MDTMASTER.IDMANDAT")
                l_strSql.Append(" WHERE MDTMASTER.VPNAME = ?")
                l_arrValues.Add(Entity_Name)
                l_strSql.Append(" ")
                l_strSql.Append(p_strConstraint)
                l_strSql.Append(" ORDER BY ")
                l_strSql.Append(" MDTMASTER.IDMANDAT ASC")
            ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "3002") = 0 Then 'Crossview - Opération Infoc
                ' Rows are ordered by DATEUTIL, not by an id as in the other branches.
                l_strSql.Append("SELECT ")
                l_strSql.Append(p_strField)
                l_strSql.Append(" FROM MDTEUTILSDD ")
                l_strSql.Append(" LEFT OUTER JOIN BENEF ON BENEF.BENEF_NAME = MDTEUTILSDD.PAYEUR AND BENEF.VPNAME = MDTEUTILSDD.VPNAME")
                l_strSql.Append(" LEFT OUTER JOIN ICS ON MDTEUTILSDD.VPNAME = ICS.VPNAME AND ICS.IDICS = MDTEUTILSDD.IDICS")
                l_strSql.Append(" WHERE MDTEUTILSDD.VPNAME = ?")
                l_arrValues.Add(Entity_Name)
                l_strSql.Append(" ")
                l_strSql.Append(p_strConstraint)
                l_strSql.Append(" ORDER BY ")
                l_strSql.Append(" MDTEUTILSDD.DATEUTIL ASC")
            ElseIf String.Compare(p_oValues.Item("TYPETRANS").ToString(), "7") = 0 Then 'Credit conso
                ' m_GetSqlOp also gets the command. The remise strings are empty here because of
                ' the test at the top, yet m_GetRemiseId below still runs when typetransact is
                ' set.
                Call m_InitSqlField(l_strSqlColSql, l_strSqlColFact, l_strSelectRemise, p_strField)
                l_strSql.Append(m_GetSqlOp(l_strSqlColSql.ToString, p_strConstraint, 1, l_strFromClause, l_strWhereClause, l_strOrderExt, p_oCmd))
                If l_strSqlColFact.Length Then
                    Call m_GetFactVir(l_strSqlColFact.ToString, p_strConstraint, l_strFromClause, l_strWhereClause, l_strOrderExt, p_hwdXmlFile, p_HashXmlId, "7", p_oCmd)
                End If
            Else
                ' Exit Sub inside Try still runs Finally. The caller's file gets nothing for an
                ' unknown type.
                Exit Sub
            End If
            ' The query runs on the caller's connection through a new command, with the collected
            ' values as positional parameters.
            l_oRs_Imp = m_NewCmd(p_oCmd.ActiveConnection, l_strSql.ToString(), l_arrValues.ToArray()).Execute
            ' An empty result writes no rows element at all, but the colspan and remise parts
            ' below are still written.
            If Not l_oRs_Imp.EOF Then
                p_hwdXmlFile.Write("<rows>")
                ' The header row, id "1", carries the column map built by m_GetExpField, which
                ' ties column positions to XMLIDs.
                p_hwdXmlFile.Write("<row id=" & ControlChars.Quote & "1" & ControlChars.Quote & ">")
                p_hwdXmlFile.Write(p_strXmlId)
                p_hwdXmlFile.Write("</row>")
                While Not l_oRs_Imp.EOF
                    p_hwdXmlFile.Write("<row>")
                    ' The flags reset for each row, so only the first IDTRSVIR and the first
                    ' IDREMISE column of a row are written. This happens, for example, when both
                    ' the chosen fields and a builder select VIR.IDTRSVIR.
                    l_blnAlreadyWriteId = False
                    l_blnRemiseAlreadyWriteId = False
                    For l_intI = 0 To l_oRs_Imp.Fields.Count - 1
                        ' Names are upper-cased here, so the alias case does not matter for these
                        ' two columns. The lookup in the else branch uses the name as returned.
                        If String.Compare(l_oRs_Imp.Fields(l_intI).Name.ToUpper(), "IDTRSVIR") = 0 Then
                            If Not l_blnAlreadyWriteId Then
                                ' These two columns get fixed ids instead of an entry from
                                ' p_HashXmlId.
                                p_hwdXmlFile.Write("<col i=" & ControlChars.Quote & "2" & ControlChars.Quote & "><![CDATA[")
                                ' A database null gives DBNull.Value, whose ToString is empty, so
                                ' null cells come out as empty CDATA.
                                p_hwdXmlFile.Write((l_oRs_Imp.Fields(l_intI).Value).ToString)
                                p_hwdXmlFile.Write("]]></col>")
                                l_blnAlreadyWriteId = True
                            End If
                        ElseIf String.Compare(l_oRs_Imp.Fields(l_intI).Name.ToUpper(), "IDREMISE") = 0 Then
                            If Not l_blnRemiseAlreadyWriteId Then
                                p_hwdXmlFile.Write("<col i=" & ControlChars.Quote & "146" & ControlChars.Quote & "><![CDATA[")
                                p_hwdXmlFile.Write((l_oRs_Imp.Fields(l_intI).Value).ToString)
                                p_hwdXmlFile.Write("]]></col>")
                                l_blnRemiseAlreadyWriteId = True
                            End If
                        Else
                            p_hwdXmlFile.Write("<col i=" & ControlChars.Quote)
                            ' The column name must be a key that m_GetExpField derived, meaning
                            ' the alias after " AS " or the part after the dot. Example:
                            ' "VIR.AMOUNT AS AMT" returns a column named AMT, found under key
                            ' "AMT". A name with no key makes Item return Nothing, so ToString
                            ' throws and error 9007 is raised.
                            p_hwdXmlFile.Write(p_HashXmlId.Item(l_oRs_Imp.Fields(l_intI).Name).ToString)
                            p_hwdXmlFile.Write(ControlChars.Quote & "><![CDATA[")
                            p_hwdXmlFile.Write((l_oRs_Imp.Fields(l_intI).Value).ToString)
                            p_hwdXmlFile.Write("]]></col>")
                        End If
                    Next
                    p_hwdXmlFile.Write("</row>")
                    l_oRs_Imp.MoveNext()
                End While
                p_hwdXmlFile.Write("</rows>")
            End If
            l_oRs_Imp.Close()
            l_oRs_Imp = Nothing

            ' m_intCol comes from m_GetExpField, counting 12 for each XMLID 110, 111 or 112 and 1
            ' for each other plain field. Example: three plain fields and one 110 give 15, and one
            ' invoice column raises the colspan to 16.
            If m_blnHaveColFact Then
                p_hwdXmlFile.Write("<colspan>")
                p_hwdXmlFile.Write((m_intCol + 1).ToString)
                p_hwdXmlFile.Write("</colspan>")
            Else
                p_hwdXmlFile.Write("<colspan>")
                p_hwdXmlFile.Write(m_intCol.ToString)
                p_hwdXmlFile.Write("</colspan>")
            End If
            ' Unlike the test at the top, this one does not exclude TYPETRANS "7".
            If Not p_oValues.Item("typetransact") Is Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("typetransact").ToString().Trim()) Then
                Call m_GetRemiseId(p_strConstraint, p_hwdXmlFile, p_oCmd, p_oValues)
            End If

            Exit Sub

        Catch e As Exception

            ' Nothing and 0 are passed for the command, connection and transaction, so only the
            ' recordset is handed over. The caller's command and connection stay open.
            FreeDbContext(l_oRs_Imp, Nothing, Nothing, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[9007]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[9007]" & e.Message)
            End If

        Finally

            l_strSql = Nothing
            l_strSqlColSql = Nothing
            l_strSqlColFact = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Writes one summary row per remise of the entity's VIR rows whose VIR_TYPE equals TYPETRANS.
    ''' Each row holds the remise id, the amount total and the transfer count, in that order.
    ''' </summary>
    Private Sub m_GetRemiseId(ByVal p_strWhere As String,
                                 ByRef p_hwdXmlFile As StreamWriter,
                                 ByRef p_oCmd As Command,
                                 ByRef p_oValues As REQUESTDATA)

        Dim l_oRs_GetNumRemise As Recordset = Nothing
        Dim l_strSql As StringBuilder = New StringBuilder("", 1024)
        Dim l_intI As Integer

        Try
            ' TYPETRANS is written into the SQL text as the VIR_TYPE value. Entity_Name is the
            ' only bound value. p_strWhere is the same " AND ..." constraint used by the main
            ' query.
            l_strSql.Append(" SELECT DISTINCT(REMISE.IDREMISE), SUM(VIR.AMOUNT), COUNT(VIR.IDTRSVIR) FROM REMISE, VIR WHERE REMISE.IDREMISE = VIR.IDREMISE AND VIR.VIR_TYPE = " & p_oValues.Item("TYPETRANS").ToString & " AND VIR.VPNAME = ?" & p_strWhere & " GROUP BY REMISE.IDREMISE ORDER BY REMISE.IDREMISE ASC")

            l_oRs_GetNumRemise = m_NewCmd(p_oCmd.ActiveConnection, l_strSql.ToString(), Entity_Name).Execute()
            ' The remises element is written even when no row matches. Its cols carry no ids, so
            ' readers rely on their position.
            p_hwdXmlFile.Write("<remises>")
            If Not l_oRs_GetNumRemise.EOF Then
                While Not l_oRs_GetNumRemise.EOF
                    p_hwdXmlFile.Write("<row>")
                    For l_intI = 0 To l_oRs_GetNumRemise.Fields.Count - 1
                        p_hwdXmlFile.Write("<col>")
                        p_hwdXmlFile.Write("<![CDATA[")
                        p_hwdXmlFile.Write((l_oRs_GetNumRemise.Fields(l_intI).Value).ToString)
                        p_hwdXmlFile.Write("]]>")
                        p_hwdXmlFile.Write("</col>")
                    Next
                    p_hwdXmlFile.Write("</row>")
                    l_oRs_GetNumRemise.MoveNext()
                End While
            End If
            p_hwdXmlFile.Write("</remises>")
            l_oRs_GetNumRemise.Close()
            l_oRs_GetNumRemise = Nothing

            l_strSql = Nothing

        Catch e As Exception

            l_strSql = Nothing
            ' The recordset is handed over as in the main method, so the shared command and
            ' connection stay with the caller.
            FreeDbContext(l_oRs_GetNumRemise, Nothing, Nothing, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[9008]" & e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException("[9008]" & e.Message)
            End If

        End Try

    End Sub

End Class
