' Groups pending payment transactions (VIR rows) into remittances by building SQL text and running
' it through an ADODB Command that the caller passes by reference. m_SetTabEnv reads the entity's
' REQ rule from GESTION_REGLE and calls a database-side setTabEnv function, in the dialect chosen
' by Dsn_FiType, to get back a SQL text. m_SetFirstRegroupment takes a subquery text, uses it as
' the derived table TABENV, and selects the distinct profile, bank and entity groups for one
' transfer type and batch. m_MakeSecondLevelGroupmentUnitaryVts runs a sort query and handles each
' returned transaction in turn: m_GetRemiseID creates a remittance for it, the VIR row is set to
' status 6 and linked to that remittance, and m_DisplayListe then writes an XML item to the report
' stream. Every method reports failure through RaiseComException with its own numeric code, and
' the shared WriteStackTrace flag limits the stack trace to the first error raised.
#Region "Imports"

Imports ADODB
Imports SERVEROBRLib
Imports System
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports eb = Sage.Eb.Sync.Data

#End Region

Partial Public Class ImplCONSTITUTE
    Inherits BASE

#Region "Member Variables"

    Private Const ERROR1 As String = "Available execution date for remittance generation is not reached."
    Private Const ERROR2 As String = "This batch have some remittances to validate."

    Private m_iError As Integer = 0

#End Region
#Region "Dll Methods"
    ''' <summary>
    ''' Used by m_DisplayListe to choose between month-first and day-first dates in the report.
    ''' </summary>
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function GetThreadLocale() As Integer
    End Function
#End Region
#Region "Private Methods"

    '-->Method that define the regroupment of each type of remittance content to validate
    Private Sub m_SetFirstRegroupment(ByVal p_strType As String _
                                     , ByRef p_strSql As StringBuilder _
                                     , ByVal p_strSqlEnv As String _
                                     , ByVal p_lngIdBatch As Long)
        ' Appends to the builder the caller supplies and never clears it, so any text already in
        ' it stays in front of this query. p_strType is inserted without quotes and must therefore
        ' be a numeric SQL literal.
        Try
            p_strSql.Append("select distinct VIR.IDPROFIL,VIR.BANKEMET,VIR.VPNAME,PROFIL_PAY.PROFORMNAME from VIR,PROFIL_PAY,(")
            p_strSql.Append(p_strSqlEnv)
            p_strSql.Append(") TABENV where VIR.VPNAME='")
            p_strSql.Append(Replace(Entity_Name, "'", "''"))
            p_strSql.Append("' and VIR.VIR_TYPE= ")
            p_strSql.Append(p_strType)
            ' A batch id of 0 selects transactions not attached to any batch. Any other value
            ' restricts the query to that batch.
            If p_lngIdBatch = 0 Then
                p_strSql.Append(" and VIR.IDBATCH IS NULL ")
            Else
                p_strSql.Append(" and VIR.IDBATCH = ")
                p_strSql.Append(p_lngIdBatch.ToString())
            End If
            ' Joining TABENV on IDTRSVIR keeps only transactions the subquery returned. DISTINCT
            ' then yields one row per profile, bank and entity combination.
            p_strSql.Append(" and VIR.IDPROFIL=PROFIL_PAY.IDPROFIL AND VIR.IDTRSVIR = TABENV.IDTRSVIR")
        Catch ex As Exception
            ' The first failure sets WriteStackTrace and wraps the stack trace in HTML comment
            ' markers. Later failures send only the message, because nothing here resets the flag.
            If Not (WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[11022]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                RaiseComException("[11022]" + ex.Message)
            End If
        End Try
    End Sub

    '---> method generating the temporary environment that represents all the transactions that can take the same way on treatment
    Private Function m_SetTabEnv(ByVal p_strTypeTrans As String _
                                , ByVal p_strSQL As String _
                                , ByRef p_oCmd As Command _
                                , ByVal p_lngIdBatch As Long) As String

        ' Starts as an empty string, so the catch path returns "" if control comes back from
        ' RaiseComException.
        m_SetTabEnv = ""

        Dim strREQ As String = ""
        Dim strSql As New StringBuilder("", 512)
        Dim ADORs As Recordset = Nothing
        Dim strRes As String = ""
        Dim sbWhere As New StringBuilder("", 512)

        Try
            strSql.Append("select REQ from GESTION_REGLE where VPNAME='")
            strSql.Append(Replace(Entity_Name, "'", "''"))
            strSql.Append("'")
            p_oCmd.CommandText = strSql.ToString()
            ' Clears the builder so the same instance can hold the setTabEnv call below.
            strSql.Remove(0, strSql.Length)
            ADORs = p_oCmd.Execute()
            If Not (ADORs.EOF) Then
                ' REQ is converted to an integer and back to text, so it can go into the function
                ' call as an unquoted numeric argument.
                strREQ = CInt(ADORs.Fields("REQ").Value).ToString
            Else
                strREQ = "1"  '--> All sort(including free allocations)
            End If
            ADORs.Close()
            ADORs = Nothing
            ' This clause refers to the CPTE and VIR aliases, which this query does not define. It
            ' only has meaning inside the SQL that the database function builds from it. It keeps
            ' only active accounts that match the transaction's debit account.
            sbWhere.Append(" WHERE")
            sbWhere.Append(" CPTE.COMPTE_ACTIF=1")
            sbWhere.Append(" AND CPTE.COMPTE=VIR.ACCT_FROM ")
            If p_lngIdBatch = 0 Then
                sbWhere.Append(" and VIR.IDBATCH IS NULL ")
            Else
                sbWhere.Append(" and VIR.IDBATCH=")
                sbWhere.Append(p_lngIdBatch.ToString)
            End If

            ' The three branches differ only in syntax. Oracle needs FROM DUAL. Informix calls the
            ' function unqualified. Every other DSN type is handled as SQL Server, with the dbo
            ' schema prefix.
            If Dsn_FiType = 2 Then 'Oracle
                strSql.Append("SELECT setTabEnv(")
                strSql.Append(p_strTypeTrans)
                strSql.Append(",'")
                ' The whole clause is passed as a string literal, so each single quote inside it
                ' is doubled before it goes in.
                strSql.Append(sbWhere.ToString.Replace("'", "''"))
                strSql.Append("',")
                strSql.Append(strREQ)
                strSql.Append(",'")
                strSql.Append(Replace(Entity_Name, "'", "''"))
                ' The last argument passed to the function is always an empty string literal.
                strSql.Append("',''")
                strSql.Append(") AS RES FROM DUAL")
                p_oCmd.CommandText = strSql.ToString
                ADORs = p_oCmd.Execute()
                strRes = ADORs.Fields("RES").Value
                ADORs.Close()
                ADORs = Nothing
            ElseIf Dsn_FiType = 3 Then 'Informix
                strSql.Append("SELECT setTabEnv(")
                strSql.Append(p_strTypeTrans)
                strSql.Append(",'")
                strSql.Append(sbWhere.ToString.Replace("'", "''"))
                strSql.Append("',")
                strSql.Append(strREQ)
                strSql.Append(",'")
                strSql.Append(Replace(Entity_Name, "'", "''"))
                strSql.Append("',''")
                strSql.Append(") AS RES ")
                p_oCmd.CommandText = strSql.ToString
                ADORs = p_oCmd.Execute()
                strRes = ADORs.Fields("RES").Value
                ADORs.Close()
                ADORs = Nothing
            Else
                strSql.Append("SELECT dbo.setTabEnv(")
                strSql.Append(p_strTypeTrans)
                strSql.Append(",'")
                strSql.Append(sbWhere.ToString.Replace("'", "''"))
                strSql.Append("',")
                strSql.Append(strREQ)
                strSql.Append(",'")
                strSql.Append(Replace(Entity_Name, "'", "''"))
                strSql.Append("',''")
                strSql.Append(") AS RES ")
                p_oCmd.CommandText = strSql.ToString
                ADORs = p_oCmd.Execute()
                strRes = ADORs.Fields("RES").Value
                ADORs.Close()
                ADORs = Nothing
            End If
            Return strRes
        Catch ex As Exception
            ' Releases the recordset if it is still open when the error happens.
            FreeDbContext(ADORs, Nothing, Nothing, 0)
            If Not (WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[11012]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                RaiseComException("[11012]" + ex.Message)
            End If
            Return m_SetTabEnv
        Finally
            strSql = Nothing
            sbWhere = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Inserts a REMISE row, finds its generated id and returns it through p_strIDRemise, then
    ''' records the remittance's first status in STATUS_REMISE. The caller must pass p_strTypeVir,
    ''' p_strStatusVir and the optional values as ready-made SQL literals, because all of them are
    ''' inserted unquoted.
    ''' </summary>
    Private Sub m_GetRemiseID(ByRef p_oCmd As Command _
                             , ByRef p_strIDRemise As String _
                             , ByVal p_strTypeVir As String _
                             , ByVal p_strStatusVir As String _
                             , Optional ByVal p_strTypeDebit As String = "" _
                             , Optional ByVal p_strMonoDate As String = "" _
                             , Optional ByVal p_strMonoDevise As String = "")
        Dim sql As New StringBuilder("", 1024)
        Dim dtDateCreat As New Date
        dtDateCreat = Nothing
        Dim oRand As New Random
        Dim strDateCreat, strRand As String
        Dim Ors As Recordset = Nothing
        Dim strLibRemise As New StringBuilder("", 50)

        Try
            dtDateCreat = Date.Now
            strLibRemise.Append("BE")
            ' Maps transfer type codes "1" to "6" to a two-letter prefix after "BE". Any other
            ' code adds no prefix, so the label is then "BE" followed only by the timestamp.
            If String.Compare(p_strTypeVir, "1") = 0 Then
                strLibRemise.Append("TR")
            ElseIf String.Compare(p_strTypeVir, "2") = 0 Then
                strLibRemise.Append("DO")
            ElseIf String.Compare(p_strTypeVir, "3") = 0 Then
                strLibRemise.Append("IN")
            ElseIf String.Compare(p_strTypeVir, "4") = 0 Then
                strLibRemise.Append("CO")
            ElseIf String.Compare(p_strTypeVir, "5") = 0 Then
                strLibRemise.Append("CH")
            ElseIf String.Compare(p_strTypeVir, "6") = 0 Then
                strLibRemise.Append("DD")
            End If
            ' Adds twelve digits in yyMMddHHmmss form. With type "1" the label is "BETR" plus
            ' those digits, 16 characters in all.
            strLibRemise.Append(dtDateCreat.ToString("yyMMddHHmmss"))
            ' Produces an ODBC timestamp escape such as {ts 'yyyy-MM-dd HH:mm:ss'}. The
            ' backslashes make t and s literal characters, and the invariant culture keeps the
            ' separators the same on every locale.
            strDateCreat = dtDateCreat.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            dtDateCreat = Nothing
            ' The insert does not return the new id, so this random number, the creation
            ' timestamp, the entity and the user together act as the key used to find the row
            ' afterwards. If the masked hash is 0, Next(0) returns 0.
            strRand = oRand.Next(oRand.GetHashCode() And Integer.MaxValue).ToString()
            oRand = Nothing
            sql.Append("insert into REMISE (VPNAME,VUNAME,FULLVUNAME,LIB_REMISE,REC_DATE")
            ' The optional columns listed here must appear in the same order as their values
            ' appended further down, or values land in the wrong columns.
            If Not String.IsNullOrEmpty(p_strTypeDebit) Then
                sql.Append(",TYPE_DEBIT")
            End If
            If Not String.IsNullOrEmpty(p_strMonoDate) Then
                sql.Append(",MONODATE")
            End If
            If Not String.IsNullOrEmpty(p_strMonoDevise) Then
                sql.Append(",MONODEVISE")
            End If
            sql.Append(",VIR_TYPE,STATUS,DATE_TIME_CREAT,RANDOM) values ('")
            sql.Append(Replace(Entity_Name, "'", "''"))
            sql.Append("','")
            sql.Append(Replace(User_Name, "'", "''"))
            ' The N prefix makes the full user name a Unicode literal.
            sql.Append("',N'")
            sql.Append(FullUser_Name.Replace("'", "''"))
            sql.Append("','")
            sql.Append(strLibRemise.ToString)
            sql.Append("',")
            sql.Append("{fn now()},")
            If Not String.IsNullOrEmpty(p_strTypeDebit) Then
                sql.Append(p_strTypeDebit)
                sql.Append(",")
            End If
            If Not String.IsNullOrEmpty(p_strMonoDate) Then
                sql.Append(p_strMonoDate)
                sql.Append(",")
            End If
            If Not String.IsNullOrEmpty(p_strMonoDevise) Then
                sql.Append(p_strMonoDevise)
                sql.Append(",")
            End If
            sql.Append(p_strTypeVir)
            sql.Append(",")
            sql.Append(p_strStatusVir)
            sql.Append(",")
            ' The same timestamp text is reused in the lookup below, so both statements compare
            ' exactly the same value.
            sql.Append(strDateCreat)
            sql.Append(",")
            sql.Append(strRand)
            sql.Append(")")
            p_oCmd.CommandText = sql.ToString()
            sql.Remove(0, sql.Length)
            p_oCmd.Execute()
            '-->retrieving generated remittance ID
            sql.Append("Select IDREMISE from REMISE where VPNAME='")
            sql.Append(Replace(Entity_Name, "'", "''"))
            sql.Append("' and VUNAME='")
            sql.Append(Replace(User_Name, "'", "''"))
            sql.Append("' and DATE_TIME_CREAT=")
            sql.Append(strDateCreat)
            sql.Append(" and RANDOM=")
            sql.Append(strRand)
            p_oCmd.CommandText = sql.ToString()
            sql.Remove(0, sql.Length)
            Ors = p_oCmd.Execute
            ' When no row matches, p_strIDRemise keeps whatever value the caller passed in, and
            ' that value is then used in the status insert.
            If Not Ors.EOF Then p_strIDRemise = Ors.Fields("IDREMISE").Value.ToString()
            Ors.Close()
            Ors = Nothing
            '-->writing new status for new remittance
            sql.Append(" INSERT INTO STATUS_REMISE (IDREMISE,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) VALUES  (")
            sql.Append(p_strIDRemise)
            ' The status history always starts at 2, whatever p_strStatusVir was.
            sql.Append(",2,{fn now()},'")
            sql.Append(Replace(User_Name, "'", "''"))
            sql.Append("',N'")
            sql.Append(FullUser_Name.Replace("'", "''"))
            sql.Append("')")
            p_oCmd.CommandText = sql.ToString()
            p_oCmd.Execute()

            strLibRemise = Nothing
            Return
        Catch ex As Exception
            ' Frees the local objects and any open recordset before reporting error 11011.
            strLibRemise = Nothing
            sql = Nothing
            dtDateCreat = Nothing
            oRand = Nothing
            FreeDbContext(Ors, Nothing, Nothing, 0)
            If Not (WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[11011]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                RaiseComException("[11011]" + ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes one XML item per matching VIR row to the report stream. It does nothing when there is
    ''' no stream or Gen_Rpt is false.
    ''' </summary>
    Private Sub m_DisplayListe(ByVal p_strVirType As String _
                                , ByRef p_oCmd As Command _
                                , ByVal p_strRefToAdd As String _
                                , ByRef p_oRptFile As StreamWriter)
        Dim strSQL As New StringBuilder("", 2048)
        Dim oCurr As New currency
        Dim Ors As Recordset = Nothing

        Try
            If (p_oRptFile Is Nothing OrElse Not (Gen_Rpt)) Then Exit Sub

            ' The transfer types vdom, vint, vcom and vts take the name from PAYE. The types chq
            ' and prelev take it from BENEF_NAME.
            If String.Compare(p_strVirType, "vdom") = 0 Or String.Compare(p_strVirType, "vint") = 0 _
            Or String.Compare(p_strVirType, "vcom") = 0 Or String.Compare(p_strVirType, "vts") = 0 Then
                strSQL.Append("select IDTRSVIR,REFERENCE,OP_DATE,AMOUNT,CURRENCY_AMOUNT,ACCT_FROM,PAYE,VIR.IDREMISE from VIR where IDTRSVIR = ")
            ElseIf String.Compare(p_strVirType, "chq") = 0 _
                    OrElse String.Compare(p_strVirType, "prelev") = 0 Then
                strSQL.Append("select IDTRSVIR,REFERENCE,OP_DATE,AMOUNT,CURRENCY_AMOUNT,ACCT_FROM,BENEF_NAME,VIR.IDREMISE from VIR where IDTRSVIR = ")
            End If
            ' The reference is appended unquoted as the IDTRSVIR value, so it must be a single
            ' numeric id. The ORDER BY only has an effect when several rows match.
            strSQL.Append(p_strRefToAdd.ToString)
            If String.Compare(p_strVirType, "vdom") = 0 Or String.Compare(p_strVirType, "vint") = 0 _
            Or String.Compare(p_strVirType, "vcom") = 0 Or String.Compare(p_strVirType, "vts") = 0 Then
                strSQL.Append(" order by OP_DATE,CURRENCY_AMOUNT,AMOUNT,ACCT_FROM,REFERENCE,PAYE")
            ElseIf String.Compare(p_strVirType, "chq") = 0 _
                    OrElse String.Compare(p_strVirType, "prelev") = 0 Then
                strSQL.Append(" order by OP_DATE,CURRENCY_AMOUNT,AMOUNT,ACCT_FROM,REFERENCE,BENEF_NAME")
            End If
            p_oCmd.CommandText = strSQL.ToString
            Ors = p_oCmd.Execute()
            While Not Ors.EOF
                p_oRptFile.Write("<item><id>")
                p_oRptFile.Write(Ors.Fields("IDTRSVIR").Value.ToString)
                p_oRptFile.Write("</id>")

                ' CDATA keeps reference text containing characters such as < or & from breaking
                ' the XML.
                p_oRptFile.Write("<ref><![CDATA[")
                p_oRptFile.Write(Ors.Fields("REFERENCE").Value.ToString)
                p_oRptFile.Write("]]></ref>")

                p_oRptFile.Write("<date>")
                ' An empty OP_DATE leaves the element empty. Otherwise a date of 3 July prints as
                ' 07/03/yyyy under US English and as 03/07/yyyy under any other locale.
                If Not String.IsNullOrEmpty(Ors.Fields("OP_DATE").Value.ToString()) Then
                    If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                        p_oRptFile.Write(CDate(Ors.Fields("OP_DATE").Value.ToString).ToString("MM/dd/yyyy"))
                    Else
                        p_oRptFile.Write(CDate(Ors.Fields("OP_DATE").Value.ToString).ToString("dd/MM/yyyy"))
                    End If
                End If
                p_oRptFile.Write("</date>")

                p_oRptFile.Write("<cur>")
                p_oRptFile.Write(Ors.Fields("CURRENCY_AMOUNT").Value.ToString)
                p_oRptFile.Write("</cur>")

                p_oRptFile.Write("<a>")
                ' The amount is rounded to three decimals before it is formatted for its currency
                ' code, so 12.3456 becomes 12.346.
                p_oRptFile.Write(oCurr.FormatIsoAmount(Ors.Fields("CURRENCY_AMOUNT").Value.ToString, _
                                                             System.Math.Round(AmountToDbl(Ors.Fields("AMOUNT").Value.ToString), 3)))
                p_oRptFile.Write("</a>")

                p_oRptFile.Write("<acc>")
                p_oRptFile.Write(Ors.Fields("ACCT_FROM").Value.ToString.Trim)
                p_oRptFile.Write("</acc>")

                If String.Compare(p_strVirType, "vdom") = 0 Or String.Compare(p_strVirType, "vint") = 0 _
                    Or String.Compare(p_strVirType, "vcom") = 0 Or String.Compare(p_strVirType, "vts") = 0 Then
                    p_oRptFile.Write("<n><![CDATA[")
                    p_oRptFile.Write(Ors.Fields("PAYE").Value.ToString)
                    p_oRptFile.Write("]]></n>")
                ElseIf String.Compare(p_strVirType, "chq") = 0 _
                        OrElse String.Compare(p_strVirType, "prelev") = 0 Then
                    p_oRptFile.Write("<n><![CDATA[")
                    p_oRptFile.Write(Ors.Fields("BENEF_NAME").Value.ToString)
                    p_oRptFile.Write("]]></n>")
                End If

                p_oRptFile.Write("<idrm>")
                p_oRptFile.Write(Ors.Fields("IDREMISE").Value.ToString)
                p_oRptFile.Write("</idrm>")

                p_oRptFile.Write("</item>")
                Ors.MoveNext()
            End While
            ' Closes the recordset on the normal path. The catch block frees it through
            ' FreeDbContext instead.
            Ors.Close()
            Ors = Nothing

            strSQL = Nothing
            oCurr = Nothing
            Return
        Catch ex As Exception
            FreeDbContext(Ors, Nothing, Nothing, 0)
            strSQL = Nothing
            oCurr = Nothing
            If Not (WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[11002]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                RaiseComException("[11002]" + ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Gives every transaction returned by the sort query its own remittance, so each remittance
    ''' holds exactly one transaction. p_iCompteurRemise is passed by reference, so the caller sees
    ''' one increment per remittance created.
    ''' </summary>
    Private Sub m_MakeSecondLevelGroupmentUnitaryVts(ByRef p_oCmd As Command _
                                                    , ByVal p_strSqlSortRemise As String _
                                                    , ByRef p_iCompteurRemise As Integer _
                                                    , ByRef p_oRptFile As StreamWriter)
        Dim Ors As Recordset = Nothing
        Dim strSql As New StringBuilder("", 1024)

        Try
            Dim strIDVir As String
            Dim strIDRemise As String = ""
            '-->get matures payments
            p_oCmd.CommandText = p_strSqlSortRemise
            Ors = p_oCmd.Execute
            While Not Ors.EOF
                strIDVir = Ors.Fields("IDTRSVIR").Value.ToString

                'Get remittance id
                m_GetRemiseID(p_oCmd, strIDRemise, "1", "2") 'VTS

                p_iCompteurRemise += 1

                ' Sets the transaction to status 6 and links it to the new remittance. The WHERE
                ' clause limits the update to this entity's type 1 rows.
                strSql.Append("update VIR set STATUS=6,STATUS_DATE={fn now()},IDREMISE=")
                strSql.Append(strIDRemise)
                strSql.Append(",STATUS_VUNAME='")
                strSql.Append(Replace(User_Name, "'", "''"))
                strSql.Append("',STATUS_FULLVUNAME=N'")
                strSql.Append(FullUser_Name.Replace("'", "''"))
                strSql.Append("' where VPNAME='")
                strSql.Append(Replace(Entity_Name, "'", "''"))
                strSql.Append("' and VIR_TYPE=1 and IDTRSVIR=")
                strSql.Append(strIDVir)
                p_oCmd.CommandText = strSql.ToString()
                strSql.Remove(0, strSql.Length)
                p_oCmd.Execute()

                ' Adds the matching status 6 entry to the STATUS_VIR history for the transaction.
                UpdateTableStatus(p_oCmd, strIDVir, "6", User_Name, FullUser_Name, "", "", "", "", "", "STATUS_VIR", "")
                ' Runs after the update because m_DisplayListe reads VIR.IDREMISE, so the report
                ' item shows the new remittance id.
                m_DisplayListe("vts", p_oCmd, strIDVir, p_oRptFile)

                Ors.MoveNext()
            End While
            Ors.Close()
            Ors = Nothing

            strSql = Nothing
            Return
        Catch ex As Exception
            ' Frees the builder and any open recordset before reporting error 11013.
            strSql = Nothing
            FreeDbContext(Ors, Nothing, Nothing, 0)
            If Not (WriteStackTrace) Then
                WriteStackTrace = True
                RaiseComException("[11013]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                RaiseComException("[11013]" + ex.Message)
            End If
        End Try
    End Sub

#End Region
End Class
