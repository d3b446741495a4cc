' Builds SQL fragments that the export side of ImplEXP assembles into queries for mandates and
' transfers. Results go into caller-owned StringBuilder and ByRef string arguments rather than
' being returned. The mandate filter appends AND-prefixed conditions on status and on creation or
' history dates, and uses Oracle, DB2 or SQL Server date syntax depending on Dsn_FiType. The
' mandate column builder defines the MDTE and MDTEHST aliases that those conditions refer to. The
' transfer builder maps a transaction code to a VIR_TYPE number and chooses either detailed
' columns or columns grouped by remittance. Both builders report failures through
' RaiseComException with a numeric code and share the WriteStackTrace flag, which decides whether
' a stack trace is attached.
Imports System.Xml
Imports System.Runtime.InteropServices
Imports System.Text
Imports ADODB

Imports Sage.Eb.Sync.Data
Imports TRANSCODAGELib
Imports SERVEROBRLib
Imports COMMONPAY
Imports System.Text.RegularExpressions

Partial Public Class ImplEXP
    Inherits BASE

#Region "Private Methods"

#Region "'Getting Constraint'"
    '-> Getting Constraint specific to MDTE Table
    Private Sub m_GetMdteConstraint(ByRef p_strConstraint As StringBuilder, ByRef p_oValues As REQUESTDATA)

        'Getting constraints for criterea MDTES,MDTEDATECREA,MDTEDATES and MDTEAMD
        If p_oValues.Item("MDTES") IsNot Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("MDTES").ToString) Then
            ' Each status is parsed as an integer and written back in invariant form, so only
            ' digits and a sign reach the SQL. For example, "1, 3" becomes "1,3". A blank or
            ' non-numeric entry such as "1,,3" or "A" makes Integer.Parse throw a FormatException
            ' instead of producing a clause.
            Dim strStatuses() As String = p_oValues.Item("MDTES").ToString.Split(","c)
            For i As Integer = 0 To strStatuses.Length - 1
                strStatuses(i) = Integer.Parse(strStatuses(i).Trim(), System.Globalization.NumberStyles.AllowLeadingSign, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Next
            ' Example: MDTES "0, 3" appends " AND MDTE.STATUS in(0,3)". Every fragment in this
            ' method starts with AND, so the caller's builder must already hold a condition for
            ' the result to be valid SQL.
            p_strConstraint.Append(" AND MDTE.STATUS in(")
            p_strConstraint.Append(String.Join(",", strStatuses))
            p_strConstraint.Append(")")
        End If

        ' temp is reused by all three date criteria. Each value is a whole number of days relative
        ' to today: negative means the past |n| days up to today, positive means today up to n
        ' days ahead, and zero means today only, with both bounds inclusive.
        Dim temp As Integer
        ' As with every criterion here, a missing or empty value adds no clause. CType throws if
        ' the value cannot be converted to Integer.
        If p_oValues.Item("MDTEDATECREA") IsNot Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("MDTEDATECREA").ToString) Then
            temp = CType(p_oValues.Item("MDTEDATECREA"), Integer)
            ' Dates are compared at day precision: trunc on Oracle, a cast to DATE on DB2, and the
            ' float floor round-trip otherwise. Example on Oracle with MDTEDATECREA = -7:
            ' trunc(MDTE.DATE_TIME_CREA) <= trunc(SYSDATE) AND trunc(MDTE.DATE_TIME_CREA) >=
            ' trunc(SYSDATE) - 7.
            If Dsn_FiType = DsnFiType.Oracle Then '[EFICS-Ora]
                If temp < 0 Then
                    p_strConstraint.Append(" AND trunc(MDTE.DATE_TIME_CREA) ")
                    p_strConstraint.Append(" <= trunc(SYSDATE)")
                    p_strConstraint.Append(" AND trunc(MDTE.DATE_TIME_CREA) ")
                    p_strConstraint.Append(" >= trunc(SYSDATE) - ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp > 0 Then
                    p_strConstraint.Append(" AND trunc(MDTE.DATE_TIME_CREA) ")
                    p_strConstraint.Append(" >= trunc(SYSDATE)")
                    p_strConstraint.Append(" AND trunc(MDTE.DATE_TIME_CREA) ")
                    p_strConstraint.Append(" <= trunc(SYSDATE) + ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp = 0 Then
                    p_strConstraint.Append(" AND trunc(MDTE.DATE_TIME_CREA) ")
                    p_strConstraint.Append(" = trunc(SYSDATE)")
                End If
            ElseIf Dsn_FiType = DsnFiType.DB2 Then
                If temp < 0 Then
                    p_strConstraint.Append(" AND cast(MDTE.DATE_TIME_CREA AS DATE) ")
                    p_strConstraint.Append(" <= CURRENT_DATE")
                    p_strConstraint.Append(" AND cast(MDTE.DATE_TIME_CREA AS DATE) ")
                    p_strConstraint.Append(" >= CURRENT_DATE - ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp > 0 Then
                    p_strConstraint.Append(" AND cast(MDTE.DATE_TIME_CREA AS DATE) ")
                    p_strConstraint.Append(" >= CURRENT_DATE")
                    p_strConstraint.Append(" AND cast(MDTE.DATE_TIME_CREA AS DATE) ")
                    p_strConstraint.Append(" <= CURRENT_DATE + ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp = 0 Then
                    p_strConstraint.Append(" AND cast(MDTE.DATE_TIME_CREA AS DATE) ")
                    p_strConstraint.Append(" = CURRENT_DATE")
                End If
            Else
                ' Any data source type other than Oracle or DB2 gets SQL Server syntax. Casting a
                ' datetime to float and flooring it keeps only the whole-day part, so the time of
                ' day is ignored on both sides of each comparison.
                If temp < 0 Then
                    p_strConstraint.Append(" AND CAST(FLOOR(CAST(MDTE.DATE_TIME_CREA AS float)) AS datetime) ")
                    p_strConstraint.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                    p_strConstraint.Append(" AND CAST(FLOOR(CAST(MDTE.DATE_TIME_CREA AS float)) AS datetime) ")
                    p_strConstraint.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) - ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp > 0 Then
                    p_strConstraint.Append(" AND CAST(FLOOR(CAST(MDTE.DATE_TIME_CREA AS float)) AS datetime) ")
                    p_strConstraint.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                    p_strConstraint.Append(" AND CAST(FLOOR(CAST(MDTE.DATE_TIME_CREA AS float)) AS datetime) ")
                    p_strConstraint.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) + ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp = 0 Then
                    p_strConstraint.Append(" AND CAST(FLOOR(CAST(MDTE.DATE_TIME_CREA AS float)) AS datetime) ")
                    p_strConstraint.Append(" = CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                End If
            End If
        End If

        ' MDTEDATES filters on the date of a history row rather than the mandate itself. The
        ' EXISTS subquery looks for a history entry of the same mandate, in the mandate's current
        ' status, with an action other than 20, created inside the day window.
        If p_oValues.Item("MDTEDATES") IsNot Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("MDTEDATES").ToString) Then
            temp = CType(p_oValues.Item("MDTEDATES"), Integer)
            p_strConstraint.Append(" AND EXISTS ( SELECT MDTEHST.IDMANDATHST FROM ")
            ' FORMAT chooses the history table: MDTEXU and MDTEL1000 use MDTMASTERHST, whose
            ' action column is ID_ACTION, and every other format uses MANDATHST, whose action
            ' column is IDACTION. FORMAT is read with ToString, so it is expected to be present
            ' whenever MDTEDATES is set.
            If (String.Compare(p_oValues.Item("FORMAT").ToString(), "MDTEXU") = 0 OrElse String.Compare(p_oValues.Item("FORMAT").ToString(), "MDTEL1000") = 0) Then
                p_strConstraint.Append("MDTMASTERHST MDTEHST WHERE MDTEHST.ID_ACTION <> 20 AND MDTEHST.IDMANDAT = MDTE.IDMANDAT AND MDTEHST.STATUS = MDTE.STATUS ")
            Else
                p_strConstraint.Append("MANDATHST MDTEHST WHERE MDTEHST.IDACTION <> 20 AND MDTEHST.IDMANDAT = MDTE.IDMANDAT AND MDTEHST.STATUS = MDTE.STATUS ")
            End If

            ' The window conditions below repeat the three dialect forms of the creation-date
            ' filter. Here they apply to the MDTEHST alias declared inside this subquery.
            If Dsn_FiType = DsnFiType.Oracle Then '[EFICS-Ora]
                If temp < 0 Then
                    p_strConstraint.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                    p_strConstraint.Append(" <= trunc(SYSDATE)")
                    p_strConstraint.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                    p_strConstraint.Append(" >= trunc(SYSDATE) - ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp > 0 Then
                    p_strConstraint.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                    p_strConstraint.Append(" >= trunc(SYSDATE)")
                    p_strConstraint.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                    p_strConstraint.Append(" <= trunc(SYSDATE) + ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp = 0 Then
                    p_strConstraint.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                    p_strConstraint.Append(" = trunc(SYSDATE)")
                End If
            ElseIf Dsn_FiType = DsnFiType.DB2 Then
                If temp < 0 Then
                    p_strConstraint.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                    p_strConstraint.Append(" <= CURRENT_DATE")
                    p_strConstraint.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                    p_strConstraint.Append(" >= CURRENT_DATE - ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp > 0 Then
                    p_strConstraint.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                    p_strConstraint.Append(" >= CURRENT_DATE")
                    p_strConstraint.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                    p_strConstraint.Append(" <= CURRENT_DATE + ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp = 0 Then
                    p_strConstraint.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                    p_strConstraint.Append(" = CURRENT_DATE")
                End If
            Else
                If temp < 0 Then
                    p_strConstraint.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                    p_strConstraint.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                    p_strConstraint.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                    p_strConstraint.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) - ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp > 0 Then
                    p_strConstraint.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                    p_strConstraint.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                    p_strConstraint.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                    p_strConstraint.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) + ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp = 0 Then
                    p_strConstraint.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                    p_strConstraint.Append(" = CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                End If
            End If
            ' Closes the EXISTS opened above. It is appended after every dialect branch so the
            ' parentheses balance whatever the date value is.
            p_strConstraint.Append(")")
        End If

        ' Unlike MDTEDATES, MDTEAMD places its window directly on MDTEHST.DATE_TIME_CREA in the
        ' outer query. The outer FROM must therefore define an MDTEHST alias with that column, as
        ' the XML-format join in m_GetSqlElmntForMdteExternFile does. Because that join is a LEFT
        ' OUTER JOIN, mandates with no matching history row carry NULL dates and fail these
        ' comparisons.
        If p_oValues.Item("MDTEAMD") IsNot Nothing AndAlso Not String.IsNullOrEmpty(p_oValues.Item("MDTEAMD").ToString) Then
            temp = CType(p_oValues.Item("MDTEAMD"), Integer)
            If Dsn_FiType = DsnFiType.Oracle Then '[EFICS-Ora]
                If temp < 0 Then
                    p_strConstraint.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                    p_strConstraint.Append(" <= trunc(SYSDATE)")
                    p_strConstraint.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                    p_strConstraint.Append(" >= trunc(SYSDATE) - ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp > 0 Then
                    p_strConstraint.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                    p_strConstraint.Append(" >= trunc(SYSDATE)")
                    p_strConstraint.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                    p_strConstraint.Append(" <= trunc(SYSDATE) + ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp = 0 Then
                    p_strConstraint.Append(" AND trunc(MDTEHST.DATE_TIME_CREA) ")
                    p_strConstraint.Append(" = trunc(SYSDATE)")
                End If
            ElseIf Dsn_FiType = DsnFiType.DB2 Then
                If temp < 0 Then
                    p_strConstraint.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                    p_strConstraint.Append(" <= CURRENT_DATE")
                    p_strConstraint.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                    p_strConstraint.Append(" >= CURRENT_DATE - ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp > 0 Then
                    p_strConstraint.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                    p_strConstraint.Append(" >= CURRENT_DATE")
                    p_strConstraint.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                    p_strConstraint.Append(" <= CURRENT_DATE + ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp = 0 Then
                    p_strConstraint.Append(" AND cast(MDTEHST.DATE_TIME_CREA AS DATE) ")
                    p_strConstraint.Append(" = CURRENT_DATE")
                End If
            Else
                If temp < 0 Then
                    p_strConstraint.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                    p_strConstraint.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                    p_strConstraint.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                    p_strConstraint.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) - ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp > 0 Then
                    p_strConstraint.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                    p_strConstraint.Append(" >= CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                    p_strConstraint.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                    p_strConstraint.Append(" <= CAST(FLOOR(CAST( getdate() AS float)) AS datetime) + ")
                    p_strConstraint.Append(Math.Abs(temp))
                ElseIf temp = 0 Then
                    p_strConstraint.Append(" AND CAST(FLOOR(CAST(MDTEHST.DATE_TIME_CREA AS float)) AS datetime) ")
                    p_strConstraint.Append(" = CAST(FLOOR(CAST( getdate() AS float)) AS datetime)")
                End If
            End If
        End If
    End Sub
#End Region

#Region "'Getting Sql columns'"
    ''' <summary>
    ''' The account part of a beneficiary's IBAN: for the countries listed the BIC's bank code goes
    ''' before the RIB.
    ''' </summary>
    Private Function m_IbanRib() As String
        ' The length function is len on SQL Server and length on the other sources. Example for a
        ' beneficiary in NL: if BENEF_BIC_CODE1 has at least four characters, its first four
        ' precede BENEF_RIB; otherwise the first four of BENEF_BIC_CODE are used. For a country
        ' outside the list, BENEF_RIB is returned unchanged. The ODBC {fn ...} escapes let the
        ' driver translate LEFT and concat for each database.
        Return "CASE WHEN BENEF.BENEF_BANK_COUNTRY in ('BG','GI','IE','NL','RO','GB','MT','LV') THEN CASE WHEN " & If(Dsn_FiType = DsnFiType.SqlServer, "len", "length") & "(BENEF.BENEF_BIC_CODE1) >= 4 THEN {fn concat({fn LEFT(BENEF.BENEF_BIC_CODE1,4)},BENEF.BENEF_RIB)} ELSE {fn concat({fn LEFT(BENEF.BENEF_BIC_CODE,4)},BENEF.BENEF_RIB)} END ELSE BENEF.BENEF_RIB END"
    End Function

    ''' <summary>
    ''' Fills the column list, FROM clause and WHERE clause for a mandate export. Format "4" or "5"
    ''' (XML) and the table type together pick the branch: MTECMANDATS reads MDTMASTER and MANDAT
    ''' reads MANDAT. Columns are appended to p_strField, while p_strTab and p_strWhere are
    ''' overwritten. Each branch joins the mandate as MDTE to BENEF and left-joins its latest
    ''' qualifying history row as MDTEHST.
    ''' </summary>
    Private Sub m_GetSqlElmntForMdteExternFile(ByRef p_strField As StringBuilder, ByVal p_strMdteFormat As String, ByVal p_strMdteType As String, ByRef p_strTab As String, ByRef p_strWhere As String)

        Dim l_strIbanRib As String = m_IbanRib()

        Try
            If String.Compare(p_strMdteFormat, "4") = 0 Then
                If String.Compare(p_strMdteType, "MTECMANDATS") = 0 Then
                    p_strField.Append("MDTE.REFERENCE,MDTE.DATE_SIGN,MDTE.PAYEUR,MDTE.PAYE,MDTE.RECURRENCE,{fn concat ({fn concat (BENEF.BENEF_BANK_COUNTRY,")
                    ' SQL Server requires a schema prefix when calling a scalar user-defined
                    ' function, so dbo. is added only for that source.
                    p_strField.Append(If(Dsn_FiType = DsnFiType.SqlServer, "dbo.", ""))

                    ' PAYEUR_IBANACCT concatenates the country code, then the check key
                    ' CALCULCLEIBAN computes from the country and the account part, then the
                    ' account part itself.
                    p_strField.Append("CALCULCLEIBAN(BENEF.BENEF_BANK_COUNTRY," & l_strIbanRib & "))}," & l_strIbanRib & ")} AS ")
                    ' MDTETYPE is 1 when the left join found a history row and 0 otherwise. REFHST
                    ' and ICSHST then read that row's reference and its ICS identifier, built from
                    ' country, key, code and creditor id.
                    p_strField.Append("PAYEUR_IBANACCT,ICS.COUNTRY,ICS.KEYCTRL,ICS.CODE,ICS.IDCREAN,CASE WHEN MDTEHST.IDMANDATHST IS NULL THEN 0 ELSE 1 END AS MDTETYPE,")
                    p_strField.Append("(SELECT MDTMASTERHST.REFERENCE FROM MDTMASTERHST WHERE MDTMASTERHST.IDMANDATHST = MDTEHST.IDMANDATHST) AS REFHST,")
                    p_strField.Append("(SELECT {fn concat({fn concat({fn concat(ICS.COUNTRY,ICS.KEYCTRL)},ICS.CODE)},ICS.IDCREAN)} FROM ICS,MDTMASTERHST WHERE ICS.IDICS = MDTMASTERHST.IDICS AND MDTMASTERHST.IDMANDATHST = MDTEHST.IDMANDATHST) AS ICSHST,")
                    p_strField.Append("MDTE.IDMANDAT")

                    p_strTab = "ICS,BENEF,MDTMASTER MDTE "
                    p_strTab &= "LEFT OUTER JOIN "
                    ' The derived table keeps, per mandate, the highest IDMANDATHST among history
                    ' rows with action 1, 2, 15 or 16 and status 0 or 3. At most one history row
                    ' therefore joins to each mandate.
                    p_strTab &= "(SELECT MAX(MDTMASTERHST.IDMANDATHST) AS IDMANDATHST,IDMANDAT FROM MDTMASTERHST WHERE MDTMASTERHST.ID_ACTION IN (1,2,15,16) AND MDTMASTERHST.STATUS IN (0,3) GROUP BY IDMANDAT) MDTEHST ON MDTEHST.IDMANDAT = MDTE.IDMANDAT  "
                    ' Single quotes in Entity_Name are doubled so the name stays one SQL literal;
                    ' for example, A'B becomes 'A''B'. The condition restricts rows to the current
                    ' entity and pairs each mandate with the beneficiary of the same payer name
                    ' and entity.
                    p_strWhere = "MDTE.IDICS = ICS.IDICS AND MDTE.PAYEUR = BENEF.BENEF_NAME AND MDTE.VPNAME = BENEF.VPNAME AND MDTE.VPNAME = '" & Replace(Me.Entity_Name, "'", "''") & "'"
                ElseIf String.Compare(p_strMdteType, "MANDAT") = 0 Then
                    p_strField.Append("MDTE.REFERENCE,MDTE.DATE_SIGN,MDTE.PAYEUR,MDTE.PAYE,MDTE.RECURRENCE,{fn concat ({fn concat (BENEF.BENEF_BANK_COUNTRY,")
                    p_strField.Append(If(Dsn_FiType = DsnFiType.SqlServer, "dbo.", ""))
                    p_strField.Append("CALCULCLEIBAN(BENEF.BENEF_BANK_COUNTRY," & l_strIbanRib & "))}," & l_strIbanRib & ")} AS ")
                    ' MANDAT rows hold the ICS as one string, so it is split with 1-based
                    ' substrings: characters 1-2 are the country, 3-4 the key, 5-7 the code, and
                    ' from 8 up to 28 characters the creditor id. For example, FR12ZZZ123456 gives
                    ' FR, 12, ZZZ and 123456.
                    p_strField.Append("PAYEUR_IBANACCT,{fn substring(MDTE.IDCREAN,1,2)} AS COUNTRY,{fn substring(MDTE.IDCREAN,3,2)} AS KEYCTRL,")
                    p_strField.Append("{fn substring(MDTE.IDCREAN,5,3)} AS CODE,{fn substring(MDTE.IDCREAN,8,28)} AS IDCREAN,")
                    p_strField.Append("CASE WHEN MDTEHST.IDMANDATHST IS NULL THEN 0 ELSE 1 END AS MDTETYPE,")
                    p_strField.Append("(SELECT MANDATHST.REFERENCE FROM MANDATHST WHERE MANDATHST.IDMANDATHST = MDTEHST.IDMANDATHST) AS REFHST,")
                    p_strField.Append("(SELECT MANDATHST.IDCREAN FROM MANDATHST WHERE MANDATHST.IDMANDATHST = MDTEHST.IDMANDATHST) AS ICSHST,")
                    p_strField.Append("MDTE.IDMANDAT")

                    p_strTab = "BENEF,MANDAT MDTE "
                    p_strTab &= "LEFT OUTER JOIN "
                    ' Uses the same latest-history selection as the MDTMASTER branch, except that
                    ' MANDATHST counts only actions 1 and 2.
                    p_strTab &= "(SELECT MAX(MANDATHST.IDMANDATHST) AS IDMANDATHST,IDMANDAT FROM MANDATHST WHERE MANDATHST.IDACTION IN (1,2) AND MANDATHST.STATUS IN (0,3) GROUP BY IDMANDAT) MDTEHST ON MDTEHST.IDMANDAT = MDTE.IDMANDAT  "
                    p_strWhere = "MDTE.PAYEUR = BENEF.BENEF_NAME AND MDTE.VPNAME = BENEF.VPNAME AND MDTE.VPNAME = '" & Replace(Me.Entity_Name, "'", "''") & "'"
                Else
                    RaiseComException("Unknown Type")
                End If
            ElseIf String.Compare(p_strMdteFormat, "5") = 0 Then 'FORMAT XML
                If String.Compare(p_strMdteType, "MTECMANDATS") = 0 Then
                    p_strField.Append("MDTE.REFERENCE,MDTE.CNT_NUM_ID,MDTE.DATE_SIGN,MDTE.DATE_SIGN_WHERE,MDTE.PAYEUR,MDTE.PAYE,MDTE.STATUS,MDTE.RECURRENCE,MDTE.CNT_DESC,{fn concat ({fn concat (BENEF.BENEF_BANK_COUNTRY,")
                    p_strField.Append(If(Dsn_FiType = DsnFiType.SqlServer, "dbo.", ""))
                    p_strField.Append("CALCULCLEIBAN(BENEF.BENEF_BANK_COUNTRY," & l_strIbanRib & "))}," & l_strIbanRib & ")} AS PAYEUR_IBANACCT,BENEF.DEVISE_ACCT,MDTEHST.REFERENCE AS REFHST")

                    p_strTab = "BENEF,MDTMASTER MDTE "
                    ' For the XML format the join returns the whole latest history row, not just
                    ' its id. TAB picks the maximum IDMANDATHST per mandate, and the outer select
                    ' fetches that row, so columns such as REFERENCE and DATE_TIME_CREA are
                    ' reachable through MDTEHST.
                    p_strTab &= "LEFT OUTER JOIN (SELECT MDTMASTERHST.* FROM MDTMASTERHST,(SELECT MAX(MDTMASTERHST.IDMANDATHST) AS IDMANDATHST,IDMANDAT FROM MDTMASTERHST WHERE MDTMASTERHST.ID_ACTION IN (1,2,15,16) AND MDTMASTERHST.STATUS IN (0,3) GROUP BY IDMANDAT) TAB "
                    p_strTab &= "WHERE MDTMASTERHST.IDMANDATHST = TAB.IDMANDATHST) MDTEHST ON MDTEHST.IDMANDAT = MDTE.IDMANDAT "
                    p_strWhere = "MDTE.PAYEUR = BENEF.BENEF_NAME AND MDTE.VPNAME = BENEF.VPNAME AND MDTE.VPNAME = '" & Replace(Me.Entity_Name, "'", "''") & "'"
                ElseIf String.Compare(p_strMdteType, "MANDAT") = 0 Then
                    ' The MANDAT query returns empty strings under CNT_NUM_ID, DATE_SIGN_WHERE and
                    ' CNT_DESC, so both types yield the same column names in the same order.
                    p_strField.Append("MDTE.REFERENCE,'' AS CNT_NUM_ID,MDTE.DATE_SIGN,'' AS DATE_SIGN_WHERE,MDTE.PAYEUR,MDTE.PAYE,MDTE.STATUS,MDTE.RECURRENCE,'' AS CNT_DESC,{fn concat ({fn concat (BENEF.BENEF_BANK_COUNTRY,")
                    p_strField.Append(If(Dsn_FiType = DsnFiType.SqlServer, "dbo.", ""))
                    p_strField.Append("CALCULCLEIBAN(BENEF.BENEF_BANK_COUNTRY," & l_strIbanRib & "))}," & l_strIbanRib & ")} AS PAYEUR_IBANACCT,BENEF.DEVISE_ACCT,MDTEHST.REFERENCE AS REFHST")

                    p_strTab = "BENEF,MANDAT MDTE "
                    p_strTab &= "LEFT OUTER JOIN (SELECT MANDATHST.* FROM MANDATHST,(SELECT MAX(MANDATHST.IDMANDATHST) AS IDMANDATHST,IDMANDAT FROM MANDATHST WHERE MANDATHST.IDACTION IN (1,2) AND MANDATHST.STATUS IN (0,3) GROUP BY IDMANDAT) TAB "
                    p_strTab &= "WHERE MANDATHST.IDMANDATHST = TAB.IDMANDATHST) MDTEHST ON MDTEHST.IDMANDAT = MDTE.IDMANDAT "
                    p_strWhere = "MDTE.PAYEUR = BENEF.BENEF_NAME AND MDTE.VPNAME = BENEF.VPNAME AND MDTE.VPNAME = '" & Replace(Me.Entity_Name, "'", "''") & "'"
                Else
                    RaiseComException("Unknown Type")
                End If
            Else
                RaiseComException("Unknown Format")
            End If
        Catch ex As Exception
            ' When WriteStackTrace is False, the error carries its stack trace inside an XML
            ' comment and the flag is set to True. Later errors carry only code [9018] and the
            ' message. The flag is the same one the [9017] handler below reads and sets.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[9018]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[9018]" & ex.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Fills columns, tables, GROUP BY and WHERE for a transfer export from a transaction code, and
    ''' returns the matching VIR_TYPE as a string. Plain codes list individual VIR rows. R-prefixed
    ''' codes list one row per remittance with summed amounts.
    ''' </summary>
    Private Function m_GetSqlElmntForXuFile(ByRef p_strField As StringBuilder, ByVal p_strTypeTrans As String, ByRef p_strTab As String, ByRef p_strGroupBy As String, ByRef p_strWhere As String) As String

        ' Each plain code and its R-prefixed counterpart share one VIR_TYPE number; for example,
        ' VDOM and RVDOM both map to 2.
        Dim htTypeTransToVirtype As New Hashtable(12)
        Dim strVirType As String = ""

        Try
            'Initialization des type de transaction selon la Table VIR.VIR_TYPE
            htTypeTransToVirtype.Add("VTS", "1")
            htTypeTransToVirtype.Add("RVTS", "1")

            htTypeTransToVirtype.Add("VDOM", "2")
            htTypeTransToVirtype.Add("RVDOM", "2")

            htTypeTransToVirtype.Add("VINT", "3")
            htTypeTransToVirtype.Add("RVINT", "3")

            htTypeTransToVirtype.Add("VCOM", "4")
            htTypeTransToVirtype.Add("RVCOM", "4")

            htTypeTransToVirtype.Add("CHK", "5")
            htTypeTransToVirtype.Add("RCHK", "5")

            htTypeTransToVirtype.Add("PREL", "6")
            htTypeTransToVirtype.Add("RPREL", "6")

            If (String.Compare(p_strTypeTrans, "VTS") = 0 OrElse String.Compare(p_strTypeTrans, "VDOM") = 0 OrElse String.Compare(p_strTypeTrans, "VINT") = 0 _
                OrElse String.Compare(p_strTypeTrans, "VCOM") = 0 OrElse String.Compare(p_strTypeTrans, "CHK") = 0 OrElse String.Compare(p_strTypeTrans, "PREL") = 0) Then

                ' Detail columns carry each transfer's id and reference. The WHERE clause joins
                ' the debit account to CPTE and fixes VIR_TYPE to the mapped number; for example,
                ' VTS gives VIR.VIR_TYPE=1.
                p_strField.Append("VIR.ACCT_FROM,VIR.IDCAT,VIR.AMOUNT,VIR.CURRENCY_AMOUNT,VIR.OP_DATE,VIR.IDTRSVIR,VIR.REFERENCE")
                p_strTab = "VIR,CPTE,CAT_TRANS_PAY"
                ' Set to empty so a detail query has no GROUP BY clause.
                p_strGroupBy = ""
                p_strWhere = "VIR.VIR_TYPE=" & htTypeTransToVirtype(p_strTypeTrans).ToString & " AND VIR.ACCT_FROM=CPTE.COMPTE"

            ElseIf (String.Compare(p_strTypeTrans, "RVTS") = 0 OrElse String.Compare(p_strTypeTrans, "RVDOM") = 0 OrElse String.Compare(p_strTypeTrans, "RVINT") = 0 _
                OrElse String.Compare(p_strTypeTrans, "RVCOM") = 0 OrElse String.Compare(p_strTypeTrans, "RCHK") = 0 OrElse String.Compare(p_strTypeTrans, "RPREL") = 0) Then

                ' Every non-aggregated column in this list is repeated in the GROUP BY below, as
                ' SQL requires, so a column added here must be added there too. Example: RPREL
                ' gives VIR_TYPE =6 and one row per profile, account, category, currency, date and
                ' remittance, with SUM(VIR.AMOUNT) as AMOUNT.
                p_strField.Append("VIR.IDPROFIL,VIR.ACCT_FROM,VIR.IDCAT,VIR.CURRENCY_AMOUNT,VIR.OP_DATE,REMISE.IDREMISE,REMISE.LIB_REMISE,SUM(VIR.AMOUNT) As AMOUNT")
                p_strTab = "VIR,CPTE,CAT_TRANS_PAY,REMISE"
                p_strGroupBy = " GROUP BY VIR.IDPROFIL,VIR.ACCT_FROM,VIR.IDCAT,VIR.CURRENCY_AMOUNT,VIR.OP_DATE,REMISE.IDREMISE,REMISE.LIB_REMISE"
                p_strWhere = "VIR.IDREMISE = REMISE.IDREMISE AND VIR.VIR_TYPE =" & htTypeTransToVirtype(p_strTypeTrans).ToString & " AND VIR.ACCT_FROM=CPTE.COMPTE"

            Else
                RaiseComException("Transaction Type Unknown")
            End If
            ' The return value is read again from the table, so for RCHK the caller receives "5".
            strVirType = htTypeTransToVirtype(p_strTypeTrans).ToString
        Catch ex As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                ' Uses the same first-error stack trace rule as the mandate builder, with code
                ' [9017].
                RaiseComException("[9017]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[9017]" & ex.Message)
            End If
        Finally
            htTypeTransToVirtype = Nothing
        End Try

        Return strVirType
    End Function
#End Region

#End Region

End Class
