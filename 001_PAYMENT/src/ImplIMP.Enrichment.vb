Imports System
Imports ADODB
Imports System.Collections
Imports System.Text
Imports System.Linq

Partial Public Class ImplIMP
    Inherits BASE

#Region "Structures"

#End Region

#Region "Members"

#End Region

#Region "Constructors"

#End Region

#Region "Destructors"

#End Region

#Region "Implementations"

    ''' <summary>
    ''' Looks up the import template name that best fits the current row of p_objRs for the transfer
    ''' kind named by p_strVirType, and returns it through p_strModelUsed with p_blnFind set to
    ''' True. The query runs on the caller's command, so it uses the caller's connection and open
    ''' transaction. If a required field of the row is empty, the method returns early and nothing
    ''' is found.
    ''' </summary>
    Private Sub m_GetImportModel(ByRef p_oCmd As Command, ByRef p_objRs As Recordset, ByVal p_strVirType As String,
                           ByRef p_strModelUsed As String, ByRef p_blnFind As Boolean)

        Dim l_strSQLQuery As New StringBuilder("", 4096)
        Dim l_objTempRs As Recordset = Nothing
        Dim l_oCmd As ADODB.Command
        Dim l_oCn As ADODB.Connection


        Try
            ' Both outputs are reset first. The caller reuses the same variables for every row, so
            ' an early Exit Sub must not leave the previous row's template name or flag in place.
            p_blnFind = False
            p_strModelUsed = ""
            ' String.Compare without options is case-sensitive, so "VTS" matches none of the six
            ' branches. Each branch maps its key to one VIR_TYPE value: vts 1, vdom 2, vint 3,
            ' vcom 4, chq 5, prelev 6.
            If String.Compare(p_strVirType, "vts") = 0 Then
                'Cas du Virement opéré à Trésorerie
                If String.IsNullOrEmpty(p_objRs.Fields("IDCAT").Value.ToString()) Or
                String.IsNullOrEmpty(p_objRs.Fields("BANKEMET").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("DONORDRE").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("ACCT_FROM").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("PAYE").Value.ToString()) Then
                    ' A NULL column comes back as DBNull, and DBNull.ToString() gives an empty
                    ' string, so a NULL in any of these five columns also ends the lookup with
                    ' p_blnFind False.
                    Exit Sub
                End If
                ' The LEFT OUTER JOIN is later filtered on CAT_TRANS_PAY.IDCAT in the WHERE
                ' clause. Templates with no category link for this entity therefore drop out, just
                ' as with an inner join.
                l_strSQLQuery.Append("select VIR_TEMPLATE.TEMPLATE_NAME from VIR_TEMPLATE " &
                                     "LEFT OUTER JOIN CAT_TRANS_PAY on CAT_TRANS_PAY.TYPETRANS=VIR_TEMPLATE.VIR_TYPE " &
                                     "and CAT_TRANS_PAY.IDCAT=VIR_TEMPLATE.IDCAT and CAT_TRANS_PAY.VPNAME='")
                l_strSQLQuery.Append(Entity_Name)
                l_strSQLQuery.Append("' where VIR_TEMPLATE.VPNAME='")
                l_strSQLQuery.Append(Entity_Name)
                l_strSQLQuery.Append("' AND VIR_TEMPLATE.AS_IMPORT=1 " &
                "AND VIR_TEMPLATE.VIR_TYPE=1 and CAT_TRANS_PAY.IDCAT=")
                ' IDCAT is appended without quotes, so the query compares it as a numeric literal.
                l_strSQLQuery.Append(p_objRs.Fields("IDCAT").Value.ToString())
                ' Each criterion accepts either the row's exact value or a template column that is
                ' '' or NULL. A template that leaves a column blank therefore matches any value of
                ' that column.
                l_strSQLQuery.Append(" and (VIR_TEMPLATE.BANKEMET=N'")
                l_strSQLQuery.Append(p_objRs.Fields("BANKEMET").Value.ToString().Replace("'", "''").ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.BANKEMET=N'' or VIR_TEMPLATE.BANKEMET is null) and (VIR_TEMPLATE.DONORDRE=N'")
                ' DONORDRE, PAYEUR and ACCT_FROM are trimmed before comparison, but BANKEMET and
                ' PAYE are not. Trailing spaces in those two columns stay part of the match.
                l_strSQLQuery.Append(p_objRs.Fields("DONORDRE").Value.ToString().Replace("'", "''").Trim().ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.DONORDRE = N'' or VIR_TEMPLATE.DONORDRE is null)")
                ' When the row has no PAYEUR, DONORDRE is used as the payer value. For example,
                ' DONORDRE 'ACME' with an empty PAYEUR gives the criterion PAYEUR=N'ACME' or
                ' blank.
                If String.IsNullOrEmpty(p_objRs.Fields("PAYEUR").Value.ToString()) Then
                    l_strSQLQuery.Append(" and (VIR_TEMPLATE.PAYEUR=N'")
                    l_strSQLQuery.Append(p_objRs.Fields("DONORDRE").Value.ToString().Replace("'", "''").Trim().ToString())
                    l_strSQLQuery.Append("' or VIR_TEMPLATE.PAYEUR = N'' or VIR_TEMPLATE.PAYEUR is null)")
                Else
                    l_strSQLQuery.Append(" and (VIR_TEMPLATE.PAYEUR=N'")
                    l_strSQLQuery.Append(p_objRs.Fields("PAYEUR").Value.ToString().Replace("'", "''").Trim().ToString())
                    l_strSQLQuery.Append("' or VIR_TEMPLATE.PAYEUR = N'' or VIR_TEMPLATE.PAYEUR is null)")
                End If
                l_strSQLQuery.Append(" and (VIR_TEMPLATE.ACCT_FROM=N'")
                l_strSQLQuery.Append(p_objRs.Fields("ACCT_FROM").Value.ToString().Replace("'", "''").Trim().ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.ACCT_FROM = N'' or VIR_TEMPLATE.ACCT_FROM is null) and (VIR_TEMPLATE.PAYE=N'")
                l_strSQLQuery.Append(p_objRs.Fields("PAYE").Value.ToString().Replace("'", "''").ToString())
                ' Every matching template holds either the row's value or a blank in each column,
                ' and '' and NULL sort below any non-empty string. Descending order therefore puts
                ' the most specific template first, column by column in this priority. Example:
                ' templates T1 (BANKEMET='B1') and T2 (BANKEMET blank) both match a row with B1,
                ' and T1 sorts first.
                l_strSQLQuery.Append("' or VIR_TEMPLATE.PAYE='' or VIR_TEMPLATE.PAYE is null) order by VIR_TEMPLATE.BANKEMET desc, " &
                "VIR_TEMPLATE.DONORDRE desc, VIR_TEMPLATE.PAYEUR desc, VIR_TEMPLATE.ACCT_FROM desc, " &
                "VIR_TEMPLATE.PAYE desc, VIR_TEMPLATE.BENEF_NAME desc")
            ElseIf String.Compare(p_strVirType, "vdom") = 0 Then
                'Cas du Virement domestique
                If String.IsNullOrEmpty(p_objRs.Fields("IDCAT").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("BANKEMET").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("DONORDRE").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("ACCT_FROM").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("PAYE").Value.ToString()) Then
                    Exit Sub
                End If
                l_strSQLQuery.Append("select VIR_TEMPLATE.TEMPLATE_NAME from VIR_TEMPLATE " &
                                     "LEFT OUTER JOIN CAT_TRANS_PAY on CAT_TRANS_PAY.TYPETRANS=VIR_TEMPLATE.VIR_TYPE " &
                                     "and CAT_TRANS_PAY.IDCAT=VIR_TEMPLATE.IDCAT and CAT_TRANS_PAY.VPNAME='")
                l_strSQLQuery.Append(Entity_Name)
                l_strSQLQuery.Append("' where VIR_TEMPLATE.VPNAME='")
                l_strSQLQuery.Append(Entity_Name)
                l_strSQLQuery.Append("' AND VIR_TEMPLATE.AS_IMPORT=1 " &
                "AND VIR_TEMPLATE.VIR_TYPE=2 and CAT_TRANS_PAY.IDCAT=")
                l_strSQLQuery.Append(p_objRs.Fields("IDCAT").Value.ToString())
                l_strSQLQuery.Append(" and (VIR_TEMPLATE.BANKEMET=N'")
                l_strSQLQuery.Append(p_objRs.Fields("BANKEMET").Value.ToString().Replace("'", "''").ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.BANKEMET=N'' or VIR_TEMPLATE.BANKEMET is null) and (VIR_TEMPLATE.DONORDRE='")
                l_strSQLQuery.Append(p_objRs.Fields("DONORDRE").Value.ToString().Replace("'", "''").Trim().ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.DONORDRE = N'' or VIR_TEMPLATE.DONORDRE is null)")
                ' The test is written the other way round from the vts branch, but the effect is
                ' the same: PAYEUR is used when present, otherwise DONORDRE.
                If Not String.IsNullOrEmpty(p_objRs.Fields("PAYEUR").Value.ToString()) Then
                    l_strSQLQuery.Append(" and (VIR_TEMPLATE.PAYEUR=N'")
                    l_strSQLQuery.Append(p_objRs.Fields("PAYEUR").Value.ToString().Replace("'", "''").Trim().ToString())
                    l_strSQLQuery.Append("' or VIR_TEMPLATE.PAYEUR = N'' or VIR_TEMPLATE.PAYEUR is null)")
                Else
                    l_strSQLQuery.Append(" and (VIR_TEMPLATE.PAYEUR=N'")
                    l_strSQLQuery.Append(p_objRs.Fields("DONORDRE").Value.ToString().Replace("'", "''").Trim().ToString())
                    l_strSQLQuery.Append("' or VIR_TEMPLATE.PAYEUR = N'' or VIR_TEMPLATE.PAYEUR is null)")
                End If
                l_strSQLQuery.Append(" and (VIR_TEMPLATE.ACCT_FROM=N'")
                l_strSQLQuery.Append(p_objRs.Fields("ACCT_FROM").Value.ToString().Replace("'", "''").Trim().ToString())
                ' In this branch the DONORDRE and PAYE literals lack the N prefix, unlike the
                ' other branches.
                l_strSQLQuery.Append("' or VIR_TEMPLATE.ACCT_FROM = N'' or VIR_TEMPLATE.ACCT_FROM is null) and (VIR_TEMPLATE.PAYE='")
                l_strSQLQuery.Append(p_objRs.Fields("PAYE").Value.ToString().Replace("'", "''").ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.PAYE='' or VIR_TEMPLATE.PAYE is null) order by VIR_TEMPLATE.BANKEMET desc, " &
                "VIR_TEMPLATE.DONORDRE desc, VIR_TEMPLATE.PAYEUR desc, VIR_TEMPLATE.ACCT_FROM desc, " &
                "VIR_TEMPLATE.PAYE desc, VIR_TEMPLATE.BENEF_NAME desc")
            ElseIf String.Compare(p_strVirType, "vint") = 0 Then
                'Cas du Virement international
                If String.IsNullOrEmpty(p_objRs.Fields("IDCAT").Value.ToString()) Or
                String.IsNullOrEmpty(p_objRs.Fields("BANKEMET").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("DONORDRE").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("ACCT_FROM").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("PAYE").Value.ToString()) Then
                    Exit Sub
                End If
                l_strSQLQuery.Append("select VIR_TEMPLATE.TEMPLATE_NAME from VIR_TEMPLATE " &
                                     "LEFT OUTER JOIN CAT_TRANS_PAY on CAT_TRANS_PAY.TYPETRANS=VIR_TEMPLATE.VIR_TYPE " &
                                     "and CAT_TRANS_PAY.IDCAT=VIR_TEMPLATE.IDCAT and CAT_TRANS_PAY.VPNAME='")
                l_strSQLQuery.Append(Entity_Name)
                l_strSQLQuery.Append("' where VIR_TEMPLATE.VPNAME='")
                l_strSQLQuery.Append(Entity_Name)
                l_strSQLQuery.Append("' AND VIR_TEMPLATE.AS_IMPORT=1 " &
                "AND VIR_TEMPLATE.VIR_TYPE=3 and CAT_TRANS_PAY.IDCAT=")
                l_strSQLQuery.Append(p_objRs.Fields("IDCAT").Value.ToString())
                l_strSQLQuery.Append(" and (VIR_TEMPLATE.BANKEMET=N'")
                l_strSQLQuery.Append(p_objRs.Fields("BANKEMET").Value.ToString().Replace("'", "''").ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.BANKEMET=N'' or VIR_TEMPLATE.BANKEMET is null) and (VIR_TEMPLATE.DONORDRE=N'")
                l_strSQLQuery.Append(p_objRs.Fields("DONORDRE").Value.ToString().Replace("'", "''").Trim().ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.DONORDRE = N'' or VIR_TEMPLATE.DONORDRE is null)")
                If String.IsNullOrEmpty(p_objRs.Fields("PAYEUR").Value.ToString()) Then
                    l_strSQLQuery.Append(" and (VIR_TEMPLATE.PAYEUR=N'")
                    l_strSQLQuery.Append(p_objRs.Fields("DONORDRE").Value.ToString().Replace("'", "''").Trim().ToString())
                    l_strSQLQuery.Append("' or VIR_TEMPLATE.PAYEUR = N'' or VIR_TEMPLATE.PAYEUR is null)")
                Else
                    l_strSQLQuery.Append(" and (VIR_TEMPLATE.PAYEUR=N'")
                    l_strSQLQuery.Append(p_objRs.Fields("PAYEUR").Value.ToString().Replace("'", "''").Trim().ToString())
                    l_strSQLQuery.Append("' or VIR_TEMPLATE.PAYEUR = N'' or VIR_TEMPLATE.PAYEUR is null)")
                End If
                l_strSQLQuery.Append(" and (VIR_TEMPLATE.ACCT_FROM=N'")
                l_strSQLQuery.Append(p_objRs.Fields("ACCT_FROM").Value.ToString().Replace("'", "''").Trim().ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.ACCT_FROM = N'' or VIR_TEMPLATE.ACCT_FROM is null) and (VIR_TEMPLATE.PAYE=N'")
                l_strSQLQuery.Append(p_objRs.Fields("PAYE").Value.ToString().Replace("'", "''").ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.PAYE=N'' or VIR_TEMPLATE.PAYE is null) order by VIR_TEMPLATE.BANKEMET desc, " &
                "VIR_TEMPLATE.DONORDRE desc, VIR_TEMPLATE.PAYEUR desc, VIR_TEMPLATE.ACCT_FROM desc, " &
                "VIR_TEMPLATE.PAYE desc, VIR_TEMPLATE.BENEF_NAME desc")
            ElseIf String.Compare(p_strVirType, "vcom") = 0 Then
                'Cas du Virement commercial
                If String.IsNullOrEmpty(p_objRs.Fields("IDCAT").Value.ToString()) Or
                String.IsNullOrEmpty(p_objRs.Fields("BANKEMET").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("DONORDRE").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("ACCT_FROM").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("PAYE").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("BENEF_NAME").Value.ToString()) Then
                    Exit Sub
                End If
                ' The commercial case also requires BENEF_NAME and filters on it, and it has no
                ' payer criterion at all. The sort order drops PAYEUR to match.
                l_strSQLQuery.Append("select VIR_TEMPLATE.TEMPLATE_NAME from VIR_TEMPLATE " &
                                     "LEFT OUTER JOIN CAT_TRANS_PAY on CAT_TRANS_PAY.TYPETRANS=VIR_TEMPLATE.VIR_TYPE " &
                                     "and CAT_TRANS_PAY.IDCAT=VIR_TEMPLATE.IDCAT and CAT_TRANS_PAY.VPNAME='")
                l_strSQLQuery.Append(Entity_Name)
                l_strSQLQuery.Append("' where VIR_TEMPLATE.VPNAME='")
                l_strSQLQuery.Append(Entity_Name)
                l_strSQLQuery.Append("' AND VIR_TEMPLATE.AS_IMPORT=1 " &
                "AND VIR_TEMPLATE.VIR_TYPE=4 and CAT_TRANS_PAY.IDCAT=")
                l_strSQLQuery.Append(p_objRs.Fields("IDCAT").Value.ToString())
                l_strSQLQuery.Append(" and (VIR_TEMPLATE.BANKEMET=N'")
                l_strSQLQuery.Append(p_objRs.Fields("BANKEMET").Value.ToString().Replace("'", "''").ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.BANKEMET=N'' or VIR_TEMPLATE.BANKEMET is null) and (VIR_TEMPLATE.DONORDRE=N'")
                l_strSQLQuery.Append(p_objRs.Fields("DONORDRE").Value.ToString().Replace("'", "''").Trim().ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.DONORDRE = N'' or VIR_TEMPLATE.DONORDRE is null) and (VIR_TEMPLATE.ACCT_FROM=N'")
                l_strSQLQuery.Append(p_objRs.Fields("ACCT_FROM").Value.ToString().Replace("'", "''").Trim().ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.ACCT_FROM = N'' or VIR_TEMPLATE.ACCT_FROM is null) and (VIR_TEMPLATE.PAYE=N'")
                l_strSQLQuery.Append(p_objRs.Fields("PAYE").Value.ToString().Replace("'", "''").ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.PAYE = N'' or VIR_TEMPLATE.PAYE is null) and (VIR_TEMPLATE.BENEF_NAME=N'")
                l_strSQLQuery.Append(p_objRs.Fields("BENEF_NAME").Value.ToString().Replace("'", "''").ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.BENEF_NAME=N'' or VIR_TEMPLATE.BENEF_NAME is null) order by VIR_TEMPLATE.BANKEMET desc, " &
                "VIR_TEMPLATE.DONORDRE desc, VIR_TEMPLATE.ACCT_FROM desc, " &
                "VIR_TEMPLATE.PAYE desc, VIR_TEMPLATE.BENEF_NAME desc")
            ElseIf String.Compare(p_strVirType, "chq") = 0 Then
                'Cas du Chèque étranger
                If String.IsNullOrEmpty(p_objRs.Fields("IDCAT").Value.ToString()) Or
                String.IsNullOrEmpty(p_objRs.Fields("BANKEMET").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("DONORDRE").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("ACCT_FROM").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("PAYEUR").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("BENEF_NAME").Value.ToString()) Then
                    Exit Sub
                End If
                ' The cheque case requires and matches PAYEUR directly, with no fallback to
                ' DONORDRE, and has no PAYE criterion.
                l_strSQLQuery.Append("select VIR_TEMPLATE.TEMPLATE_NAME from VIR_TEMPLATE " &
                                     "LEFT OUTER JOIN CAT_TRANS_PAY on CAT_TRANS_PAY.TYPETRANS=VIR_TEMPLATE.VIR_TYPE " &
                                     "and CAT_TRANS_PAY.IDCAT=VIR_TEMPLATE.IDCAT and CAT_TRANS_PAY.VPNAME='")
                l_strSQLQuery.Append(Entity_Name)
                l_strSQLQuery.Append("' where VIR_TEMPLATE.VPNAME='")
                l_strSQLQuery.Append(Entity_Name)
                l_strSQLQuery.Append("' AND VIR_TEMPLATE.AS_IMPORT=1 " &
                "AND VIR_TEMPLATE.VIR_TYPE=5 and CAT_TRANS_PAY.IDCAT=")
                l_strSQLQuery.Append(p_objRs.Fields("IDCAT").Value.ToString())
                l_strSQLQuery.Append(" and (VIR_TEMPLATE.BANKEMET=N'")
                l_strSQLQuery.Append(p_objRs.Fields("BANKEMET").Value.ToString().Replace("'", "''").ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.BANKEMET=N'' or VIR_TEMPLATE.BANKEMET is null) and (VIR_TEMPLATE.DONORDRE=N'")
                l_strSQLQuery.Append(p_objRs.Fields("DONORDRE").Value.ToString().Replace("'", "''").Trim().ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.DONORDRE = N'' or VIR_TEMPLATE.DONORDRE is null) and (VIR_TEMPLATE.ACCT_FROM=N'")
                l_strSQLQuery.Append(p_objRs.Fields("ACCT_FROM").Value.ToString().Replace("'", "''").Trim().ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.ACCT_FROM = N'' or VIR_TEMPLATE.ACCT_FROM is null) and (VIR_TEMPLATE.PAYEUR=N'")
                l_strSQLQuery.Append(p_objRs.Fields("PAYEUR").Value.ToString().Replace("'", "''").ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.PAYEUR = N'' or VIR_TEMPLATE.PAYEUR is null) and (VIR_TEMPLATE.BENEF_NAME=N'")
                l_strSQLQuery.Append(p_objRs.Fields("BENEF_NAME").Value.ToString().Replace("'", "''").ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.BENEF_NAME=N'' or VIR_TEMPLATE.BENEF_NAME is null) order by VIR_TEMPLATE.BANKEMET desc, " &
                "VIR_TEMPLATE.DONORDRE desc, VIR_TEMPLATE.ACCT_FROM desc, " &
                "VIR_TEMPLATE.PAYEUR desc, VIR_TEMPLATE.BENEF_NAME desc")

            ElseIf String.Compare(p_strVirType, "prelev") = 0 Then
                'Cas du Prélèvement
                If String.IsNullOrEmpty(p_objRs.Fields("IDCAT").Value.ToString()) Or
                String.IsNullOrEmpty(p_objRs.Fields("BANKEMET").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("PAYE").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("ACCT_FROM").Value.ToString()) Or
                    String.IsNullOrEmpty(p_objRs.Fields("BENEF_NAME").Value.ToString()) Then
                    Exit Sub
                End If
                ' DONORDRE is not among the required fields here but is still a criterion. An
                ' empty DONORDRE builds DONORDRE=N'', so only templates with a blank DONORDRE can
                ' match.
                l_strSQLQuery.Append("select VIR_TEMPLATE.TEMPLATE_NAME from VIR_TEMPLATE " &
                                     "LEFT OUTER JOIN CAT_TRANS_PAY on CAT_TRANS_PAY.TYPETRANS=VIR_TEMPLATE.VIR_TYPE " &
                                     "and CAT_TRANS_PAY.IDCAT=VIR_TEMPLATE.IDCAT and CAT_TRANS_PAY.VPNAME='")
                l_strSQLQuery.Append(Entity_Name)
                l_strSQLQuery.Append("' where VIR_TEMPLATE.VPNAME='")
                l_strSQLQuery.Append(Entity_Name)
                l_strSQLQuery.Append("' AND VIR_TEMPLATE.AS_IMPORT=1 " &
                "AND VIR_TEMPLATE.VIR_TYPE=6 and CAT_TRANS_PAY.IDCAT=")
                l_strSQLQuery.Append(p_objRs.Fields("IDCAT").Value.ToString())
                l_strSQLQuery.Append(" and (VIR_TEMPLATE.BANKEMET=N'")
                l_strSQLQuery.Append(p_objRs.Fields("BANKEMET").Value.ToString().Replace("'", "''").ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.BANKEMET=N'' or VIR_TEMPLATE.BANKEMET is null) and (VIR_TEMPLATE.DONORDRE=N'")
                l_strSQLQuery.Append(p_objRs.Fields("DONORDRE").Value.ToString().Replace("'", "''").Trim().ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.DONORDRE = N'' or VIR_TEMPLATE.DONORDRE is null) and (VIR_TEMPLATE.PAYE=N'")
                l_strSQLQuery.Append(p_objRs.Fields("PAYE").Value.ToString().Replace("'", "''").ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.PAYE = N'' or VIR_TEMPLATE.PAYE is null) and (VIR_TEMPLATE.ACCT_FROM=N'")
                l_strSQLQuery.Append(p_objRs.Fields("ACCT_FROM").Value.ToString().Replace("'", "''").Trim().ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.ACCT_FROM = N'' or VIR_TEMPLATE.ACCT_FROM is null) and (VIR_TEMPLATE.BENEF_NAME=N'")
                l_strSQLQuery.Append(p_objRs.Fields("BENEF_NAME").Value.ToString().Replace("'", "''").ToString())
                l_strSQLQuery.Append("' or VIR_TEMPLATE.BENEF_NAME=N'' or VIR_TEMPLATE.BENEF_NAME is null) order by VIR_TEMPLATE.BANKEMET desc, " &
                "VIR_TEMPLATE.DONORDRE desc, VIR_TEMPLATE.PAYE desc, VIR_TEMPLATE.ACCT_FROM desc, " &
                 "VIR_TEMPLATE.BENEF_NAME desc")
            End If
            ' Only the first row of the result is read below, which given the ORDER BY is the most
            ' specific template.
            p_oCmd.CommandText = l_strSQLQuery.ToString()
            l_objTempRs = p_oCmd.Execute
            If Not l_objTempRs.EOF Then
                ' Fields(0) is the TEMPLATE_NAME column, the only column selected.
                p_strModelUsed = l_objTempRs.Fields(0).Value.ToString()
                p_blnFind = True
            End If
            l_oCmd = Nothing
            l_oCn = Nothing
            ' The local command and connection are Nothing here, so the temporary recordset is the
            ' only object handed to FreeDbContext. The caller's p_oCmd is not passed and remains
            ' usable for the next row.
            FreeDbContext(l_objTempRs, l_oCmd, l_oCn, 0)
            l_strSQLQuery = Nothing
        Catch ex As Exception
            l_strSQLQuery = Nothing
            l_oCmd = Nothing
            l_oCn = Nothing
            FreeDbContext(l_objTempRs, l_oCmd, l_oCn, 0)
            ' WriteStackTrace is a member flag. Only the first error raised through it carries the
            ' stack trace, wrapped in an HTML comment marker; later errors carry only the message.
            ' The [2002] prefix separates this method's failures from the [2000] of
            ' ImplEnrichment.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[2002]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[2002]" & ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fonction d'enrichissement des données du batch généré à partir d'un fichier
    ''' </summary>
    ''' <returns>function renvoi un boolean suivant le succes ou l'echec du batch</returns>
    Public Function ImplEnrichment(ByVal p_strVirType As String, ByVal p_lngIdBatch As Long,
                                   ByVal p_strApplyModelForNocat As String, ByVal p_strModelForNocat As String,
                                   ByVal p_strForceModelValues As String, ByVal p_strApplyModel As String, ByRef p_strRptFileName As String) As Boolean

        ' Flow: build the list of columns to rewrite, optionally open an XML report, then open a
        ' connection and a transaction. Each VIR_TMP row of the batch either gets the fixed model
        ' for uncategorised rows or a detected template applied. Then commit. The function returns
        ' True only when at least one template was detected through m_GetImportModel.
        Dim l_oCn As New ADODB.Connection
        Dim l_oCmd As New ADODB.Command
        Dim l_oRs As ADODB.Recordset = Nothing
        Dim l_objWriteStream As IO.StreamWriter = Nothing
        Dim l_strSQLQuery As New System.Text.StringBuilder("", 2048)
        Dim l_strModelUsed As String = Nothing
        Dim l_blnModelFind As Boolean = False
        Dim l_blnAnyModelFind As Boolean = False
        ' m_SetFieldMod fills this table keyed by VIR_TMP column name for the given transfer kind.
        ' The same table and the column list built from it are later passed to
        ' m_ModifyDataFromModel.
        Dim l_objFieldMapping As New Hashtable
        Dim l_enumFieldMapping As IDictionaryEnumerator = Nothing
        Dim l_lngTransLevel As Integer = 0

        Try

            ' on parcourt l'ensemble des champs de la table VIR_TMP pour ramener l'information sur les champs concernes par le repositionnement
            m_SetFieldMod(l_objFieldMapping, p_strVirType)

            ' The keys are joined into a comma list, e.g. keys AMOUNT and DEVISE give
            ' "AMOUNT,DEVISE". Hashtable enumeration order is not defined, so the column order can
            ' vary between runs.
            l_enumFieldMapping = l_objFieldMapping.GetEnumerator()
            ' Determination de la liste des champs a repositionner
            While l_enumFieldMapping.MoveNext
                If l_strSQLQuery.Length = 0 Then
                    l_strSQLQuery.Append(l_enumFieldMapping.Key.ToString)
                Else
                    l_strSQLQuery.Append(",")
                    l_strSQLQuery.Append(l_enumFieldMapping.Key.ToString)
                End If
            End While

            ' The builder keeps the column list after this loop; it is reused in the SELECT below
            ' and passed to m_ModifyDataFromModel.
            l_enumFieldMapping = Nothing ' on libere le dictionnary enumerator car il n'est plus utile

            If Gen_Rpt Then
                ' The report file goes to the Temp folder and is named after the batch, e.g. batch
                ' 42 gives "...\42mdffield.xml". CreateText overwrites an existing file.
                ' p_strRptFileName is only assigned when Gen_Rpt is set.
                p_strRptFileName = Environment.GetEnvironmentVariable("Temp") & "\" & p_lngIdBatch.ToString() & "mdffield.xml"
                l_objWriteStream = System.IO.File.CreateText(p_strRptFileName)
                l_objWriteStream.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?><root>")
            End If


            ' Creation de la connection
            InitCommand(l_oCmd, True)
            ' A client-side cursor is set before Open, so the recordset read below is fetched to
            ' the client while the same command is reused for other statements inside the loop.
            l_oCn.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' On modifie le niveau d'isolation de la connexion suivant lees datas
            If Dsn_FiType = 1 Then
                ' The isolation level is set before the connection is opened, so it applies to the
                ' transaction begun below.
                l_oCn.IsolationLevel = IsolationLevelEnum.adXactBrowse
            End If

            l_oCn.Open(Dsn_Fi)

            ' initialzie data access options (sqlserver for now..)
            InitConnection(l_oCn)

            l_oCmd.ActiveConnection = l_oCn
            ' BeginTrans returns the nesting level. It is kept so the catch block can pass it to
            ' FreeDbContext; it stays 0 if the failure happens before this line.
            l_lngTransLevel = l_oCn.BeginTrans

            ' The fixed columns are the ones m_GetImportModel reads; the mapped columns follow.
            ' Only rows of the given batch are read.
            l_oCmd.CommandText = "SELECT IDTRSVIR,IDCAT,BANKEMET,DONORDRE,ACCT_FROM,PAYE,PAYEUR,BENEF_NAME," &
                                 l_strSQLQuery.ToString() & " from VIR_TMP WHERE IDBATCH = " & p_lngIdBatch.ToString()
            l_oRs = l_oCmd.Execute

            While Not l_oRs.EOF

                ' An uncategorised row with the option set to "1" is handled only here. It never
                ' reaches the detection branch, so an empty p_strModelForNocat leaves it
                ' untouched. With the option off, such a row falls to the branch below, where
                ' m_GetImportModel returns at once because IDCAT is empty.
                If String.Compare(p_strApplyModelForNocat, "1") = 0 And String.IsNullOrEmpty(l_oRs.Fields("IDCAT").Value.ToString()) Then
                    '******* Cas des transactions non catégorisés
                    If Not String.IsNullOrEmpty(p_strModelForNocat) Then
                        'le parametre est à 1 donc il faut appliquer le modèle envoyé dans le parametre
                        m_ModifyDataFromModel(l_oCmd, p_strVirType, l_oRs, p_strModelForNocat,
                                              p_strForceModelValues, True, l_objWriteStream, l_strSQLQuery, l_objFieldMapping)
                    End If
                ElseIf String.Compare(p_strApplyModel, "1") = 0 Then
                    ' recherche du modèle d'import associe à la transaction si l'option  est activé
                    m_GetImportModel(l_oCmd, l_oRs, p_strVirType, l_strModelUsed, l_blnModelFind)
                    ' Application du modèle associé au resultat de la detection
                    If l_blnModelFind Then
                        ' Only detected templates set this flag. A batch where only the
                        ' uncategorised model was applied returns False.
                        l_blnAnyModelFind = True
                        If Gen_Rpt Then
                            ' Writes one report entry per row that got a detected template, keyed
                            ' by IDTRSVIR, with the template name in CDATA so special characters
                            ' in the name do not break the XML.
                            l_objWriteStream.WriteLine("<modelused id=""{0}""><![CDATA[{1}]]></modelused>", l_oRs.Fields("IDTRSVIR").Value.ToString(), l_strModelUsed)
                        End If
                        m_ModifyDataFromModel(l_oCmd, p_strVirType, l_oRs, l_strModelUsed, p_strForceModelValues, False,
                                              l_objWriteStream, l_strSQLQuery, l_objFieldMapping)
                    End If
                End If
                ' The row is advanced whatever branch ran, including rows where nothing was
                ' applied.
                l_oRs.MoveNext()
            End While

            ' Liberation du resultset
            l_oRs.Close()
            ' The transaction is committed only after every row has been processed, so all changes
            ' made through m_ModifyDataFromModel for the batch are committed together.
            l_oRs = Nothing

            ' Commit de la transaction
            l_oCn.CommitTrans()

            ' The closing root tag is written only on success. On failure the catch block closes
            ' the file without it.
            If Gen_Rpt Then
                l_objWriteStream.WriteLine("</root>")
                l_objWriteStream.Close()
                l_objWriteStream.Dispose()
                l_objWriteStream = Nothing
            End If

            ' Liberation de la commande
            l_oCmd = Nothing
            l_strSQLQuery = Nothing

            ' deconnexion de la base
            l_oCn.Close()
            l_oCn = Nothing

            ' le return est à TRUE quand un modèle est utilisé et trouvé
            ImplEnrichment = l_blnAnyModelFind

        Catch ex As Exception
            ' A partly written report is closed here so the file handle is released.
            If l_objWriteStream IsNot Nothing Then
                l_objWriteStream.Close()
                l_objWriteStream.Dispose()
                l_objWriteStream = Nothing
            End If
            ' The recordset is passed as Nothing. The command, connection and transaction level go
            ' to FreeDbContext; the level is 0 if the error came before BeginTrans.
            FreeDbContext(Nothing, l_oCmd, l_oCn, l_lngTransLevel)
            l_strSQLQuery = Nothing
            l_enumFieldMapping = Nothing

            ' The [2000] prefix marks a failure in this function. An error already raised by
            ' m_GetImportModel arrives here as a new exception and is raised again with this
            ' prefix.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[2000]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[2000]" & ex.Message)
            End If
        End Try

    End Function

#End Region

End Class
