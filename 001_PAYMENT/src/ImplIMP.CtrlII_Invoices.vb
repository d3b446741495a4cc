' Validates the invoice detail rows staged for one transfer and copies them into the permanent
' invoice table. At the first rule that fails it writes a rejection entry and clears the caller's
' success flag. The transfer type picks the table pair and which checks apply; only vts, vdom,
' vint and op are processed. Rows are read from the staging table by the transfer id, checked
' against the declared invoice count, validated field by field against profile settings read
' through GetValueProfilEx, and turned into INSERT statements that run only after every row has
' passed. A signed total of paid amounts is then compared with the transfer amount, and unexpected
' errors become a COM exception coded 3016.
Option Strict Off
Option Explicit On

Imports System.Text
Imports ADODB
Imports System.IO
Imports COMMONPAY.COMMONPAY
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports Sage.Eb.Sync.Data

Partial Public Class ImplIMP
    Inherits BASE


#Region "IDS_BASE"
#Region "I_Base"
    ''' <summary>
    ''' p_hashVal holds the transfer's own fields (IDTRSVIR, NBR_FACTURE, AMOUNT), and
    ''' p_hashProfilVar maps each setting key to the profile variable name handed to
    ''' GetValueProfilEx. p_oCmd is reused for every statement, so its CommandText is overwritten
    ''' each time. p_blnSuccess is only ever set to False here, so on success it keeps whatever
    ''' value the caller gave it. p_i, p_hwdRjFile and p_strVirType are passed on to
    ''' m_GenXmlRptRejet with each rejection.
    ''' </summary>
    Private Sub m_CtrlII_invoices(ByRef p_hashProfilVar As Hashtable, ByRef p_hashVal As Hashtable, ByRef p_oCmd As ADODB.Command, _
                              ByRef p_blnSuccess As Boolean, ByRef p_hwdRjFile As StreamWriter, ByVal p_i As Integer, ByVal p_lngIdBatch As Long, _
                              ByVal p_strVirType As String, ByVal p_strProfilName As String, ByVal p_lngIdTrsVir As Long)

        ' Signed sum of paid amounts over all rows, where type 381 subtracts. At the end it is
        ' compared in absolute value with the transfer AMOUNT.
        Dim l_decMontantTotalFacture As Decimal = 0
        Dim l_oRs As ADODB.Recordset = Nothing
        Dim l_iCount As Integer
        Dim l_iRs As Integer
        Dim l_iLen As Integer

        Dim l_strTypeFactTran As String
        Dim l_strSign As String
        ' One builder serves every statement and is emptied with Remove(0, Length) after each use,
        ' so text from one query never runs into the next.
        Dim l_stQuery As New StringBuilder("", 4096)
        Dim l_strTmpValue As String
        ' Holds one INSERT per staging row and is grown with ReDim Preserve. It stays Nothing if
        ' no row reaches the insert step.
        Dim l_strQuery() As String = Nothing
        Dim l_strDateSais As String
        Dim l_strMontantPaye As String

        Dim l_strTable As String
        Dim l_strTableTmp As String
        Dim l_strTypeXml As String
        Dim l_strURL As String
        Try

            'Retrieve factures
            If String.Compare(p_strVirType, "op") = 0 Then
                ' op transfers use the order payment tables and every other type uses the
                ' FACT_VIRCOM pair. Only the four types tested below do any work.
                l_strTable = "ORDERPAYFACT"
                l_strTableTmp = "ORDERPAYFACT_TMP"
            Else
                l_strTable = "FACT_VIRCOM"
                l_strTableTmp = "FACT_VIRCOM_TMP"
            End If

            ' Any other transfer type skips all checks and inserts and leaves p_blnSuccess
            ' unchanged.
            If (String.Compare(p_strVirType, "vts") = 0) OrElse _
                (String.Compare(p_strVirType, "vdom") = 0) OrElse _
                (String.Compare(p_strVirType, "vint") = 0) OrElse _
                (String.Compare(p_strVirType, "op") = 0) Then

                l_stQuery.Append("SELECT count(*) AS CN FROM ")
                l_stQuery.Append(l_strTableTmp)
                l_stQuery.Append(" WHERE IDTRSVIR = ")
                ' Going through CLng lets only a whole number reach the SQL text. A non-numeric
                ' IDTRSVIR throws and ends in the Catch block.
                l_stQuery.Append(CLng(p_hashVal.Item("IDTRSVIR").ToString()).ToString())

                'Obtention numéro de facture
                p_oCmd.CommandText = l_stQuery.ToString

                l_oRs = p_oCmd.Execute()
                l_stQuery.Remove(0, l_stQuery.Length)
                ' The count is kept for the NBR_FACTURE comparison before the recordset is closed
                ' and the builder reused.
                l_iCount = l_oRs.Fields.Item("CN").Value
                l_oRs.Close()
                l_oRs = Nothing

                ' Uses the same filter as the count query, so the loop walks the rows that were
                ' counted.
                l_stQuery.Append("SELECT * FROM ")
                l_stQuery.Append(l_strTableTmp)
                l_stQuery.Append(" WHERE IDTRSVIR = ")
                l_stQuery.Append(CLng(p_hashVal.Item("IDTRSVIR").ToString()).ToString())

                p_oCmd.CommandText = l_stQuery.ToString

                l_oRs = p_oCmd.Execute()
                l_stQuery.Remove(0, l_stQuery.Length)

                ' An empty staging set is rejected before NBR_FACTURE is examined. Exit Sub inside
                ' Try still runs Finally, which releases the open recordset.
                If l_oRs.EOF Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DETA_FACT_NR", "", p_hwdRjFile, p_strVirType)
                    p_blnSuccess = False
                    Exit Sub
                End If

                'Check no facture
                If String.IsNullOrEmpty(p_hashVal.Item("NBR_FACTURE").ToString) Then
                    ' NBR_FACTURE must be present, numeric, and equal to the staged row count,
                    ' checked in that order.
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NOMBRE_DE_FAC", "", p_hwdRjFile, p_strVirType)
                    p_blnSuccess = False
                    Exit Sub
                End If

                'Check Format
                If Not IsValidNumber(p_hashVal.Item("NBR_FACTURE").ToString) Then
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NOMBRE_DE_FACT", "", p_hwdRjFile, p_strVirType)
                    p_blnSuccess = False
                    Exit Sub
                End If

                'Compare number with recordset number
                If CInt(p_hashVal.Item("NBR_FACTURE").ToString) <> l_iCount Then
                    ' For example, NBR_FACTURE of 3 with 2 staged rows is rejected here, before
                    ' any row is validated.
                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_NOMBRE_DE_FACTU", "", p_hwdRjFile, p_strVirType)
                    p_blnSuccess = False
                    Exit Sub
                End If

                ' l_iRs is both the index into l_strQuery and, plus one, the NUMLIGFACT written,
                ' so lines are numbered 1, 2, 3 in recordset order.
                l_iRs = 0
                While l_oRs.EOF = False

                    ' These are reset for each row so that a value from the previous invoice is
                    ' not carried over. DeductFactTypeSign then fills the type code and sign by
                    ' reference from the row's TYPE, SIGNE and TYPE_XML and the vxinvoicexmltype
                    ' setting (default NO). Both are later written unquoted into the INSERT.
                    l_strTypeFactTran = ""
                    l_strSign = ""
                    l_strURL = ""

                    'Retrieve type de facture 
                    'RG_001
                    'if vxinvoicexmltype = NO --> 351-->402
                    'if vxinvoicexmltype = YES --> TYPE_XML --> {"CINV", "CNFA", "DNFA", "SBIN"} = 351 --> 402
                    'vxinvoicexmltype normalement depuis initialisation profil

                    DeductFactTypeSign(l_strTypeFactTran, l_strSign, p_strVirType, "YES", "NO", GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, p_hashProfilVar.Item("vxinvoicexmltype").ToString(), "NO"), _
                     l_oRs.Fields.Item("TYPE").Value.ToString(), l_oRs.Fields.Item("SIGNE").Value.ToString(), l_oRs.Fields.Item("TYPE_XML").Value.ToString())

                    'RG_007
                    If (String.Compare(p_strVirType, "vdom") = 0) OrElse (String.Compare(p_strVirType, "vint") = 0) OrElse (String.Compare(p_strVirType, "op") = 0) Then
                        ' The XML type, payee type and ADD_INFO rules apply only to vdom, vint and
                        ' op. vts rows skip them and also leave those four columns out of the
                        ' INSERT.
                        l_strTypeXml = l_oRs.Fields.Item("TYPE_XML").Value.ToString()
                        ' op always requires TYPE_XML, while vdom and vint require it only when
                        ' vxinvoicexmltype is YES. When it is required, an empty value is
                        ' rejected, and so is any value outside the list below, with the value
                        ' itself passed as the detail.
                        If (String.Compare(p_strVirType, "op") = 0) OrElse (GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, p_hashProfilVar.Item("vxinvoicexmltype").ToString(), "NO") = "YES") Then
                            If String.IsNullOrEmpty(l_strTypeXml) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_XMLTYPE", "", p_hwdRjFile, p_strVirType)
                                p_blnSuccess = False
                                Exit Sub
                            End If

                            ' Listed codes fall through with no action; only Case Else rejects.
                            Select Case l_strTypeXml
                                Case "CINV", "CMCN", "CNFA", "CREN", "DEBN", "DISP", "DNFA", "HIRI", "MSIN", "SBIN", "SOAC"

                                Case Else
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_XMLTYPE_INVALID", l_strTypeXml, p_hwdRjFile, p_strVirType)
                                    p_blnSuccess = False
                                    Exit Sub
                            End Select

                        End If
                        'RG_008
                        l_strTypeXml = l_oRs.Fields.Item("TYPEPAYE_XML").Value.ToString()
                        ' The payee type is required for op, when the mapped variable name is
                        ' exactly opinvoicexmltypeforpayee, or when the profile value is YES. The
                        ' two-argument String.Compare used here is case-sensitive.
                        If (String.Compare(p_strVirType, "op") = 0) OrElse (String.Compare(p_hashProfilVar.Item("vxinvoicexmltypeforpayee").ToString(), "opinvoicexmltypeforpayee") = 0) OrElse (GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, p_hashProfilVar.Item("vxinvoicexmltypeforpayee").ToString(), "NO") = "YES") Then
                            If String.IsNullOrEmpty(l_strTypeXml) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_XMLTYPEPAYEE", "", p_hwdRjFile, p_strVirType)
                                p_blnSuccess = False
                                Exit Sub
                            End If

                            ' Same pattern as above: an allowed payee code passes silently, and
                            ' anything else is rejected with the code as detail.
                            Select Case l_strTypeXml
                                Case "DISP", "FXDR", "PUOR", "RADM", "RPIN", "SCOR"

                                Case Else
                                    m_GenXmlRptRejet(p_i, p_hashVal, "IDS_XMLTYPEPAYEE_INVALID", l_strTypeXml, p_hwdRjFile, p_strVirType)
                                    p_blnSuccess = False
                                    Exit Sub
                            End Select

                        End If

                        'RG_022
                        l_iLen = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, p_hashProfilVar.Item("vxinvoiceaddinfo").ToString(), 35)
                        l_strTypeXml = l_oRs.Fields.Item("ADD_INFO").Value.ToString()
                        If Not String.IsNullOrEmpty(l_strTypeXml) Then
                            If (l_strTypeXml.Length > l_iLen) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_ADDINFO", l_iLen.ToString(), p_hwdRjFile, p_strVirType)
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        End If

                    End If
                    'RG_032
                    l_iLen = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, p_hashProfilVar.Item("vxinvoicelibstructured").ToString(), 35)
                    ' LIBELLE must fit the profile limit (default 35), and an empty LIBELLE is
                    ' rejected while the limit is positive. For example, with a limit of 35 a
                    ' 40-character label gives IDS_LONGUEUR_LI with detail 35.
                    l_strTypeXml = l_oRs.Fields.Item("LIBELLE").Value.ToString()
                    If Not String.IsNullOrEmpty(l_strTypeXml) Then
                        If (l_strTypeXml.Length > l_iLen) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_LI", l_iLen.ToString(), p_hwdRjFile, p_strVirType)
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    ElseIf l_iLen > 0 Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DESCFACNONRENS", "", p_hwdRjFile, p_strVirType)
                        p_blnSuccess = False
                        Exit Sub
                    End If

                    'RG_032
                    l_iLen = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, p_hashProfilVar.Item("vxinvoicerefstructured").ToString(), 35)
                    ' REFINTERNE follows the same rule, except that an empty value is accepted
                    ' only when the limit is exactly 0, whereas LIBELLE is also accepted empty
                    ' when the limit is negative.
                    l_strTypeXml = l_oRs.Fields.Item("REFINTERNE").Value.ToString()
                    If Not String.IsNullOrEmpty(l_strTypeXml) Then
                        If (l_strTypeXml.Length > l_iLen) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_REF", l_iLen.ToString(), p_hwdRjFile, p_strVirType)
                            p_blnSuccess = False
                            Exit Sub
                        End If
                    ElseIf l_iLen <> 0 Then
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_REFFACNONRENS", "", p_hwdRjFile, p_strVirType)
                        p_blnSuccess = False
                        Exit Sub
                    End If


                    'RG_040
                    If (String.Compare(p_strVirType, "vdom") = 0) OrElse (String.Compare(p_strVirType, "vint") = 0) Then

                        ' The beneficiary reference check runs only for vdom and vint, with a
                        ' default limit of 15. op skips the check but still inserts REFBENEF.
                        l_iLen = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, p_hashProfilVar.Item("vxinvoicebenefrefstructured").ToString(), 15)
                        l_strTypeXml = l_oRs.Fields.Item("REFBENEF").Value.ToString()
                        If Not String.IsNullOrEmpty(l_strTypeXml) Then
                            If (l_strTypeXml.Length > l_iLen) Then
                                m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LONGUEUR_REFE", l_iLen.ToString(), p_hwdRjFile, p_strVirType)
                                p_blnSuccess = False
                                Exit Sub
                            End If
                        ElseIf l_iLen <> 0 Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_REFBENEFFACNONRENS", "", p_hwdRjFile, p_strVirType)
                            p_blnSuccess = False
                            Exit Sub
                        End If

                    End If

                    'RG_054
                    If (String.Compare(p_strVirType, "vts") = 0) OrElse (String.Compare(p_strVirType, "vdom") = 0) OrElse (String.Compare(p_strVirType, "vint") = 0) Then

                        ' The URL is carried over only when vxurldoc is 2. Any other value,
                        ' including the default 0, writes SQL null, and a DB null URL also becomes
                        ' null.
                        If GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, p_hashProfilVar.Item("vxurldoc").ToString(), 0) = 2 Then

                            If l_oRs.Fields.Item("URL").Value Is DBNull.Value Then
                                l_strURL = "null"
                            Else
                                ' The value is already wrapped in quotes here, so it is appended
                                ' to the INSERT unchanged.
                                l_strURL = "'" & l_oRs.Fields.Item("URL").Value.ToString().Replace("'", "''") & "'" 'Escape simple quote when SQL insert 
                            End If

                        Else
                            l_strURL = "null"
                        End If

                    End If


                    ' op always requires an entry date; other types require it only when
                    ' vxinvoicedatestructured is YES, and otherwise DATESAIS is written as null.
                    If String.Compare(p_strVirType, "op") = 0 Then
                        l_strTmpValue = "YES"
                    Else
                        l_strTmpValue = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, p_hashProfilVar.Item("vxinvoicedatestructured").ToString(), "NO")
                    End If
                    If l_strTmpValue = "YES" Then
                        ' A null field turns into an empty string through ToString, so a missing
                        ' date is rejected here before CDate is applied to it.
                        If String.IsNullOrEmpty(l_oRs.Fields.Item("DATESAIS").Value.ToString()) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_DATE_EMISSI", "", p_hwdRjFile, p_strVirType)
                            p_blnSuccess = False
                            Exit Sub
                        End If

                        'RG_013
                        If Not IsValidDate(CDate(l_oRs.Fields.Item("DATESAIS").Value).ToString("MM-dd-yyyy")) Then
                            ' IsValidDate is given the date already reformatted as MM-dd-yyyy, not
                            ' the raw field.
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_FORMAT_DATE_", "", p_hwdRjFile, p_strVirType)
                            p_blnSuccess = False
                            Exit Sub
                        End If

                        'provoque une erreur d'écartement des champs. j'utilise substring().
                        l_strDateSais = CDate(l_oRs.Fields.Item("DATESAIS").Value).ToString("MM-dd-yyyy")
                        ' Rebuilds the MM-dd-yyyy text by position as an ODBC timestamp literal:
                        ' characters 6-9 are the year, 0-1 the month and 3-4 the day. The result
                        ' is {ts 'yyyy-MM-dd 00:00:00'}, with the time always midnight.
                        l_strDateSais = "{ts '" & l_strDateSais.Substring(6, 4) & "-" & l_strDateSais.Substring(0, 2) & "-" & l_strDateSais.Substring(3, 2) & " 00:00:00'}"


                    Else
                        l_strDateSais = "null"
                    End If

                    ' op always requires a paid amount; other types only when
                    ' vxinvoiceamountstructured is YES. When it is not required the column gets
                    ' null and the row adds nothing to the total.
                    If String.Compare(p_strVirType, "op") = 0 Then
                        l_strTmpValue = "YES"
                    Else
                        l_strTmpValue = GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, p_hashProfilVar.Item("vxinvoiceamountstructured").ToString(), "NO")
                    End If

                    If l_strTmpValue = "YES" Then
                        ' A null field becomes an empty string here and is rejected by the next
                        ' check.
                        l_strTmpValue = l_oRs.Fields.Item("MONTANTPAYE").Value.ToString()
                        'RG_017
                        If String.IsNullOrEmpty(l_strTmpValue) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_PAYE_", "", p_hwdRjFile, p_strVirType)
                            p_blnSuccess = False
                            Exit Sub
                        End If

                        'RG_018
                        If Not IsValidAmount(l_strTmpValue) Then
                            m_GenXmlRptRejet(p_i, p_hashVal, "IDS_MONTANT_PAYE_I", "", p_hwdRjFile, p_strVirType)
                            p_blnSuccess = False
                            Exit Sub
                        End If
                        'force invoice amount to negative
                        l_strMontantPaye = AmountToSql(l_strTmpValue)
                        ' AmountToSql gives the inserted text and AmountToDbl the value summed.
                        ' For example, rows of 100, 50 and a type 381 row of 30 give 120, so the
                        ' transfer AMOUNT must be 120 or -120.
                        If String.Compare(l_strTypeFactTran, "381") = 0 Then
                            l_decMontantTotalFacture = l_decMontantTotalFacture - CDec(AmountToDbl(l_strTmpValue))
                        Else
                            l_decMontantTotalFacture = l_decMontantTotalFacture + CDec(AmountToDbl(l_strTmpValue))
                        End If
                    Else
                        l_strMontantPaye = "null"
                    End If

                    ' Statements are only collected here; nothing is written until the loop ends,
                    ' so a rejection on any row leaves the permanent table untouched.
                    ReDim Preserve l_strQuery(l_iRs)

                    'Write Insert request
                    l_stQuery.Append("INSERT INTO ")
                    l_stQuery.Append(l_strTable)
                    l_stQuery.Append(" (VUNAME,VPNAME,SIGNE,NUMLIGFACT,IDTRSVIR,TYPE,LIBELLE,REFINTERNE,DATESAIS,MONTANTPAYE")

                    ' The optional columns are added under the same conditions as the matching
                    ' values further down. If these two places differ, the column and value counts
                    ' no longer match.
                    If (String.Compare(p_strVirType, "vdom") = 0) OrElse (String.Compare(p_strVirType, "vint") = 0) OrElse (String.Compare(p_strVirType, "op") = 0) Then
                        l_stQuery.Append(",TYPE_XML,TYPEPAYE_XML,ADD_INFO,REFBENEF")
                    End If

                    If (String.Compare(p_strVirType, "vts") = 0) OrElse (String.Compare(p_strVirType, "vdom") = 0) OrElse (String.Compare(p_strVirType, "vint") = 0) Then
                        l_stQuery.Append(",URL")
                    End If
                    ' VUNAME and VPNAME are quoted, with embedded single quotes doubled.
                    l_stQuery.Append(") VALUES ('")
                    l_stQuery.Append(l_oRs.Fields.Item("VUNAME").Value.ToString().Replace("'", "''"))
                    l_stQuery.Append("','")
                    l_stQuery.Append(l_oRs.Fields.Item("VPNAME").Value.ToString().Replace("'", "''"))
                    l_stQuery.Append("',")
                    l_stQuery.Append(l_strSign)
                    l_stQuery.Append(",")
                    l_stQuery.Append(CStr(l_iRs + 1))
                    l_stQuery.Append(",")
                    ' The IDTRSVIR written is p_lngIdTrsVir, not the staging id from p_hashVal
                    ' used in the queries above.
                    l_stQuery.Append(p_lngIdTrsVir.ToString)
                    l_stQuery.Append(",")
                    ' The type code and sign from DeductFactTypeSign go in without quotes.
                    l_stQuery.Append(l_strTypeFactTran)
                    ' The N prefix marks the text literals as Unicode strings.
                    l_stQuery.Append(",N'")
                    l_stQuery.Append(l_oRs.Fields.Item("LIBELLE").Value.ToString().Replace("'", "''")) 'Escape simple quote when SQL insert
                    l_stQuery.Append("',N'")
                    l_stQuery.Append(l_oRs.Fields.Item("REFINTERNE").Value.ToString().Replace("'", "''")) 'Escape simple quote when SQL insert 
                    l_stQuery.Append("',")
                    ' Date and amount are either a ready literal or the word null, so both are
                    ' appended unquoted.
                    l_stQuery.Append(l_strDateSais)
                    l_stQuery.Append(",")
                    l_stQuery.Append(l_strMontantPaye)

                    If (String.Compare(p_strVirType, "vdom") = 0) OrElse (String.Compare(p_strVirType, "vint") = 0) OrElse (String.Compare(p_strVirType, "op") = 0) Then
                        l_stQuery.Append(",N'")
                        l_stQuery.Append(l_oRs.Fields.Item("TYPE_XML").Value.ToString().Replace("'", "''")) 'Escape simple quote when SQL insert 
                        l_stQuery.Append("',N'")
                        l_stQuery.Append(l_oRs.Fields.Item("TYPEPAYE_XML").Value.ToString().Replace("'", "''")) 'Escape simple quote when SQL insert 
                        l_stQuery.Append("',N'")
                        l_stQuery.Append(l_oRs.Fields.Item("ADD_INFO").Value.ToString().Replace("'", "''")) 'Escape simple quote when SQL insert 
                        l_stQuery.Append("',N'")
                        l_stQuery.Append(l_oRs.Fields.Item("REFBENEF").Value.ToString().Replace("'", "''")) 'Escape simple quote when SQL insert 
                        l_stQuery.Append("'")
                    End If

                    If (String.Compare(p_strVirType, "vts") = 0) OrElse (String.Compare(p_strVirType, "vdom") = 0) OrElse (String.Compare(p_strVirType, "vint") = 0) Then
                        l_stQuery.Append(",")
                        l_stQuery.Append(l_strURL)
                    End If

                    l_stQuery.Append(")")

                    ' The finished statement is stored and the builder emptied for the next row.
                    l_strQuery(l_iRs) = l_stQuery.ToString
                    l_stQuery.Remove(0, l_stQuery.Length)

                    l_iRs = l_iRs + 1
                    l_oRs.MoveNext()
                End While

                ' The staging rows are no longer needed once every INSERT text has been built.
                l_oRs.Close()
                l_oRs = Nothing

                ' Statements run in row order through the shared command with adExecuteNoRecords,
                ' since no result set is expected. A failure partway through throws to the Catch
                ' block with the earlier statements already executed.
                If Not l_strQuery Is Nothing Then

                    'Import factures into db
                    For l_iRs = 0 To l_strQuery.Length - 1

                        p_oCmd.CommandText = l_strQuery(l_iRs)
                        p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                    Next
                End If

                'Check amount with total sum of factures court
                If (String.Compare(GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, p_hashProfilVar.Item("vxinvoiceamountstructured").ToString(), "NO"), "YES") = 0) OrElse (String.Compare(p_strVirType, "op") = 0) Then

                    'Montant total des factures ≠ amount - rejet vir
                    If (System.Math.Abs(l_decMontantTotalFacture) <> System.Math.Abs(CDec(AmountToDbl(p_hashVal.Item("AMOUNT").ToString)))) Then
                        ' This check runs after the inserts, so a mismatch rejects the transfer
                        ' while the invoice rows stay written. The profile setting is read again
                        ' here instead of reusing the value from the loop.
                        m_GenXmlRptRejet(p_i, p_hashVal, "IDS_LE_MONTANT_T", "", p_hwdRjFile, p_strVirType)
                        p_blnSuccess = False
                    End If

                End If
            End If

        Catch ex As Exception
            ' Releases the recordset if an error left it open. The first error raised while
            ' WriteStackTrace is False carries the stack trace inside an HTML comment marker;
            ' WriteStackTrace then stays True, so later errors send only the message.
            FreeDbContext(l_oRs, Nothing, Nothing, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[3016]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[3016]" & ex.Message)
            End If
            Exit Sub
        Finally

            ' Runs on every exit, including each early Exit Sub after a rejection, so the
            ' recordset is released however the method ends.
            FreeDbContext(l_oRs, Nothing, Nothing, 0)
            l_stQuery = Nothing
            l_strTypeFactTran = vbNullString
            l_strDateSais = vbNullString
            l_strMontantPaye = vbNullString
            l_strTmpValue = vbNullString
            l_strTypeXml = vbNullString
            l_strURL = vbNullString


        End Try
    End Sub
#End Region
#End Region

End Class
