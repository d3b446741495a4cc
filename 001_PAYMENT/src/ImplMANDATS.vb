#Region " Imports "

Imports System.Text
Imports ADODB
Imports SERVEROBRLib
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath

#End Region


''' <summary>
''' Manages mandates in the MANDAT table for the current entity. It renders paged lists, history,
''' linked transactions and form data as XML strings, and it performs creation, modification, status
''' changes, deletions, bulk value replacement and XML imports. Most public methods open their own
''' ADODB connection, check IsMdtAccess and report failures through RaiseComException with a numeric
''' prefix. Imports flow from ImplImportMandate through m_GetMandatValue, which fills value and
''' column-type tables reused across mandates, to m_RecordMandat, which validates with m_CtrlMandat
''' and writes with m_ImpMandatInDatabase. Dates are read and written month-first under a US English
''' thread locale and day-first otherwise.
''' </summary>
Public Class ImplMANDATS
    Inherits BASE

#Region "DLL Import"

    '-----------------------------------------------------------
    'PURPOSE: GetThreadLocale - function for culture /language
    'PARAMETERS:
    ' (none)
    'RETURNS:
    '   The Thread Locale identifier
    'NOTES:
    '-----------------------------------------------------------
    <System.Runtime.InteropServices.DllImport("kernel32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Private Shared Function GetThreadLocale() As Integer
    End Function

#End Region

#Region "Private Declarations"
    ''' <summary>
    ''' Message passed to RaiseComException by ImplChgStatusMandat when p_iStatus is none of 0, 1,
    ''' 2, 4 or 5.
    ''' </summary>
    Private Const ERROR1 As String = "Unknown Status"

    ''' <summary>
    ''' Payor code that each mandate read by the beneficiary-node import must carry. m_CtrlMandat
    ''' compares it with the validated PAYEUR only while m_blnIsImpMandatFromBenef is True. It is
    ''' set through CurrentPayor before that import is called.
    ''' </summary>
    Private m_strImpBenefCurPayor As String = Nothing
    ''' <summary>
    ''' Rank copied into the rbenef attribute of every success and reject entry written by
    ''' m_GenXmlRptMandatSuccess and by both m_MandatRptRej overloads. File-import entries therefore
    ''' carry whatever rank was last set, or 0 if none was.
    ''' </summary>
    Private m_iImpBenefCurRank As Integer = 0
    ''' <summary>
    ''' Switches on the payor-match check in m_CtrlMandat. The node-based ImplImportMandate sets it
    ''' True and the file-based one sets it False. Neither resets it on exit, so the value stays on
    ''' the instance until the next import starts.
    ''' </summary>
    Private m_blnIsImpMandatFromBenef As Boolean = False

#End Region


#Region "Public properties"
    ''' <summary>
    ''' Write-only setter for the payor that the beneficiary import must match. There is no getter,
    ''' so the value shows only through rejections with IDS_IMP_MANDAT_ERR16.
    ''' </summary>
    Public WriteOnly Property CurrentPayor() As String
        Set(ByVal Value As String)
            m_strImpBenefCurPayor = Value
        End Set
    End Property
    ''' <summary>
    ''' Write-only setter for the rank echoed in report entries; the class itself never changes it.
    ''' </summary>
    Public WriteOnly Property CurrentRank() As Integer
        Set(ByVal Value As Integer)
            m_iImpBenefCurRank = Value
        End Set
    End Property


#End Region


#Region "Implementations"

    ''' <summary>
    ''' The expected payor starts as an empty string. A beneficiary import run without setting
    ''' CurrentPayor therefore rejects every mandate at the payor-match step, because PAYEUR has
    ''' already been required to be non-empty by then.
    ''' </summary>
    Public Sub New()
        m_strImpBenefCurPayor = ""
    End Sub

    '---------------------------------------------------------------
    'PURPOSE: contrôle qu'une valeur est un entier avant de l'écrire
    '         dans une requête SQL
    'RETURNS:
    '   La valeur sans espaces autour
    '---------------------------------------------------------------
    Private Shared Function m_SqlInteger(ByVal p_strValue As String) As String
        ' Checks that a text holds a plain integer before it is pasted into SQL. After trimming,
        ' one leading minus followed by one or more ASCII digits is accepted. An empty or blank
        ' string, a lone minus, a plus sign, a decimal point or an inner space raises
        ' FormatException: " -42 " returns "-42" and "4 2" throws. A Nothing argument fails on
        ' Trim with NullReferenceException. No range is checked, so a very long digit string still
        ' passes.
        Dim strVal As String = p_strValue.Trim
        ' iStart is 1 when the first character is a minus sign, so the digit scan starts after it.
        Dim iStart As Integer = If(strVal.Length > 0 AndAlso strVal(0) = "-"c, 1, 0)
        ' A length not above iStart means no digit remains, which catches both the empty string
        ' and a lone "-".
        If strVal.Length <= iStart Then
            Throw New FormatException()
        End If
        For iPos As Integer = iStart To strVal.Length - 1
            ' Comparing against '0' and '9' admits only ASCII digits; letters and other Unicode
            ' digits fail here.
            If strVal(iPos) < "0"c OrElse strVal(iPos) > "9"c Then
                Throw New FormatException()
            End If
        Next
        Return strVal
    End Function

    '---------------------------------------------------------------
    'PURPOSE: découpe une date (séparateur /) en parties numériques
    '---------------------------------------------------------------
    Private Shared Function m_SplitDate(ByVal p_strDate As String) As String()
        ' For 5/7/Y, with Y a numeric year, the result is the three digit strings 5, 7 and Y. An
        ' empty piece such as in 5//Y, or a non-numeric one, raises FormatException. The number of
        ' parts is not checked: callers read parts 0, 1 and 2, so input with fewer than three
        ' parts fails there with IndexOutOfRangeException, and extra parts are ignored.
        Dim arrParts() As String = p_strDate.Split("/"c)
        For iPos As Integer = 0 To arrParts.Length - 1
            arrParts(iPos) = m_SqlInteger(arrParts(iPos))
        Next
        Return arrParts
    End Function

    '---------------------------------------------------------------
    'PURPOSE: génére la liste des mandats dans un stringbuilder
    'PARAMETERS:
    '   p_strCurrentPage: page courante
    '
    'RETURNS:
    '   Une représentation XML de la liste
    '
    'EXCEPTION:
    '   -[15000]Error when displaying the list of mandates.
    '   -[15025]IDS_MDTE_ACCESS_ERROR
    '
    'CREATION: 20080716
    '---------------------------------------------------------------
    Public Function ImplLstMandats(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "", Optional ByVal p_strWhere As String = "") As String
        'Elements de réponse XML
        Dim strXml As New StringBuilder("", 4096)
        'SQL
        Dim strSQL As New StringBuilder("", 1024)
        ' The result holds, in order: a <values> block echoing the selection counters, a Base64
        ' copy of the id query and the entity names; the pagination block from GetPagination; and
        ' a <lstmdt> list with one page of mandates in descending IDMANDAT order. p_strWhere is
        ' appended verbatim after the entity filter of all three queries. It must therefore be
        ' empty or continue a WHERE clause, for example by starting with AND. Because the id query
        ' has no joins, it may refer only to MANDAT columns.
        Dim strSQLCOUNT As New StringBuilder("", 1024)
        Dim m_adoConn As New ADODB.Connection
        Dim m_adoCmd As New ADODB.Command
        Dim m_adoRs As ADODB.Recordset = Nothing
        ' Filled by Recordset.GetRows, which returns a two-dimensional array indexed (field, row);
        ' rows are walked through the second dimension.
        Dim arrValues As System.Array
        Dim i As Integer
        Dim strSQLTmp As New StringBuilder("", 256)
        'Options
        Dim m_blnViewOK As Boolean
        Dim m_blnPaging As Boolean
        ' Nesting level returned by BeginTrans. It stays 0 until the transaction opens, and that 0
        ' is what FreeDbContext receives if an error occurs earlier.
        Dim iTrans As Integer = 0
        ' Empty result by default, which the caller gets if the method leaves through the error
        ' path.
        ImplLstMandats = ""

        Try
            InitCommand(m_adoCmd)
            ' The client-side cursor location is set before Open, so every recordset of this
            ' connection uses the client cursor engine.
            m_adoConn.CursorLocation = CursorLocationEnum.adUseClient
            m_adoConn.Open(Dsn_Fi)
            InitConnection(m_adoConn)

            m_adoCmd.ActiveConnection = m_adoConn


            'Option pour savoir si l'utilisateur peut voir cette page
            MyBase.OptionViewList("PAYEFR", "2", MyBase.Entity_Name, m_adoCmd, m_blnViewOK, m_blnPaging)
            ' Dsn_FiType 1 is the dialect that uses TOP and needs no dummy table; the other
            ' branches use FROM DUAL and ROWNUM. For type 1, a permitted view also reads with
            ' uncommitted isolation.
            If m_blnViewOK AndAlso MyBase.Dsn_FiType = 1 Then
                m_adoConn.IsolationLevel = IsolationLevelEnum.adXactReadUncommitted
            End If
            'Initialisation de la pagination
            If m_blnPaging AndAlso String.IsNullOrEmpty(p_strPageSize) Then
                strXml.Append(MyBase.GetPagination(p_strCurrentPage, "20", If(MyBase.Dsn_FiType = 1, "SELECT 0 AS NUMELMNT", "SELECT 0 AS NUMELMNT FROM DUAL"), m_adoCmd))
                m_adoCmd = Nothing
                m_adoConn.Close()
                m_adoConn = Nothing
                ImplLstMandats = strXml.ToString
                '************************ EXIT ********************************
                Exit Function
                '***************************************************************
            ElseIf String.IsNullOrEmpty(p_strPageSize) Then
                ' With paging off and no size given, pages default to 20 rows and the full listing
                ' continues.
                p_strPageSize = "20"
            End If

            ' A transaction wraps the reads and is rolled back after them; nothing in this method
            ' writes.
            iTrans = m_adoConn.BeginTrans

            ' The PAYMDTE access check runs through the same command, inside that transaction.
            If Not MyBase.IsMdtAccess(MyBase.Entity_Name, m_adoCmd, "PAYMDTE") Then
                MyBase.RaiseComException("IDS_MDTE_ACCESS_ERROR")
            End If

            ' The count shares the entity filter, the ENTITE and BENEF joins and p_strWhere with
            ' the list query, so GetPagination counts the same rows the filter can match. The
            ' MANDATCNT join of the list query is not repeated here.
            strSQLCOUNT.Append("SELECT COUNT(*) AS NUMELMNT FROM MANDAT")
            strSQLCOUNT.Append(" LEFT OUTER JOIN ENTITE ON MANDAT.PAYE = ENTITE.VPNAME")
            strSQLCOUNT.Append(" LEFT OUTER JOIN BENEF ON BENEF.BENEF_NAME = MANDAT.PAYEUR AND BENEF.VPNAME = MANDAT.VPNAME")
            strSQLCOUNT.Append(" WHERE MANDAT.VPNAME = '")
            strSQLCOUNT.Append(MyBase.Entity_Name)
            strSQLCOUNT.Append("' ")
            strSQLCOUNT.Append(p_strWhere)
            ' Select-list positions fix the GetValue indexes used below: 0 IDMANDAT, 1 REFERENCE,
            ' 2 payee name, 3 IDCREAN, 4 PAYEUR, 5 DATE_SIGN, 6 RECURRENCE, 7 STATUS, 8 to 16
            ' beneficiary fields, 17 MANDATCNT.CNT. Adding or moving a column shifts every later
            ' index in the row loop.
            strSQL.Append("SELECT MANDAT.IDMANDAT,MANDAT.REFERENCE,ENTITE.NOM,MANDAT.IDCREAN,MANDAT.PAYEUR,MANDAT.DATE_SIGN,MANDAT.RECURRENCE,MANDAT.STATUS,BENEF.BENEF_LABEL,")
            strSQL.Append("BENEF.BENEF_COUNTRY,BENEF.BENEF_BANK_NAME,")
            strSQL.Append("BENEF.BENEF_BANK_COUNTRY,BENEF.BENEF_BIC_CODE,")
            strSQL.Append("BENEF.BENEF_RIB_TYPE,BENEF.BENEF_TOWN,")
            strSQL.Append("BENEF.BENEF_BANK_TOWN,BENEF.BENEF_RIB,MANDATCNT.CNT")
            strSQL.Append(" FROM MANDAT ")
            strSQL.Append(" LEFT OUTER JOIN ENTITE ON MANDAT.PAYE = ENTITE.VPNAME")
            strSQL.Append(" LEFT OUTER JOIN BENEF ON BENEF.BENEF_NAME = MANDAT.PAYEUR AND BENEF.VPNAME = MANDAT.VPNAME")
            strSQL.Append(" LEFT OUTER JOIN MANDATCNT ON MANDATCNT.IDMANDAT = MANDAT.IDMANDAT ")
            strSQL.Append(" WHERE MANDAT.VPNAME = '")
            strSQL.Append(MyBase.Entity_Name)
            strSQL.Append("' ")
            strSQL.Append(p_strWhere)

            ' The <values> block hands the selection state back to the client. ImplChgStatusMandat
            ' and ImplDelMandat read the same four items back as NB_REF, NB_REF_RMV, NB_REF_ALL
            ' and NB_REF_RQ.
            strXml.Append("<values>")
            strXml.Append("<nb_ref><![CDATA[")
            strXml.Append(p_strNbRef)
            strXml.Append("]]></nb_ref>")

            strXml.Append("<nb_ref_rmv><![CDATA[")
            strXml.Append(p_strNbRefRmv)
            strXml.Append("]]></nb_ref_rmv>")

            strXml.Append("<nb_ref_all><![CDATA[")
            strXml.Append(p_NbRefAll.Trim)
            strXml.Append("]]></nb_ref_all>")

            strXml.Append("<nb_ref_rq><![CDATA[")
            ' ImplChgStatusMandat and ImplDelMandat decode this id-only query with Base64ToTxt and
            ' place it inside IN (...) when everything is selected. It must therefore select
            ' exactly one column, and it must share p_strWhere with the list so that ALL means the
            ' rows the user saw.
            strSQLTmp.Append("SELECT IDMANDAT AS NUMELMNT FROM MANDAT WHERE VPNAME = '")
            strSQLTmp.Append(MyBase.Entity_Name)
            strSQLTmp.Append("' ")
            strSQLTmp.Append(p_strWhere)

            strXml.Append(MyBase.TxtToBase64(strSQLTmp.ToString))
            strXml.Append("]]></nb_ref_rq>")

            strXml.Append("<EntityName><![CDATA[")
            strXml.Append(MyBase.Entity_Name.Trim)
            strXml.Append("]]></EntityName>")

            strXml.Append("<FullEntityName><![CDATA[")
            strXml.Append(MyBase.FullEntity_Name.Trim)
            strXml.Append("]]></FullEntityName>")

            strXml.Append("</values>")

            ' Pagination is computed from the count query before the page query runs, on the same
            ' command.
            strXml.Append(MyBase.GetPagination(p_strCurrentPage, p_strPageSize, strSQLCOUNT.ToString, m_adoCmd))

            ' LimiteRow receives the list query, page size, page, ORDER BY expression and dialect
            ' type, and its result becomes the command text.
            m_adoCmd.CommandText = MyBase.LimiteRow(strSQL.ToString, p_strPageSize, p_strCurrentPage, "MANDAT.IDMANDAT DESC", MyBase.Dsn_FiType)

            ' The builder is emptied once its text has been handed to the command.
            strSQL.Remove(0, strSQL.Length)
            m_adoRs = m_adoCmd.Execute

            ' When the page is empty, no <lstmdt> element is written at all, so the client must
            ' cope with its absence.
            If Not m_adoRs.EOF Then
                arrValues = m_adoRs.GetRows
                m_adoRs.Close()
                m_adoRs = Nothing

                ' The v attribute carries Validating_Privilege as 1 or 0.
                If Validating_Privilege Then
                    strXml.Append("<lstmdt v=""1"">")
                Else
                    strXml.Append("<lstmdt v=""0"">")
                End If

                For i = 0 To arrValues.GetLength(1) - 1
                    strXml.Append("<row>")
                    strXml.Append("<id>")
                    strXml.Append(arrValues.GetValue(0, i).ToString)
                    strXml.Append("</id>")
                    strXml.Append("<ref><![CDATA[")
                    strXml.Append(arrValues.GetValue(1, i).ToString)
                    strXml.Append("]]></ref>")
                    strXml.Append("<paye><![CDATA[")
                    strXml.Append(arrValues.GetValue(2, i).ToString)
                    strXml.Append("]]></paye>")
                    strXml.Append("<idcrean><![CDATA[")
                    strXml.Append(arrValues.GetValue(3, i).ToString)
                    strXml.Append("]]></idcrean>")
                    strXml.Append("<payeur><![CDATA[")
                    strXml.Append(arrValues.GetValue(4, i).ToString)
                    strXml.Append("]]></payeur>")
                    strXml.Append("<datesign>")
                    ' A NULL signature date leaves <datesign> empty. Otherwise the format follows
                    ' the thread locale: the 7th of May prints as 05/07/Y under US English and as
                    ' 07/05/Y elsewhere, where Y is the four-digit year.
                    If arrValues.GetValue(5, i) IsNot DBNull.Value Then
                        If GetThreadLocale() = CLocaleId.CEnglish_United_States Then 'English(United-States) Locale ID (LCID)
                            strXml.Append(CDate(arrValues.GetValue(5, i)).ToString("MM/dd/yyyy"))
                        Else
                            strXml.Append(CDate(arrValues.GetValue(5, i)).ToString("dd/MM/yyyy"))
                        End If
                    End If
                    strXml.Append("</datesign>")
                    strXml.Append("<reccur>")
                    strXml.Append(arrValues.GetValue(6, i).ToString)
                    strXml.Append("</reccur>")
                    strXml.Append("<status>")
                    strXml.Append(arrValues.GetValue(7, i).ToString)
                    strXml.Append("</status>")
                    strXml.Append("<benef_label><![CDATA[")
                    strXml.Append(arrValues.GetValue(8, i).ToString)
                    strXml.Append("]]></benef_label>")
                    'Nouvelle tooltip
                    strXml.Append("<FormatToolTipPay>")
                    ' Beneficiary details come from the LEFT OUTER JOIN. For a payor with no BENEF
                    ' row, each of these elements is empty, because DBNull.ToString yields an
                    ' empty string.
                    strXml.Append("<benef_country><![CDATA[")
                    strXml.Append(arrValues.GetValue(9, i).ToString)
                    strXml.Append("]]></benef_country>")
                    strXml.Append("<benef_bank_name><![CDATA[")
                    strXml.Append(arrValues.GetValue(10, i).ToString)
                    strXml.Append("]]></benef_bank_name>")
                    strXml.Append("<benef_bank_country><![CDATA[")
                    strXml.Append(arrValues.GetValue(11, i).ToString)
                    strXml.Append("]]></benef_bank_country>")
                    strXml.Append("<benef_bic_code><![CDATA[")
                    strXml.Append(arrValues.GetValue(12, i).ToString)
                    strXml.Append("]]></benef_bic_code>")
                    strXml.Append("<benef_rib_type>")
                    strXml.Append(arrValues.GetValue(13, i).ToString)
                    strXml.Append("</benef_rib_type>")
                    strXml.Append("<benef_town><![CDATA[")
                    strXml.Append(arrValues.GetValue(14, i).ToString)
                    strXml.Append("]]></benef_town>")
                    strXml.Append("<benef_bank_town><![CDATA[")
                    strXml.Append(arrValues.GetValue(15, i).ToString)
                    strXml.Append("]]></benef_bank_town>")
                    strXml.Append("<benef_rib><![CDATA[")
                    strXml.Append(arrValues.GetValue(16, i).ToString)
                    strXml.Append("]]></benef_rib>")
                    strXml.Append("</FormatToolTipPay>")
                    ' CNT comes from MANDATCNT through an outer join, so a mandate with no row
                    ' there gets an empty <cnt>.
                    strXml.Append("<cnt>")
                    strXml.Append(arrValues.GetValue(17, i).ToString)
                    strXml.Append("</cnt>")
                    strXml.Append("</row>")
                Next

                strXml.Append("</lstmdt>")
            Else
                m_adoRs = Nothing
            End If

            m_adoCmd = Nothing
            ' A rollback rather than a commit ends the read-only transaction.
            m_adoConn.RollbackTrans()
            m_adoConn.Close()
            m_adoConn = Nothing

            ImplLstMandats = strXml.ToString

        Catch ex As Exception
            ' The recordset, command, connection and transaction level go to FreeDbContext before
            ' the error is reported, so whatever was opened is handed over even when the failure
            ' happened part way through.
            MyBase.FreeDbContext(m_adoRs, m_adoCmd, m_adoConn, iTrans)
            ' WriteStackTrace is a shared switch. The first report made while it is False embeds
            ' the stack trace in an XML comment and sets the switch, so later reports carry only
            ' the coded message. Every catch block in this class follows this pattern with its own
            ' code.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15000]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15000]" + ex.Message)
            End If
        Finally
            strSQLCOUNT = Nothing
            strSQL = Nothing
            strSQLTmp = Nothing
        End Try
    End Function

    '---------------------------------------------------------------
    'PURPOSE: construit le XML pour la création d'un mandat
    'PARAMETERS:
    '   p_strXml: Xml a créer
    '   p_oValues: information sur le mandat
    'EXCEPTION:
    '   -[15002]Error when preparing the "Create a mandate".
    'CREATION: 20080725
    'MODIFICATION: 
    '               - 20080905 : support du multi-langue 
    '---------------------------------------------------------------
    Private Sub m_ViewAddMandat(ByRef p_strXml As System.Text.StringBuilder, ByRef p_oValues As REQUESTDATA)
        ' Echoes every key of p_oValues as an element of the same name, with its trimmed value in
        ' CDATA; a key whose value is Nothing gives an empty element. Key names must therefore be
        ' valid XML element names, and element order is whatever order Keys enumerates. Defaults
        ' written by ImplViewMandat, such as PAYE and PAYE_LABEL, are echoed like any other key.
        Dim m_hashTmp As IEnumerator

        'User
        Try
            m_hashTmp = p_oValues.Keys.GetEnumerator
            While m_hashTmp.MoveNext
                p_strXml.Append("<")
                p_strXml.Append(m_hashTmp.Current.ToString)
                p_strXml.Append("><![CDATA[")
                If Not p_oValues.Item(m_hashTmp.Current.ToString) Is Nothing Then
                    p_strXml.Append(p_oValues.Item(m_hashTmp.Current.ToString).ToString.Trim)
                End If
                p_strXml.Append("]]></")
                p_strXml.Append(m_hashTmp.Current.ToString)
                p_strXml.Append(">")
            End While
        Catch ex As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15002]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15002]" + ex.Message)
            End If
        Finally
            m_hashTmp = Nothing
        End Try
    End Sub

    '---------------------------------------------------------------
    'PURPOSE: construit le XML pour la modification 
    '         d'un mandat 
    'PARAMETERS:
    '   p_strXml:       Xml a créer
    '   p_strIdMandat:  Identifiant du mandat
    '   p_oValues:      information sur le mandat
    'EXCEPTION:
    '   -[15008]Error when preparing "Modify a mandate".
    'CREATION: 20080729
    'MODIFICATION: 
    '               - 20080905 : support du multi-langue 
    '---------------------------------------------------------------
    Private Sub m_ViewModMandat(ByRef p_strXml As System.Text.StringBuilder, ByVal p_strIdMandat As String, ByRef p_oValues As REQUESTDATA)
        ' Performs the same echo as m_ViewAddMandat, preceded by <mdtid> holding p_strIdMandat as
        ' given and outside CDATA. This overload rebuilds the modify form from posted values
        ' rather than from the database.
        Dim m_hashTmp As IEnumerator

        'User
        Try
            p_strXml.Append("<mdtid>")
            p_strXml.Append(p_strIdMandat)
            p_strXml.Append("</mdtid>")

            m_hashTmp = p_oValues.Keys.GetEnumerator
            While m_hashTmp.MoveNext
                p_strXml.Append("<")
                p_strXml.Append(m_hashTmp.Current.ToString)
                p_strXml.Append("><![CDATA[")
                If Not p_oValues.Item(m_hashTmp.Current.ToString) Is Nothing Then
                    p_strXml.Append(p_oValues.Item(m_hashTmp.Current.ToString).ToString.Trim)
                End If
                p_strXml.Append("]]></")
                p_strXml.Append(m_hashTmp.Current.ToString)
                p_strXml.Append(">")
            End While
        Catch ex As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15008]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15008]" + ex.Message)
            End If
        Finally
            m_hashTmp = Nothing
        End Try
    End Sub

    '---------------------------------------------------------------
    'PURPOSE: construit le XML pour la modification 
    '         d'un mandat 
    'PARAMETERS:
    '   p_strXml:       Xml a créer
    '   p_strIdMandat:  Identifiant du mandat
    '   p_oCmd:         ADODB Command
    'EXCEPTION:
    '   -[15003] Error when preparing "Modify a mandate"
    '   -[15025]IDS_MDTE_ACCESS_ERROR
    'CREATION: 20080725
    'MODIFICATION: 
    '               - 20080818 : retour d'un code d'exception
    '               - 20080905 : support du multi-langue 
    '               - 16/02/2009 : support des migrations.
    '---------------------------------------------------------------        
    Private Sub m_ViewModMandat(ByRef p_strXml As System.Text.StringBuilder, ByVal p_strIdMandat As String, ByRef p_oCmd As ADODB.Command)
        'SQL
        Dim strSQL As New StringBuilder("", 1024)
        'RS
        Dim m_adoRs As ADODB.Recordset = Nothing
        ' Reads one mandate of the current entity through the caller's command and writes its
        ' fields as form elements. IDCREAN is cut at fixed offsets: characters 0-1 go to COUNTRY,
        ' 2-3 to KEY, 4-6 to CODE, and 28 characters from 7 on, trimmed, to ID. These match the 2,
        ' 2 and 3 character widths used when ImplCreateMandat assembles it. The last cut needs at
        ' least 35 characters; a shorter stored value raises ArgumentOutOfRangeException, reported
        ' as [15003].
        Dim arrVal As System.Array

        Try
            ' Positions 0 to 13 here are the GetValue indexes below. Column 4 (IDCREAN) is read
            ' four times for its fixed-width parts, and column 8 (BENEF_LABEL) only feeds
            ' PAYEUR_LABEL.
            strSQL.Append("SELECT MANDAT.IDMANDAT,MANDAT.REFERENCE,MANDAT.PAYE,ENTITE.NOM,MANDAT.IDCREAN,MANDAT.PAYEUR,MANDAT.DATE_SIGN,MANDAT.RECURRENCE,BENEF.BENEF_LABEL,MANDAT.STATUS,MANDAT.DATE_MIGR_FLAG,MANDAT.DATE_MIGR,MANDAT.CNT_DESC,MANDAT.REFBEFMIGR")
            strSQL.Append(" FROM MANDAT")
            strSQL.Append(" LEFT OUTER JOIN ENTITE ON MANDAT.PAYE = ENTITE.VPNAME")
            strSQL.Append(" LEFT OUTER JOIN BENEF ON BENEF.BENEF_NAME = MANDAT.PAYEUR AND BENEF.VPNAME = MANDAT.VPNAME")
            strSQL.Append(" WHERE MANDAT.VPNAME = '")
            strSQL.Append(MyBase.Entity_Name)
            strSQL.Append("' AND MANDAT.IDMANDAT = ")
            ' The id passes through m_SqlInteger before being pasted, so a non-numeric id raises
            ' FormatException, reported as [15003].
            strSQL.Append(m_SqlInteger(p_strIdMandat))

            p_oCmd.CommandText = strSQL.ToString
            strSQL.Remove(0, strSQL.Length)
            ' Executing on the caller's command keeps this read on ImplViewMandat's connection.
            m_adoRs = p_oCmd.Execute
            If Not m_adoRs.EOF Then
                arrVal = m_adoRs.GetRows
                m_adoRs.Close()
                m_adoRs = Nothing

                p_strXml.Append("<mdtid>")
                p_strXml.Append(arrVal.GetValue(0, 0).ToString)
                p_strXml.Append("</mdtid>")

                p_strXml.Append("<REF><![CDATA[")
                p_strXml.Append(arrVal.GetValue(1, 0).ToString.Trim)
                p_strXml.Append("]]></REF>")

                p_strXml.Append("<PAYE><![CDATA[")
                p_strXml.Append(arrVal.GetValue(2, 0).ToString.Trim)
                p_strXml.Append("]]></PAYE>")

                p_strXml.Append("<PAYE_LABEL><![CDATA[")
                p_strXml.Append(arrVal.GetValue(3, 0).ToString.Trim)
                p_strXml.Append("]]></PAYE_LABEL>")

                p_strXml.Append("<COUNTRY><![CDATA[")
                ' A stored value starting FR12ZZZ, followed by a padded identifier, gives COUNTRY
                ' FR, KEY 12, CODE ZZZ, and the trimmed rest as ID.
                p_strXml.Append(arrVal.GetValue(4, 0).ToString.Substring(0, 2))
                p_strXml.Append("]]></COUNTRY>")

                p_strXml.Append("<KEY><![CDATA[")
                p_strXml.Append(arrVal.GetValue(4, 0).ToString.Substring(2, 2))
                p_strXml.Append("]]></KEY>")

                p_strXml.Append("<CODE><![CDATA[")
                p_strXml.Append(arrVal.GetValue(4, 0).ToString.Substring(4, 3))
                p_strXml.Append("]]></CODE>")

                p_strXml.Append("<ID><![CDATA[")
                p_strXml.Append(arrVal.GetValue(4, 0).ToString.Substring(7, 28).Trim)
                p_strXml.Append("]]></ID>")

                p_strXml.Append("<PAYEUR><![CDATA[")
                p_strXml.Append(arrVal.GetValue(5, 0).ToString.Trim)
                p_strXml.Append("]]></PAYEUR>")

                ' The label joins the trimmed payor code and BENEF_LABEL with " - ". With no BENEF
                ' row it ends in " - " alone.
                p_strXml.Append("<PAYEUR_LABEL><![CDATA[")
                p_strXml.Append(arrVal.GetValue(5, 0).ToString.Trim)
                p_strXml.Append(" - ")
                p_strXml.Append(arrVal.GetValue(8, 0).ToString)
                p_strXml.Append("]]></PAYEUR_LABEL>")

                p_strXml.Append("<DATESIGN><![CDATA[")

                If arrVal.GetValue(6, 0) IsNot DBNull.Value Then
                    If GetThreadLocale() = CLocaleId.CEnglish_United_States Then 'English(United-States) Locale ID (LCID)
                        ' The date goes through ToString and back through CDate, so it is reparsed
                        ' under the current culture before being formatted month-first or
                        ' day-first.
                        p_strXml.Append(CDate(arrVal.GetValue(6, 0).ToString).ToString("MM/dd/yyyy"))
                    Else
                        p_strXml.Append(CDate(arrVal.GetValue(6, 0).ToString).ToString("dd/MM/yyyy"))
                    End If
                End If
                p_strXml.Append("]]></DATESIGN>")

                p_strXml.Append("<TYPERECUR><![CDATA[")
                p_strXml.Append(arrVal.GetValue(7, 0).ToString)
                p_strXml.Append("]]></TYPERECUR>")

                p_strXml.Append("<S>")
                p_strXml.Append(arrVal.GetValue(9, 0).ToString)
                p_strXml.Append("</S>")

                'Migrate
                p_strXml.Append("<DATEMIGROPT>")
                ' DATE_MIGR_FLAG is echoed raw. ImplCreateMandat and ImplModMandat receive it back
                ' as DATEMIGROPT, where "0" makes DATE_MIGR NULL.
                p_strXml.Append(arrVal.GetValue(10, 0).ToString)
                p_strXml.Append("</DATEMIGROPT>")

                p_strXml.Append("<DATEMIGR><![CDATA[")
                If arrVal.GetValue(11, 0) IsNot DBNull.Value Then
                    If GetThreadLocale() = CLocaleId.CEnglish_United_States Then 'English(United-States) Locale ID (LCID)
                        p_strXml.Append(CDate(arrVal.GetValue(11, 0).ToString).ToString("MM/dd/yyyy"))
                    Else
                        p_strXml.Append(CDate(arrVal.GetValue(11, 0).ToString).ToString("dd/MM/yyyy"))
                    End If
                End If
                p_strXml.Append("]]></DATEMIGR>")

                p_strXml.Append("<CNTDESC><![CDATA[")
                p_strXml.Append(arrVal.GetValue(12, 0).ToString.Trim)
                p_strXml.Append("]]></CNTDESC>")

                p_strXml.Append("<REFOLD><![CDATA[")
                p_strXml.Append(arrVal.GetValue(13, 0).ToString)
                p_strXml.Append("]]></REFOLD>")

            Else
                ' With no matching mandate nothing is appended, so the caller's XML holds only its
                ' header elements and the <cmd> it adds.
                m_adoRs.Close()
                m_adoRs = Nothing
            End If
        Catch ex As Exception
            ' Nothing is passed for the command and connection, so FreeDbContext receives only
            ' this method's recordset and the caller's objects stay with ImplViewMandat.
            Dim m_adoCmd As ADODB.Command = Nothing
            Dim m_adoConn As ADODB.Connection = Nothing
            MyBase.FreeDbContext(m_adoRs, m_adoCmd, m_adoConn)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15003]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15003]" + ex.Message)
            End If
        Finally
            strSQL = Nothing
        End Try
    End Sub

    '---------------------------------------------------------------
    'PURPOSE: génération de la représentation XML de la création 
    '         et de la modification d'un mandat 
    'PARAMETERS:
    '   p_strCmd:       Création ou modification d'un mandat 
    '                      ADD, MOD, MOD+
    '   p_strIdMandat:  Identifiant du mandat
    '   p_oValues:      Information sur le mandat
    'RETURNS:
    '   Une représentation XML de la ou les information(s) 
    '
    'EXCEPTION:
    '   -[15001]Error when preparing "Create or modify a mandate".
    'CREATION: 20080717
    'MODIFICATION: 20080727 : CAS AT512
    '               - Ajout de la date de signature 
    '               - Ajout du type de récurence
    '---------------------------------------------------------------
    Public Function ImplViewMandat(ByVal p_strCmd As String, ByVal p_strIdMandat As String, ByRef p_oValues As REQUESTDATA) As String
        'XML
        Dim strXml As New StringBuilder("", 4096)
        'SQL
        Dim strSQL As New StringBuilder("", 512)
        'Connection
        Dim m_adoConn As New ADODB.Connection
        ' Builds the form XML for p_strCmd ADD, MOD or MOD+. It writes entity names, optional
        ' paging echoes, the payee's country, the ICS control status and, except for ADD, whether
        ' a type-6 VIR row outside statuses 3, 5, 7, 13 and 18 references the mandate; then come
        ' the form fields. Any other p_strCmd yields only the header elements, with no fields and
        ' no <cmd>. p_oValues is changed in place when PAYE is defaulted.
        Dim m_adoCmd As New ADODB.Command
        'RecordSet
        Dim m_adoRs As ADODB.Recordset = Nothing

        ImplViewMandat = ""

        Try
            InitCommand(m_adoCmd)
            m_adoConn.CursorLocation = CursorLocationEnum.adUseClient
            m_adoConn.Open(Dsn_Fi)
            InitConnection(m_adoConn)

            m_adoCmd.ActiveConnection = m_adoConn
            ' The access check runs before any XML is built; this method opens no transaction.
            If Not MyBase.IsMdtAccess(MyBase.Entity_Name, m_adoCmd, "PAYMDTE") Then
                MyBase.RaiseComException("IDS_MDTE_ACCESS_ERROR")
            End If

            strXml.Append("<EntityName><![CDATA[")
            strXml.Append(MyBase.Entity_Name.Trim)
            strXml.Append("]]></EntityName>")

            strXml.Append("<FullEntityName><![CDATA[")
            strXml.Append(MyBase.FullEntity_Name.Trim)
            strXml.Append("]]></FullEntityName>")

            'Paye par default est l'entité courante
            If p_oValues.Item("PAYE") Is Nothing OrElse String.IsNullOrEmpty(p_oValues.Item("PAYE").ToString) Then
                ' An absent or empty PAYE defaults to the current entity, with its full name as
                ' PAYE_LABEL. The country lookup below then uses that value, and ADD echoes both.
                p_oValues.Item("PAYE") = MyBase.Entity_Name.Trim
                p_oValues.Item("PAYE_LABEL") = MyBase.FullEntity_Name.Trim
            End If
            'Page en cours pour le retour du résultat
            If Not p_oValues.Item("PG_CUR") Is Nothing Then
                ' PG_CUR and PG_NB are echoed raw, outside CDATA, and only when present.
                strXml.Append("<pgcur>")
                strXml.Append(p_oValues.Item("PG_CUR"))
                strXml.Append("</pgcur>")
            End If
            'PG_NB : Usage Interne : à partir de quel enregistrement on souhaite consulter
            If Not p_oValues.Item("PG_NB") Is Nothing Then
                strXml.Append("<pgnb>")
                strXml.Append(p_oValues.Item("PG_NB"))
                strXml.Append("</pgnb>")
            End If

            'Pays de l'entité
            m_adoCmd.CommandText = "SELECT CODEPAYS FROM SIGN_ENT WHERE VPNAME = '" & p_oValues.Item("PAYE").ToString.Replace("'", "''") & "'"
            m_adoRs = m_adoCmd.Execute
            If Not m_adoRs.EOF Then
                strXml.Append("<CountryPaye>")
                strXml.Append(m_adoRs.Fields("CODEPAYS").Value.ToString.Trim)
                strXml.Append("</CountryPaye>")
            Else
                ' With no SIGN_ENT row, the element is the empty <CountryPaye/>.
                strXml.Append("<CountryPaye/>") 'Pays inconnu
            End If
            m_adoRs.Close()
            m_adoRs = Nothing

            'Controle ICS
            m_adoCmd.CommandText = "SELECT STATUS FROM CTRLKEY WHERE VPNAME = '" & Entity_Name & "' AND IDKEY = 6"
            ' The STATUS of CTRLKEY entry 6 for this entity is echoed as <ctrlics>, or 0 when the
            ' row is missing. Both import methods read the same row and turn on the ICS key check
            ' only when it is 1.
            m_adoRs = m_adoCmd.Execute
            If Not m_adoRs.EOF Then
                strXml.Append("<ctrlics>")
                strXml.Append(m_adoRs.Fields("STATUS").Value.ToString)
                strXml.Append("</ctrlics>")
            Else
                strXml.Append("<ctrlics>0</ctrlics>")
            End If
            m_adoRs.Close()
            m_adoRs = Nothing

            'Si c'est une création on ne contrôle pas si il est utiliser dans des fichiers modifiables.
            If String.Compare(p_strCmd, "ADD") <> 0 Then

                'Control if the MANDATE is in a modifiable transaction.
                If Dsn_FiType = 1 Then
                    ' For MOD and MOD+, MODIFINI is 1 if a qualifying VIR row references the
                    ' mandate and 2 if none does. ImplModMandat reruns this query and requires the
                    ' posted MODIFINI to match, so the value must travel back with the form. Only
                    ' existence matters, hence TOP 1 in dialect 1 and ROWNUM = 1 in the other. The
                    ' id passes m_SqlInteger first.
                    strSQL.Append("SELECT TOP 1 IDTRSVIR FROM VIR WHERE VIR.VIR_TYPE = 6 AND VIR.STATUS NOT IN (3,5,7,13,18) AND VIR.IDMANDAT = ")
                    strSQL.Append(m_SqlInteger(p_strIdMandat))
                    strSQL.Append(" AND VIR.VPNAME = '")
                    strSQL.Append(MyBase.Entity_Name)
                    strSQL.Append("'")
                Else
                    strSQL.Append("SELECT IDTRSVIR FROM VIR WHERE VIR.VIR_TYPE = 6 AND VIR.STATUS NOT IN (3,5,7,13,18) AND VIR.IDMANDAT = ")
                    strSQL.Append(m_SqlInteger(p_strIdMandat))
                    strSQL.Append(" AND VIR.VPNAME = '")
                    strSQL.Append(MyBase.Entity_Name)
                    strSQL.Append("' AND ROWNUM = 1")
                End If
                m_adoCmd.CommandText = strSQL.ToString

                m_adoRs = m_adoCmd.Execute
                If Not m_adoRs.EOF Then
                    strXml.Append("<MODIFINI>1</MODIFINI>") 'Only modify not initiated mandate.
                Else
                    strXml.Append("<MODIFINI>2</MODIFINI>") 'Only modify modifiable mandate.
                End If

                m_adoRs.Close()
                m_adoRs = Nothing

            End If

            ' MOD reads the stored mandate and tags the form MOD+, so the next round arrives as
            ' MOD+. MOD+ rebuilds the fields from the posted values instead of the database. ADD
            ' echoes the posted values with the defaults set above.
            Select Case p_strCmd
                Case "ADD"
                    m_ViewAddMandat(strXml, p_oValues)
                    strXml.Append("<cmd>ADD</cmd>")
                Case "MOD" 'Premiére étape : Sélection des données à modifier
                    m_ViewModMandat(strXml, p_strIdMandat, m_adoCmd)
                    strXml.Append("<cmd>MOD+</cmd>")
                Case "MOD+" 'Deuxiéme étape : Modification
                    m_ViewModMandat(strXml, p_strIdMandat, p_oValues)
                    strXml.Append("<cmd>MOD+</cmd>")
            End Select

            ' Objects are released here on the success path; the error path hands them to
            ' FreeDbContext.
            m_adoCmd = Nothing
            m_adoConn.Close()
            m_adoConn = Nothing

            ImplViewMandat = strXml.ToString

        Catch ex As Exception
            MyBase.FreeDbContext(m_adoRs, m_adoCmd, m_adoConn)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15001]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15001]" + ex.Message)
            End If
        Finally
            strSQL = Nothing
        End Try
    End Function

    '---------------------------------------------------------------
    'PURPOSE: création d'un mandat dans la table MANDAT
    'PARAMETERS:
    '   p_oValues: informations relatives au mandat
    'NOTES:
    '       [Exceptions] : -[15004]Error when creating a mandate.
    '                      -[15025]IDS_MDTE_ACCESS_ERROR
    'CREATION: 26/06/2008
    'MODIFICATION: 07/08/2008 : CAS AT572
    '              14/08/2008 : CAS AT622
    '----------------------------------------------------------------
    Public Sub ImplCreateMandat(ByRef p_oValues As REQUESTDATA)
        'Connection
        Dim m_adoConn As New ADODB.Connection
        ' Inserts one mandate in its own transaction. Values are appended in the exact order of
        ' the column list: reference, payee, assembled creditor id, payor, signature date,
        ' migration flag, migration date, description, recurrence, status, creation time, user
        ' fields, then VPNAME. Missing text items become a single space, and missing dates and
        ' optional numbers become NULL. TYPERECUR is required: a missing one fails on ToString and
        ' is reported as [15004].
        Dim m_adoCmd As New ADODB.Command
        Dim strSQL As New StringBuilder("", 4096)
        Dim strACC As String
        Dim strTMPACC As String
        Dim arrTmp() As String
        Dim iTrans As Integer = 0

        Try
            InitCommand(m_adoCmd)
            m_adoConn.CursorLocation = CursorLocationEnum.adUseClient
            m_adoConn.Open(Dsn_Fi)
            InitConnection(m_adoConn)
            ' Here the transaction opens before the access check, so that check's query runs
            ' inside it.
            iTrans = m_adoConn.BeginTrans

            m_adoCmd.ActiveConnection = m_adoConn
            If Not MyBase.IsMdtAccess(MyBase.Entity_Name, m_adoCmd, "PAYMDTE") Then
                MyBase.RaiseComException("IDS_MDTE_ACCESS_ERROR")
            End If

            ' Any column added to this list needs a value appended at the same position below, or
            ' every later value lands in the wrong column.
            strSQL.Append("INSERT INTO MANDAT (REFERENCE,PAYE,IDCREAN,PAYEUR,DATE_SIGN,DATE_MIGR_FLAG,DATE_MIGR,CNT_DESC,RECURRENCE,STATUS,DATE_TIME_CREA,VUNAME_CREA,")
            strSQL.Append("FULLVUNAME_CREA,VUNAME_LAST_ACTION,FULLVUNAME_LAST_ACTION,VPNAME) values (N'")
            ' A missing REF is stored as N' ' (one space), not NULL; PAYE and PAYEUR follow the
            ' same rule.
            If p_oValues.Item("REF") Is Nothing Then
                strSQL.Append(" ',N'")
            Else
                strSQL.Append(p_oValues.Item("REF").ToString.Replace("'", "''"))
                strSQL.Append("',N'")
            End If

            If p_oValues.Item("PAYE") Is Nothing Then
                strSQL.Append(" ',N'")
            Else
                strSQL.Append(p_oValues.Item("PAYE").ToString.Replace("'", "''"))
                strSQL.Append("',N'")
            End If

            ' The creditor id is assembled from COUNTRY as given, KEY padded to 2, CODE padded to
            ' 3, then ID. For COUNTRY FR, KEY 7, CODE AB and ID X1 the value is "FR7 AB X1".
            ' PadRight never truncates, so a 3-character KEY shifts every later part and
            ' m_ViewModMandat's fixed offsets no longer split it at the same boundaries.
            If p_oValues.Item("COUNTRY") Is Nothing Then
                strTMPACC = ""
                strACC = strTMPACC.PadRight(2, " "c)
            Else
                strACC = p_oValues.Item("COUNTRY").ToString
            End If
            If p_oValues.Item("KEY") Is Nothing Then
                strTMPACC = ""
                strACC = strACC & strTMPACC.PadRight(2, " "c)
            Else
                strACC = strACC & p_oValues.Item("KEY").ToString.PadRight(2, " "c)
            End If

            If p_oValues.Item("CODE") Is Nothing Then
                strTMPACC = ""
                strACC = strACC & strTMPACC.PadRight(3, " "c)
            Else
                strACC = strACC & p_oValues.Item("CODE").ToString.PadRight(3, " "c)
            End If

            ' A missing ID adds nothing, leaving only the 7-character prefix.
            If Not p_oValues.Item("ID") Is Nothing Then
                strACC = strACC & p_oValues.Item("ID").ToString
            End If
            ' Quotes are doubled once, on the whole assembled value, after all parts are joined.
            strSQL.Append(strACC.Replace("'", "''"))

            strSQL.Append("',N'")

            If p_oValues.Item("PAYEUR") Is Nothing Then
                strSQL.Append(" ',")
            Else
                strSQL.Append(p_oValues.Item("PAYEUR").ToString.Replace("'", "''"))
                strSQL.Append("',")
            End If

            ' Builds an ODBC timestamp escape {ts 'yyyy-mm-dd 00:00:00'} from the posted date.
            ' Under US English the first part is the month and the second the day; elsewhere the
            ' order is reversed. One-digit parts get a leading zero, so parts 5, 7 and Y give
            ' Y-05-07 under US English and Y-07-05 otherwise. The year part is copied as given.
            If p_oValues.Item("DATESIGN") Is Nothing Then
                strSQL.Append("NULL,")
            Else
                strSQL.Append("{ts '")
                arrTmp = m_SplitDate(p_oValues.Item("DATESIGN").ToString)
                strSQL.Append(arrTmp(2))
                strSQL.Append("-")
                If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                    If arrTmp(0).Length = 1 Then
                        strSQL.Append("0")
                    End If
                    strSQL.Append(arrTmp(0))
                    strSQL.Append("-")
                    If arrTmp(1).Length = 1 Then
                        strSQL.Append("0")
                    End If
                    strSQL.Append(arrTmp(1))
                Else
                    If arrTmp(1).Length = 1 Then
                        strSQL.Append("0")
                    End If
                    strSQL.Append(arrTmp(1))
                    strSQL.Append("-")
                    If arrTmp(0).Length = 1 Then
                        strSQL.Append("0")
                    End If
                    strSQL.Append(arrTmp(0))
                End If
                strSQL.Append(" 00:00:00'}")
                strSQL.Append(",")
            End If

            ' When present, DATEMIGROPT must be an integer (m_SqlInteger); when absent it becomes
            ' NULL.
            If p_oValues.Item("DATEMIGROPT") Is Nothing Then
                strSQL.Append("NULL")
            Else
                strSQL.Append(m_SqlInteger(p_oValues.Item("DATEMIGROPT").ToString))
            End If
            strSQL.Append(",")

            ' DATE_MIGR is written only when it is non-empty and a flag is present that is not
            ' "0". With flag "0", any posted date is dropped.
            If p_oValues.Item("DATEMIGR") Is Nothing OrElse String.IsNullOrEmpty(p_oValues.Item("DATEMIGR").ToString) OrElse p_oValues.Item("DATEMIGROPT") Is Nothing Then
                strSQL.Append("NULL")
            ElseIf String.Compare(p_oValues.Item("DATEMIGROPT").ToString, "0") = 0 Then
                strSQL.Append("NULL")
            Else
                strSQL.Append("{ts '")
                arrTmp = m_SplitDate(p_oValues.Item("DATEMIGR").ToString)
                strSQL.Append(arrTmp(2))
                strSQL.Append("-")
                If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                    If arrTmp(0).Length = 1 Then
                        strSQL.Append("0")
                    End If
                    strSQL.Append(arrTmp(0))
                    strSQL.Append("-")
                    If arrTmp(1).Length = 1 Then
                        strSQL.Append("0")
                    End If
                    strSQL.Append(arrTmp(1))
                Else
                    If arrTmp(1).Length = 1 Then
                        strSQL.Append("0")
                    End If
                    strSQL.Append(arrTmp(1))
                    strSQL.Append("-")
                    If arrTmp(0).Length = 1 Then
                        strSQL.Append("0")
                    End If
                    strSQL.Append(arrTmp(0))
                End If
                strSQL.Append(" 00:00:00'}")
            End If
            strSQL.Append(",")

            ' CNTDESC is pasted with its quotes doubled; when absent it becomes NULL.
            If p_oValues.Item("CNTDESC") Is Nothing Then
                strSQL.Append("NULL")
            Else
                strSQL.Append("'")
                strSQL.Append(p_oValues.Item("CNTDESC").ToString.Replace("'", "''"))
                strSQL.Append("'")
            End If
            strSQL.Append(",")

            strSQL.Append(m_SqlInteger(p_oValues.Item("TYPERECUR").ToString))
            strSQL.Append(",")

            ' Initial STATUS: INCOMP equal to "OK" gives 3; otherwise a user with
            ' Validating_Privilege gets 1 and anyone else 0. ImplModMandat makes the same choice.
            If p_oValues.Item("INCOMP") Is Nothing Then
                If Validating_Privilege Then
                    strSQL.Append("1")
                Else
                    strSQL.Append("0")
                End If
            Else
                If String.Compare(p_oValues.Item("INCOMP").ToString, "OK") = 0 Then
                    strSQL.Append("3")
                ElseIf Validating_Privilege Then
                    strSQL.Append("1")
                Else
                    strSQL.Append("0")
                End If
            End If

            ' {fn now()} is the ODBC scalar for the current time. The creating user is also
            ' recorded as the last actor.
            strSQL.Append(",{fn now()},'")
            strSQL.Append(User_Name)
            strSQL.Append("',N'")
            strSQL.Append(FullUser_Name.Replace("'", "''"))
            strSQL.Append("','")
            strSQL.Append(User_Name)
            strSQL.Append("',N'")
            strSQL.Append(FullUser_Name.Replace("'", "''"))
            strSQL.Append("','")
            strSQL.Append(MyBase.Entity_Name)
            strSQL.Append("')")


            m_adoCmd.CommandText = strSQL.ToString
            ' Option 128 is adExecuteNoRecords, so ADO builds no recordset for the INSERT.
            m_adoCmd.Execute(, , 128)
            strSQL.Remove(0, strSQL.Length)

            ' The commit happens only after the INSERT succeeds; on error, the open level in
            ' iTrans goes to FreeDbContext.
            m_adoConn.CommitTrans()
            m_adoCmd = Nothing
            m_adoConn.Close()
            m_adoConn = Nothing


        Catch ex As Exception
            ' A fresh Nothing recordset is passed because this method never opens one.
            Dim m_adoRs As ADODB.Recordset = Nothing
            MyBase.FreeDbContext(m_adoRs, m_adoCmd, m_adoConn, iTrans)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15004]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15004]" + ex.Message)
            End If
        Finally
            strACC = Nothing
            strTMPACC = Nothing
            strSQL = Nothing
        End Try

    End Sub

    '---------------------------------------------------------------
    'PURPOSE: modification d'un mandat dans la table MANDAT
    'PARAMETERS:
    '   p_oValues: informations relatives au mandat
    'RETURNS:
    '   False si la modification a réussi
    '
    'EXCEPTION:
    '   -[15007]Error when editing the mandate.
    '   -[15025]IDS_MDTE_ACCESS_ERROR
    '   -[15026]IDS_MDTE_INCOMP_MODIF_TYPE
    '
    'CREATION: 20080709
    'MODIFICATION: 07/08/2008 : CAS AT572
    '               - Contrôle de la valeur de modifini par le contrôle 
    '                 si le mandat est utilisé dans un fichier modifiable.
    '               - 05/08/2008 : CAS AT532 
    '               - 19/08/2008 : CAS AT652 Seul les mandats en création sont modifiables
    '               - 18/02/2009 : Gestion de la migration. 
    '------------------------------------------------------
    Public Function ImplModMandat(ByRef p_oValues As REQUESTDATA) As Boolean
        ' Updates one mandate (MDTID) of the current entity in a transaction and returns False on
        ' success. The posted MODIFINI must agree with the current use check: 1 when a qualifying
        ' VIR row references the mandate, 2 when none does. Mode 1 may change only REFERENCE and
        ' IDCREAN, while mode 2 may change every form field. A second UPDATE moves the mandate to
        ' status 1 for a privileged user when INCOMP is not OK. Only rows with STATUS 0 or 3 are
        ' touched.
        Dim strSQL As New StringBuilder("", 1024)
        Dim strACC As String
        Dim strTMPACC As String
        Dim m_adoConn As New ADODB.Connection
        Dim m_adoCmd As New ADODB.Command
        Dim iTrans As Integer = 0
        ' Set when STATUS should become 1 through the second UPDATE instead of being written in
        ' the first.
        Dim blnChgAvailable As Boolean = False
        Dim arrTmp() As String
        ' bSetModMdt (MODIFINI 2) enables the full field set; bSetModNml (MODIFINI 1) limits the
        ' update to reference and creditor id.
        Dim bSetModMdt As Boolean = False
        Dim bSetModNml As Boolean = False

        ' Starts True, so any exit through the error path reports failure.
        ImplModMandat = True

        Try
            InitCommand(m_adoCmd)
            m_adoConn.CursorLocation = CursorLocationEnum.adUseClient
            m_adoConn.Open(Dsn_Fi)
            InitConnection(m_adoConn)

            m_adoCmd.ActiveConnection = m_adoConn

            If Not MyBase.IsMdtAccess(MyBase.Entity_Name, m_adoCmd, "PAYMDTE") Then
                MyBase.RaiseComException("IDS_MDTE_ACCESS_ERROR")
            End If

            ' Unlike ImplCreateMandat, this method opens its transaction after the access check.
            iTrans = m_adoConn.BeginTrans

            ' A missing MODIFINI is reported before any query runs.
            If p_oValues.Item("MODIFINI") Is Nothing Then
                MyBase.RaiseComException("IDS_MDTE_WRONG_MODIF_TYPE")
            End If

            'Control if the MANDATE is in a modifiable transaction.
            If Dsn_FiType = 1 Then
                ' Same existence test as ImplViewMandat. MDTID must be present and pass
                ' m_SqlInteger; otherwise the error is reported as [15007].
                strSQL.Append("SELECT TOP 1 IDTRSVIR FROM VIR WHERE VIR.VIR_TYPE = 6 AND VIR.STATUS NOT IN (3,5,7,13,18) AND VIR.IDMANDAT = ")
                strSQL.Append(m_SqlInteger(p_oValues.Item("MDTID").ToString))
                strSQL.Append(" AND VIR.VPNAME = '")
                strSQL.Append(MyBase.Entity_Name)
                strSQL.Append("'")
            Else
                strSQL.Append("SELECT IDTRSVIR FROM VIR WHERE VIR.VIR_TYPE = 6 AND VIR.STATUS NOT IN (3,5,7,13,18) AND VIR.IDMANDAT = ")
                strSQL.Append(m_SqlInteger(p_oValues.Item("MDTID").ToString))
                strSQL.Append(" AND VIR.VPNAME = '")
                strSQL.Append(MyBase.Entity_Name)
                strSQL.Append("' AND ROWNUM = 1")
            End If

            m_adoCmd.CommandText = strSQL.ToString
            strSQL.Remove(0, strSQL.Length)

            Dim rs As ADODB.Recordset
            rs = m_adoCmd.Execute

            ' The posted mode must match the current state. A referencing row with MODIFINI 1
            ' passes, and no row with MODIFINI 2 passes; any other pairing is reported as
            ' IDS_MDTE_INCOMP_MODIF_TYPE. A form whose MODIFINI was computed before the mandate's
            ' use changed is therefore turned away.
            If Not rs.EOF Then
                If Not String.Compare(p_oValues.Item("MODIFINI").ToString, "1") = 0 Then
                    MyBase.RaiseComException("IDS_MDTE_INCOMP_MODIF_TYPE")
                End If
            ElseIf Not String.Compare(p_oValues.Item("MODIFINI").ToString, "2") = 0 Then
                MyBase.RaiseComException("IDS_MDTE_INCOMP_MODIF_TYPE")
            End If

            rs.Close()

            ' The two flags are derived from the same MODIFINI text, so at most one of them is
            ' set.
            If String.Compare(p_oValues.Item("MODIFINI").ToString, "1") = 0 Then
                bSetModNml = True
            End If

            'Creanciere/ICS
            If String.Compare(p_oValues.Item("MODIFINI").ToString, "2") = 0 Then
                bSetModMdt = True
            End If

            ' The trailing comma is completed by the REFERENCE assignment, which has no leading
            ' comma; every later assignment brings its own leading comma.
            strSQL.Append("UPDATE MANDAT SET ID_LAST_ACTION = 1,")

            'Reference
            If bSetModMdt OrElse bSetModNml Then
                ' Creanciere
                If p_oValues.Item("REF") Is Nothing Then
                    strSQL.Append("REFERENCE = N' '")
                Else
                    strSQL.Append("REFERENCE = N'")
                    strSQL.Append(p_oValues.Item("REF").ToString.Replace("'", "''"))
                    strSQL.Append("'")
                End If
            End If

            'Initial reference
            If bSetModMdt Then
                ' REFBEFMIGR and PAYE change only in mode 2; absent values become one space.
                If p_oValues.Item("REFOLD") Is Nothing Then
                    strSQL.Append(",REFBEFMIGR = N' '")
                Else
                    strSQL.Append(",REFBEFMIGR = N'")
                    strSQL.Append(p_oValues.Item("REFOLD").ToString.Replace("'", "''"))
                    strSQL.Append("'")
                End If
                'PAYE
                If p_oValues.Item("PAYE") Is Nothing Then
                    strSQL.Append(",PAYE = N' '")
                Else
                    strSQL.Append(",PAYE = N'")
                    strSQL.Append(p_oValues.Item("PAYE").ToString.Replace("'", "''"))
                    strSQL.Append("'")
                End If
            End If

            'Creanciere
            If bSetModMdt OrElse bSetModNml Then
                ' IDCREAN is reassembled exactly as in ImplCreateMandat (COUNTRY, KEY padded to 2,
                ' CODE padded to 3, ID), so both methods produce the layout that m_ViewModMandat
                ' splits.
                If p_oValues.Item("COUNTRY") Is Nothing Then
                    strTMPACC = ""
                    strACC = strTMPACC.PadRight(2, " "c)
                Else
                    strACC = p_oValues.Item("COUNTRY").ToString
                End If
                If p_oValues.Item("KEY") Is Nothing Then
                    strTMPACC = ""
                    strACC = strACC & strTMPACC.PadRight(2, " "c)
                Else
                    strACC = strACC & p_oValues.Item("KEY").ToString.PadRight(2, " "c)
                End If

                If p_oValues.Item("CODE") Is Nothing Then
                    strTMPACC = ""
                    strACC = strACC & strTMPACC.PadRight(3, " "c)
                Else
                    strACC = strACC & p_oValues.Item("CODE").ToString.PadRight(3, " "c)
                End If

                If Not p_oValues.Item("ID") Is Nothing Then
                    strACC = strACC & p_oValues.Item("ID").ToString
                End If

                strSQL.Append(",IDCREAN = N'")
                strSQL.Append(strACC.Replace("'", "''"))
                strSQL.Append("'")
            End If

            'PAYEUR, DATE_SIGN, DATE_MIGR
            If bSetModMdt Then
                'Payeur
                If p_oValues.Item("PAYEUR") Is Nothing Then
                    strSQL.Append(",PAYEUR = N' '")
                Else
                    strSQL.Append(",PAYEUR = N'")
                    strSQL.Append(p_oValues.Item("PAYEUR").ToString.Replace("'", "''"))
                    strSQL.Append("'")
                End If

                ' Mode 2 also rewrites payor, dates, migration flag and description; an absent
                ' DATESIGN sets DATE_SIGN to NULL.
                If p_oValues.Item("DATESIGN") Is Nothing Then
                    strSQL.Append(",DATE_SIGN = NULL")
                Else
                    ' Same {ts} construction and locale-dependent part order as ImplCreateMandat.
                    strSQL.Append(",DATE_SIGN = {ts '")
                    arrTmp = m_SplitDate(p_oValues.Item("DATESIGN").ToString)
                    strSQL.Append(arrTmp(2))
                    strSQL.Append("-")
                    If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                        If arrTmp(0).Length = 1 Then
                            strSQL.Append("0")
                        End If
                        strSQL.Append(arrTmp(0))
                        strSQL.Append("-")
                        If arrTmp(1).Length = 1 Then
                            strSQL.Append("0")
                        End If
                        strSQL.Append(arrTmp(1))
                    Else
                        If arrTmp(1).Length = 1 Then
                            strSQL.Append("0")
                        End If
                        strSQL.Append(arrTmp(1))
                        strSQL.Append("-")
                        If arrTmp(0).Length = 1 Then
                            strSQL.Append("0")
                        End If
                        strSQL.Append(arrTmp(0))
                    End If
                    strSQL.Append(" 00:00:00'}")
                End If

                If p_oValues.Item("DATEMIGROPT") Is Nothing Then
                    strSQL.Append(",DATE_MIGR_FLAG=NULL")
                Else
                    strSQL.Append(",DATE_MIGR_FLAG=")
                    strSQL.Append(m_SqlInteger(p_oValues.Item("DATEMIGROPT").ToString))
                End If
                'Date migration
                If p_oValues.Item("DATEMIGR") Is Nothing OrElse p_oValues.Item("DATEMIGROPT") Is Nothing Then
                    strSQL.Append(",DATE_MIGR=NULL")
                ElseIf String.Compare(p_oValues.Item("DATEMIGROPT").ToString, "0") = 0 Then
                    strSQL.Append(",DATE_MIGR=NULL")
                Else
                    ' Reached only when DATEMIGR and a non-"0" flag are both present. A present
                    ' but empty DATEMIGR reaches m_SplitDate and raises FormatException, reported
                    ' as [15007].
                    strSQL.Append(",DATE_MIGR={ts '")
                    arrTmp = m_SplitDate(p_oValues.Item("DATEMIGR").ToString)
                    strSQL.Append(arrTmp(2))
                    strSQL.Append("-")
                    If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                        If arrTmp(0).Length = 1 Then
                            strSQL.Append("0")
                        End If
                        strSQL.Append(arrTmp(0))
                        strSQL.Append("-")
                        If arrTmp(1).Length = 1 Then
                            strSQL.Append("0")
                        End If
                        strSQL.Append(arrTmp(1))
                    Else
                        If arrTmp(1).Length = 1 Then
                            strSQL.Append("0")
                        End If
                        strSQL.Append(arrTmp(1))
                        strSQL.Append("-")
                        If arrTmp(0).Length = 1 Then
                            strSQL.Append("0")
                        End If
                        strSQL.Append(arrTmp(0))
                    End If
                    strSQL.Append(" 00:00:00'}")
                End If

                ' An absent CNTDESC sets the column to NULL.
                If p_oValues.Item("CNTDESC") Is Nothing Then
                    strSQL.Append(",CNT_DESC=NULL")
                Else
                    strSQL.Append(",CNT_DESC=N'")
                    strSQL.Append(p_oValues.Item("CNTDESC").ToString.Replace("'", "''"))
                    strSQL.Append("'")
                End If

            End If

            ' The last-actor fields are written in both modes.
            strSQL.Append(",VUNAME_LAST_ACTION = '")
            strSQL.Append(User_Name)
            strSQL.Append("'")

            strSQL.Append(",FULLVUNAME_LAST_ACTION = N'")
            strSQL.Append(FullUser_Name.Replace("'", "''"))
            strSQL.Append("'")

            ' An absent MOTIF sets MOTIF_LAST_MODIF to NULL.
            If p_oValues.Item("MOTIF") Is Nothing Then
                strSQL.Append(",MOTIF_LAST_MODIF = NULL")
            Else
                strSQL.Append(",MOTIF_LAST_MODIF = N'")
                strSQL.Append(p_oValues.Item("MOTIF").ToString.Replace("'", "''"))
                strSQL.Append("'")
            End If

            ' The status choice mirrors ImplCreateMandat. INCOMP OK writes 3. A privileged user
            ' leaves STATUS untouched here and sets blnChgAvailable. Anyone else writes 0.
            If p_oValues.Item("INCOMP") Is Nothing Then
                If Validating_Privilege Then
                    blnChgAvailable = True
                Else
                    strSQL.Append(",STATUS = 0")
                End If
            Else
                If String.Compare(p_oValues.Item("INCOMP").ToString, "OK") = 0 Then
                    strSQL.Append(",STATUS = 3")
                ElseIf Validating_Privilege Then
                    blnChgAvailable = True
                Else
                    strSQL.Append(",STATUS = 0")
                End If
            End If

            ' The status guard leaves a mandate in any other status unchanged, with no error. The
            ' affected-row count is not read, so the method still returns False.
            strSQL.Append(" WHERE STATUS in (0,3) AND IDMANDAT =")
            strSQL.Append(m_SqlInteger(p_oValues.Item("MDTID").ToString))
            strSQL.Append(" AND VPNAME = '")
            strSQL.Append(MyBase.Entity_Name)
            strSQL.Append("'")

            m_adoCmd.CommandText = strSQL.ToString
            strSQL.Remove(0, strSQL.Length)
            ' Option 128 (adExecuteNoRecords) again.
            m_adoCmd.Execute(, , 128)

            ' For a privileged user, a second UPDATE sets STATUS 1 with action code 8 and clears
            ' the motive. It shares the status guard, which still matches because the first UPDATE
            ' left STATUS alone in this case.
            If blnChgAvailable Then
                strSQL.Append("UPDATE MANDAT SET STATUS = 1")
                strSQL.Append(", ID_LAST_ACTION = 8")
                strSQL.Append(", MOTIF_LAST_MODIF = ''")

                strSQL.Append(", VUNAME_LAST_ACTION = '")
                strSQL.Append(User_Name)
                strSQL.Append("'")

                strSQL.Append(", FULLVUNAME_LAST_ACTION = N'")
                strSQL.Append(FullUser_Name.Replace("'", "''"))
                strSQL.Append("'")

                strSQL.Append(" WHERE STATUS in (0,3) AND IDMANDAT = ")
                strSQL.Append(m_SqlInteger(p_oValues.Item("MDTID").ToString))
                strSQL.Append(" AND VPNAME = '")
                strSQL.Append(MyBase.Entity_Name)
                strSQL.Append("'")

                m_adoCmd.CommandText = strSQL.ToString
                strSQL.Remove(0, strSQL.Length)
                m_adoCmd.Execute(, , 128)
            End If

            ' Both UPDATEs commit together.
            m_adoConn.CommitTrans()
            m_adoCmd = Nothing
            m_adoConn.Close()
            m_adoConn = Nothing

            ImplModMandat = False

        Catch ex As Exception
            Dim m_adoRs As ADODB.Recordset = Nothing
            MyBase.FreeDbContext(m_adoRs, m_adoCmd, m_adoConn, iTrans)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15007]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15007]" + ex.Message)
            End If
        Finally
            strSQL = Nothing
            strACC = Nothing
            strTMPACC = Nothing
        End Try

    End Function

    '---------------------------------------------------------------
    'PURPOSE: met à jour le status d'un mandat dans la table MANDAT
    '         après sa validation par un autre utilisateur 
    'PARAMETERS:
    '   p_oValues:      informations relatives au mandat
    '   p_iStatus:      Nouveau status
    'RETURNS:
    '   False si la mise à jour a réussi
    'EXCEPTION:
    '   -[15009]Error when validating or rejecting the mandate.
    '   -Unknown Status
    '   -[15025]IDS_MDTE_ACCESS_ERROR
    'CREATION: 20080715
    'MODIFICATION: 20080819 : CAS AT656 : mise à jour du compteur
    '---------------------------------------------------------------
    Public Function ImplChgStatusMandat(ByRef p_oValues As REQUESTDATA, ByVal p_iStatus As Integer) As Boolean
        ' Sets STATUS of the selected mandates to p_iStatus, records an action code and motive,
        ' and touches only mandates whose current status is allowed for that transition. The
        ' selection arrives as the four NB_REF items produced by ImplLstMandats: either ALL with
        ' the Base64 id query, or a list of picked entries. Returns False on success.
        Dim strSQL As New StringBuilder("", 1024)
        'Traitement d'une selection
        Dim strNBRef As String = ""
        Dim strNBRefRmv As String = ""
        Dim strNBRefAll As String = ""
        Dim strNBRefRQ As String = ""
        Dim strSqlHistoSel As New StringBuilder("", 2048)
        ' Entry list read by the picked-entries branch: entries from index 1 on are read, each
        ' holding its id after the first '='.
        Dim arrNBRefRQ() As String = Nothing
        'Connection
        Dim m_adoConn As New ADODB.Connection
        Dim m_adoCmd As New ADODB.Command
        Dim i, idx As Integer
        Dim iTrans As Integer = 0
        'Status
        Dim strStatusMdt As String = ""
        'Motif
        Dim strMotif As String = ""
        Dim strStatus As String = ""

        ' Stays True unless every step completes.
        ImplChgStatusMandat = True

        Try

            'ID action
            If Not p_oValues.Item("CAUSE") Is Nothing Then
                ' CAUSE becomes MOTIF_LAST_MODIF; when absent the motive is empty.
                strMotif = p_oValues.Item("CAUSE").ToString
            End If

            ' p_iStatus picks the action code and the statuses it may start from: 0 gives action 5
            ' from status 1; 1 gives 4 from 0; 2 gives 3 from 0; 4 gives 6 from 0; 5 gives 7 from
            ' 2 or 4. The new STATUS is p_iStatus itself. Any other value, 3 included, is reported
            ' with ERROR1 before the connection opens.
            If p_iStatus = 0 Then 'valide
                strStatus = "5"
                strStatusMdt = "1"
            ElseIf p_iStatus = 1 Then 'invalide
                strStatus = "4"
                strStatusMdt = "0"
            ElseIf p_iStatus = 2 Then 'rejeté
                strStatus = "3"
                strStatusMdt = "0"
            ElseIf p_iStatus = 4 Then 'unreject
                strStatus = "6"
                strStatusMdt = "0"
            ElseIf p_iStatus = 5 Then 'cancel
                strStatus = "7"
                strStatusMdt = "2,4"
            Else
                MyBase.RaiseComException(ERROR1)
            End If

            InitCommand(m_adoCmd)
            m_adoConn.CursorLocation = CursorLocationEnum.adUseClient
            m_adoConn.Open(Dsn_Fi)
            InitConnection(m_adoConn)

            m_adoCmd.ActiveConnection = m_adoConn
            If Not MyBase.IsMdtAccess(MyBase.Entity_Name, m_adoCmd, "PAYMDTE") Then
                MyBase.RaiseComException("IDS_MDTE_ACCESS_ERROR")
            End If


            If Not p_oValues.Item("NB_REF") Is Nothing Then
                strNBRef = p_oValues.Item("NB_REF").ToString
            End If

            If Not p_oValues.Item("NB_REF_RMV") Is Nothing Then
                strNBRefRmv = p_oValues.Item("NB_REF_RMV").ToString
            End If

            If Not p_oValues.Item("NB_REF_ALL") Is Nothing Then
                strNBRefAll = p_oValues.Item("NB_REF_ALL").ToString
            End If

            If Not p_oValues.Item("NB_REF_RQ") Is Nothing Then
                ' NB_REF_RQ is the Base64 id query from ImplLstMandats, decoded back to SQL text.
                strNBRefRQ = MyBase.Base64ToTxt(p_oValues.Item("NB_REF_RQ").ToString)
            End If

            ' The branches below use strSqlHistoSel and arrNBRefRQ as they stand after this call,
            ' which receives both together with the selection and the command.
            MyBase.goAsyncMode(strNBRefAll, strNBRefRQ, strNBRefRmv, strNBRef, strSqlHistoSel, arrNBRefRQ, _
                               m_adoCmd, "MANDAT", "MANDAT.IDMANDAT")

            ' The transaction starts after goAsyncMode, so anything run through the command before
            ' this point is outside it; every UPDATE below shares it.
            iTrans = m_adoConn.BeginTrans

            ' ALL runs one UPDATE over IN (decoded id query). An empty decoded query updates
            ' nothing.
            If String.Compare(strNBRefAll, "ALL") = 0 Then
                If Not String.IsNullOrEmpty(strNBRefRQ) Then
                    strSQL.Append("UPDATE MANDAT SET ID_LAST_ACTION = ")
                    strSQL.Append(strStatus)
                    strSQL.Append(",STATUS = ")
                    strSQL.Append(p_iStatus.ToString)
                    strSQL.Append(", MOTIF_LAST_MODIF = N'")
                    strSQL.Append(strMotif.Replace("'", "''"))
                    strSQL.Append("'")

                    strSQL.Append(", VUNAME_LAST_ACTION = '")
                    strSQL.Append(User_Name)
                    strSQL.Append("'")

                    strSQL.Append(", FULLVUNAME_LAST_ACTION = N'")
                    strSQL.Append(FullUser_Name.Replace("'", "''"))
                    strSQL.Append("'")

                    strSQL.Append(" WHERE MANDAT.IDMANDAT in (")
                    strSQL.Append(strNBRefRQ)
                    strSQL.Append(") AND STATUS in (")
                    strSQL.Append(strStatusMdt)
                    strSQL.Append(") AND MANDAT.VPNAME = '")
                    strSQL.Append(MyBase.Entity_Name)
                    strSQL.Append("' ")

                    ' Ids in strSqlHistoSel are excluded from the ALL update.
                    If strSqlHistoSel.Length <> 0 Then
                        strSQL.Append(" and MANDAT.IDMANDAT not in (")
                        strSQL.Append(strSqlHistoSel.ToString)
                        strSQL.Append(")")
                    End If

                    m_adoCmd.CommandText = strSQL.ToString
                    m_adoCmd.Execute(, , 128)
                End If
            Else
                ' Picked ids are gathered into a comma list and flushed as one UPDATE when the
                ' list passes 2500 characters, or at the last entry. Entries x=12 and x=40 give IN
                ' (12,40). Index 0 is skipped, so an array with a single entry updates nothing.
                For i = 1 To arrNBRefRQ.GetLength(0) - 1
                    'On passe en revue les éléments sélectionnés
                    idx = arrNBRefRQ(i).IndexOf("="c)
                    ' The id is the text after the first '='. With no '=', IndexOf returns -1 and
                    ' the whole entry is taken.
                    If strSqlHistoSel.Length = 0 Then
                        strSqlHistoSel.Append(arrNBRefRQ(i).Substring(idx + 1, arrNBRefRQ(i).Length - 1 - idx))
                    Else
                        strSqlHistoSel.Append(",")
                        strSqlHistoSel.Append(arrNBRefRQ(i).Substring(idx + 1, arrNBRefRQ(i).Length - 1 - idx))
                    End If
                    ' The length test runs after appending, so a batch may exceed 2500 characters
                    ' by one id before it is flushed.
                    If strSqlHistoSel.Length > 2500 Or i = arrNBRefRQ.GetLength(0) - 1 Then
                        strSQL.Append("UPDATE MANDAT SET ID_LAST_ACTION = ")
                        strSQL.Append(strStatus)
                        strSQL.Append(",STATUS = ")
                        strSQL.Append(p_iStatus.ToString)
                        strSQL.Append(", MOTIF_LAST_MODIF = N'")
                        strSQL.Append(strMotif.Replace("'", "''"))
                        strSQL.Append("'")

                        strSQL.Append(", VUNAME_LAST_ACTION = '")
                        strSQL.Append(User_Name)
                        strSQL.Append("'")

                        strSQL.Append(", FULLVUNAME_LAST_ACTION = N'")
                        strSQL.Append(FullUser_Name.Replace("'", "''"))
                        strSQL.Append("'")

                        strSQL.Append(" WHERE MANDAT.IDMANDAT in (")
                        strSQL.Append(strSqlHistoSel.ToString)
                        strSQL.Append(") AND STATUS in (")
                        strSQL.Append(strStatusMdt)
                        strSQL.Append(") AND MANDAT.VPNAME = '")
                        strSQL.Append(MyBase.Entity_Name)
                        strSQL.Append("' ")

                        m_adoCmd.CommandText = strSQL.ToString
                        ' The statement builder and, after execution, the id list are both
                        ' emptied, so each batch starts fresh.
                        strSQL.Remove(0, strSQL.Length)

                        m_adoCmd.Execute(, , 128)
                        strSqlHistoSel.Remove(0, strSqlHistoSel.Length)
                    End If
                Next i
            End If

            ' All batches commit together.
            m_adoConn.CommitTrans()
            m_adoCmd = Nothing 'On libére l'objet Command
            m_adoConn.Close()
            m_adoConn = Nothing 'On libére l'objet Connection

            ImplChgStatusMandat = False

        Catch ex As Exception
            Dim m_adoRs As ADODB.Recordset = Nothing
            MyBase.FreeDbContext(m_adoRs, m_adoCmd, m_adoConn, iTrans)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15009]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15009]" + ex.Message)
            End If
        Finally
            strSQL = Nothing
            strSqlHistoSel = Nothing
            strStatusMdt = Nothing
            strStatus = Nothing
            strMotif = Nothing
        End Try
    End Function

    '---------------------------------------------------------------
    'PURPOSE: génére la liste (xml) des versions d'un mandat
    '
    'PARAMETERS:
    '   p_strCurrentPage: page courante
    '   p_strIdMandat: identifiant du mandat
    '
    'RETURNS:
    '   Une représentation XML de la liste
    'EXCEPTION:
    '   -[15010]Error when display the version list.
    '   -[15025]IDS_MDTE_ACCESS_ERROR
    'CREATION: 20080729
    'MODIFICATION: 20080819 : CAS AT657 : Ajouter un tri sur l'historique
    '---------------------------------------------------------------
    Public Function ImplHstMandats(ByVal p_strIdMandat As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String
        'Elements de réponse XML
        Dim strXml As New StringBuilder("", 4096)
        'SQL
        Dim strSQL As New StringBuilder("", 1024)
        ' Returns pagination plus an <hstmdt> element listing the MANDATHST rows of one mandate,
        ' newest IDMANDATHST first. Unlike ImplLstMandats, paging is client-side: the full query
        ' runs and the recordset is moved to the page start. p_strPageSize must be numeric
        ' whenever rows exist, since CInt is applied to it.
        Dim strSQLCOUNT As New StringBuilder("", 1024)
        Dim m_adoConn As New ADODB.Connection
        Dim m_adoCmd As New ADODB.Command
        Dim m_adoRs As ADODB.Recordset = Nothing
        Dim arrValues As System.Array
        Dim i As Integer

        ImplHstMandats = ""

        Try
            InitCommand(m_adoCmd)
            m_adoConn.CursorLocation = CursorLocationEnum.adUseClient
            m_adoConn.Open(Dsn_Fi)
            InitConnection(m_adoConn)

            m_adoCmd.ActiveConnection = m_adoConn

            If Not MyBase.IsMdtAccess(MyBase.Entity_Name, m_adoCmd, "PAYMDTE") Then
                MyBase.RaiseComException("IDS_MDTE_ACCESS_ERROR")
            End If

            strSQLCOUNT.Append("SELECT COUNT(*) AS NUMELMNT FROM MANDATHST ")
            strSQLCOUNT.Append(" LEFT OUTER JOIN ENTITE ON MANDATHST.PAYE = ENTITE.VPNAME")
            strSQLCOUNT.Append(" LEFT OUTER JOIN BENEF ON BENEF.BENEF_NAME = MANDATHST.PAYEUR AND BENEF.VPNAME = MANDATHST.VPNAME")
            strSQLCOUNT.Append(" WHERE MANDATHST.VPNAME = '")
            strSQLCOUNT.Append(MyBase.Entity_Name)
            strSQLCOUNT.Append("' AND MANDATHST.IDMANDAT = ")
            ' The id passes m_SqlInteger for both queries; a non-numeric id is reported as
            ' [15010].
            strSQLCOUNT.Append(m_SqlInteger(p_strIdMandat))

            ' Positions 0 to 18 fix the GetValue indexes below. This query has no IDMANDAT column,
            ' so index 0 is REFERENCE.
            strSQL.Append("SELECT MANDATHST.REFERENCE,ENTITE.NOM,MANDATHST.IDCREAN,MANDATHST.PAYEUR,MANDATHST.DATE_TIME_CREA,MANDATHST.FULLVUNAME,MANDATHST.STATUS,BENEF.BENEF_LABEL,")
            strSQL.Append("BENEF.BENEF_COUNTRY,BENEF.BENEF_BANK_NAME,")
            strSQL.Append("BENEF.BENEF_BANK_COUNTRY,BENEF.BENEF_BIC_CODE,")
            strSQL.Append("BENEF.BENEF_RIB_TYPE,BENEF.BENEF_TOWN,")
            strSQL.Append("BENEF.BENEF_BANK_TOWN,BENEF.BENEF_RIB,MANDATHST.MOTIF_LAST_MODIF,MANDATHST.IDACTION,MANDATHST.REFBEFMIGR")
            strSQL.Append(" FROM MANDATHST")
            strSQL.Append(" LEFT OUTER JOIN ENTITE ON MANDATHST.PAYE = ENTITE.VPNAME")
            strSQL.Append(" LEFT OUTER JOIN BENEF ON BENEF.BENEF_NAME = MANDATHST.PAYEUR AND BENEF.VPNAME = MANDATHST.VPNAME")
            strSQL.Append(" WHERE MANDATHST.VPNAME = '")
            strSQL.Append(MyBase.Entity_Name)
            strSQL.Append("' AND MANDATHST.IDMANDAT = ")
            strSQL.Append(m_SqlInteger(p_strIdMandat))
            strSQL.Append(" ORDER BY MANDATHST.IDMANDATHST DESC")

            strXml.Append(MyBase.GetPagination(p_strCurrentPage, p_strPageSize, strSQLCOUNT.ToString, m_adoCmd))

            m_adoCmd.CommandText = strSQL.ToString

            strSQL.Remove(0, strSQL.Length)
            m_adoRs = m_adoCmd.Execute

            ' The id attribute repeats p_strIdMandat as given. An empty history still yields an
            ' empty <hstmdt>.
            strXml.Append("<hstmdt id=""")
            strXml.Append(p_strIdMandat)
            strXml.Append(""">")

            If Not m_adoRs.EOF Then
                If Not String.IsNullOrEmpty(p_strCurrentPage) Then
                    ' Page N skips N-1 pages: page 3 with size 20 moves past 40 rows, then
                    ' GetRows(20) takes up to 20, fewer on the last page. An empty
                    ' p_strCurrentPage reads the first page.
                    m_adoRs.Move((CInt(p_strCurrentPage) - 1) * CInt(p_strPageSize))
                    arrValues = m_adoRs.GetRows(CInt(p_strPageSize))
                Else
                    arrValues = m_adoRs.GetRows(CInt(p_strPageSize))
                End If
                m_adoRs.Close()
                m_adoRs = Nothing

                For i = 0 To arrValues.GetLength(1) - 1
                    strXml.Append("<row>")
                    strXml.Append("<ref><![CDATA[")
                    strXml.Append(arrValues.GetValue(0, i).ToString)
                    strXml.Append("]]></ref>")
                    strXml.Append("<paye><![CDATA[")
                    strXml.Append(arrValues.GetValue(1, i).ToString)
                    strXml.Append("]]></paye>")
                    strXml.Append("<idcrean><![CDATA[")
                    strXml.Append(arrValues.GetValue(2, i).ToString)
                    strXml.Append("]]></idcrean>")
                    strXml.Append("<payeur><![CDATA[")
                    strXml.Append(arrValues.GetValue(3, i).ToString)
                    strXml.Append("]]></payeur>")
                    strXml.Append("<datecrea>")
                    ' DATE_TIME_CREA is formatted with its time and without a DBNull test. A NULL
                    ' there makes CDate raise InvalidCastException, and the whole call is reported
                    ' as [15010].
                    If GetThreadLocale() = CLocaleId.CEnglish_United_States Then 'English(United-States) Locale ID (LCID)
                        strXml.Append(CDate(arrValues.GetValue(4, i)).ToString("MM/dd/yyyy HH:mm:ss"))
                    Else
                        strXml.Append(CDate(arrValues.GetValue(4, i)).ToString("dd/MM/yyyy HH:mm:ss"))
                    End If
                    strXml.Append("</datecrea>")
                    strXml.Append("<user><![CDATA[")
                    strXml.Append(arrValues.GetValue(5, i).ToString)
                    strXml.Append("]]></user>")
                    strXml.Append("<status>")
                    strXml.Append(arrValues.GetValue(6, i).ToString)
                    strXml.Append("</status>")
                    strXml.Append("<benef_label><![CDATA[")
                    strXml.Append(arrValues.GetValue(7, i).ToString)
                    strXml.Append("]]></benef_label>")
                    'Nouvelle tooltip
                    strXml.Append("<FormatToolTipPay>")
                    strXml.Append("<benef_country><![CDATA[")
                    strXml.Append(arrValues.GetValue(8, i).ToString)
                    strXml.Append("]]></benef_country>")
                    strXml.Append("<benef_bank_name><![CDATA[")
                    strXml.Append(arrValues.GetValue(9, i).ToString)
                    strXml.Append("]]></benef_bank_name>")
                    strXml.Append("<benef_bank_country><![CDATA[")
                    strXml.Append(arrValues.GetValue(10, i).ToString)
                    strXml.Append("]]></benef_bank_country>")
                    strXml.Append("<benef_bic_code><![CDATA[")
                    strXml.Append(arrValues.GetValue(11, i).ToString)
                    strXml.Append("]]></benef_bic_code>")
                    strXml.Append("<benef_rib_type>")
                    strXml.Append(arrValues.GetValue(12, i).ToString)
                    strXml.Append("</benef_rib_type>")
                    strXml.Append("<benef_town><![CDATA[")
                    strXml.Append(arrValues.GetValue(13, i).ToString)
                    strXml.Append("]]></benef_town>")
                    strXml.Append("<benef_bank_town><![CDATA[")
                    strXml.Append(arrValues.GetValue(14, i).ToString)
                    strXml.Append("]]></benef_bank_town>")
                    strXml.Append("<benef_rib><![CDATA[")
                    strXml.Append(arrValues.GetValue(15, i).ToString)
                    strXml.Append("]]></benef_rib>")
                    strXml.Append("</FormatToolTipPay>")
                    ' MOTIF_LAST_MODIF goes out in CDATA under <m>, IDACTION under <a> and
                    ' REFBEFMIGR under <oldref>.
                    strXml.Append("<m><![CDATA[")
                    strXml.Append(arrValues.GetValue(16, i).ToString)
                    strXml.Append("]]></m>")
                    strXml.Append("<a>")
                    strXml.Append(arrValues.GetValue(17, i).ToString)
                    strXml.Append("</a>")
                    strXml.Append("<oldref><![CDATA[")
                    strXml.Append(arrValues.GetValue(18, i).ToString)
                    strXml.Append("]]></oldref>")
                    strXml.Append("</row>")
                Next
            Else
                m_adoRs = Nothing
            End If

            strXml.Append("</hstmdt>")

            m_adoCmd = Nothing
            m_adoConn.Close()
            m_adoConn = Nothing

            ImplHstMandats = strXml.ToString

        Catch ex As Exception
            MyBase.FreeDbContext(m_adoRs, m_adoCmd, m_adoConn)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15010]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15010]" + ex.Message)
            End If
        Finally
            strSQLCOUNT = Nothing
            strSQL = Nothing
        End Try

    End Function

    '---------------------------------------------------------------
    'PURPOSE: Suppression des mandats sélectionnés
    'NOTES:
    '   Version 26/06/2008
    '   [Modifications]
    '     - 20/07/2008
    '---------------------------------------------------------------
    Public Function ImplDelMandat(ByRef p_oValues As REQUESTDATA) As Boolean
        ' Deletes the selected mandates of the current entity, limited to STATUS 0. It uses the
        ' same selection items, exclusion list and 2500-character batching as ImplChgStatusMandat.
        ' Returns False on success, and errors are reported with code 15006.
        Dim strSQL As New StringBuilder("", 1024)
        'Traitement d'une selection
        Dim strNBRef As String = ""
        Dim strNBRefRmv As String = ""
        Dim strNBRefAll As String = ""
        Dim strNBRefRQ As String = ""
        Dim strSqlHistoSel As New StringBuilder("", 2048)
        Dim arrNBRefRQ() As String = Nothing
        'Connection
        Dim m_adoConn As New ADODB.Connection
        Dim m_adoCmd As New ADODB.Command

        ImplDelMandat = True

        Try
            InitCommand(m_adoCmd)
            m_adoConn.CursorLocation = CursorLocationEnum.adUseClient
            m_adoConn.Open(Dsn_Fi)
            InitConnection(m_adoConn)
            m_adoCmd.ActiveConnection = m_adoConn

            If Not MyBase.IsMdtAccess(MyBase.Entity_Name, m_adoCmd, "PAYMDTE") Then
                MyBase.RaiseComException("IDS_MDTE_ACCESS_ERROR")
            End If

            If Not p_oValues.Item("NB_REF") Is Nothing Then
                strNBRef = p_oValues.Item("NB_REF").ToString
            End If

            If Not p_oValues.Item("NB_REF_RMV") Is Nothing Then
                strNBRefRmv = p_oValues.Item("NB_REF_RMV").ToString
            End If

            If Not p_oValues.Item("NB_REF_ALL") Is Nothing Then
                strNBRefAll = p_oValues.Item("NB_REF_ALL").ToString
            End If

            If Not p_oValues.Item("NB_REF_RQ") Is Nothing Then
                strNBRefRQ = MyBase.Base64ToTxt(p_oValues.Item("NB_REF_RQ").ToString)
            End If

            MyBase.goAsyncMode(strNBRefAll, strNBRefRQ, strNBRefRmv, strNBRef, strSqlHistoSel, arrNBRefRQ, _
                               m_adoCmd, "MANDAT", "MANDAT.IDMANDAT")

            ' Every DELETE below runs in this one transaction, committed at the end.
            m_adoConn.BeginTrans()

            Dim i, idx As Integer

            ' ALL runs one DELETE over the decoded id query, minus the excluded ids.
            If String.Compare(strNBRefAll, "ALL") = 0 Then
                If Not String.IsNullOrEmpty(strNBRefRQ) Then
                    strSQL.Append("DELETE FROM MANDAT ")
                    strSQL.Append(" WHERE STATUS = 0 AND MANDAT.IDMANDAT in (")
                    strSQL.Append(strNBRefRQ)
                    strSQL.Append(") AND VPNAME = '")
                    strSQL.Append(MyBase.Entity_Name)
                    strSQL.Append("' ")

                    If strSqlHistoSel.Length <> 0 Then
                        strSQL.Append(" and MANDAT.IDMANDAT not in (")
                        strSQL.Append(strSqlHistoSel.ToString)
                        strSQL.Append(")")
                    End If

                    m_adoCmd.CommandText = strSQL.ToString
                    m_adoCmd.Execute(, , 128)
                End If
            Else
                ' Picked entries are batched exactly as in ImplChgStatusMandat, including skipping
                ' index 0.
                For i = 1 To arrNBRefRQ.GetLength(0) - 1
                    'On passe en revue les éléments sélectionnés
                    idx = arrNBRefRQ(i).IndexOf("="c)
                    If strSqlHistoSel.Length = 0 Then
                        strSqlHistoSel.Append(arrNBRefRQ(i).Substring(idx + 1, arrNBRefRQ(i).Length - 1 - idx))
                    Else
                        strSqlHistoSel.Append(",")
                        strSqlHistoSel.Append(arrNBRefRQ(i).Substring(idx + 1, arrNBRefRQ(i).Length - 1 - idx))
                    End If
                    If strSqlHistoSel.Length > 2500 Or i = arrNBRefRQ.GetLength(0) - 1 Then
                        strSQL.Append("DELETE FROM MANDAT ")
                        strSQL.Append(" WHERE STATUS = 0 AND MANDAT.IDMANDAT in (")
                        strSQL.Append(strSqlHistoSel.ToString)
                        strSQL.Append(") AND VPNAME = '")
                        strSQL.Append(MyBase.Entity_Name)
                        strSQL.Append("'")


                        m_adoCmd.CommandText = strSQL.ToString
                        strSQL.Remove(0, strSQL.Length)

                        m_adoCmd.Execute(, , 128)
                        strSqlHistoSel.Remove(0, strSqlHistoSel.Length)
                    End If
                Next i
            End If

            m_adoConn.CommitTrans()
            m_adoCmd = Nothing
            m_adoConn.Close()
            m_adoConn = Nothing
            strSQL = Nothing
            strSqlHistoSel = Nothing
            ImplDelMandat = False
        Catch ex As Exception
            strSQL = Nothing
            strSqlHistoSel = Nothing
            If Not m_adoCmd Is Nothing Then
                m_adoCmd = Nothing
            End If
            If Not m_adoConn Is Nothing Then
                m_adoConn = Nothing
            End If
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15006]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15006]" + ex.Message)
            End If
        End Try
    End Function

    '---------------------------------------------------------------
    'PURPOSE: Suppression d'un mandat
    '
    'PARAMETERS:
    '   p_strIdMandat: identifiant du mandat
    '
    'NOTES:
    '   Version 20/07/2008
    '   [Modifications]
    '             - 20/07/2008 : Supprimer seulement les mandats non utilisés (cas AT578)
    '             - 16/07/2008 : Supprimer seulements les mandat en création (CAS AT451)
    '---------------------------------------------------------------
    Public Sub ImplSuppMandat(ByVal p_strIdMandat As String)
        'Connection
        Dim m_adoConn As New ADODB.Connection
        ' Deletes a single mandate of the current entity, but only when its STATUS is 3; any other
        ' status, or an unknown id, deletes nothing and raises no error. No transaction is opened,
        ' and the id must pass m_SqlInteger.
        Dim m_adoCmd As New ADODB.Command
        Dim strSQL As New StringBuilder("", 1024)

        Try
            InitCommand(m_adoCmd)
            m_adoConn.CursorLocation = CursorLocationEnum.adUseClient
            m_adoConn.Open(Dsn_Fi)
            InitConnection(m_adoConn)

            m_adoCmd.ActiveConnection = m_adoConn
            If Not MyBase.IsMdtAccess(MyBase.Entity_Name, m_adoCmd, "PAYMDTE") Then
                MyBase.RaiseComException("IDS_MDTE_ACCESS_ERROR")
            End If

            strSQL.Append("DELETE FROM MANDAT WHERE VPNAME = '")
            strSQL.Append(MyBase.Entity_Name)
            strSQL.Append("' AND STATUS = 3 AND IDMANDAT = ")
            strSQL.Append(m_SqlInteger(p_strIdMandat))

            m_adoCmd.CommandText = strSQL.ToString
            m_adoCmd.Execute(, , 128)

            m_adoCmd = Nothing
            m_adoConn.Close()
            m_adoConn = Nothing
        Catch ex As Exception
            Dim m_adoRs As ADODB.Recordset = Nothing
            MyBase.FreeDbContext(m_adoRs, m_adoCmd, m_adoConn)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15022]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15022]" + ex.Message)
            End If
        Finally
            strSQL = Nothing
        End Try
    End Sub

    '---------------------------------------------------------------
    'PURPOSE: lit les valeurs d'un mandat dans le xml
    '
    'NOTES:
    'Param:
    '   [in] p_oHashMandatValue : le hashtable qui sera rempli par les valeurs du xml
    '   [in] p_objXmlDoc: objet xml contenant les valeurs du xml
    '   [in] p_oHashMandatType: hash table avec la name des colonne et le type
    '---------------------------------------------------------------
    Private Sub m_GetMandatValue(ByRef p_oHashMandatValue As Hashtable, _
                                 ByRef p_objXmlDoc As XPath.XPathNavigator, _
                                 ByRef p_oHashMandatType As Hashtable)
        ' Fills the value table from one parsed mandate. The first call, on an empty table,
        ' creates every key in both tables with Add, which throws on a duplicate, so both tables
        ' must start empty. Later calls reset IDMANDAT and PAYEUR_LABEL and overwrite only the
        ' XML-derived keys. Constant entries such as SOURCE, STATUS and VPNAME, and whatever
        ' m_CtrlMandat wrote into VUNAME_CREA and FULLVUNAME_CREA, carry over to the next mandate.
        ' The type table is filled once and reused.
        Try
            If p_oHashMandatValue.Count > 0 Then
                'Initialisation des variables
                p_oHashMandatValue("IDMANDAT") = ""
                p_oHashMandatValue("PAYEUR_LABEL") = ""

                ' The KEY/ entries hold the lookup key of an existing mandate; the plain entries
                ' hold the data block, which m_CtrlMandat validates separately.
                SetTagValue(p_oHashMandatValue, "KEY/IDCREAN", _
                                "//mandate_list/mandate/key/idcreditor", p_objXmlDoc, True)
                SetTagValue(p_oHashMandatValue, "KEY/REFERENCE", _
                                "//mandate_list/mandate/key/reference", p_objXmlDoc, True)

                '2nd block of data
                SetTagValue(p_oHashMandatValue, "REFERENCE", _
                                "//mandate_list/mandate/data/reference", p_objXmlDoc, True)

                SetTagValue(p_oHashMandatValue, "PAYE", _
                                "//mandate_list/mandate/data/payee_alias", p_objXmlDoc, True)

                SetTagValue(p_oHashMandatValue, "IDCREAN", _
                                "//mandate_list/mandate/data/idcreditor", p_objXmlDoc, True)

                SetTagValue(p_oHashMandatValue, "PAYEUR", _
                                "//mandate_list/mandate/data/payor_code", p_objXmlDoc, True)

                SetTagValue(p_oHashMandatValue, "DATE_SIGN", _
                                "//mandate_list/mandate/data/sign_date", p_objXmlDoc, True)

                SetTagValue(p_oHashMandatValue, "RECURRENCE", _
                                "//mandate_list/mandate/data/recurrence_type", p_objXmlDoc, True)

                SetTagValue(p_oHashMandatValue, "DATE_MIGR_FLAG", _
                                "//mandate_list/mandate/data/migrate", p_objXmlDoc, True)

                SetTagValue(p_oHashMandatValue, "DATE_MIGR", _
                                "//mandate_list/mandate/data/migration_date", p_objXmlDoc, True)

                SetTagValue(p_oHashMandatValue, "CNT_DESC", _
                                "//mandate_list/mandate/data/contract_description", p_objXmlDoc, True)

                SetTagValue(p_oHashMandatValue, "REFBEFMIGR", _
                               "//mandate_list/mandate/data/refmdt_beforemigration", p_objXmlDoc, True)
            Else
                'Création du mandat
                p_oHashMandatValue.Add("IDMANDAT", "")
                ' Every value key needs a type entry, because m_ImpMandatInDatabase reads
                ' p_oHashMandatType(key).ToString for each column it writes.
                p_oHashMandatType.Add("IDMANDAT", "INTEGER")

                ' SOURCE and the other constant entries below become insert columns for new
                ' mandates; for updates, m_CanGetValue filters them out.
                p_oHashMandatValue.Add("SOURCE", "1")
                p_oHashMandatType.Add("SOURCE", "INTEGER")


                SetTagValue(p_oHashMandatValue, "KEY/IDCREAN", _
                                "//mandate_list/mandate/key/idcreditor", p_objXmlDoc, True)
                p_oHashMandatType.Add("KEY/IDCREAN", "STRING")

                SetTagValue(p_oHashMandatValue, "KEY/REFERENCE", _
                                "//mandate_list/mandate/key/reference", p_objXmlDoc, True)
                p_oHashMandatType.Add("KEY/REFERENCE", "STRING")

                SetTagValue(p_oHashMandatValue, "REFERENCE", _
                                "//mandate_list/mandate/data/reference", p_objXmlDoc, True)
                p_oHashMandatType.Add("REFERENCE", "STRING")

                SetTagValue(p_oHashMandatValue, "PAYE", _
                                "//mandate_list/mandate/data/payee_alias", p_objXmlDoc, True)
                p_oHashMandatType.Add("PAYE", "STRING")

                SetTagValue(p_oHashMandatValue, "IDCREAN", _
                                "//mandate_list/mandate/data/idcreditor", p_objXmlDoc, True)
                p_oHashMandatType.Add("IDCREAN", "STRING")

                SetTagValue(p_oHashMandatValue, "PAYEUR", _
                                "//mandate_list/mandate/data/payor_code", p_objXmlDoc, True)
                p_oHashMandatType.Add("PAYEUR", "STRING")

                p_oHashMandatValue.Add("PAYEUR_LABEL", "")
                p_oHashMandatType.Add("PAYEUR_LABEL", "STRING")

                SetTagValue(p_oHashMandatValue, "DATE_SIGN", _
                                "//mandate_list/mandate/data/sign_date", p_objXmlDoc, True)
                p_oHashMandatType.Add("DATE_SIGN", "DATE")

                SetTagValue(p_oHashMandatValue, "RECURRENCE", _
                                "//mandate_list/mandate/data/recurrence_type", p_objXmlDoc, True)
                p_oHashMandatType.Add("RECURRENCE", "INTEGER")

                ' Here the last SetTagValue argument is False for the four migration-related tags,
                ' while the refill branch above passes True for them.
                SetTagValue(p_oHashMandatValue, "DATE_MIGR_FLAG", _
                                "//mandate_list/mandate/data/migrate", p_objXmlDoc, False)
                p_oHashMandatType.Add("DATE_MIGR_FLAG", "INTEGER")

                SetTagValue(p_oHashMandatValue, "DATE_MIGR", _
                                "//mandate_list/mandate/data/migration_date", p_objXmlDoc, False)
                p_oHashMandatType.Add("DATE_MIGR", "DATE")

                SetTagValue(p_oHashMandatValue, "CNT_DESC", _
                                "//mandate_list/mandate/data/contract_description", p_objXmlDoc, False)
                p_oHashMandatType.Add("CNT_DESC", "STRING")

                SetTagValue(p_oHashMandatValue, "REFBEFMIGR", _
                              "//mandate_list/mandate/data/refmdt_beforemigration", p_objXmlDoc, False)
                p_oHashMandatType.Add("REFBEFMIGR", "STRING")

                ' Imported mandates are inserted with STATUS 1.
                p_oHashMandatValue.Add("STATUS", "1")
                p_oHashMandatType.Add("STATUS", "INTEGER")

                p_oHashMandatValue.Add("VUNAME_LAST_ACTION", User_Name)
                p_oHashMandatType.Add("VUNAME_LAST_ACTION", "STRING")

                p_oHashMandatValue.Add("FULLVUNAME_LAST_ACTION", FullUser_Name)
                p_oHashMandatType.Add("FULLVUNAME_LAST_ACTION", "STRING")

                p_oHashMandatValue.Add("MOTIF_LAST_MODIF", "$SYSTEM_UPDATE$")
                p_oHashMandatType.Add("MOTIF_LAST_MODIF", "STRING")

                ' The ODBC escape {fn now()} is stored as text with type DATE; how it reaches the
                ' SQL depends on FormatValue.
                p_oHashMandatValue.Add("DATE_TIME_CREA", "{fn now()}")
                p_oHashMandatType.Add("DATE_TIME_CREA", "DATE")

                ' The creator fields start empty and are set to the current user by m_CtrlMandat
                ' when the mandate turns out to be new.
                p_oHashMandatValue.Add("VUNAME_CREA", "")
                p_oHashMandatType.Add("VUNAME_CREA", "STRING")

                p_oHashMandatValue.Add("FULLVUNAME_CREA", "")
                p_oHashMandatType.Add("FULLVUNAME_CREA", "STRING")


                ' VPNAME also serves as the entity filter of the import UPDATE.
                p_oHashMandatValue.Add("VPNAME", Entity_Name)
                p_oHashMandatType.Add("VPNAME", "STRING")

            End If


        Catch ex As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15012]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15012]" + ex.Message)
            End If
        End Try
    End Sub

    '---------------------------------------------------------------
    'PURPOSE: contrôle les valeurs d'un mandat à importer
    'NOTES:
    '---------------------------------------------------------------
    Private Function m_CtrlMandat(ByRef p_oHashMandatValue As Hashtable, _
                                  ByRef p_hwdRptRejectFile As System.IO.StreamWriter, _
                                  ByVal p_intI As Integer, _
                                  ByRef p_oCmd As ADODB.Command, _
                                  ByRef p_iMode As Integer, _
                                  ByRef p_iNbOfRej As Integer, _
                                  ByVal p_blnCheckIcsKey As Boolean, _
                                  ByVal p_iMigrate As Boolean) As Boolean
        ' Validates one mandate in a fixed order and stops at the first failure. It writes a
        ' reject entry through m_MandatRptRej, which counts the rejection, and leaves with Exit
        ' Try, so the result is False and one entry is written. On success it has also set p_iMode
        ' to 1 (new) or 2 (existing), turned DATE_MIGR_FLAG into "0" or "1", and filled
        ' PAYEUR_LABEL, the creator fields and possibly DATE_MIGR and REFBEFMIGR.
        Dim strTmpVal As String
        Dim strSQL As New System.Text.StringBuilder("", 256)
        Dim m_adoRs As ADODB.Recordset = Nothing
        ' Set True only after every check passes; every rejection and every error leave it False.
        Dim blnMandateOK As Boolean = False

        Try
            'Payé
            strTmpVal = p_oHashMandatValue("PAYE").ToString
            ' The payee must be non-empty and must name an ENTITE row whose TYPE_PARTENAIRE is not
            ' 1.
            If String.IsNullOrEmpty(strTmpVal) Then
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR1", "", p_iNbOfRej)
                Exit Try
            End If

            strSQL.Append(" select count(*) as NUMELMNT from ENTITE where ENTITE.TYPE_PARTENAIRE<>1 ")
            strSQL.Append(" AND ENTITE.VPNAME = '")
            strSQL.Append(strTmpVal.Replace("'", "''"))
            strSQL.Append("'")

            ' A failing query becomes a rejection carrying the database message, not an error, so
            ' the import moves on to the next mandate.
            Try
                p_oCmd.CommandText = strSQL.ToString
                m_adoRs = p_oCmd.Execute
                strSQL.Remove(0, strSQL.Length)
            Catch ex As Exception
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_ERREUR_DE_R", ex.Message, p_iNbOfRej)
                MyBase.FreeDbContext(m_adoRs, Nothing, Nothing)
                Exit Try
            End Try

            If CInt(m_adoRs.Fields("NUMELMNT").Value) = 0 Then
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR2", "", p_iNbOfRej)
                Exit Try
            End If

            m_adoRs.Close()
            m_adoRs = Nothing

            'Payeur
            strTmpVal = p_oHashMandatValue("PAYEUR").ToString
            If String.IsNullOrEmpty(strTmpVal) Then
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR3", "", p_iNbOfRej)
                Exit Try
            End If

            ' The payor must be a BENEF of this entity with a non-NULL RIB, TYPE 2 or 3, and a
            ' bank country in the list from GetSEPAZoneSQLList. Its label is kept for the success
            ' report.
            strSQL.Append("select BENEF_LABEL from BENEF where VPNAME='")
            strSQL.Append(Entity_Name)
            strSQL.Append("' AND BENEF.BENEF_NAME =N'")
            strSQL.Append(strTmpVal.Replace("'", "''"))
            strSQL.Append("' and not BENEF_RIB Is Null and (TYPE=2 Or TYPE=3)")
            strSQL.Append(" AND BENEF.BENEF_BANK_COUNTRY IN (")
            strSQL.Append(MyBase.GetSEPAZoneSQLList)
            strSQL.Append(")")

            Try
                p_oCmd.CommandText = strSQL.ToString
                m_adoRs = p_oCmd.Execute
                strSQL.Remove(0, strSQL.Length)
            Catch ex As Exception
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_ERREUR_DE_R", ex.Message, p_iNbOfRej)
                MyBase.FreeDbContext(m_adoRs, Nothing, Nothing)
                Exit Try
            End Try


            If m_adoRs.EOF Then
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR4", "", p_iNbOfRej)
                Exit Try
            End If
            p_oHashMandatValue("PAYEUR_LABEL") = m_adoRs.Fields("BENEF_LABEL").Value.ToString
            m_adoRs.Close()
            m_adoRs = Nothing

            'Check the payor is the same of beneficiairy if import from beneficiairy.
            If m_blnIsImpMandatFromBenef AndAlso String.Compare(m_strImpBenefCurPayor, strTmpVal) <> 0 Then
                ' In a beneficiary import, the validated payor must equal CurrentPayor;
                ' String.Compare here is case-sensitive.
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR16", "", p_iNbOfRej)
                Exit Try
            End If


            'key/idcreance
            strTmpVal = p_oHashMandatValue("KEY/IDCREAN").ToString
            ' Key creditor id: 1 to 35 characters. When it is at least 2 long, its first two
            ' characters must be a country code that GetCountryNameFromCountryCode recognises. A
            ' one-character value skips the country test.
            If String.IsNullOrEmpty(strTmpVal) Then
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR7", "(key)", p_iNbOfRej)
                Exit Try
            End If
            If strTmpVal.Length > 35 Then
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR5", "(key)", p_iNbOfRej)
                Exit Try
            End If
            If strTmpVal.Length >= 2 Then
                If String.IsNullOrEmpty(GetCountryNameFromCountryCode(strTmpVal.Substring(0, 2))) Then
                    m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR6", "(key)", p_iNbOfRej)
                    Exit Try
                End If
            End If

            'key/ref
            strTmpVal = p_oHashMandatValue("KEY/REFERENCE").ToString
            ' Key reference: 1 to 35 characters.
            If String.IsNullOrEmpty(strTmpVal) Then
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR9", "(key)", p_iNbOfRej)
                Exit Try
            End If
            If strTmpVal.Length > 35 Then
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR8", "(key)", p_iNbOfRej)
                Exit Try
            End If

            'idcrean
            strTmpVal = p_oHashMandatValue("IDCREAN").ToString
            ' The data-block creditor id gets the same checks, reported without the (key) detail.
            If String.IsNullOrEmpty(strTmpVal) Then
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR7", "", p_iNbOfRej)
                Exit Try
            End If

            If strTmpVal.Length > 35 Then
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR5", "", p_iNbOfRej)
                Exit Try
            End If
            If strTmpVal.Length >= 2 Then
                If String.IsNullOrEmpty(GetCountryNameFromCountryCode(strTmpVal.Substring(0, 2))) Then

                    m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR6", "", p_iNbOfRej)
                    Exit Try
                End If
            End If

            ' With the ICS check on, characters 2-3 must equal GetIcsKey of the whole value; for a
            ' value starting FR12, the 12 is compared with the computed key. A value shorter than
            ' 4 characters fails in Substring and goes to this method's error handler ([15014]).
            If p_blnCheckIcsKey Then
                If String.Compare(strTmpVal.Substring(2, 2), MyBase.GetIcsKey(strTmpVal)) <> 0 Then
                    m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_ICS_KEY_CTRLERR", "", p_iNbOfRej)
                    Exit Try
                End If
            End If

            'ref
            strTmpVal = p_oHashMandatValue("REFERENCE").ToString
            ' Data reference: 1 to 35 characters.
            If String.IsNullOrEmpty(strTmpVal) Then
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR9", "", p_iNbOfRej)
                Exit Try
            End If

            If strTmpVal.Length > 35 Then
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR8", "", p_iNbOfRej)
                Exit Try
            End If

            'datesign
            strTmpVal = p_oHashMandatValue("DATE_SIGN").ToString
            ' The signature date is required and must satisfy IsValidDate.
            If String.IsNullOrEmpty(strTmpVal) Then
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR11", "", p_iNbOfRej)
                Exit Try
            End If

            If Not MyBase.IsValidDate(strTmpVal) Then
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR10", "", p_iNbOfRej)
                Exit Try
            End If

            'Migration
            strTmpVal = p_oHashMandatValue("DATE_MIGR_FLAG").ToString
            ' With no migration flag, a creditor id starting FR and a reference starting ++ mark
            ' the mandate as migrated, and its migration date is copied from the signature date.
            ' Otherwise the mandate is rejected in migrate mode, or marked new ("0") outside it.
            ' The FR test needs the creditor id to be at least 2 characters long.
            If String.IsNullOrEmpty(strTmpVal) Then
                If String.Compare(p_oHashMandatValue("IDCREAN").ToString.Substring(0, 2), "FR") = 0 AndAlso _
                   p_oHashMandatValue("REFERENCE").ToString.Length >= 2 AndAlso _
                   String.Compare(p_oHashMandatValue("REFERENCE").ToString.Substring(0, 2), "++") = 0 Then
                    p_oHashMandatValue("DATE_MIGR_FLAG") = "1"
                    p_oHashMandatValue("DATE_MIGR") = p_oHashMandatValue("DATE_SIGN")
                Else
                    If p_iMigrate Then 'Mandate migrate flag missing
                        Call m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MDTE_ERR19", "", p_iNbOfRej)
                        Exit Try
                    Else
                        p_oHashMandatValue("DATE_MIGR_FLAG") = "0"
                    End If
                End If
            Else
                ' Explicit values are case-sensitive: NEW becomes "0", MIGRATE becomes "1", and
                ' anything else is rejected.
                Select Case strTmpVal
                    Case "NEW"
                        p_oHashMandatValue("DATE_MIGR_FLAG") = "0"
                    Case "MIGRATE"
                        p_oHashMandatValue("DATE_MIGR_FLAG") = "1"
                    Case Else
                        Call m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MDTE_ERR20", "", p_iNbOfRej)
                        Exit Try
                End Select
            End If

            'check if migrated mandate info
            If p_iMigrate AndAlso String.Compare(p_oHashMandatValue("DATE_MIGR_FLAG").ToString, "1") <> 0 Then
                ' A migrate-mode import accepts only migrated mandates.
                Call m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_MDT_NOT_MIGRMDTE", "", p_iNbOfRej)
                Exit Try
            End If

            ' A migrated mandate needs a migration date of exactly 10 characters that IsValidDate
            ' accepts: 05/07/Y with a four-digit Y passes the length test, 5/7/Y does not.
            If String.Compare(p_oHashMandatValue("DATE_MIGR_FLAG").ToString, "1") = 0 Then
                strTmpVal = p_oHashMandatValue("DATE_MIGR").ToString
                If String.IsNullOrEmpty(strTmpVal) Then
                    m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MDTE_ERR21", "", p_iNbOfRej)
                    Exit Try
                ElseIf strTmpVal.Length <> 10 OrElse Not MyBase.IsValidDate(strTmpVal) Then
                    m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MDTE_ERR22", "", p_iNbOfRej)
                    Exit Try
                End If
            End If

            'CntDesc
            strTmpVal = p_oHashMandatValue("CNT_DESC").ToString
            ' The contract description is optional up to 35 characters, but required when the
            ' creditor id starts with LU.
            If Not String.IsNullOrEmpty(strTmpVal) Then
                If strTmpVal.Length > 35 Then
                    m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MDTE_ERR24", "", p_iNbOfRej)
                    Exit Try
                End If
            Else
                If String.Compare(p_oHashMandatValue("IDCREAN").ToString.Substring(0, 2), "LU") = 0 Then
                    m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_MDT_MIGR_ERR4", "", p_iNbOfRej)
                    Exit Try
                End If
            End If

            'type recurant
            strTmpVal = p_oHashMandatValue("RECURRENCE").ToString
            ' Recurrence must be exactly the string 0 or 1.
            If String.IsNullOrEmpty(strTmpVal) Then
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR13", "", p_iNbOfRej)
                Exit Try
            End If

            Select Case strTmpVal
                Case "0", "1"
                Case Else
                    m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR12", "", p_iNbOfRej)
                    Exit Try
            End Select

            'Check idmandat
            strSQL.Append("Select IDMANDAT,STATUS from MANDAT where REFERENCE = N'")
            ' Existing mandates are found by key reference and key creditor id within the entity.
            ' The key values are trimmed here, although they were length-checked untrimmed above.
            strSQL.Append(p_oHashMandatValue("KEY/REFERENCE").ToString.Replace("'", "''").Trim)
            strSQL.Append("' and VPNAME = '")
            strSQL.Append(Entity_Name)
            strSQL.Append("' and IDCREAN = N'")
            strSQL.Append(p_oHashMandatValue("KEY/IDCREAN").ToString.Replace("'", "''").Trim)
            strSQL.Append("'")

            Try
                p_oCmd.CommandText = strSQL.ToString
                strSQL.Remove(0, strSQL.Length)
                m_adoRs = p_oCmd.Execute
            Catch ex As Exception
                m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_ERREUR_DE_R", ex.Message, p_iNbOfRej)
                MyBase.FreeDbContext(m_adoRs, Nothing, Nothing)
                Exit Try
            End Try

            ' When a match is found, the mode is 2 and the stored id goes into the table for
            ' m_ImpMandatInDatabase's WHERE. Only a mandate in status 0 may be updated. The mode
            ' is set before the status test, so a rejected mandate still leaves p_iMode at 2.
            If Not m_adoRs.EOF Then 'Mise à jour possible ?
                p_iMode = 2
                p_oHashMandatValue("IDMANDAT") = m_adoRs.Fields("IDMANDAT").Value.ToString

                If CInt(m_adoRs.Fields("STATUS").Value) <> 0 Then
                    m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_IMP_MANDAT_ERR14", "", p_iNbOfRej)
                    Exit Try
                End If
            Else 'Création du Mandat.
                ' When no match is found, the mode is 1, the creator is the current user, and the
                ' data reference and creditor id are replaced by the key values, so the key block
                ' is what gets inserted.
                p_iMode = 1
                p_oHashMandatValue("VUNAME_CREA") = User_Name
                p_oHashMandatValue("FULLVUNAME_CREA") = FullUser_Name
                p_oHashMandatValue("REFERENCE") = p_oHashMandatValue("KEY/REFERENCE")
                p_oHashMandatValue("IDCREAN") = p_oHashMandatValue("KEY/IDCREAN")
            End If

            m_adoRs.Close()
            m_adoRs = Nothing

            'check if migrated mandate modif
            If String.Compare(p_oHashMandatValue("DATE_MIGR_FLAG").ToString, "1") = 0 _
            AndAlso (p_iMode = 1 OrElse p_iMode = 2) Then
                ' Migrated mandates go through the country rules of m_CtrlMigrMandat: results 2
                ' and 5 reject, 0 passes. That call may also fill REFBEFMIGR in the table before
                ' the write.
                Select Case m_CtrlMigrMandat(p_oHashMandatValue)
                    Case 2
                        Call m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_MDT_MIGR_ERR2", "", p_iNbOfRej)
                        Exit Try
                    Case 5
                        Call m_MandatRptRej(p_oHashMandatValue, p_hwdRptRejectFile, p_intI, "IDS_MDT_MIGR_ERR5", "", p_iNbOfRej)
                        Exit Try
                End Select
            End If

            blnMandateOK = True
        Catch ex As Exception
            ' Unexpected exceptions are reported as [15014] rather than written as rejections.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15014]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15014]" + ex.Message)
            End If
        Finally
            ' Releasing the recordset in Finally covers the Exit Try paths that leave it open.
            MyBase.FreeDbContext(m_adoRs, Nothing, Nothing)
            strSQL = Nothing
            strTmpVal = Nothing
        End Try

        Return blnMandateOK
    End Function

    '---------------------------------------------------------------
    'PURPOSE: écrit un mandat importé dans le rapport de succès
    '
    'NOTES:
    'Param:
    '   [in] p_hashMandatVal: valeurs du mandat
    '   [in] p_hwdRptFile: handler du flux de sortie du fichier rapport
    '   [in] p_intI: nombre d'items bien formés rencontrés
    '        [p_iMode]: mode d'insertion / modification
    '---------------------------------------------------------------
    Private Sub m_GenXmlRptMandatSuccess(ByRef p_hashMandatVal As Hashtable, _
                                         ByRef p_hwdRptFile As System.IO.StreamWriter, _
                                         ByVal p_intI As Integer, _
                                         Optional ByVal p_iMode As Integer = 0)
        ' Appends one success entry; a Nothing stream makes the call do nothing. The format slots
        ' map p_iMode to m, p_intI to r and the current rank to rbenef. The class element
        ' alternates with the parity of p_intI: even indices get clsRqLstLight and odd ones
        ' clsRqLst.
        Try
            If p_hwdRptFile Is Nothing Then
                Exit Sub
            End If
            p_hwdRptFile.WriteLine("<mandat m=""{0}"" rbenef=""{2}""><item r=""{1}"">", p_iMode.ToString, p_intI.ToString, m_iImpBenefCurRank)
            If p_intI Mod 2 = 0 Then
                p_hwdRptFile.WriteLine("<class>clsRqLstLight</class>")
            Else
                p_hwdRptFile.WriteLine("<class>clsRqLst</class>")
            End If

            p_hwdRptFile.WriteLine("<m_ref><![CDATA[{0}]]></m_ref>", p_hashMandatVal("REFERENCE").ToString)
            p_hwdRptFile.WriteLine("<m_paye><![CDATA[{0}]]></m_paye>", p_hashMandatVal("PAYE").ToString)
            ' The payor is shown as code-label, using the label m_CtrlMandat stored.
            p_hwdRptFile.WriteLine("<m_payeur><![CDATA[{0}-{1}]]></m_payeur>", p_hashMandatVal("PAYEUR").ToString, p_hashMandatVal("PAYEUR_LABEL").ToString)
            p_hwdRptFile.WriteLine("<m_id_crean><![CDATA[{0}]]></m_id_crean>", p_hashMandatVal("IDCREAN").ToString)
            p_hwdRptFile.WriteLine("<m_recur><![CDATA[{0}]]></m_recur>", p_hashMandatVal("RECURRENCE").ToString)
            p_hwdRptFile.WriteLine("</item></mandat>")
        Catch ex As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15018]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15018]" + ex.Message)
            End If
        End Try
    End Sub

    '---------------------------------------------------------------
    'PURPOSE: écrit un mandat rejeté dans le rapport de rejet
    'NOTES:
    'Param:
    '   [in] p_strMotif: motif de rejet
    '   [inout]p_objXmlDoc: objet XPathNavigator contenant l'information XML à traiter
    '   [in]p_hwdRptRejectFile: handler du flux de sortie 
    '   [in]p_intI : itération courante 
    '---------------------------------------------------------------
    Private Sub m_MandatRptRej(ByRef p_objXmlDoc As XPathNavigator, _
                               ByRef p_hwdRptRejectFile As System.IO.StreamWriter, _
                               ByVal p_intI As Integer, _
                               ByVal p_strMotif As String, _
                               ByVal p_strErrDesc As String, ByRef p_iNbOfRej As Integer)
        ' Reject writer used after an exception, reading reference, creditor id and payor from the
        ' parsed mandate instead of the value table. SelectSingleNode returns Nothing for a
        ' missing element, so a mandate lacking one of those three fails with
        ' NullReferenceException, reported as [15017]. The counter rises only after every line has
        ' been written.
        Try
            ' The rejection code goes in the m attribute of <item>, and the free-text detail goes
            ' in <err>.
            p_hwdRptRejectFile.WriteLine("<mandat rbenef=""{2}""><item m=""{0}"" r=""{1}"">", p_strMotif.ToString, p_intI.ToString, m_iImpBenefCurRank)
            p_hwdRptRejectFile.WriteLine("<err><![CDATA[{0}]]></err>", p_strErrDesc.ToString)
            If p_intI Mod 2 = 0 Then
                p_hwdRptRejectFile.WriteLine("<class>clsRqLstLight</class>")
            Else
                p_hwdRptRejectFile.WriteLine("<class>clsRqLst</class>")
            End If
            p_hwdRptRejectFile.WriteLine("<m_ref><![CDATA[{0}]]></m_ref>", p_objXmlDoc.SelectSingleNode("//mandate_list/mandate/data/reference").Value)
            p_hwdRptRejectFile.WriteLine("<m_id_crean><![CDATA[{0}]]></m_id_crean>", p_objXmlDoc.SelectSingleNode("//mandate_list/mandate/data/idcreditor").Value)
            p_hwdRptRejectFile.WriteLine("<m_payeur><![CDATA[{0}]]></m_payeur>", p_objXmlDoc.SelectSingleNode("//mandate_list/mandate/data/payor_code").Value)
            p_hwdRptRejectFile.WriteLine("</item></mandat>")
            p_iNbOfRej += 1
        Catch ex As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15017]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15017]" + ex.Message)
            End If
        End Try
    End Sub

    '---------------------------------------------------------------
    'PURPOSE: écrit un mandat rejeté dans le rapport de rejet
    'NOTES:
    'Param:
    '   [in] p_strMotif: motif de rejet
    '   [inout]p_oHashMandatValue: valeurs du mandat
    '   [in]p_hwdRptRejectFile: handler du flux de sortie 
    '   [in]p_intI : itération courante 
    '---------------------------------------------------------------
    Private Sub m_MandatRptRej(ByRef p_oHashMandatValue As Hashtable, _
                               ByRef p_hwdRptRejectFile As System.IO.StreamWriter, _
                               ByVal p_intI As Integer, _
                               ByVal p_strMotif As String, _
                               ByVal p_strErrDesc As String, _
                               ByRef p_iNbOfRej As Integer)


        ' Same entry layout, filled from the value table. For a new mandate, REFERENCE and IDCREAN
        ' may already hold the key values when a later check rejects it.
        Try
            p_hwdRptRejectFile.WriteLine("<mandat rbenef=""{2}""><item m=""{0}"" r=""{1}"">", p_strMotif.ToString, p_intI.ToString, m_iImpBenefCurRank)
            p_hwdRptRejectFile.WriteLine("<err><![CDATA[{0}]]></err>", p_strErrDesc.ToString)
            If p_intI Mod 2 = 0 Then
                p_hwdRptRejectFile.WriteLine("<class>clsRqLstLight</class>")
            Else
                p_hwdRptRejectFile.WriteLine("<class>clsRqLst</class>")
            End If
            p_hwdRptRejectFile.WriteLine("<m_ref><![CDATA[{0}]]></m_ref>", p_oHashMandatValue("REFERENCE").ToString)
            p_hwdRptRejectFile.WriteLine("<m_id_crean><![CDATA[{0}]]></m_id_crean>", p_oHashMandatValue("IDCREAN").ToString)
            p_hwdRptRejectFile.WriteLine("<m_payeur><![CDATA[{0}]]></m_payeur>", p_oHashMandatValue("PAYEUR").ToString)

            p_hwdRptRejectFile.WriteLine("</item></mandat>")
            p_iNbOfRej += 1
        Catch ex As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15015]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15015]" + ex.Message)
            End If
        End Try
    End Sub

    '---------------------------------------------------------------
    'PURPOSE: indique si la colonne peut être mise à jour
    'NOTES:
    'Param:
    '   [in] p_strKey: clé de la colonne
    '   [in] p_iMode: mode de modification (2/4)
    'ReturnValue:
    '   True si on garde la valeur du champ
    '---------------------------------------------------------------
    Private Function m_CanGetValue(ByVal p_strKey As String, _
                                   ByVal p_iMode As Integer) As Boolean
        ' Decides which value-table keys an import UPDATE may set. Mode 2 allows the nine data
        ' columns. Mode 4, chosen when a qualifying VIR row references the mandate, allows only
        ' REFERENCE and IDCREAN, matching ImplModMandat's restricted mode. Any other mode allows
        ' none, and keys are compared case-sensitively.
        Dim blnRet As Boolean

        blnRet = False
        If p_iMode = 2 Then 'update
            Select Case p_strKey
                Case "REFERENCE", "PAYE", "IDCREAN", "PAYEUR", "DATE_SIGN", _
                     "DATE_MIGR_FLAG", "DATE_MIGR", "CNT_DESC", "REFBEFMIGR"
                    blnRet = True
            End Select
        ElseIf p_iMode = 4 Then 'update
            Select Case p_strKey
                Case "REFERENCE", "IDCREAN"
                    blnRet = True
            End Select
        End If

        Return blnRet
    End Function

    '---------------------------------------------------------------
    'PURPOSE: insère ou met à jour le mandat dans la table MANDAT
    'NOTES:
    'Param:
    '   [in-out] p_oHashMandatValue: valeurs du mandat
    '   [in-out] p_oCmd : objet command
    '   [in] p_iMode: 1 création, 2 modification
    '   [in] p_oHashMandatType: type des colonnes
    'ReturnValue:
    '   [bool] Indique si le mandat a été enregistré
    '---------------------------------------------------------------
    Private Function m_ImpMandatInDatabase(ByRef p_oHashMandatValue As Hashtable, _
                                           ByRef p_hwdRptRejectFile As System.IO.StreamWriter, ByVal p_intI As Integer, _
                                           ByRef p_oCmd As ADODB.Command, _
                                           ByVal p_iMode As Integer, _
                                           ByRef p_oHashMandatType As Hashtable, _
                                           ByRef p_iNbOfCrea As Integer, _
                                           ByRef p_iNbOfMod As Integer) As Boolean
        ' Writes one validated mandate. In mode 2 it first repeats the VIR use test, switching to
        ' mode 4 when a row exists, then builds SET pairs from allowed, non-empty values.
        ' Otherwise it inserts every key except five bookkeeping keys. Each value is formatted by
        ' FormatValue with its declared type. p_iMode is ByVal, so the switch to 4 is not seen by
        ' the caller, whose success entry still shows 2.
        Dim strInsCol As New System.Text.StringBuilder("", 2048)
        Dim strInsVal As New System.Text.StringBuilder("", 2048)
        Dim strTmpVal As String = ""
        Dim m_hashTmp As IDictionaryEnumerator = Nothing
        Dim m_strSQL As New StringBuilder("", 4096)
        Dim m_adoRs As ADODB.Recordset = Nothing
        Dim blnMandatInDatabase As Boolean = False

        Try
            If p_iMode = 2 Then 'update le mandat
                If Dsn_FiType = 1 Then
                    m_strSQL.Append("SELECT TOP 1 IDTRSVIR FROM VIR WHERE VIR.VIR_TYPE = 6 AND VIR.STATUS NOT IN (3,5,7,13,18) AND VIR.IDMANDAT = ")
                    ' IDMANDAT was read from the database by m_CtrlMandat and is pasted as text.
                    m_strSQL.Append(p_oHashMandatValue("IDMANDAT").ToString)
                    m_strSQL.Append(" AND VIR.VPNAME = '")
                    m_strSQL.Append(MyBase.Entity_Name)
                    m_strSQL.Append("'")
                Else
                    m_strSQL.Append("SELECT IDTRSVIR FROM VIR WHERE VIR.VIR_TYPE = 6 AND VIR.STATUS NOT IN (3,5,7,13,18) AND VIR.IDMANDAT = ")
                    m_strSQL.Append(p_oHashMandatValue("IDMANDAT").ToString)
                    m_strSQL.Append(" AND VIR.VPNAME = '")
                    m_strSQL.Append(MyBase.Entity_Name)
                    m_strSQL.Append("' AND ROWNUM = 1")
                End If

                p_oCmd.CommandText = m_strSQL.ToString
                m_strSQL.Remove(0, m_strSQL.Length)

                m_adoRs = p_oCmd.Execute
                If Not m_adoRs.EOF Then
                    p_iMode = 4
                End If
                m_adoRs.Close()
                m_adoRs = Nothing

                m_hashTmp = p_oHashMandatValue.GetEnumerator

                While m_hashTmp.MoveNext
                    If m_CanGetValue(m_hashTmp.Key.ToString, p_iMode) Then
                        strTmpVal = m_hashTmp.Value.ToString
                        ' Empty values are skipped, so an empty element in the file leaves the
                        ' stored column unchanged rather than clearing it.
                        If Not String.IsNullOrEmpty(strTmpVal) Then
                            ' FormatValue is relied on to rewrite strTmpVal in place according to
                            ' the column type (INTEGER, STRING or DATE) before it is appended.
                            MyBase.FormatValue(strTmpVal, p_oHashMandatType(m_hashTmp.Key.ToString).ToString)
                            If strInsCol.Length = 0 Then
                                strInsCol.Append(m_hashTmp.Key.ToString)
                                strInsCol.Append("=")
                                strInsCol.Append(strTmpVal)
                            Else
                                strInsCol.Append(",")
                                strInsCol.Append(m_hashTmp.Key.ToString)
                                strInsCol.Append("=")
                                strInsCol.Append(strTmpVal)
                            End If
                        End If
                    End If
                End While

                ' Every import update sets ID_LAST_ACTION to 1; the collected pair list follows
                ' the comma.
                m_strSQL.Append(" UPDATE MANDAT SET ID_LAST_ACTION = 1,")
                m_strSQL.Append(strInsCol.ToString)

                m_strSQL.Append(" WHERE IDMANDAT = ")
                m_strSQL.Append(p_oHashMandatValue("IDMANDAT").ToString)

                m_strSQL.Append(" AND VPNAME = '")
                ' VPNAME comes from the table, where it holds Entity_Name.
                m_strSQL.Append(p_oHashMandatValue("VPNAME").ToString)
                m_strSQL.Append("'")

                p_oCmd.CommandText = m_strSQL.ToString
                m_strSQL.Remove(0, m_strSQL.Length)
                p_oCmd.Execute(, , 128)
                p_iNbOfMod += 1
            Else
                m_hashTmp = p_oHashMandatValue.GetEnumerator

                While m_hashTmp.MoveNext
                    ' These keys never become insert columns: IDMANDAT, PAYEUR_LABEL, the two KEY/
                    ' entries and MOTIF_LAST_MODIF.
                    If Not String.Compare(m_hashTmp.Key.ToString, "IDMANDAT") = 0 _
                       AndAlso Not String.Compare(m_hashTmp.Key.ToString, "PAYEUR_LABEL") = 0 _
                       AndAlso Not String.Compare(m_hashTmp.Key.ToString, "KEY/REFERENCE") = 0 _
                       AndAlso Not String.Compare(m_hashTmp.Key.ToString, "KEY/IDCREAN") = 0 _
                       AndAlso Not String.Compare(m_hashTmp.Key.ToString, "MOTIF_LAST_MODIF") = 0 Then

                        strTmpVal = m_hashTmp.Value.ToString

                        If strInsCol.Length = 0 Then
                            strInsCol.Append(m_hashTmp.Key.ToString)
                        Else
                            strInsCol.Append(",")
                            strInsCol.Append(m_hashTmp.Key.ToString)
                        End If

                        ' Unlike the update branch, empty values are inserted too, formatted by
                        ' type.
                        MyBase.FormatValue(strTmpVal, p_oHashMandatType(m_hashTmp.Key.ToString).ToString)
                        If strInsVal.Length = 0 Then
                            strInsVal.Append(strTmpVal.ToString)
                        Else
                            strInsVal.Append(",")
                            strInsVal.Append(strTmpVal.ToString)
                        End If
                    End If
                End While

                ' Columns and values come from one pass over the same enumerator, so their
                ' positions match even though Hashtable order is unspecified.
                m_strSQL.Append(" INSERT INTO MANDAT (")
                m_strSQL.Append(strInsCol.ToString)
                m_strSQL.Append(") VALUES (")
                m_strSQL.Append(strInsVal)
                m_strSQL.Append(")")


                p_oCmd.CommandText = m_strSQL.ToString
                m_strSQL.Remove(0, m_strSQL.Length)
                p_oCmd.Execute(, , 128)
                p_iNbOfCrea += 1
            End If
            blnMandatInDatabase = True

        Catch ex As Exception
            ' Passing Nothing for the command and connection keeps the caller's objects out of
            ' FreeDbContext.
            Dim p_oCmdCMD As ADODB.Command = Nothing
            Dim p_oConnCon As ADODB.Connection = Nothing

            MyBase.FreeDbContext(m_adoRs, p_oCmdCMD, p_oConnCon)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15016]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15016]" + ex.Message)
            End If
        Finally
            strInsCol = Nothing
            strInsVal = Nothing
            m_strSQL = Nothing
        End Try

        Return blnMandatInDatabase

    End Function

    '---------------------------------------------------------------
    'PURPOSE: contrôle puis enregistre un mandat
    'NOTES:
    'Param:
    '   [in] p_oCmd: objet command
    '   [in-out] p_oHashMandatValue: hashtable avec le contenu 
    '            du mandat
    '   [out] p_hwdRptRejectFile: flux du fichier rapport de rejet
    '---------------------------------------------------------------
    Private Sub m_RecordMandat(ByRef p_oCmd As ADODB.Command, _
                               ByRef p_hwdRptRejectFile As System.IO.StreamWriter, _
                               ByRef p_blnSuccess As Boolean, _
                               ByVal p_intI As Integer, _
                               ByRef p_oHashMandatValue As Hashtable, _
                               ByRef p_oHashMandatType As Hashtable, _
                               ByRef p_iMode As Integer, _
                               ByRef p_iNbOfCrea As Integer, _
                               ByRef p_iNbOfRej As Integer, _
                               ByRef p_iNbOfMod As Integer, _
                               ByVal p_blnCheckIcsKey As Boolean, _
                               ByVal p_iMigrate As Boolean)
        ' Runs validation and, only when it passes, the database write; p_blnSuccess ends True
        ' only if both succeed. m_CtrlMandat sets p_iMode through its ByRef parameter, and that
        ' value chooses between insert and update.
        Try
            p_blnSuccess = m_CtrlMandat(p_oHashMandatValue, p_hwdRptRejectFile, _
                                        p_intI, p_oCmd, p_iMode, p_iNbOfRej, p_blnCheckIcsKey, p_iMigrate)
            If p_blnSuccess Then
                p_blnSuccess = m_ImpMandatInDatabase(p_oHashMandatValue, _
                                                    p_hwdRptRejectFile, _
                                                    p_intI, _
                                                    p_oCmd, p_iMode, _
                                                    p_oHashMandatType, _
                                                    p_iNbOfCrea, _
                                                    p_iNbOfMod)

            End If

        Catch ex As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15013]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15013]" + ex.Message)
            End If
        Finally

        End Try
    End Sub

    '---------------------------------------------------------------
    'PURPOSE: import des mandats d'un fichier xml
    'NOTES:
    'Param:
    '   [in] p_strXmlFile: nom du fichier xml à importer
    '   [in] p_strRptRejectFile: nom du fichier de rapport de rejet
    '   [in] p_strRptSuccessFile: nom du fichier de rapport de succes
    '---------------------------------------------------------------
    Public Function ImplImportMandate(ByVal p_strRptRejectFile As String, _
                                      ByVal p_strRptSuccessFile As String, _
                                      ByRef p_iNbOfCrea As Integer, _
                                      ByRef p_iNbOfMod As Integer, _
                                      ByRef p_iNbOfRej As Integer, _
                                      ByVal p_strXmlFile As String, _
                                      ByVal p_iMigrate As Boolean) As Boolean
        ' Imports every <mandate> from an XML file and writes success and reject reports to two
        ' files, which File.CreateText overwrites if they exist. Each mandate is wrapped in
        ' <mandate_list>, parsed, read into the shared tables, validated and written. With
        ' m_intCurrPos at 0, each mandate has its own transaction, committed on success and rolled
        ' back on rejection. The counters are reset to zero and returned through the ByRef
        ' parameters. Returns False on success.
        Dim hwdRptRejectFile As System.IO.StreamWriter = Nothing
        Dim hwdRptSuccessFile As System.IO.StreamWriter = Nothing
        Dim strXml As New StringBuilder("", 8192)
        Dim strMandateToTreat As Object = Nothing
        Dim xmlNav As XPath.XPathNavigator = Nothing
        Dim m_intCurrPos, i As Integer
        Dim xmlFic As SERVEROBRLib.FastXmlFile = Nothing
        Dim m_adoCon As New ADODB.Connection
        Dim m_adoCmd As New ADODB.Command
        Dim m_adoRs As ADODB.Recordset = Nothing
        Dim blnAllMandateAreOK As Boolean
        Dim p_hashMandatVal As New Hashtable(50)
        Dim p_hashMandatType As New Hashtable(50)
        ' Records that the whole-file transaction was rolled back, so the final commit is skipped.
        Dim bRollBack As Boolean = False
        Dim iTrans As Integer = 0
        Dim blnCheckIcsKey As Boolean = False
        Dim objMS As MemoryStream = Nothing
        ' UTF-8 matches the encoding declared in the wrapper and in both report headers.
        Dim enc As New Text.UTF8Encoding()

        ImplImportMandate = True

        Try
            m_blnIsImpMandatFromBenef = False

            ' m_intCurrPos selects the transaction scheme. A value of 1 means one transaction for
            ' the whole file, rolled back entirely at the first failure with the creation and
            ' modification counters zeroed. Any other value, 0 here, means one transaction per
            ' mandate.
            m_intCurrPos = 0
            ' File.CreateText writes UTF-8 and replaces any existing file of that name.
            hwdRptRejectFile = File.CreateText(p_strRptRejectFile)
            hwdRptSuccessFile = File.CreateText(p_strRptSuccessFile)

            ' AutoFlush pushes each report line to disk as it is written.
            hwdRptRejectFile.AutoFlush = True
            hwdRptSuccessFile.AutoFlush = True

            ' Both reports open a <root> element, which is closed after the loop.
            hwdRptRejectFile.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?><root>")
            hwdRptSuccessFile.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?><root>")

            xmlFic = New SERVEROBRLib.FastXmlFile
            xmlFic.SetDoc(p_strXmlFile)
            ' The loop below runs while the text returned by FirstXMLValue, and then by
            ' NextXMLValue, is non-empty; each value is treated as the text of one mandate
            ' element.
            strMandateToTreat = xmlFic.FirstXMLValue("mandate")

            'Initialisation de la Command
            InitCommand(m_adoCmd)
            'Ouverture de la connection au niveau FI
            m_adoCon.CursorLocation = CursorLocationEnum.adUseClient
            m_adoCon.Open(Dsn_Fi)
            'Initialisation de la Connex if Credentials asked
            InitConnection(m_adoCon)
            m_adoCmd.ActiveConnection = m_adoCon

            If Not MyBase.IsMdtAccess(MyBase.Entity_Name, m_adoCmd, "PAYMDTE") Then
                MyBase.RaiseComException("IDS_MDTE_ACCESS_ERROR")
            End If

            If m_intCurrPos = 1 Then
                iTrans = m_adoCon.BeginTrans
            End If

            ' CTRLKEY entry 6 with STATUS 1 turns on the ICS key check in m_CtrlMandat for every
            ' mandate of this import.
            m_adoCmd.CommandText = "SELECT STATUS FROM CTRLKEY WHERE VPNAME = '" & Entity_Name & "' AND IDKEY = 6"

            m_adoRs = m_adoCmd.Execute
            If Not m_adoRs.EOF Then
                If CInt(m_adoRs.Fields("STATUS").Value) = 1 Then
                    blnCheckIcsKey = True
                End If
            End If
            m_adoRs.Close()
            m_adoRs = Nothing

            ' i numbers mandates from 1 in file order, rejected ones included; it feeds the r
            ' attribute and the row parity.
            i = 1
            p_iNbOfCrea = 0
            p_iNbOfMod = 0
            p_iNbOfRej = 0

            xmlFic.XMLHeader().ToString()

            While Not String.IsNullOrEmpty(strMandateToTreat.ToString)
                If m_intCurrPos <> 1 Then
                    iTrans = m_adoCon.BeginTrans
                End If
                blnAllMandateAreOK = False
                Dim m_iMode As Integer = 0

                ' The wrapper gives the fragment the root that the //mandate_list/mandate XPath
                ' expressions in m_GetMandatValue and the reject writer expect.
                strXml.Append("<?xml version=""1.0"" encoding=""UTF-8""?>")
                strXml.Append("<mandate_list>")
                strXml.Append(strMandateToTreat.ToString)
                strXml.Append("</mandate_list>")

                ' Parsing happens before the inner Try, so a malformed fragment is not turned into
                ' a rejection. It goes to the outer handler, which ends the whole import with
                ' [15011].
                objMS = New MemoryStream(enc.GetBytes(strXml.ToString), True)

                Dim xmlDA As XPath.XPathDocument = New _
                 XPath.XPathDocument(objMS)
                xmlNav = xmlDA.CreateNavigator
                Try

                    'Recupere les valeurs dans un hashtable
                    Call m_GetMandatValue(p_hashMandatVal, xmlNav, p_hashMandatType)


                    ' The mode starts at 0 for each mandate and is set by m_CtrlMandat.
                    m_RecordMandat(m_adoCmd, hwdRptRejectFile, blnAllMandateAreOK, i, _
                                    p_hashMandatVal, p_hashMandatType, m_iMode, _
                                    p_iNbOfCrea, p_iNbOfRej, p_iNbOfMod, blnCheckIcsKey, p_iMigrate)
                    ' With per-mandate transactions, a valid mandate is committed before its
                    ' success entry is written. A rejected one, already reported by m_CtrlMandat,
                    ' is rolled back.
                    If blnAllMandateAreOK Then
                        If m_intCurrPos <> 1 Then
                            m_adoCon.CommitTrans()
                        End If
                        m_GenXmlRptMandatSuccess(p_hashMandatVal, hwdRptSuccessFile, i, m_iMode)
                    Else
                        If m_intCurrPos <> 1 Then
                            m_adoCon.RollbackTrans()
                        End If
                        If m_intCurrPos = 1 Then
                            p_iNbOfCrea = 0
                            p_iNbOfMod = 0
                            m_adoCon.RollbackTrans()
                            bRollBack = True
                            Exit While
                        End If
                    End If

                Catch ex As Exception
                    ' An exception from validation or writing becomes a rejection built from the
                    ' parsed XML; if even that fails, the message goes to the event log as a
                    ' warning. The transaction is then rolled back as for a rejection, and the
                    ' loop continues.
                    Try
                        m_MandatRptRej(xmlNav, hwdRptRejectFile, i, "IDS_ERREUR_DE_R", ex.Message, p_iNbOfRej)
                    Catch
                        MyBase.WriteEventLog("PAYMENT", ex.Message, EventLogEntryType.Warning)
                    End Try

                    If m_intCurrPos <> 1 Then
                        m_adoCon.RollbackTrans()
                    End If

                    If m_intCurrPos = 1 Then
                        p_iNbOfCrea = 0
                        p_iNbOfMod = 0
                        m_adoCon.RollbackTrans()
                        bRollBack = True
                        Exit While
                    End If

                End Try
                ' The per-mandate buffers are reset before the next fragment is fetched.
                strXml.Remove(0, strXml.Length)
                strMandateToTreat = Nothing
                objMS.Dispose()
                objMS = Nothing
                xmlNav = Nothing
                strMandateToTreat = xmlFic.NextXMLValue

                i += 1

            End While

            ' The roots are closed and both files closed before the connection is released.
            hwdRptSuccessFile.WriteLine("</root>")
            hwdRptRejectFile.WriteLine("</root>")

            hwdRptRejectFile.Close()
            hwdRptRejectFile.Dispose()

            hwdRptSuccessFile.Close()
            hwdRptSuccessFile.Dispose()
            ' Under the whole-file scheme, one commit covers every mandate unless a rollback
            ' already happened.
            If m_intCurrPos = 1 AndAlso Not bRollBack Then
                m_adoCon.CommitTrans() 'faire un commit de toutes les transactions
            End If
            m_adoCmd = Nothing
            m_adoCon.Close()
            m_adoCon = Nothing

            ImplImportMandate = False
        Catch ex As Exception
            MyBase.FreeDbContext(m_adoRs, m_adoCmd, m_adoCon, iTrans)

            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15011]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15011]" + ex.Message)
            End If
        Finally
            If Not hwdRptRejectFile Is Nothing Then
                hwdRptRejectFile = Nothing
            End If
            If Not hwdRptSuccessFile Is Nothing Then
                hwdRptSuccessFile = Nothing
            End If
            p_hashMandatVal = Nothing
            p_hashMandatType = Nothing
            strMandateToTreat = Nothing
            strXml = Nothing
            xmlFic = Nothing
        End Try

    End Function

    '---------------------------------------------------------------
    'PURPOSE: import des mandats d'un noeud xml (import de bénéficiaires)
    'NOTES:
    'Param:
    '   [in] p_hwdRptRejectFile: flux du fichier de rapport de rejet
    '   [in] p_hwdRptSuccessFile: flux du fichier de rapport de succès
    '---------------------------------------------------------------
    Public Function ImplImportMandate(ByRef p_hwdRptRejectFile As System.IO.StreamWriter, _
                                      ByRef p_hwdRptSuccessFile As System.IO.StreamWriter, _
                                      ByRef p_oXmlNode As XPath.XPathNavigator, _
                                      ByRef p_oCmd As ADODB.Command) As Boolean
        ' Imports the <mandate> children of a beneficiary node through the caller's command and
        ' report streams. It opens no transaction and commits nothing, leaving that to the caller,
        ' and validates with the payor check on and migrate mode off. The creation, modification
        ' and rejection counts stay local and are not returned. Returns False on success.
        Dim strXml As New System.Text.StringBuilder("", 8192)
        Dim i As Integer
        Dim blnAllMandateAreOK As Boolean
        Dim p_hashMandatVal As New Hashtable(50)
        Dim p_hashMandatType As New Hashtable(50)
        Dim iNbOfCrea, iNbOfMod, iNbOfRej As Integer
        Dim mandateList As XPath.XPathNodeIterator = Nothing
        Dim xmlNav As XPath.XPathNavigator = Nothing
        Dim objMS As MemoryStream = Nothing
        Dim enc As New Text.UTF8Encoding()
        Dim adoRs As ADODB.Recordset = Nothing
        Dim blnCheckIcsKey As Boolean = False

        ImplImportMandate = True

        Try
            ' Turns on the CurrentPayor check in m_CtrlMandat; the flag stays set after this call
            ' returns.
            m_blnIsImpMandatFromBenef = True

            If Not MyBase.IsMdtAccess(MyBase.Entity_Name, p_oCmd, "PAYMDTE") Then
                MyBase.RaiseComException("IDS_MDTE_ACCESS_ERROR")
            End If

            p_oCmd.CommandText = "SELECT STATUS FROM CTRLKEY WHERE VPNAME = '" & Entity_Name & "' AND IDKEY = 6"

            adoRs = p_oCmd.Execute
            If Not adoRs.EOF Then
                If CInt(adoRs.Fields("STATUS").Value) = 1 Then
                    blnCheckIcsKey = True
                End If
            End If
            adoRs.Close()
            adoRs = Nothing

            i = 1
            iNbOfCrea = 0
            iNbOfMod = 0
            iNbOfRej = 0
            ' Select("mandate") is relative to p_oXmlNode, so only its direct mandate children are
            ' imported.
            mandateList = p_oXmlNode.Select("mandate")
            While mandateList.MoveNext
                blnAllMandateAreOK = False
                Dim iMode As Integer = 0

                ' OuterXml is wrapped without an XML declaration, which gives the same XPath root
                ' as the file import.
                strXml.Append("<mandate_list>")
                strXml.Append(mandateList.Current.OuterXml)
                strXml.Append("</mandate_list>")

                objMS = New MemoryStream(enc.GetBytes(strXml.ToString), True)

                Dim xmlDA As XPath.XPathDocument = New XPath.XPathDocument(objMS)
                xmlNav = xmlDA.CreateNavigator
                Try

                    'Recupere les valeurs dans un hashtable
                    Call m_GetMandatValue(p_hashMandatVal, xmlNav, p_hashMandatType)

                    Call m_RecordMandat(p_oCmd, p_hwdRptRejectFile, blnAllMandateAreOK, i, _
                                        p_hashMandatVal, p_hashMandatType, iMode, _
                                        iNbOfCrea, iNbOfRej, iNbOfMod, blnCheckIcsKey, False)

                    ' Rejections need no action here, because m_CtrlMandat has already written
                    ' them.
                    If blnAllMandateAreOK Then
                        Call m_GenXmlRptMandatSuccess(p_hashMandatVal, p_hwdRptSuccessFile, i, iMode)
                    End If

                Catch ex As Exception
                    ' A failing mandate is reported as a rejection, or logged as a warning when
                    ' that also fails, and the loop continues.
                    Try
                        Call m_MandatRptRej(xmlNav, p_hwdRptRejectFile, i, "IDS_ERREUR_DE_R", ex.Message, iNbOfRej)
                    Catch
                        MyBase.WriteEventLog("PAYMENT", ex.Message, EventLogEntryType.Warning)
                    End Try
                End Try

                strXml.Remove(0, strXml.Length)
                objMS.Dispose()
                objMS = Nothing
                xmlNav = Nothing

                i += 1
            End While

            ImplImportMandate = False

        Catch ex As Exception
            ' Passing Nothing for the command and connection keeps the caller's objects out of
            ' FreeDbContext; only the CTRLKEY recordset is handed over.
            Dim adoCmd As ADODB.Command = Nothing
            Dim adoCmdCon As ADODB.Connection = Nothing
            MyBase.FreeDbContext(adoRs, adoCmd, adoCmdCon)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15019]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15019]" + ex.Message)
            End If
        Finally
            p_hashMandatVal = Nothing
            p_hashMandatType = Nothing
            strXml = Nothing
            mandateList = Nothing
        End Try
    End Function

    '---------------------------------------------------------------
    'PURPOSE: Modification de masse des données à modifier
    '
    'NOTES:
    'Param:
    '   [in/out] p_objValues: valeurs de la requête
    '   [out] p_blnGoAsyncMode: passage en mode asynchrone
    '   [out] p_lngNbMandatMdf: nombre de mandats modifiés
    '   [in] p_blnAsyncMode: Mode asynchrone
    '   Return[String] : Rapport de traitement 
    '
    'EXCEPTION:
    '   -[15020]Error when mass modifications.
    '   -[15025]IDS_MDTE_ACCESS_ERROR
    'CREATION 07/03/2009
    'MODIFICATION: 02/08/2010
    '
    '---------------------------------------------------------------
    Public Function ImplMdfMasse(ByRef p_objValues As REQUESTDATA, _
                                  ByRef p_blnGoAsyncMode As Boolean, _
                                  ByRef p_lngNbMandatMdf As Long, _
                                  ByVal p_blnAsyncMode As Boolean) As String

        ' Replaces up to three values (IDCREAN, PAYE and PAYEUR) across the selected mandates in
        ' STATUS 0 or 3. Each is replaced only when both its initial and new values are supplied,
        ' and only on rows whose column equals the initial value. When goAsyncMode returns True
        ' and p_blnAsyncMode is False, it sets p_blnGoAsyncMode and returns an empty string
        ' without updating anything. Otherwise all updates share one transaction and
        ' p_lngNbMandatMdf receives the sum of affected rows. With Gen_Rpt on, the result is an
        ' XML report.
        Dim strNBRef As String
        Dim strNBRefRmv As String
        Dim strNBRefAll As String
        Dim strNBRefRQ As String
        Dim arrSQL() As String = Nothing
        Dim i As Integer, j As Integer
        Dim strInitIcs As String
        Dim strNewIcs As String
        Dim strInitPaye As String
        Dim strNewPaye As String
        Dim strInitPayeur As String
        Dim strNewPayeur As String

        Dim m_adoConn As New ADODB.Connection
        Dim m_adoCmd As New ADODB.Command

        Dim strSQL As New StringBuilder("", 512)
        Dim strXmlFis As New StringBuilder("", 4096)
        Dim strSqlHistoSel As New StringBuilder("", 3072)
        Dim m_adoRs As ADODB.Recordset = Nothing
        Dim iTrans As Integer = 0
        Dim strWhere As New StringBuilder("", 512)
        ' Receives the affected-row count through the first Execute argument (RecordsAffected).
        Dim lRA As Object = Nothing
        Dim lngNNumElmntIdCrean As Long = 0
        Dim lngNNumElmntPaye As Long = 0
        Dim lngNNumElmntPayeur As Long = 0
        ImplMdfMasse = ""

        Try
            'Par défaut on n'utilise pas le mode asynchrone 
            p_lngNbMandatMdf = 0

            p_blnGoAsyncMode = False

            'Valeur à modifier 
            strInitIcs = ""
            strNewIcs = ""
            strInitPaye = ""
            strNewPaye = ""
            strInitPayeur = ""
            strNewPayeur = ""

            ' The four selection items are required: a missing one fails on ToString and is
            ' reported as [15020].
            strNBRef = p_objValues.Item("NB_REF").ToString
            strNBRefRmv = p_objValues.Item("NB_REF_RMV").ToString
            strNBRefAll = p_objValues.Item("NB_REF_ALL").ToString.Trim
            strNBRefRQ = p_objValues.Item("NB_REF_RQ").ToString

            InitCommand(m_adoCmd, False)

            m_adoConn.CursorLocation = CursorLocationEnum.adUseClient
            ' Here the isolation level is set before Open, and for dialect 1 without any
            ' view-permission condition.
            If MyBase.Dsn_FiType = 1 Then
                m_adoConn.IsolationLevel = IsolationLevelEnum.adXactReadUncommitted
            End If
            m_adoConn.Open(Dsn_Fi)
            InitConnection(m_adoConn)
            m_adoCmd.ActiveConnection = m_adoConn

            If Not MyBase.IsMdtAccess(MyBase.Entity_Name, m_adoCmd, "PAYMDTE") Then
                MyBase.RaiseComException("IDS_MDTE_ACCESS_ERROR")
            End If

            'IdCrean initial
            If Not p_objValues.Item("initidcrean") Is Nothing Then
                strInitIcs = p_objValues.Item("initidcrean").ToString
            End If

            If Not p_objValues.Item("newidcrean") Is Nothing Then
                strNewIcs = p_objValues.Item("newidcrean").ToString
            End If

            If Not p_objValues.Item("INIT_PAYE") Is Nothing Then
                strInitPaye = p_objValues.Item("INIT_PAYE").ToString
            End If

            If Not p_objValues.Item("NEW_PAYE") Is Nothing Then
                strNewPaye = p_objValues.Item("NEW_PAYE").ToString
            End If

            If Not p_objValues.Item("INIT_PAYEUR") Is Nothing Then
                strInitPayeur = p_objValues.Item("INIT_PAYEUR").ToString
            End If

            If Not p_objValues.Item("NEW_PAYEUR") Is Nothing Then
                strNewPayeur = p_objValues.Item("NEW_PAYEUR").ToString
            End If

            'strWhere permet de sélectionner 
            'les contrats à modifier.

            If goAsyncMode(strNBRefAll, strNBRefRQ, strNBRefRmv, strNBRef, strSqlHistoSel, arrSQL, m_adoCmd, "MANDAT", "MANDAT.IDMANDAT") Then
                ' The branches below use strSqlHistoSel and arrSQL as they stand after this call.
                If Not p_blnAsyncMode Then
                    p_blnGoAsyncMode = True
                End If
            End If

            If Not p_blnGoAsyncMode Then

                ' A transaction is opened only in the synchronous case.
                iTrans = m_adoConn.BeginTrans

                ' For ALL, each requested pair runs one UPDATE over IN (strNBRefRQ) with the
                ' exclusion list; strNBRefRQ is placed there as received.
                If String.Compare(strNBRefAll, "ALL") = 0 Then
                    If Not String.IsNullOrEmpty(strNBRefRQ) Then

                        '''''''''''''''''''''''''''''''''''''''''
                        ' Modification de l'ICS crean     
                        '''''''''''''''''''''''''''''''''''''''''                    
                        If Not String.IsNullOrEmpty(strInitIcs) AndAlso Not String.IsNullOrEmpty(strNewIcs) Then
                            'Modifications liées aux créances 

                            strWhere.Append(" MANDAT.STATUS IN (0,3) ")
                            ' The three updates share this WHERE shape: status 0 or 3, current
                            ' entity, within the selection, column equal to the initial value, and
                            ' not among the excluded ids.
                            strWhere.Append("  and MANDAT.VPNAME = '")
                            strWhere.Append(MyBase.Entity_Name)
                            strWhere.Append("' and MANDAT.IDMANDAT in (")
                            strWhere.Append(strNBRefRQ)
                            strWhere.Append(") ")
                            strWhere.Append(" and MANDAT.IDCREAN = N'")
                            strWhere.Append(strInitIcs.Replace("'", "''"))
                            strWhere.Append("'")
                            If strSqlHistoSel.Length <> 0 Then
                                strWhere.Append(" and MANDAT.IDMANDAT not in (")
                                strWhere.Append(strSqlHistoSel.ToString)
                                strWhere.Append(")")
                            End If

                            strSQL.Append("UPDATE MANDAT SET ID_LAST_ACTION = 2, IDCREAN = N'")
                            strSQL.Append(strNewIcs.Replace("'", "''"))
                            strSQL.Append("'")
                            strSQL.Append(" WHERE ")
                            strSQL.Append(strWhere)

                            m_adoCmd.CommandText = strSQL.ToString
                            ' Option -1 is adOptionUnspecified; the affected-row count lands in
                            ' lRA.
                            m_adoCmd.Execute(lRA, , -1)
                            strSQL.Remove(0, strSQL.Length)

                            ' In the ALL branch the count is assigned; the batch branch adds to it
                            ' instead.
                            lngNNumElmntIdCrean = CLng(lRA)
                            strWhere.Remove(0, strWhere.Length)
                        End If

                        '''''''''''''''''''''''''''''''''''''''''
                        ' Modification du code ICS du payé
                        '''''''''''''''''''''''''''''''''''''''''                    
                        If Not String.IsNullOrEmpty(strInitPaye) AndAlso Not String.IsNullOrEmpty(strNewPaye) Then

                            ' The three updates run in sequence on independent columns, so a
                            ' mandate matched by two pairs is counted twice. Changing both IDCREAN
                            ' and PAYEUR of one mandate adds 1 to each counter and 2 to
                            ' p_lngNbMandatMdf.
                            strWhere.Append(" MANDAT.STATUS IN (0,3) ")
                            strWhere.Append("  and MANDAT.VPNAME = '")
                            strWhere.Append(MyBase.Entity_Name)
                            strWhere.Append("' and MANDAT.IDMANDAT in (")
                            strWhere.Append(strNBRefRQ)
                            strWhere.Append(") ")
                            strWhere.Append(" and MANDAT.PAYE = N'")
                            strWhere.Append(strInitPaye.Replace("'", "''"))
                            strWhere.Append("'")
                            If strSqlHistoSel.Length <> 0 Then
                                strWhere.Append(" and MANDAT.IDMANDAT not in (")
                                strWhere.Append(strSqlHistoSel.ToString)
                                strWhere.Append(")")
                            End If

                            strSQL.Append("UPDATE MANDAT SET ID_LAST_ACTION = 2, PAYE = N'")
                            strSQL.Append(strNewPaye.Replace("'", "''"))
                            strSQL.Append("'")
                            strSQL.Append(" WHERE ")
                            strSQL.Append(strWhere)

                            m_adoCmd.CommandText = strSQL.ToString
                            m_adoCmd.Execute(lRA, , -1)
                            strSQL.Remove(0, strSQL.Length)
                            lngNNumElmntPaye = CLng(lRA)
                            strWhere.Remove(0, strWhere.Length)
                        End If

                        '''''''''''''''''''''''''''''''''''''''''
                        ' Modification du code Payeur
                        '''''''''''''''''''''''''''''''''''''''''                    
                        If Not String.IsNullOrEmpty(strInitPayeur) AndAlso Not String.IsNullOrEmpty(strNewPayeur) Then

                            strWhere.Append(" MANDAT.STATUS IN (0,3) ")
                            strWhere.Append("  and MANDAT.VPNAME = '")
                            strWhere.Append(MyBase.Entity_Name)
                            strWhere.Append("' and MANDAT.IDMANDAT in (")
                            strWhere.Append(strNBRefRQ)
                            strWhere.Append(") ")
                            strWhere.Append(" and MANDAT.PAYEUR = N'")
                            strWhere.Append(strInitPayeur.Replace("'", "''"))
                            strWhere.Append("'")
                            If strSqlHistoSel.Length <> 0 Then
                                strWhere.Append(" and MANDAT.IDMANDAT not in (")
                                strWhere.Append(strSqlHistoSel.ToString)
                                strWhere.Append(")")
                            End If

                            strSQL.Append("UPDATE MANDAT SET ID_LAST_ACTION = 2, PAYEUR = N'")
                            strSQL.Append(strNewPayeur.Replace("'", "''"))
                            strSQL.Append("'")
                            strSQL.Append(" WHERE ")
                            strSQL.Append(strWhere)

                            m_adoCmd.CommandText = strSQL.ToString
                            m_adoCmd.Execute(lRA, , -1)
                            strSQL.Remove(0, strSQL.Length)
                            lngNNumElmntPayeur = CLng(lRA)
                            strWhere.Remove(0, strWhere.Length)
                        End If

                        ' The report runs only when some update touched a row. It then lists every
                        ' selected mandate in status 0 or 3, not just those whose values changed.
                        If (lngNNumElmntIdCrean <> 0 OrElse lngNNumElmntPaye <> 0 OrElse _
                            lngNNumElmntPayeur <> 0) AndAlso Gen_Rpt Then
                            strSQL.Append(" SELECT MANDAT.IDMANDAT,MANDAT.REFERENCE,ENTITE.NOM,MANDAT.IDCREAN,BENEF.BENEF_NAME,BENEF.BENEF_LABEL FROM MANDAT ")
                            strSQL.Append(" LEFT OUTER JOIN ENTITE ON MANDAT.PAYE = ENTITE.VPNAME")
                            strSQL.Append(" LEFT OUTER JOIN BENEF ON BENEF.BENEF_NAME = MANDAT.PAYEUR AND BENEF.VPNAME = MANDAT.VPNAME")
                            strSQL.Append(" WHERE MANDAT.STATUS IN (0,3) and MANDAT.VPNAME = '")
                            strSQL.Append(MyBase.Entity_Name)
                            strSQL.Append("' and MANDAT.IDMANDAT in (")
                            strSQL.Append(strNBRefRQ)
                            strSQL.Append(") ")
                            If strSqlHistoSel.Length <> 0 Then
                                strSQL.Append(" and MANDAT.IDMANDAT not in (")
                                strSQL.Append(strSqlHistoSel.ToString)
                                strSQL.Append(")")
                            End If

                            m_GenRptMdf(strSQL.ToString, m_adoCmd, strXmlFis)

                        End If
                    End If
                Else
                    ' Picked entries are batched at 2500 characters as in ImplChgStatusMandat. At
                    ' each flush, every requested pair runs on the batch and the counts
                    ' accumulate.
                    For i = 1 To arrSQL.GetLength(0) - 1
                        'On passe en revue les éléments sélectionnés
                        j = arrSQL(i).IndexOf("="c)
                        ' The id is the text after the first '='; without '=', the whole entry is
                        ' used.
                        If strSqlHistoSel.Length = 0 Then
                            strSqlHistoSel.Append(arrSQL(i).Substring(j + 1, arrSQL(i).Length - 1 - j))
                        Else
                            strSqlHistoSel.Append(",")
                            strSqlHistoSel.Append(arrSQL(i).Substring(j + 1, arrSQL(i).Length - 1 - j))
                        End If
                        If strSqlHistoSel.Length > 2500 OrElse i = arrSQL.GetLength(0) - 1 Then

                            '''''''''''''''''''''''''''''''''''''''''
                            ' Modification de l'ICS crean     
                            '''''''''''''''''''''''''''''''''''''''''                    
                            If Not String.IsNullOrEmpty(strInitIcs) AndAlso Not String.IsNullOrEmpty(strNewIcs) Then
                                'Modifications liées aux créances 

                                strWhere.Append(" MANDAT.STATUS IN (0,3) ")
                                strWhere.Append(" and MANDAT.VPNAME = '")
                                strWhere.Append(MyBase.Entity_Name)
                                strWhere.Append("' and MANDAT.IDMANDAT in (")
                                strWhere.Append(strSqlHistoSel.ToString)
                                strWhere.Append(") ")
                                strWhere.Append(" and MANDAT.IDCREAN = N'")
                                strWhere.Append(strInitIcs.Replace("'", "''"))
                                strWhere.Append("'")

                                strSQL.Append("UPDATE MANDAT SET ID_LAST_ACTION = 2, IDCREAN = N'")
                                strSQL.Append(strNewIcs.Replace("'", "''"))
                                strSQL.Append("'")
                                strSQL.Append(" WHERE ")
                                strSQL.Append((strWhere))

                                m_adoCmd.CommandText = strSQL.ToString
                                m_adoCmd.Execute(lRA, , -1)
                                strSQL.Remove(0, strSQL.Length)
                                lngNNumElmntIdCrean += CLng(lRA)
                                strWhere.Remove(0, strWhere.Length)
                            End If

                            '''''''''''''''''''''''''''''''''''''''''
                            ' Modification du code ICS du payé
                            '''''''''''''''''''''''''''''''''''''''''                    
                            If Not String.IsNullOrEmpty(strInitPaye) AndAlso Not String.IsNullOrEmpty(strNewPaye) Then

                                strWhere.Append(" MANDAT.STATUS IN (0,3) ")
                                strWhere.Append(" and MANDAT.VPNAME = '")
                                strWhere.Append(MyBase.Entity_Name)
                                strWhere.Append("' and MANDAT.IDMANDAT in (")
                                strWhere.Append(strSqlHistoSel.ToString)
                                strWhere.Append(") ")
                                strWhere.Append(" and MANDAT.PAYE = N'")
                                strWhere.Append(strInitPaye.Replace("'", "''"))
                                strWhere.Append("'")

                                strSQL.Append("UPDATE MANDAT SET ID_LAST_ACTION = 2, PAYE = N'")
                                strSQL.Append(strNewPaye.Replace("'", "''"))
                                strSQL.Append("'")
                                strSQL.Append(" WHERE ")
                                strSQL.Append(strWhere)


                                m_adoCmd.CommandText = strSQL.ToString
                                m_adoCmd.Execute(lRA, , -1)
                                strSQL.Remove(0, strSQL.Length)
                                lngNNumElmntPaye += CLng(lRA)
                                strWhere.Remove(0, strWhere.Length)
                            End If


                            '''''''''''''''''''''''''''''''''''''''''
                            ' Modification du code Payeur
                            '''''''''''''''''''''''''''''''''''''''''                    
                            If Not String.IsNullOrEmpty(strInitPayeur) AndAlso Not String.IsNullOrEmpty(strNewPayeur) Then

                                strWhere.Append(" MANDAT.STATUS IN (0,3) ")
                                strWhere.Append(" and MANDAT.VPNAME = '")
                                strWhere.Append(MyBase.Entity_Name)
                                strWhere.Append("' and MANDAT.IDMANDAT in (")
                                strWhere.Append(strSqlHistoSel.ToString)
                                strWhere.Append(") ")
                                strWhere.Append(" and MANDAT.PAYEUR = N'")
                                strWhere.Append(strInitPayeur.Replace("'", "''"))
                                strWhere.Append("'")

                                strSQL.Append("UPDATE MANDAT SET ID_LAST_ACTION = 2, PAYEUR = N'")
                                strSQL.Append(strNewPayeur.Replace("'", "''"))
                                strSQL.Append("'")
                                strSQL.Append(" WHERE ")
                                strSQL.Append(strWhere)

                                m_adoCmd.CommandText = strSQL.ToString
                                m_adoCmd.Execute(lRA, , -1)
                                strSQL.Remove(0, strSQL.Length)
                                lngNNumElmntPayeur += CLng(lRA)
                                strWhere.Remove(0, strWhere.Length)

                            End If



                            ' The report test uses the running totals, so once an earlier batch
                            ' has changed rows, every later batch also appends its own <mdf> block
                            ' even if it changed nothing.
                            If lngNNumElmntIdCrean <> 0 OrElse lngNNumElmntPaye <> 0 OrElse lngNNumElmntPayeur <> 0 Then
                                If Gen_Rpt Then
                                    strSQL.Append(" SELECT MANDAT.IDMANDAT,MANDAT.REFERENCE,ENTITE.NOM,MANDAT.IDCREAN,BENEF.BENEF_NAME,BENEF.BENEF_LABEL FROM MANDAT ")
                                    strSQL.Append(" LEFT OUTER JOIN ENTITE ON MANDAT.PAYE = ENTITE.VPNAME")
                                    strSQL.Append(" LEFT OUTER JOIN BENEF ON BENEF.BENEF_NAME = MANDAT.PAYEUR AND BENEF.VPNAME = MANDAT.VPNAME")
                                    strSQL.Append(" WHERE MANDAT.STATUS IN (0,3) AND MANDAT.VPNAME = '")
                                    strSQL.Append(MyBase.Entity_Name)
                                    strSQL.Append("' and MANDAT.IDMANDAT in (")
                                    strSQL.Append(strSqlHistoSel.ToString)
                                    strSQL.Append(") ")

                                    m_GenRptMdf(strSQL.ToString, m_adoCmd, strXmlFis)
                                    strSQL.Remove(0, strSQL.Length)
                                End If
                            End If
                            ' The id list is cleared after each flush, so the next batch starts
                            ' empty.
                            strSqlHistoSel.Remove(0, strSqlHistoSel.Length)
                        End If

                    Next i
                End If

                ' The report tail holds the generation time formatted with invariant culture,
                ' followed by the three per-column counts.
                If Gen_Rpt Then
                    strXmlFis.Append("<date>")

                    If GetThreadLocale() = CLocaleId.CEnglish_United_States Then 'English(United-States) Locale ID (LCID)

                        strXmlFis.Append(Date.Now.ToString("MM/dd/yyyy HH:mm:ss", Globalization.DateTimeFormatInfo.InvariantInfo))
                    Else
                        strXmlFis.Append(Date.Now.ToString("dd/MM/yyyy HH:mm:ss", Globalization.DateTimeFormatInfo.InvariantInfo))
                    End If
                    strXmlFis.Append("</date>")
                    strXmlFis.Append("<nidcrean>")

                    strXmlFis.Append(lngNNumElmntIdCrean.ToString)
                    strXmlFis.Append("</nidcrean>")

                    strXmlFis.Append("<npaye>")
                    strXmlFis.Append(lngNNumElmntPaye.ToString)
                    strXmlFis.Append("</npaye>")

                    strXmlFis.Append("<npayeur>")
                    strXmlFis.Append(lngNNumElmntPayeur.ToString)
                    strXmlFis.Append("</npayeur>")

                End If

                ' One commit covers every batch and every pair.
                m_adoConn.CommitTrans() 'faire un commit de toutes les transactions

                ' Sum of the three per-column counts.
                p_lngNbMandatMdf = lngNNumElmntIdCrean + lngNNumElmntPaye + lngNNumElmntPayeur

            End If

            ' The connection is closed on both the synchronous and the deferred path.
            m_adoCmd = Nothing
            m_adoConn.Close()
            m_adoConn = Nothing

            ' Empty when Gen_Rpt is off or the work was deferred.
            ImplMdfMasse = strXmlFis.ToString

        Catch ex As Exception
            MyBase.FreeDbContext(m_adoRs, m_adoCmd, m_adoConn, iTrans)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15020]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15020]" + ex.Message)
            End If
        Finally
            strSqlHistoSel = Nothing
            strSQL = Nothing
            strXmlFis = Nothing
            strWhere = Nothing
            strInitIcs = Nothing
            strNewIcs = Nothing
            strInitPaye = Nothing
            strNewPaye = Nothing
            strInitPayeur = Nothing
            strNewPayeur = Nothing
            strNBRef = Nothing
            strNBRefRmv = Nothing
            strNBRefAll = Nothing
            strNBRefRQ = Nothing
        End Try
    End Function

    '---------------------------------------------------------------
    'PURPOSE: Génère le rapport pour la Modification de masse des données à modifier
    '
    'NOTES: 
    'Param:
    '   [in] p_strSQL: requete SQL
    '   [in] p_oCmd as ADODB.Command: commande Ado
    '   [in/out] p_strXml As StringBuilder: rapport
    'Erreur: -[15021]Error genarating ths report for modifications.
    'CREATION 07/03/2009
    'MODIFICATION: 12/08/2010
    '---------------------------------------------------------------
    Private Sub m_GenRptMdf(ByVal p_strSQL As String, ByRef p_oCmd As ADODB.Command, ByRef p_strXml As System.Text.StringBuilder)
        ' Runs the given query on the caller's command and appends one <mdf> block, with one
        ' <item> per row and no items when nothing matches. It expects six columns in the order
        ' id, reference, payee name, creditor id, payor code and payor label. Payor code and label
        ' are joined with " - ", so a mandate without a BENEF row shows just " - ".
        Dim m_adoRs As ADODB.Recordset = Nothing
        Dim arrValues As Array
        Dim i As Integer

        Try
            p_oCmd.CommandText = p_strSQL

            m_adoRs = p_oCmd.Execute
            p_strXml.Append("<mdf>")
            If Not m_adoRs.EOF Then
                arrValues = m_adoRs.GetRows
                m_adoRs.Close()
                m_adoRs = Nothing

                For i = 0 To arrValues.GetLength(1) - 1
                    p_strXml.Append("<item>")
                    p_strXml.Append("<id>")
                    p_strXml.Append(arrValues.GetValue(0, i).ToString) 'idmandat
                    p_strXml.Append("</id>")

                    p_strXml.Append("<ref><![CDATA[")
                    ' Appended as an object; a NULL reference writes nothing, since DBNull prints
                    ' as an empty string.
                    p_strXml.Append(arrValues.GetValue(1, i))
                    p_strXml.Append("]]></ref>")

                    p_strXml.Append("<paye><![CDATA[")
                    p_strXml.Append(arrValues.GetValue(2, i).ToString) 'NOM
                    p_strXml.Append("]]></paye>")

                    p_strXml.Append("<idcrean><![CDATA[")
                    p_strXml.Append(arrValues.GetValue(3, i).ToString) 'idcrean
                    p_strXml.Append("]]></idcrean>")

                    p_strXml.Append("<payeur><![CDATA[")
                    p_strXml.Append(arrValues.GetValue(4, i).ToString) 'BENEF_NAME
                    p_strXml.Append(" - ")
                    p_strXml.Append(arrValues.GetValue(5, i).ToString) 'BENEF_LABEL
                    p_strXml.Append("]]></payeur>")

                    p_strXml.Append("</item>")
                Next
            End If
            p_strXml.Append("</mdf>")
            m_adoRs = Nothing
        Catch ex As Exception
            Dim p_oCmdCMD As ADODB.Command = Nothing
            Dim p_oConnCon As ADODB.Connection = Nothing

            MyBase.FreeDbContext(m_adoRs, p_oCmdCMD, p_oConnCon)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15021]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15021]" + ex.Message)
            End If
        End Try
    End Sub

    '---------------------------------------------------------------
    'PURPOSE: génére la liste des transactions pour un mandat 
    '
    'ReturnValue:
    '   Une représentation XML de la liste
    'Erreur -[15023]Error generating list of the transactions.
    '   -[15025]IDS_MDTE_ACCESS_ERROR
    '
    'CREATION 07/03/2009
    'MODIFICATION 13/04/2009 : utiliser p_oValues pour calculer IDMDTE
    '               24/02/2011 : Ajout type de transaction virement SDD	  
    '---------------------------------------------------------------
    Public Function ImplListTrn(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, ByVal p_strIdMdte As String) As String
        'Elements de réponse XML
        Dim strXml As New StringBuilder("", 4096)
        'SQL
        Dim strSQL As New StringBuilder("", 1024)
        ' Lists the type-6 VIR rows that reference one mandate, with their category label, newest
        ' IDTRSVIR first, after a pagination block. Paging is client-side as in ImplHstMandats, so
        ' a numeric p_strPageSize is required whenever rows exist. An empty result omits the
        ' <list> element entirely.
        Dim strSQLCOUNT As New StringBuilder("", 1024)
        Dim m_adoConn As New ADODB.Connection
        Dim m_adoCmd As New ADODB.Command
        Dim m_adoRs As ADODB.Recordset = Nothing
        Dim arrValues As System.Array = Nothing
        Dim i As Integer

        ImplListTrn = ""

        Try
            InitCommand(m_adoCmd)
            m_adoConn.CursorLocation = CursorLocationEnum.adUseClient
            m_adoConn.Open(Dsn_Fi)
            InitConnection(m_adoConn)

            m_adoCmd.ActiveConnection = m_adoConn
            If Not MyBase.IsMdtAccess(MyBase.Entity_Name, m_adoCmd, "PAYMDTE") Then
                MyBase.RaiseComException("IDS_MDTE_ACCESS_ERROR")
            End If

            ' The count uses the same filters and implicit join as the list, so pagination agrees
            ' with it.
            strSQLCOUNT.Append("SELECT COUNT(*) AS NUMELMNT FROM VIR,CAT_TRANS_PAY WHERE CAT_TRANS_PAY.IDCAT = VIR.IDCAT AND VIR.VIR_TYPE = 6 AND VIR.IDMANDAT = ")
            strSQLCOUNT.Append(m_SqlInteger(p_strIdMdte))
            strSQLCOUNT.Append(" AND VIR.VPNAME = '")
            strSQLCOUNT.Append(MyBase.Entity_Name)
            strSQLCOUNT.Append("'")
            strSQL.Append("SELECT VIR.IDTRSVIR,CAT_TRANS_PAY.LIBELLE,VIR.BANKEMET,VIR.BENEF_NAME,VIR.OP_DATE,VIR.REFERENCE,VIR.AMOUNT,VIR.CURRENCY_AMOUNT,VIR.STATUS FROM VIR,CAT_TRANS_PAY WHERE CAT_TRANS_PAY.IDCAT = VIR.IDCAT AND VIR.VIR_TYPE = 6 AND VIR.IDMANDAT = ")
            strSQL.Append(m_SqlInteger(p_strIdMdte))
            strSQL.Append(" AND VIR.VPNAME = '")
            strSQL.Append(MyBase.Entity_Name)
            strSQL.Append("' ORDER BY VIR.IDTRSVIR DESC")

            strXml.Append(MyBase.GetPagination(p_strCurrentPage, p_strPageSize, strSQLCOUNT.ToString, m_adoCmd))

            m_adoCmd.CommandText = strSQL.ToString
            strSQL.Remove(0, strSQL.Length)
            m_adoRs = m_adoCmd.Execute
            If Not m_adoRs.EOF Then
                If Not String.IsNullOrEmpty(p_strCurrentPage) Then
                    ' Page 2 with size 10 moves past 10 rows, then GetRows(10) reads at most 10.
                    m_adoRs.Move((CInt(p_strCurrentPage) - 1) * CInt(p_strPageSize))
                    arrValues = m_adoRs.GetRows(CInt(p_strPageSize))
                Else
                    arrValues = m_adoRs.GetRows(CInt(p_strPageSize))
                End If
                m_adoRs.Close()
                m_adoRs = Nothing

                strXml.Append("<list>")

                For i = 0 To arrValues.GetLength(1) - 1
                    strXml.Append("<item>")
                    strXml.Append("<num>")
                    strXml.Append(arrValues.GetValue(0, i)) 'IDTRSVIR
                    strXml.Append("</num>")
                    strXml.Append("<label><![CDATA[")
                    strXml.Append(arrValues.GetValue(1, i))
                    strXml.Append("]]></label>")
                    strXml.Append("<bnk><![CDATA[")
                    strXml.Append(arrValues.GetValue(2, i)) 'BANKEMET 
                    strXml.Append("]]></bnk>")
                    strXml.Append("<cpt><![CDATA[")
                    strXml.Append(arrValues.GetValue(3, i)) 'BENEF_NAME
                    strXml.Append("]]></cpt>")
                    strXml.Append("<date>")
                    ' A NULL operation date leaves <date> empty; otherwise the locale decides
                    ' between month-first and day-first.
                    If arrValues.GetValue(4, i) IsNot DBNull.Value Then
                        If GetThreadLocale() = CLocaleId.CEnglish_United_States Then 'English(United-States) Locale ID (LCID)
                            strXml.Append(CDate(arrValues.GetValue(4, i)).ToString("MM/dd/yyyy"))
                        Else
                            strXml.Append(CDate(arrValues.GetValue(4, i)).ToString("dd/MM/yyyy"))
                        End If
                    End If
                    strXml.Append("</date>")
                    strXml.Append("<ref><![CDATA[")
                    strXml.Append(arrValues.GetValue(5, i)) 'REFERENCE
                    strXml.Append("]]></ref>")
                    ' The amount element appears only when AMOUNT and CURRENCY_AMOUNT are both
                    ' non-NULL. AMOUNT is parsed by AmountToDbl and rounded to 3 decimals (12.3456
                    ' becomes 12.346). It is then formatted by FormatISOAmount for that currency
                    ' and followed by the currency code.
                    If arrValues.GetValue(6, i) IsNot DBNull.Value AndAlso arrValues.GetValue(7, i) IsNot DBNull.Value Then
                        strXml.Append("<a><![CDATA[")
                        strXml.Append(MyBase.FormatISOAmount(arrValues.GetValue(7, i).ToString, Math.Round(MyBase.AmountToDbl(arrValues.GetValue(6, i).ToString), 3)))
                        strXml.Append(" ")
                        strXml.Append(arrValues.GetValue(7, i)) 'CURRENCY_AMOUNT 
                        strXml.Append("]]></a>")
                    End If
                    strXml.Append("<virs>")
                    strXml.Append(arrValues.GetValue(8, i)) 'STATUS
                    strXml.Append("</virs>")
                    strXml.Append("</item>")
                Next

                strXml.Append("</list>")

            Else
                m_adoRs = Nothing
            End If

            m_adoCmd = Nothing
            m_adoConn.Close()
            m_adoConn = Nothing

            ImplListTrn = strXml.ToString

        Catch ex As Exception
            MyBase.FreeDbContext(m_adoRs, m_adoCmd, m_adoConn)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15023]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15023]" + ex.Message)
            End If
        Finally
            strSQLCOUNT = Nothing
            strSQL = Nothing
            ' When the value array was filled, it is cleared and dropped on both paths.
            If arrValues IsNot Nothing Then
                Array.Clear(arrValues, 0, arrValues.Length)
                arrValues = Nothing
            End If
        End Try

    End Function

    '---------------------------------------------------------------
    'PURPOSE: contrôle les données d'un mandat migré
    'ReturnValue:
    '   0 si correct, 2 date de signature invalide, 5 référence initiale manquante
    '---------------------------------------------------------------
    Private Function m_CtrlMigrMandat(ByRef p_oHashMandatValue As Hashtable) As Integer
        ' Applies per-country rules to a migrated mandate, chosen by the first two characters of
        ' IDCREAN. LU, NL and ES each require DATE_SIGN to equal one exact text, returning 2
        ' otherwise. BE requires REFBEFMIGR, returning 5 otherwise. LU and SK fill a missing
        ' REFBEFMIGR, LU with REFERENCE and SK with NOTPROVIDED. Any other prefix returns 0. The
        ' fills change the table, so they are what m_ImpMandatInDatabase writes.
        Dim strTmpVal As String = ""
        Dim iRet As Integer = 0

        Try
            ' For a new mandate, IDCREAN already holds the key creditor id at this point. A value
            ' shorter than 2 characters fails here and is reported as [15024].
            strTmpVal = p_oHashMandatValue("IDCREAN").ToString.Substring(0, 2)
            If String.Compare(strTmpVal, "LU") = 0 OrElse String.Compare(strTmpVal, "NL") = 0 Then
                ' The comparison is on text, so a date written with other separators or without
                ' leading zeros fails even when it names the same day.
                If String.Compare(p_oHashMandatValue("DATE_SIGN").ToString, "11/01/2009") <> 0 Then
                    iRet = 2
                    Exit Try
                End If
            ElseIf String.Compare(strTmpVal, "ES") = 0 Then
                If String.Compare(p_oHashMandatValue("DATE_SIGN").ToString, "10/31/2009") <> 0 Then
                    iRet = 2
                    Exit Try
                End If
            End If

            ' For LU the date rule is checked first, so the REFBEFMIGR fill happens only for a
            ' mandate that passed it.
            If String.Compare(strTmpVal, "BE") = 0 Then
                If String.IsNullOrEmpty(p_oHashMandatValue("REFBEFMIGR").ToString) Then
                    iRet = 5
                    Exit Try
                End If
            ElseIf String.Compare(strTmpVal, "LU") = 0 Then
                If String.IsNullOrEmpty(p_oHashMandatValue("REFBEFMIGR").ToString) Then
                    p_oHashMandatValue("REFBEFMIGR") = p_oHashMandatValue("REFERENCE")
                End If
            ElseIf String.Compare(strTmpVal, "SK") = 0 _
            AndAlso String.IsNullOrEmpty(p_oHashMandatValue("REFBEFMIGR").ToString) _
            Then
                p_oHashMandatValue("REFBEFMIGR") = "NOTPROVIDED"
            End If
        Catch ex As Exception
            If Not WriteStackTrace Then
                WriteStackTrace = True
                MyBase.RaiseComException("[15024]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                MyBase.RaiseComException("[15024]" + ex.Message)
            End If
        Finally
            strTmpVal = Nothing
        End Try

        ' 0 unless a rule above set 2 or 5.
        Return iRet

    End Function
#End Region

End Class
