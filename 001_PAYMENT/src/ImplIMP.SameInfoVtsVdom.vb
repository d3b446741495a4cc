' Handles per-remise checks and reject reporting for an import of transfers staged in VIR_TMP (or
' ORDERPAYDATA_TMP for "op" items). m_SameProfil first checks that every transfer of a remise maps
' to one payment profile and returns that profile's name. m_SameInfoVts and m_SameInfoVdom then
' use that name to read profile flags and check that the transfers agree on the chosen fields.
' When a check fails, m_CheckRmErr writes the rejected payment's stored XML through
' m_FillXmlRjFileRM, rolls back the caller's transaction and moves the remise recordset according
' to the import option. Every query goes through m_ExecParam, which binds the "?" placeholders in
' the order the values are passed.
Option Strict Off
Option Explicit On
Imports System.Text
Imports System.Resources
Imports System.Xml
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports ADODB
Imports COMMONPAY.COM_Traces
Imports COMMONPAY.COM_Serialize
Imports VBBankingCore
Imports Sage.Eb.Autorization
Imports COMMONPAY.SEPAHelper
Imports COMMONPAY.SepaPainValidator
Imports COMMONPAY.SEPASDDAT02
Imports Sage.Eb.Paymentagency.SortableSepaItems
Imports System.Globalization.CultureInfo

Partial Public Class ImplIMP
    Inherits BASE

    ''' <summary>
    ''' Clears the staged rows of one batch for the current entity, from VIR_TMP by default or from
    ''' the table named in p_strTabOpData; option 128 (adExecuteNoRecords) runs the delete without
    ''' building a recordset.
    ''' </summary>
    Private Sub m_DeleteVirTmp(ByVal p_lngIdBatch As Long, ByRef p_oCmd As ADODB.Command, Optional ByVal p_strTabOpData As String = "")
        Try
            Dim l_strSql As String
            If Not String.IsNullOrEmpty(p_strTabOpData) Then
                l_strSql = "DELETE FROM " & p_strTabOpData & " WHERE IDBATCH = " & p_lngIdBatch.ToString _
                                        & " AND VPNAME = ?"
            Else
                l_strSql = "DELETE FROM VIR_TMP WHERE IDBATCH = " & p_lngIdBatch.ToString _
                                        & " AND VPNAME = ?"
            End If
            m_ExecParam(p_oCmd, l_strSql, 128, Entity_Name)
        Catch ex As Exception 'on supprime et ca passe
        End Try
    End Sub
    ''' <summary>
    ''' Writes the stored XML of a rejected transaction to the XML reject file, only when Gen_Rpt is
    ''' set. With p_iImpOpt 1 it also writes, inside an &lt;all&gt; element, the XML of every other
    ''' transaction of the same batch and remise; with 2, every other transaction of the whole
    ''' batch. Nothing is written if the transaction has no PAYIMPXML row.
    ''' </summary>
    Private Sub m_FillXmlRjFileRM(ByVal p_iImpOpt As Short, ByVal p_strIdTrsVir As String, ByRef p_oCmd As ADODB.Command, ByRef p_hwdXmlRejectFile As StreamWriter, ByVal p_lngIdBatch As Long, ByVal p_i As Integer, ByVal p_lngIdRemise As Long, ByVal p_strVirType As String)
        If Gen_Rpt = False Then
            Exit Sub
        End If
        Dim l_strBfr As New StringBuilder("", 512)
        Dim l_objRsXml As Recordset = Nothing
        Dim l_xmldoc As System.Xml.XmlDocument = Nothing
        ' The key column depends on the item type: IDTRSVIR for transfers, IDTRSOP when
        ' p_strVirType is exactly "op".
        Dim l_strVirFieldKey As String = "IDTRSVIR"
        ' Left empty for transfers, so the subqueries read "FROM  VIR_TMP"; for "op" they read
        ' "FROM ORDERPAYDATA_TMP VIR_TMP", with VIR_TMP as an alias of the order table.
        Dim l_strTempTable As String = ""

        If (String.Compare(p_strVirType.ToString, "op") = 0) Then
            l_strVirFieldKey = "IDTRSOP"
            l_strTempTable = "ORDERPAYDATA_TMP"
        End If

        l_strBfr.Append("SELECT XML FROM PAYIMPXML WHERE ")
        l_strBfr.Append(l_strVirFieldKey)
        l_strBfr.Append(" = ?")
        Dim l_strSql As String = l_strBfr.ToString
        ' The builder is emptied so the sibling queries below can be built in it from scratch.
        l_strBfr.Remove(0, l_strBfr.Length)
        l_objRsXml = m_ExecParam(p_oCmd, l_strSql, -1, p_strIdTrsVir)
        If Not (l_objRsXml.EOF) Then
            l_xmldoc = New System.Xml.XmlDocument
            ' With no resolver, loading the stored XML does not fetch any external DTD or entity.
            l_xmldoc.XmlResolver = Nothing
            l_xmldoc.LoadXml(CStr(l_objRsXml.Fields("XML").Value))
            ' Only the inner content of the first payment element is kept, re-wrapped with an "i"
            ' attribute that carries the caller's index p_i, so each reject entry can be matched
            ' to its position in the report.
            p_hwdXmlRejectFile.WriteLine("<payment i=""" & p_i.ToString & """>" & l_xmldoc.SelectSingleNode("//payment").InnerXml.ToString & "</payment>")
            l_xmldoc = Nothing
            ' The first recordset is closed before the variable is reused for the sibling query.
            If (p_iImpOpt = 1) Then ' same rm batch
                l_objRsXml.Close()
                p_hwdXmlRejectFile.WriteLine("<all>")
                l_strBfr.Append("SELECT XML FROM PAYIMPXML WHERE ")
                l_strBfr.Append(l_strVirFieldKey)
                l_strBfr.Append(" in (SELECT IDTRSVIR FROM ")
                l_strBfr.Append(l_strTempTable)
                ' Example: batch 42, remise 7, transfer type gives "... IN (SELECT IDTRSVIR FROM
                ' VIR_TMP WHERE IDBATCH = 42 AND IDREMISE = 7) AND IDTRSVIR <> ?", which excludes
                ' the rejected transaction already written above.
                l_strBfr.Append(" VIR_TMP WHERE IDBATCH = ")
                l_strBfr.Append(p_lngIdBatch.ToString)
                l_strBfr.Append(" AND IDREMISE = ")
                l_strBfr.Append(p_lngIdRemise.ToString)
                l_strBfr.Append(") AND ")
                l_strBfr.Append(l_strVirFieldKey)
                l_strBfr.Append(" <> ?")
                l_objRsXml = m_ExecParam(p_oCmd, l_strBfr.ToString, -1, p_strIdTrsVir)
                ' Sibling rows are written as stored, without the payment wrapper or index used
                ' for the rejected transaction.
                While Not (l_objRsXml.EOF)
                    p_hwdXmlRejectFile.WriteLine(CStr(l_objRsXml.Fields("XML").Value))
                    l_objRsXml.MoveNext()
                End While
                l_objRsXml.Close()
                l_objRsXml = Nothing
                p_hwdXmlRejectFile.WriteLine("</all>")
            End If
            If (p_iImpOpt = 2) Then ' same batch
                l_objRsXml.Close()
                p_hwdXmlRejectFile.WriteLine("<all>")
                l_strBfr.Append("SELECT XML FROM PAYIMPXML WHERE ")
                l_strBfr.Append(l_strVirFieldKey)
                l_strBfr.Append(" in (SELECT IDTRSVIR FROM ")
                l_strBfr.Append(l_strTempTable)
                l_strBfr.Append(" VIR_TMP WHERE IDBATCH = ")
                l_strBfr.Append(p_lngIdBatch.ToString)
                l_strBfr.Append(") AND ")
                l_strBfr.Append(l_strVirFieldKey)
                l_strBfr.Append(" <> ?")
                l_objRsXml = m_ExecParam(p_oCmd, l_strBfr.ToString, -1, p_strIdTrsVir)
                While Not (l_objRsXml.EOF)
                    p_hwdXmlRejectFile.WriteLine(CStr(l_objRsXml.Fields("XML").Value))
                    l_objRsXml.MoveNext()
                End While
                l_objRsXml.Close()
                l_objRsXml = Nothing
                p_hwdXmlRejectFile.WriteLine("</all>")
            End If
        End If
        ' Releases whatever recordset is still held; after either sibling branch the variable is
        ' already Nothing.
        FreeDbContext(l_objRsXml, Nothing, Nothing, 0)
        l_strBfr = Nothing
    End Sub
    ''' <summary>
    ''' Variant of m_FillXmlRjFileRM for imports without remise grouping: after the rejected
    ''' transaction's XML, p_iImpOpt 1 adds the XML of every other transaction of the batch, and no
    ''' other option adds siblings.
    ''' </summary>
    Private Sub m_FillXmlRjFileTRN(ByVal p_iImpOpt As Short, ByVal p_strIdTrsVir As String, ByRef p_oCmd As ADODB.Command, ByRef p_hwdXmlRejectFile As StreamWriter, ByVal p_lngIdBatch As Long, ByVal p_i As Integer, ByVal p_strVirType As String)
        If Gen_Rpt = False Then
            Exit Sub
        End If
        Dim l_strBfr As New StringBuilder("", 512)
        Dim l_objRsXml As Recordset = Nothing
        Dim l_xmldoc As System.Xml.XmlDocument = Nothing
        Dim l_strVirFieldKey As String = "IDTRSVIR"
        Dim l_strTempTable As String = ""

        ' Same key and table choice as in m_FillXmlRjFileRM: "op" items use IDTRSOP and
        ' ORDERPAYDATA_TMP aliased as VIR_TMP.
        If (String.Compare(p_strVirType.ToString, "op") = 0) Then
            l_strVirFieldKey = "IDTRSOP"
            l_strTempTable = "ORDERPAYDATA_TMP"
        End If

        l_strBfr.Append("SELECT XML FROM PAYIMPXML WHERE ")
        l_strBfr.Append(l_strVirFieldKey)
        l_strBfr.Append(" = ?")
        Dim l_strSql As String = l_strBfr.ToString
        l_strBfr.Remove(0, l_strBfr.Length)
        l_objRsXml = m_ExecParam(p_oCmd, l_strSql, -1, p_strIdTrsVir)
        If Not (l_objRsXml.EOF) Then
            l_xmldoc = New System.Xml.XmlDocument
            l_xmldoc.XmlResolver = Nothing
            l_xmldoc.LoadXml(CStr(l_objRsXml.Fields("XML").Value))
            p_hwdXmlRejectFile.WriteLine("<payment i=""" & p_i.ToString & """>" & l_xmldoc.SelectSingleNode("//payment").InnerXml.ToString & "</payment>")
            l_xmldoc = Nothing
            If (p_iImpOpt = 1) Then ' same batch
                l_objRsXml.Close()
                p_hwdXmlRejectFile.WriteLine("<all>")
                l_strBfr.Append("SELECT XML FROM PAYIMPXML WHERE ")
                l_strBfr.Append(l_strVirFieldKey)
                l_strBfr.Append(" in (SELECT IDTRSVIR FROM ")
                l_strBfr.Append(l_strTempTable)
                ' Unlike the remise variant, there is no IDREMISE filter here, so the whole batch
                ' is listed.
                l_strBfr.Append(" VIR_TMP WHERE IDBATCH = ")
                l_strBfr.Append(p_lngIdBatch.ToString)
                l_strBfr.Append(") AND ")
                l_strBfr.Append(l_strVirFieldKey)
                l_strBfr.Append(" <> ?")
                l_objRsXml = m_ExecParam(p_oCmd, l_strBfr.ToString, -1, p_strIdTrsVir)
                While Not (l_objRsXml.EOF)
                    p_hwdXmlRejectFile.WriteLine(CStr(l_objRsXml.Fields("XML").Value))
                    l_objRsXml.MoveNext()
                End While
                l_objRsXml.Close()
                l_objRsXml = Nothing
                p_hwdXmlRejectFile.WriteLine("</all>")
            End If
        End If
        FreeDbContext(l_objRsXml, Nothing, Nothing, 0)
    End Sub
    ''' <summary>
    ''' Checks that all p_lngNumTrs transactions of remise p_lngIdRemise resolve to the same payment
    ''' profile, and if so returns its name in l_strProfilName. Transactions whose category is
    ''' listed in AUTOACCTRANS for the current user are left out of the count.
    ''' </summary>
    Private Sub m_SameProfil(ByRef p_oCmd As Command, ByRef p_objRs As Recordset, ByRef p_strVirType As String, ByRef p_blnSuccess As Boolean, ByVal p_lngNumTrs As Long, ByVal p_lngIdRemise As Long, ByRef l_strProfilName As String, ByVal p_i As Integer, ByRef p_hwdRptRejectFile As StreamWriter)
        Dim l_strBfr As New StringBuilder("", 1024)
        Dim l_objRsVts As Recordset = Nothing
        Try
            p_blnSuccess = False
            ' Rows are grouped by profile and issuing bank. When all transactions match one
            ' profile, the result is a single group whose NUM equals the remise's transaction
            ' count.
            l_strBfr.Append("SELECT count(*) AS NUM,PROFIL_PAY.PROFORMNAME FROM VIR_TMP,PROFIL_PAY ")
            l_strBfr.Append(" WHERE VIR_TMP.VPNAME = ?")
            ' Both codes are right-trimmed before comparing, so trailing blanks in either column
            ' do not break the match.
            l_strBfr.Append(" AND {fn rtrim(PROFIL_PAY.CODEAGENCE)}={fn rtrim(VIR_TMP.BANKEMET)} AND VIR_TMP.IDREMISE = ")
            l_strBfr.Append(p_lngIdRemise.ToString)
            l_strBfr.Append(" AND PROFIL_PAY.CATEGORIE=VIR_TMP.IDCAT AND VIR_TMP.IDCAT not in (select IDCAT from AUTOACCTRANS where VUNAME=?")
            l_strBfr.Append(") GROUP BY PROFIL_PAY.PROFORMNAME, VIR_TMP.BANKEMET")
            ' Parameters bind in order: Entity_Name fills VPNAME and User_Name fills the
            ' AUTOACCTRANS subquery.
            l_objRsVts = m_ExecParam(p_oCmd, l_strBfr.ToString(), -1, Entity_Name, User_Name)
            If Not (l_objRsVts.EOF) Then
                ' Only the first group is read. Example: 4 transactions split 3 and 1 across two
                ' profiles give a first NUM of 3 or 1, which never equals 4, so the remise is
                ' rejected. Excluded or unmatched rows also make NUM smaller than the total.
                If (p_lngNumTrs <> CLng(l_objRsVts.Fields("NUM").Value)) Then
                    m_GenXmlRptRejet(p_i, p_objRs, "IDS_CRTLRM_PROFIL_ERR", "", p_hwdRptRejectFile, p_strVirType)
                Else
                    l_strProfilName = l_objRsVts.Fields("PROFORMNAME").Value.ToString
                    p_blnSuccess = True
                End If
            Else
                ' With no matching row at all, the check passes and l_strProfilName keeps the
                ' value the caller passed in.
                p_blnSuccess = True
            End If
            FreeDbContext(l_objRsVts, Nothing, Nothing, 0)
            l_strBfr = Nothing
        Catch ex As Exception
            l_strBfr = Nothing
            FreeDbContext(l_objRsVts, Nothing, Nothing, 0)
            ' WriteStackTrace is shared state: only the first error raised while it is False
            ' carries the stack trace in an XML comment. Later errors carry just the coded
            ' message.
            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                RaiseComException("[3019]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                RaiseComException("[3019]" + ex.Message)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Handles a failed remise check: it tries to write the reject XML, then rolls back the
    ''' caller's open transaction and positions p_objRsRm for the next unit of work. A True return
    ''' means the caller should stop iterating. For other p_iImpOpt values no rollback happens and
    ''' it returns False.
    ''' </summary>
    Private Function m_CheckRmErr(ByVal p_iImpOpt As Short, ByRef p_hashVal As Hashtable, ByRef p_oCmd As Command, ByRef p_hwdXmlRejectFile As StreamWriter, ByVal p_lngIdBatch As Long, ByVal p_i As Integer, ByRef p_lngIdRemise As Long, ByRef p_objConn As Connection, ByRef p_objRsRm As Recordset, ByRef p_blnIsRollback As Boolean, ByVal p_strVirType As String) As Boolean
        m_CheckRmErr = False
        Try
            ' Failures while writing the reject XML are ignored, so the rollback and cursor moves
            ' below still happen.
            m_FillXmlRjFileRM(p_iImpOpt, p_hashVal.Item("IDTRSVIR").ToString, p_oCmd, p_hwdXmlRejectFile, p_lngIdBatch, p_i, p_lngIdRemise, p_strVirType)
        Catch ex As Exception
        End Try

        ' Option 0: only the current row is abandoned; the cursor moves one row on and the result
        ' stays False.
        If (p_iImpOpt = 0) Then ' no rm batch
            p_objConn.RollbackTrans()
            p_objRsRm.MoveNext()
        End If
        ' Option 1: skips every following row that has the same IDREMISE. It returns True if the
        ' recordset runs out, or False once the cursor stands on the first row of another remise.
        If (p_iImpOpt = 1) Then ' same rm batch
            p_objConn.RollbackTrans()
            Do
                If (p_objRsRm.EOF) Then
                    m_CheckRmErr = True
                    Exit Function
                End If
                If (p_lngIdRemise <> CLng(p_objRsRm.Fields("IDREMISE").Value)) Then
                    Exit Do
                End If
                p_objRsRm.MoveNext()
            Loop
        End If
        ' Option 2: the whole batch is abandoned. p_blnIsRollback tells the caller the transaction
        ' was rolled back, and True stops the loop without moving the cursor.
        If (p_iImpOpt = 2) Then ' same batch
            p_objConn.RollbackTrans()
            p_blnIsRollback = True
            m_CheckRmErr = True
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Checks that the type 1 transfers (VIR_TYPE = 1) of a remise agree on each field that the
    ''' profile's "Vtsame..." flags select. The count of the first group must equal p_lngNumTrs;
    ''' otherwise an IDS_CRTLRM_XXSAME_ERR reject entry is written. p_strProfilName should come from
    ''' m_SameProfil.
    ''' </summary>
    Private Sub m_SameInfoVts(ByRef p_oCmd As Command, ByRef p_objRs As Recordset, ByRef p_blnSuccess As Boolean, ByVal p_lngIdRemise As Long, ByVal p_strProfilName As String, ByVal p_i As Integer, ByRef p_hwdRptRejectFile As StreamWriter, ByVal p_lngNumTrs As Long)
        Dim l_objRsVts As Recordset = Nothing
        Dim l_strVtsSameAgencyForDebitedAccount As String
        Dim l_strVtsSameApplicant As String
        Dim l_strVtsSamePayor As String
        Dim l_strVtsSamedebitedAccount As String
        Dim l_strVtsSameExecutionDate As String
        Dim l_strVtsSameCurrency As String
        Dim l_strVtsSamePriority As String
        Dim l_strVtsSameFinality As String
        Dim l_strBfr As New System.Text.StringBuilder("", 256)
        Dim l_strGroupClause As New System.Text.StringBuilder("", 1024)
        Dim l_strVtsSameFeesImputation As String

        Try
            p_blnSuccess = False
            ' Each flag defaults to "NO" when the profile lacks the key. Only the exact,
            ' case-sensitive string "YES" turns it on.
            l_strVtsSameAgencyForDebitedAccount = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsameagencyfordebitedaccount", "NO")
            l_strVtsSameApplicant = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsameapplicant", "NO")
            l_strVtsSamePayor = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsamepayor", "NO")
            l_strVtsSamedebitedAccount = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsamedebitedaccount", "NO")
            l_strVtsSameExecutionDate = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsameexecutiondate", "NO")
            l_strVtsSameCurrency = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsamecurrency", "NO")
            l_strVtsSamePriority = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsamepriority", "NO")
            l_strVtsSameFinality = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsamefinality", "NO")
            l_strVtsSameFeesImputation = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vtsamefeesimputation", "NO")
            ' The selected columns are joined with commas into a GROUP BY list. Example: agency
            ' and currency flags on give "c1.CODEAGENCE,VIR_TMP.CURRENCY_AMOUNT".
            If (String.Compare(l_strVtsSameAgencyForDebitedAccount, "YES") = 0) Then
                l_strBfr.Append("c1.CODEAGENCE")
            End If
            If (String.Compare(l_strVtsSameApplicant, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.DONORDRE")
            End If
            If (String.Compare(l_strVtsSamePayor, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.PAYEUR")
            End If
            If (String.Compare(l_strVtsSamedebitedAccount, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.ACCT_FROM")
            End If
            If (String.Compare(l_strVtsSameExecutionDate, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.OP_DATE")
            End If
            If (String.Compare(l_strVtsSameCurrency, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.CURRENCY_AMOUNT")
            End If
            If (String.Compare(l_strVtsSameFinality, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.FINALITY")
            End If
            If (String.Compare(l_strVtsSamePriority, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.EXECPRIORIT")
            End If
            If (String.Compare(l_strVtsSameFeesImputation, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.IMP_FRAIS")
            End If

            ' With no flag on there is nothing to compare, and the check passes without a query.
            If (l_strBfr.Length <> 0) Then
                l_strGroupClause.Append("select count(*) AS NUM from VIR_TMP,CPTE c1 where VIR_TMP.VPNAME=?")
                l_strGroupClause.Append(" and VIR_TMP.VIR_TYPE = 1 and VIR_TMP.IDREMISE = ")
                l_strGroupClause.Append(p_lngIdRemise.ToString)
                ' The join to CPTE through ACCT_FROM supplies the agency column. Transfers whose
                ' debited account has no CPTE row are not counted, which lowers NUM.
                l_strGroupClause.Append(" and c1.COMPTE = VIR_TMP.ACCT_FROM GROUP BY ")
                l_strGroupClause.Append(l_strBfr.ToString)
                l_objRsVts = m_ExecParam(p_oCmd, l_strGroupClause.ToString, -1, Entity_Name)
                If Not (l_objRsVts.EOF) Then
                    ' Only the first group is compared. Example: 5 transfers in two currencies, 3
                    ' and 2, give a first NUM of 3 or 2, never 5, so the remise is rejected; 5
                    ' transfers in one currency give NUM 5 and pass.
                    If (p_lngNumTrs <> CLng(l_objRsVts.Fields("NUM").Value)) Then
                        m_GenXmlRptRejet(p_i, p_objRs, "IDS_CRTLRM_XXSAME_ERR", "", p_hwdRptRejectFile, "vts")
                    Else
                        p_blnSuccess = True
                    End If
                Else
                    ' An empty result, such as a remise with no type 1 transfers, passes the
                    ' check.
                    p_blnSuccess = True
                End If
                FreeDbContext(l_objRsVts, Nothing, Nothing, 0)
                l_strGroupClause = Nothing
            Else
                p_blnSuccess = True
            End If
            l_strBfr = Nothing
            l_strGroupClause = Nothing
        Catch ex As Exception
            l_strBfr = Nothing
            l_strGroupClause = Nothing
            FreeDbContext(l_objRsVts, Nothing, Nothing, 0)
            ' Error code 3020 identifies this check; the stack trace is added only while
            ' WriteStackTrace is still False.
            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                RaiseComException("[3020]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                RaiseComException("[3020]" + ex.Message)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Domiciled-transfer counterpart of m_SameInfoVts: it reads "Vdsame..." flags, counts only
    ''' VIR_TYPE = 2 rows, and can also group on EXECRTGS. It accepts or rejects the remise the same
    ''' way, tagging the reject entry "vdom".
    ''' </summary>
    Private Sub m_SameInfoVdom(ByRef p_oCmd As Command, ByRef p_objRs As Recordset, ByRef p_blnSuccess As Boolean, ByVal p_lngIdRemise As Long, ByVal p_strProfilName As String, ByVal p_i As Integer, ByRef p_hwdRptRejectFile As StreamWriter, ByVal p_lngNumTrs As Long)
        Dim l_objRsVdom As Recordset = Nothing
        Dim l_strVdSameAgencyForDebitedAccount As String
        Dim l_strVdSameApplicant As String
        Dim l_strVdSamePayor As String
        Dim l_strVdSamedebitedAccount As String
        Dim l_strVdSameExecutionDate As String
        Dim l_strVdSameCurrency As String
        Dim l_strVdSamePriority As String
        Dim l_strVdSameFinality As String
        Dim l_strVdSameRtgs As String
        Dim l_strBfr As New System.Text.StringBuilder("", 256)
        Dim l_strGroupClause As New System.Text.StringBuilder("", 1024)
        Dim l_strVdSameFeesImputation As String

        Try
            p_blnSuccess = False
            l_strVdSameAgencyForDebitedAccount = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsameagencyfordebitedaccount", "NO")
            l_strVdSameApplicant = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsameapplicant", "NO")
            l_strVdSamePayor = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsamepayor", "NO")
            l_strVdSamedebitedAccount = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsamedebitedaccount", "NO")
            l_strVdSameExecutionDate = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsameexecutiondate", "NO")
            l_strVdSameCurrency = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsamecurrency", "NO")
            l_strVdSamePriority = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsamepriority", "NO")
            l_strVdSameFinality = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsamefinality", "NO")
            ' The RTGS flag exists only for this check; it adds VIR_TMP.EXECRTGS to the grouping
            ' when set to "YES".
            l_strVdSameRtgs = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsamertgs", "NO")
            l_strVdSameFeesImputation = MyBase.GetValueProfilEx(Service_Name, Dsn_App, p_strProfilName, "Vdsamefeesimputation", "NO")
            If (String.Compare(l_strVdSameAgencyForDebitedAccount, "YES") = 0) Then
                l_strBfr.Append("c1.CODEAGENCE")
            End If
            If (String.Compare(l_strVdSameApplicant, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.DONORDRE")
            End If
            If (String.Compare(l_strVdSamePayor, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.PAYEUR")
            End If
            If (String.Compare(l_strVdSamedebitedAccount, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.ACCT_FROM")
            End If
            If (String.Compare(l_strVdSameExecutionDate, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.OP_DATE")
            End If
            If (String.Compare(l_strVdSameCurrency, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.CURRENCY_AMOUNT")
            End If
            If (String.Compare(l_strVdSameFinality, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.FINALITY")
            End If
            If (String.Compare(l_strVdSamePriority, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.EXECPRIORIT")
            End If
            If (String.Compare(l_strVdSameRtgs, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.EXECRTGS")
            End If
            If (String.Compare(l_strVdSameFeesImputation, "YES") = 0) Then
                If (l_strBfr.Length <> 0) Then
                    l_strBfr.Append(",")
                End If
                l_strBfr.Append("VIR_TMP.IMP_FRAIS")
            End If

            ' As for type 1 transfers: all flags off means success without a query. Otherwise the
            ' first group's count must equal p_lngNumTrs.
            If (l_strBfr.Length <> 0) Then
                l_strGroupClause.Append("select count(*) AS NUM from VIR_TMP,CPTE c1 where VIR_TMP.VPNAME=?")
                l_strGroupClause.Append(" and VIR_TMP.VIR_TYPE = 2 and VIR_TMP.IDREMISE = ")
                l_strGroupClause.Append(p_lngIdRemise.ToString)
                l_strGroupClause.Append(" and c1.COMPTE = VIR_TMP.ACCT_FROM GROUP BY ")
                l_strGroupClause.Append(l_strBfr.ToString)
                l_objRsVdom = m_ExecParam(p_oCmd, l_strGroupClause.ToString, -1, Entity_Name)
                If Not (l_objRsVdom.EOF) Then
                    If (p_lngNumTrs <> CLng(l_objRsVdom.Fields("NUM").Value)) Then
                        m_GenXmlRptRejet(p_i, p_objRs, "IDS_CRTLRM_XXSAME_ERR", "", p_hwdRptRejectFile, "vdom")
                    Else
                        p_blnSuccess = True
                    End If
                Else
                    p_blnSuccess = True
                End If
                FreeDbContext(l_objRsVdom, Nothing, Nothing, 0)
                l_strGroupClause = Nothing
            Else
                p_blnSuccess = True
            End If
            l_strBfr = Nothing
            l_strGroupClause = Nothing
        Catch ex As Exception
            l_strBfr = Nothing
            l_strGroupClause = Nothing
            FreeDbContext(l_objRsVdom, Nothing, Nothing, 0)
            ' Error code 3022 identifies this check in raised COM errors.
            If (WriteStackTrace = False) Then
                WriteStackTrace = True
                RaiseComException("[3022]" + ex.Message + "<!--" + ex.StackTrace + "-->")
            Else
                RaiseComException("[3022]" + ex.Message)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Runs p_strSql on a fresh command that uses p_oCmd's connection and timeout, so the caller's
    ''' command and its parameters stay untouched. p_iOptions goes straight to Execute: callers pass
    ''' -1 to get a recordset back and 128 for statements that return no rows.
    ''' </summary>
    Private Function m_ExecParam(ByRef p_oCmd As ADODB.Command, ByVal p_strSql As String, ByVal p_iOptions As Integer, ByVal ParamArray p_arrValues() As String) As Recordset
        Dim l_oCmd As New ADODB.Command
        l_oCmd.ActiveConnection = p_oCmd.ActiveConnection
        l_oCmd.CommandTimeout = p_oCmd.CommandTimeout
        l_oCmd.CommandType = CommandTypeEnum.adCmdText
        l_oCmd.CommandText = p_strSql
        ' Each value becomes a positional varchar input parameter, so the order of the values must
        ' match the order of the "?" marks in the SQL.
        For Each l_strValue As String In p_arrValues
            ' A Nothing value is sent as an empty string. The size is at least 1, so even an empty
            ' value gets a nonzero parameter length.
            Dim l_strText As String = If(l_strValue, "")
            l_oCmd.Parameters.Append(l_oCmd.CreateParameter("", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Math.Max(1, l_strText.Length), l_strText))
        Next
        Return l_oCmd.Execute(, , p_iOptions)
    End Function
End Class
