' Records status changes for payment items in the database and writes XML report fragments for
' successful and rejected items. m_UpdateStatus builds SQL text for a caller-supplied ADODB
' Command, and two small converters re-render integers and dates in invariant form before they are
' put into that text. Depending on the item dates and on rule tables, it may also add a second
' status row or an automatic status change. The three report writers emit item elements into
' caller-owned StreamWriters, alternate a row class by row index and format amounts through a COM
' currency object. The four larger methods report failure through RaiseComException with a numeric
' prefix, and the shared WriteStackTrace flag means that once one error has carried its stack
' trace, later errors omit it.
Imports System.Math
Imports System.IO
Imports System.Xml
Imports System.Text
Imports ADODB
Imports COMMONPAY
Imports TranscodageLib
Imports VB = Microsoft.VisualBasic
Imports System.Collections
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports Sage.Eb.Sync.Data

Partial Public Class ImplIMP
    Inherits BASE

#Region "Write status_vir"
    ''' <summary>
    ''' Parses the text as a 64-bit integer and renders it again in invariant culture, so only a
    ''' plain number reaches the SQL text. NumberStyles.Integer accepts surrounding whitespace and a
    ''' leading sign: " 42 " becomes "42" and "+7" becomes "7". Non-numeric or out-of-range input
    ''' throws, which the caller's handler turns into a [3034] error.
    ''' </summary>
    Private Function m_IntegerToSql(ByVal p_strValue As String) As String
        Return Long.Parse(p_strValue, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Expects a fixed-position date string with the month in characters 0-1, the day in 3-4 and
    ''' the year in 6-9, and returns an ODBC timestamp literal at midnight. NumberStyles.None
    ''' accepts digits only, so a sign or space inside a field throws, and a string shorter than ten
    ''' characters throws from Substring. The parts are zero-padded to four, two and two digits, so
    ''' a month parsed as 3 is written as 03.
    ''' </summary>
    Private Function m_OpDateToSql(ByVal p_strDate As String) As String
        Dim intYear As Integer = Integer.Parse(p_strDate.Substring(6, 4), Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture)
        Dim intMonth As Integer = Integer.Parse(p_strDate.Substring(0, 2), Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture)
        Dim intDay As Integer = Integer.Parse(p_strDate.Substring(3, 2), Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture)
        Return "{ts '" & intYear.ToString("0000", Globalization.CultureInfo.InvariantCulture) & "-" & intMonth.ToString("00", Globalization.CultureInfo.InvariantCulture) & "-" & intDay.ToString("00", Globalization.CultureInfo.InvariantCulture) & " 00:00:00'}"
    End Function

    ''' <summary>
    ''' Inserts a status row for the item and may add a second row with a cause of 1 when the
    ''' operation date changed. Outside "op" mode, when the rule check is enabled, it may also set
    ''' the item to status 10 and log that change. Each statement is built in one StringBuilder,
    ''' assigned to the shared Command and executed in turn, so the Command's CommandText is left
    ''' holding the last statement.
    ''' </summary>
    Private Sub m_UpdateStatus(ByRef p_oCmd As ADODB.Command, ByVal p_strIdTrsVir As String,
                                 ByVal p_strStatus As String, ByVal p_strAcctFrom As String, ByVal p_strAmount As String,
                                 ByVal p_strCurrencyAmount As String, ByVal p_strOpDate As String, ByVal p_strBenefName As String,
                                 ByVal p_strPayeName As String, ByVal p_strOpDateInit As String, Optional ByVal p_strVirType As String = "")

        Dim strSQLQuery As New Text.StringBuilder("", 512)
        Dim objRSTmp As ADODB.Recordset = Nothing
        Dim intVALIDTIERS As Integer
        Dim strStatusTable As String = "STATUS_VIR"
        Dim strVirTable As String = "VIR"
        Try

            ' String.Compare is case-sensitive here, so only the exact lowercase "op" switches
            ' both target tables; any other value, including the empty default, keeps STATUS_VIR
            ' and VIR.
            If String.Compare(p_strVirType, "op") = 0 Then
                strStatusTable = "ORDERPAYSTATUS"
                strVirTable = "ORDERPAYDATA"
            End If

            strSQLQuery.Append("insert into ")
            strSQLQuery.Append(strStatusTable)
            ' The column order here must match the order of the values appended below: id, status,
            ' time, user name, full user name, account, amount, currency, operation date.
            strSQLQuery.Append(" (IDTRSVIR,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME,ACCT_FROM,AMOUNT,CURRENCY_AMOUNT,OP_DATE) ")
            strSQLQuery.Append(" values ( ")
            ' The id and status go through m_IntegerToSql rather than being quoted, so a
            ' non-numeric value aborts the whole update before anything is executed.
            strSQLQuery.Append(m_IntegerToSql(p_strIdTrsVir))
            strSQLQuery.Append(",")
            strSQLQuery.Append(m_IntegerToSql(p_strStatus))
            ' {fn now()} is an ODBC escape, so the status time comes from the database server and
            ' not from this machine's clock.
            strSQLQuery.Append(",{fn now()}")
            strSQLQuery.Append(",'")
            ' Single quotes are doubled in every string literal so a name containing an apostrophe
            ' still yields valid SQL.
            strSQLQuery.Append(Replace(User_Name, "'", "''"))
            strSQLQuery.Append("'")
            strSQLQuery.Append(",N'")
            strSQLQuery.Append(FullUser_Name.Replace("'", "''"))
            strSQLQuery.Append("'")

            ' Empty or Nothing optional values become SQL null instead of an empty string; the
            ' same rule is applied to each optional column below.
            If String.IsNullOrEmpty(p_strAcctFrom) Then
                strSQLQuery.Append(",null")
            Else
                strSQLQuery.Append(",N'")
                strSQLQuery.Append(Replace(p_strAcctFrom, "'", "''"))
                strSQLQuery.Append("'")
            End If

            If String.IsNullOrEmpty(p_strAmount) Then
                strSQLQuery.Append(",null")
            Else
                strSQLQuery.Append(",")
                ' The amount is converted by the base class and appended without quotes, so it
                ' goes in as a numeric literal.
                strSQLQuery.Append(MyBase.AmountToSql(p_strAmount))
            End If

            If String.IsNullOrEmpty(p_strCurrencyAmount) Then
                strSQLQuery.Append(",null")
            Else
                strSQLQuery.Append(",'")
                strSQLQuery.Append(Replace(p_strCurrencyAmount, "'", "''"))
                strSQLQuery.Append("'")
            End If


            If String.IsNullOrEmpty(p_strOpDateInit) Then
                strSQLQuery.Append(",null")
            Else
                strSQLQuery.Append(",")
                strSQLQuery.Append(m_OpDateToSql(p_strOpDate))
            End If

            strSQLQuery.Append(" )")

            p_oCmd.CommandText = strSQLQuery.ToString
            ' Clearing the builder after each CommandText assignment is what lets the next
            ' statement start empty; without it the statements would be concatenated.
            strSQLQuery.Remove(0, strSQLQuery.Length)
            ' adExecuteNoRecords tells ADO that no rowset is expected, so no Recordset is built
            ' for the insert.
            p_oCmd.Execute(Options:=ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            ' Runs only when the current and initial operation dates differ as strings and the
            ' mode is not "op". If both are empty they compare equal and no row is added. This row
            ' always goes to STATUS_VIR, whatever table was chosen above.
            If String.Compare(p_strOpDate, p_strOpDateInit) <> 0 AndAlso String.Compare(p_strVirType, "op") <> 0 Then
                strSQLQuery.Append("insert into STATUS_VIR (IDTRSVIR,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME,ACCT_FROM,AMOUNT,CURRENCY_AMOUNT,OP_DATE,IDCAUSE) ")
                strSQLQuery.Append(" values ( ")
                strSQLQuery.Append(m_IntegerToSql(p_strIdTrsVir))
                strSQLQuery.Append(",")
                strSQLQuery.Append(m_IntegerToSql(p_strStatus))
                strSQLQuery.Append(",{fn now()}")
                strSQLQuery.Append(",'")
                strSQLQuery.Append(Replace(User_Name, "'", "''"))
                strSQLQuery.Append("'")
                strSQLQuery.Append(",N'")
                strSQLQuery.Append(FullUser_Name.Replace("'", "''"))
                strSQLQuery.Append("'")
                ' Account, amount and currency are left null in this row; only the new operation
                ' date and IDCAUSE 1 carry information.
                strSQLQuery.Append(",null,null,null")

                If String.IsNullOrEmpty(p_strOpDate) Then
                    strSQLQuery.Append(",null")
                Else
                    strSQLQuery.Append(",")
                    strSQLQuery.Append(m_OpDateToSql(p_strOpDate))
                End If

                strSQLQuery.Append(",1)")

                p_oCmd.CommandText = strSQLQuery.ToString
                strSQLQuery.Remove(0, strSQLQuery.Length)
                p_oCmd.Execute(Options:=ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            End If

            'Check status!!!
            If Not m_IsCheckRmLevel AndAlso String.Compare(p_strVirType, "op") <> 0 Then
                'Checking risk management mode
                strSQLQuery.Append("select VALIDTIERS from GESTION_REGLE where VPNAME='")
                ' Reads the VALIDTIERS setting for the current entity from GESTION_REGLE to decide
                ' whether the beneficiary check below runs.
                strSQLQuery.Append(Replace(Entity_Name, "'", "''"))
                strSQLQuery.Append("'")
                p_oCmd.CommandText = strSQLQuery.ToString
                strSQLQuery.Remove(0, strSQLQuery.Length)
                ' Unlike the inserts, this Execute returns a Recordset, which is closed and
                ' released right after its first row has been read.
                objRSTmp = p_oCmd.Execute()

                If Not objRSTmp.EOF Then
                    ' CInt throws on a DBNull field value, so a null VALIDTIERS column ends in the
                    ' [3034] error rather than in a default.
                    intVALIDTIERS = CInt(objRSTmp.Fields("VALIDTIERS").Value)
                Else
                    ' With no rule row for the entity, the code behaves as if VALIDTIERS were 1,
                    ' so the beneficiary check still runs.
                    intVALIDTIERS = 1
                End If
                objRSTmp.Close()
                objRSTmp = Nothing

                ' The check runs only when the entity setting equals 1. Any other value, such as 0
                ' or 2, skips it and leaves the item status unchanged.
                If 1 = intVALIDTIERS Then
                    strSQLQuery.Append("select VALIDTIERS from BENEF WHERE BENEF_NAME in (N'")
                    ' Both the beneficiary name and the payee name are matched, so a row for
                    ' either one with VALIDTIERS = 0 under this entity triggers the change.
                    strSQLQuery.Append(p_strBenefName.Replace("'", "''"))
                    strSQLQuery.Append("',N'")
                    strSQLQuery.Append(p_strPayeName.Replace("'", "''"))
                    strSQLQuery.Append("') AND VALIDTIERS = 0 AND VPNAME='")
                    strSQLQuery.Append(Replace(Entity_Name, "'", "''"))
                    strSQLQuery.Append("'")
                    p_oCmd.CommandText = strSQLQuery.ToString
                    strSQLQuery.Remove(0, strSQLQuery.Length)
                    objRSTmp = p_oCmd.Execute()

                    ' Any matching row is enough; the row values are not read, only whether the
                    ' result is empty.
                    If Not objRSTmp.EOF Then
                        strSQLQuery.Append("UPDATE ")
                        strSQLQuery.Append(strVirTable)
                        ' The item row itself is moved to status 10, restricted to the current
                        ' entity through VPNAME.
                        strSQLQuery.Append(" SET STATUS = 10 WHERE IDTRSVIR = ")
                        strSQLQuery.Append(m_IntegerToSql(p_strIdTrsVir))
                        strSQLQuery.Append(" AND VPNAME = '")
                        strSQLQuery.Append(Replace(Entity_Name, "'", "''"))
                        strSQLQuery.Append("'")

                        p_oCmd.CommandText = strSQLQuery.ToString
                        strSQLQuery.Remove(0, strSQLQuery.Length)
                        p_oCmd.Execute(Options:=ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                        strSQLQuery.Append("insert into ")
                        strSQLQuery.Append(strStatusTable)
                        strSQLQuery.Append(" (IDTRSVIR,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME,ACCT_FROM,AMOUNT,CURRENCY_AMOUNT,OP_DATE) ")
                        strSQLQuery.Append(" values ( ")
                        strSQLQuery.Append(m_IntegerToSql(p_strIdTrsVir))
                        ' The status is written as the literal 10 here rather than taken from
                        ' p_strStatus, so this log row matches the UPDATE just executed.
                        strSQLQuery.Append(",10,{fn now()}")
                        strSQLQuery.Append(",'")
                        strSQLQuery.Append(Replace(User_Name, "'", "''"))
                        strSQLQuery.Append("'")
                        strSQLQuery.Append(",N'")
                        strSQLQuery.Append(FullUser_Name.Replace("'", "''"))
                        strSQLQuery.Append("'")

                        If String.IsNullOrEmpty(p_strAcctFrom) Then
                            strSQLQuery.Append(",null")
                        Else
                            strSQLQuery.Append(",'")
                            strSQLQuery.Append(Replace(p_strAcctFrom, "'", "''"))
                            strSQLQuery.Append("'")
                        End If

                        If String.IsNullOrEmpty(p_strAmount) Then
                            strSQLQuery.Append(",null")
                        Else
                            strSQLQuery.Append(",")
                            strSQLQuery.Append(MyBase.AmountToSql(p_strAmount))
                        End If

                        If String.IsNullOrEmpty(p_strCurrencyAmount) Then
                            strSQLQuery.Append(",null")
                        Else
                            strSQLQuery.Append(",'")
                            strSQLQuery.Append(Replace(p_strCurrencyAmount, "'", "''"))
                            strSQLQuery.Append("'")
                        End If

                        ' This row decides null or date from p_strOpDate itself, unlike the first
                        ' insert, which decides from p_strOpDateInit.
                        If String.IsNullOrEmpty(p_strOpDate) Then
                            strSQLQuery.Append(",null")
                        Else
                            strSQLQuery.Append(",")
                            strSQLQuery.Append(m_OpDateToSql(p_strOpDate))
                        End If

                        strSQLQuery.Append(" )")

                        p_oCmd.CommandText = strSQLQuery.ToString
                        strSQLQuery.Remove(0, strSQLQuery.Length)
                        p_oCmd.Execute(Options:=ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    End If

                    ' Closes the beneficiary Recordset whether or not it held rows, so the Command
                    ' can be reused by the caller.
                    objRSTmp.Close()
                    objRSTmp = Nothing

                End If
            End If

            strSQLQuery = Nothing

        Catch ex As Exception
            strSQLQuery = Nothing
            ' Resource cleanup
            FreeDbContext(objRSTmp, Nothing, Nothing, 0)
            ' The first failure flips the shared flag and embeds the stack trace in an XML comment
            ' after the message, and later failures send only the message. The [3034] prefix
            ' identifies this method's errors.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3034]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3034]" & ex.Message)
            End If
        End Try

    End Sub
#End Region
#Region "Generate rpt"


    ''' <summary>
    ''' Writes one beneficiary block into the report, with the mode in attribute m and the row index
    ''' in r. Values are read from the hashtable by column name.
    ''' </summary>
    Private Sub m_GenXmlRptBenefSuccess(ByRef p_hashBenefVal As Hashtable,
                                ByRef p_hwdRptFile As StreamWriter,
                                ByVal p_intI As Integer,
                                ByVal p_strVirType As String,
                                ByVal p_iIbanMod As Integer,
                                Optional ByVal p_iMode As Integer = 0)

        Try

            ' A missing writer is treated as "no report requested": the method returns quietly and
            ' writes nothing.
            If p_hwdRptFile Is Nothing Then Exit Sub

            p_hwdRptFile.WriteLine("<benef m=""{0}""><item r=""{1}"">", p_iMode.ToString, p_intI.ToString)

            ' Row parity picks the display class: an even index such as 4 gets clsRqLstLight and
            ' an odd one such as 5 gets clsRqLst. The other two writers use the same rule.
            If (p_intI Mod 2) = 0 Then
                p_hwdRptFile.WriteLine("<class>clsRqLstLight</class>")
            Else
                p_hwdRptFile.WriteLine("<class>clsRqLst</class>")
            End If

            ' Hashtable.Item returns Nothing for an absent key, and calling ToString on it throws,
            ' so every key used here must be present. A missing key ends in the [3002] error after
            ' a partial block may already have been written.
            p_hwdRptFile.WriteLine("<b_name><![CDATA[{0}-{1}]]></b_name>", p_hashBenefVal.Item("BENEF_NAME").ToString, p_hashBenefVal.Item("BENEF_LABEL").ToString)
            p_hwdRptFile.WriteLine("<b_bank_country><![CDATA[{0}]]></b_bank_country>", p_hashBenefVal.Item("BENEF_BANK_COUNTRY").ToString)
            p_hwdRptFile.WriteLine("<b_rib><![CDATA[{0}]]></b_rib>", p_hashBenefVal.Item("BENEF_RIB").ToString)
            p_hwdRptFile.WriteLine("<b_bic><![CDATA[{0}]]></b_bic>", p_hashBenefVal.Item("BENEF_BIC_CODE").ToString)
            p_hwdRptFile.WriteLine("<b_ibankey><![CDATA[{0}]]></b_ibankey>", p_hashBenefVal.Item("IBAN_KEY").ToString)
            ' The IBAN flag is written as an attribute of an empty element rather than as CDATA
            ' text.
            p_hwdRptFile.WriteLine("<b_iban i=""{0}""/>", p_iIbanMod)
            p_hwdRptFile.WriteLine("</item></benef>")

        Catch ex As Exception

            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3002]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3002]" & ex.Message)
            End If

        End Try

    End Sub

    ' ---------------------------------------------------------------------
    ' Date     : 28/01/2004
    ' Purpose  : Allows you to generate xml report
    ' ---------------------------------------------------------------------
    Private Sub m_GenXmlRptSuccess(ByRef p_objRs As ADODB.Recordset,
                                ByRef p_hwdRptFile As StreamWriter,
                                ByVal p_intI As Integer,
                                ByVal p_strVirType As String)

        ' The currency object is created before the Try block, so it exists even when reporting is
        ' switched off and is dropped on each exit path below.
        Dim appCurncy As SERVEROBRLib.currency = New SERVEROBRLib.currencyClass()

        Try

            ' When Gen_Rpt is false, the method returns before touching the writer, so callers may
            ' pass a writer that was never opened.
            If Not Gen_Rpt Then appCurncy = Nothing : Exit Sub

            ' The item id comes from the IDTRSVIR column. A DBNull field value renders as an empty
            ' string through ToString, so an empty attribute is written rather than an exception
            ' raised.
            p_hwdRptFile.WriteLine("<item r=""" & p_intI.ToString & """ id=""" & p_objRs.Fields("IDTRSVIR").Value.ToString & """>")

            If (p_intI Mod 2) = 0 Then
                p_hwdRptFile.WriteLine("<class>clsRqLstLight</class>")
            Else
                p_hwdRptFile.WriteLine("<class>clsRqLst</class>")
            End If

            ' The five transfer and order types report the PAYE column as the payee, cheques
            ' report BENEF_NAME as the payee, and every other type reports BENEF_NAME as the
            ' payor.
            If String.Compare(p_strVirType, "vts") = 0 _
            OrElse String.Compare(p_strVirType, "vdom") = 0 _
            OrElse String.Compare(p_strVirType, "vcom") = 0 _
            OrElse String.Compare(p_strVirType, "vint") = 0 _
            OrElse String.Compare(p_strVirType, "op") = 0 Then
                p_hwdRptFile.WriteLine("<ref><![CDATA[" & p_objRs.Fields("REFERENCE").Value.ToString & "]]></ref>")
                p_hwdRptFile.WriteLine("<cur><![CDATA[" & p_objRs.Fields("CURRENCY_AMOUNT").Value.ToString & "]]></cur>")
                ' The stored amount is converted to a Double, rounded to three decimals and then
                ' formatted for the row's ISO currency code; for example 12.34567 is passed on as
                ' 12.346.
                p_hwdRptFile.WriteLine("<amount><![CDATA[" & appCurncy.FormatIsoAmount(p_objRs.Fields("CURRENCY_AMOUNT").Value.ToString, Math.Round(MyBase.AmountToDbl(p_objRs.Fields("AMOUNT").Value.ToString), 3)) & "]]></amount>")
                p_hwdRptFile.WriteLine("<payee><![CDATA[" & p_objRs.Fields("PAYE").Value.ToString & "]]></payee>")
            ElseIf String.Compare(p_strVirType, "chq") = 0 Then
                p_hwdRptFile.WriteLine("<ref><![CDATA[" & p_objRs.Fields("REFERENCE").Value.ToString & "]]></ref>")
                p_hwdRptFile.WriteLine("<cur><![CDATA[" & p_objRs.Fields("CURRENCY_AMOUNT").Value.ToString & "]]></cur>")
                p_hwdRptFile.WriteLine("<amount><![CDATA[" & appCurncy.FormatIsoAmount(p_objRs.Fields("CURRENCY_AMOUNT").Value.ToString, Math.Round(MyBase.AmountToDbl(p_objRs.Fields("AMOUNT").Value.ToString), 3)) & "]]></amount>")
                p_hwdRptFile.WriteLine("<payee><![CDATA[" & p_objRs.Fields("BENEF_NAME").Value.ToString & "]]></payee>")
            Else
                p_hwdRptFile.WriteLine("<ref><![CDATA[" & p_objRs.Fields("REFERENCE").Value.ToString & "]]></ref>")
                p_hwdRptFile.WriteLine("<cur><![CDATA[" & p_objRs.Fields("CURRENCY_AMOUNT").Value.ToString & "]]></cur>")
                p_hwdRptFile.WriteLine("<amount><![CDATA[" & appCurncy.FormatIsoAmount(p_objRs.Fields("CURRENCY_AMOUNT").Value.ToString, Math.Round(MyBase.AmountToDbl(p_objRs.Fields("AMOUNT").Value.ToString), 3)) & "]]></amount>")
                p_hwdRptFile.WriteLine("<payor><![CDATA[" & p_objRs.Fields("BENEF_NAME").Value.ToString & "]]></payor>")
            End If

            p_hwdRptFile.WriteLine("</item>")

            ' Clearing the reference only drops this method's hold on the COM object; it does not
            ' release it explicitly.
            appCurncy = Nothing

        Catch ex As Exception

            appCurncy = Nothing

            ' The [3002] prefix is shared with the beneficiary writer, so the code alone does not
            ' tell which of the two failed.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3002]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3002]" & ex.Message)
            End If

        End Try

    End Sub

    ' ---------------------------------------------------------------------
    ' Date     : 28/01/2004
    ' Purpose  : Allows you to generate xml report of rejected Cancellation
    ' ---------------------------------------------------------------------
    Private Sub m_GenXmlRptRejet(ByVal p_intI As Integer,
                                ByRef p_hashVal As Hashtable,
                                ByVal p_strMotif As String,
                                ByVal p_strErrDesc As String,
                                ByRef p_hwdRjFile As StreamWriter,
                                ByVal p_strVirType As String)

        Dim appCurncy As SERVEROBRLib.currency = New SERVEROBRLib.currencyClass()

        Try

            ' As in the success writer, a disabled report returns before any write, so the writer
            ' may be Nothing in that case.
            If Not Gen_Rpt Then appCurncy = Nothing : Exit Sub

            p_hwdRjFile.WriteLine("<rej>")
            ' p_hashVal must contain IDTRSVIR, and p_strMotif and p_strErrDesc must not be
            ' Nothing; each ToString call here throws otherwise, which ends in the [3003] error.
            p_hwdRjFile.WriteLine("<item m=""" & p_strMotif.ToString & """ r=""" & p_intI.ToString & """ id=""" & p_hashVal.Item("IDTRSVIR").ToString & """>")
            p_hwdRjFile.WriteLine("<err><![CDATA[" & p_strErrDesc.ToString & "]]></err>")

            If (p_intI Mod 2) = 0 Then
                p_hwdRjFile.WriteLine("<class>clsRqLstLight</class>")
            Else
                p_hwdRjFile.WriteLine("<class>clsRqLst</class>")
            End If

            ' The type grouping and the payee/payor choice match the success writer, so the two
            ' kinds of report carry the same fields for the same type.
            If String.Compare(p_strVirType, "vts") = 0 _
            OrElse String.Compare(p_strVirType, "vdom") = 0 _
            OrElse String.Compare(p_strVirType, "vcom") = 0 _
            OrElse String.Compare(p_strVirType, "vint") = 0 _
            OrElse String.Compare(p_strVirType, "op") = 0 Then

                ' WriteLine places a line break inside the CDATA section before the value, while
                ' the closing Write adds none, so the next element starts on the same line. The
                ' XML stays well formed, but the text read back carries that leading line break.
                p_hwdRjFile.WriteLine("<ref><![CDATA[")
                ' An empty value is written as "?" so the reader sees a placeholder instead of an
                ' empty field; every field below follows the same rule.
                If String.IsNullOrEmpty(p_hashVal.Item("REFERENCE").ToString) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(p_hashVal.Item("REFERENCE").ToString)
                End If
                p_hwdRjFile.Write("]]></ref>")

                p_hwdRjFile.WriteLine("<cur><![CDATA[")
                If String.IsNullOrEmpty(p_hashVal.Item("CURRENCY_AMOUNT").ToString) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(p_hashVal.Item("CURRENCY_AMOUNT").ToString)
                End If
                p_hwdRjFile.Write("]]></cur>")

                p_hwdRjFile.WriteLine("<amount><![CDATA[")
                ' The "?" test is made on AMOUNT alone, so a present amount is still formatted
                ' even when the currency code is empty.
                If String.IsNullOrEmpty(p_hashVal.Item("AMOUNT").ToString) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(appCurncy.FormatIsoAmount(p_hashVal.Item("CURRENCY_AMOUNT").ToString, Math.Round(MyBase.AmountToDbl(p_hashVal.Item("AMOUNT").ToString), 3)))
                End If
                p_hwdRjFile.Write("]]></amount>")

                p_hwdRjFile.WriteLine("<payee><![CDATA[")
                If String.IsNullOrEmpty(p_hashVal.Item("PAYE").ToString) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(p_hashVal.Item("PAYE").ToString)
                End If
                p_hwdRjFile.Write("]]></payee>")


            ElseIf String.Compare(p_strVirType, "chq") = 0 Then

                p_hwdRjFile.WriteLine("<ref><![CDATA[")
                If String.IsNullOrEmpty(p_hashVal.Item("REFERENCE").ToString) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(p_hashVal.Item("REFERENCE").ToString)
                End If
                p_hwdRjFile.Write("]]></ref>")

                p_hwdRjFile.WriteLine("<cur><![CDATA[")
                If String.IsNullOrEmpty(p_hashVal.Item("CURRENCY_AMOUNT").ToString) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(p_hashVal.Item("CURRENCY_AMOUNT").ToString)
                End If
                p_hwdRjFile.Write("]]></cur>")

                p_hwdRjFile.WriteLine("<amount><![CDATA[")
                If String.IsNullOrEmpty(p_hashVal.Item("AMOUNT").ToString) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(appCurncy.FormatIsoAmount(p_hashVal.Item("CURRENCY_AMOUNT").ToString, Math.Round(MyBase.AmountToDbl(p_hashVal.Item("AMOUNT").ToString), 3)))
                End If
                p_hwdRjFile.Write("]]></amount>")

                p_hwdRjFile.WriteLine("<payee><![CDATA[")
                If String.IsNullOrEmpty(p_hashVal.Item("BENEF_NAME").ToString) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(p_hashVal.Item("BENEF_NAME").ToString)
                End If
                p_hwdRjFile.Write("]]></payee>")

            Else

                p_hwdRjFile.WriteLine("<ref><![CDATA[")
                If String.IsNullOrEmpty(p_hashVal.Item("REFERENCE").ToString) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(p_hashVal.Item("REFERENCE").ToString)
                End If
                p_hwdRjFile.Write("]]></ref>")

                p_hwdRjFile.WriteLine("<cur><![CDATA[")
                If String.IsNullOrEmpty(p_hashVal.Item("CURRENCY_AMOUNT").ToString) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(p_hashVal.Item("CURRENCY_AMOUNT").ToString)
                End If
                p_hwdRjFile.Write("]]></cur>")

                p_hwdRjFile.WriteLine("<amount><![CDATA[")
                If String.IsNullOrEmpty(p_hashVal.Item("AMOUNT").ToString) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(appCurncy.FormatIsoAmount(p_hashVal.Item("CURRENCY_AMOUNT").ToString, Math.Round(MyBase.AmountToDbl(p_hashVal.Item("AMOUNT").ToString), 3)))
                End If
                p_hwdRjFile.Write("]]></amount>")

                p_hwdRjFile.WriteLine("<payor><![CDATA[")
                If String.IsNullOrEmpty(p_hashVal.Item("BENEF_NAME").ToString) Then
                    p_hwdRjFile.Write("?")
                Else
                    p_hwdRjFile.Write(p_hashVal.Item("BENEF_NAME").ToString)
                End If
                p_hwdRjFile.Write("]]></payor>")


            End If

            ' The item is closed before the rej wrapper, keeping the nesting rej, item in that
            ' order.
            p_hwdRjFile.WriteLine("</item>")
            appCurncy = Nothing
            p_hwdRjFile.WriteLine("</rej>")

        Catch ex As Exception

            appCurncy = Nothing

            ' Errors from this writer carry the [3003] prefix and follow the same one-time stack
            ' trace rule as the other methods.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3003]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3003]" & ex.Message)
            End If

        End Try

    End Sub
#End Region


End Class
