Imports System.Text
Imports ADODB

''' <summary>
''' Chart data of the entity's payments: number and total amount of the transfers of one type per
''' status, the amounts converted into a reference currency with the entity's rates
''' (COURS_DEVISE_WEB, units of the currency for one unit of the entity's reference currency
''' DEVISE_REF_WEB).
''' </summary>
Public Class ImplPAYRPT
    Inherits BASE

#Region "Chart data"
    ''' <summary>
    ''' p_strType is the transfer type (VIR.VIR_TYPE; 7 reads the payment orders ORDERPAYDATA).
    ''' p_strDevRef is the currency of the amounts; empty means the entity's reference currency.
    ''' A currency with no rate is left out of the amounts and listed in &lt;nc&gt;.
    ''' </summary>
    Public Function ImplGetChartData(ByVal p_strType As String, ByVal p_strDevRef As String) As String
        Dim l_strXml As New StringBuilder("", 2048)
        Dim l_strSQL As New StringBuilder("", 512)
        Dim l_oCnx As ADODB.Connection = New ADODB.Connection
        Dim l_oCmd As ADODB.Command = Nothing
        Dim l_oRs As ADODB.Recordset = Nothing
        Dim l_hashCours As New Hashtable
        Dim l_arrStatus As New ArrayList
        Dim l_hashNb As New Hashtable
        Dim l_hashAmount As New Hashtable
        Dim l_strNoCours As New StringBuilder("", 64)
        Dim l_strDevEntity As String = ""
        Dim l_strCur As String
        Dim l_strStatus As String
        Dim l_dblCoursRef As Double
        Dim l_iType As Integer

        ImplGetChartData = ""

        Try
            l_iType = Integer.Parse(p_strType)

            l_oCnx.CursorLocation = CursorLocationEnum.adUseClient
            ' Dirty reads are allowed only when Dsn_FiType is 1, so there the totals can include
            ' uncommitted transfers. The isolation level is set before Open.
            If Dsn_FiType = 1 Then
                l_oCnx.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            l_oCnx.Open(Dsn_Fi)
            InitConnection(l_oCnx)

            'Reference currency and rates of the entity
            l_oCmd = m_NewCmd(l_oCnx, "SELECT DEVISE FROM DEVISE_REF_WEB WHERE VPNAME = ?", Entity_Name)
            l_oRs = l_oCmd.Execute()
            If Not l_oRs.EOF Then l_strDevEntity = l_oRs.Fields("DEVISE").Value.ToString().Trim()
            l_oRs.Close()

            ' The command is reused with a new text. Its bound Entity_Name parameter is the one
            ' value the rate query needs.
            l_oCmd.CommandText = "SELECT DEVISE,COURS FROM COURS_DEVISE_WEB WHERE VPNAME = ?"
            l_oRs = l_oCmd.Execute()
            While Not l_oRs.EOF
                ' A null or zero rate is skipped. This avoids a division by zero in the totals,
                ' and that currency is listed in <nc> instead.
                If Not IsDBNull(l_oRs.Fields("COURS").Value) AndAlso CDbl(l_oRs.Fields("COURS").Value) <> 0 Then
                    l_hashCours(l_oRs.Fields("DEVISE").Value.ToString().Trim()) = CDbl(l_oRs.Fields("COURS").Value)
                End If
                l_oRs.MoveNext()
            End While
            l_oRs.Close()
            ' The entity's own currency always has rate 1, whatever rate the table holds for it.
            If Not String.IsNullOrEmpty(l_strDevEntity) Then l_hashCours(l_strDevEntity) = 1.0R
            If String.IsNullOrEmpty(p_strDevRef) Then p_strDevRef = l_strDevEntity
            If String.IsNullOrEmpty(p_strDevRef) Then RaiseComException("IDS_RPT_NO_DEVREF")
            p_strDevRef = p_strDevRef.Trim()

            'With no reference currency set, the rates are unknown: only amounts in p_strDevRef count
            If Not l_hashCours.ContainsKey(p_strDevRef) Then
                If Not String.IsNullOrEmpty(l_strDevEntity) Then RaiseComException("IDS_RPT_NO_COURS_DEVREF")
                l_hashCours(p_strDevRef) = 1.0R
            End If
            l_dblCoursRef = CDbl(l_hashCours(p_strDevRef))

            'Totals per status and currency
            If l_iType = 7 Then
                l_strSQL.Append("SELECT STATUS,CURRENCY_AMOUNT,COUNT(*) AS NB,SUM(AMOUNT) AS TOTAL FROM ORDERPAYDATA WHERE VPNAME = ? AND VIR_TYPE = ?")
            Else
                l_strSQL.Append("SELECT STATUS,CURRENCY_AMOUNT,COUNT(*) AS NB,SUM(AMOUNT) AS TOTAL FROM VIR WHERE VPNAME = ? AND VIR_TYPE = ?")
            End If
            l_strSQL.Append(" GROUP BY STATUS,CURRENCY_AMOUNT ORDER BY STATUS")
            ' The type is passed as a Long for the VIR_TYPE placeholder. A type that is not a
            ' number has already failed in Integer.Parse and is reported with [25000].
            l_oCmd = m_NewCmd(l_oCnx, l_strSQL.ToString(), Entity_Name, CLng(l_iType))
            l_oRs = l_oCmd.Execute()

            ' Each row holds one status and one currency, so a status spread over several
            ' currencies comes in several rows. Statuses are kept in the order first seen, which
            ' follows ORDER BY STATUS. Their counts include every transfer, even one whose amount
            ' cannot be converted.
            While Not l_oRs.EOF
                l_strStatus = l_oRs.Fields("STATUS").Value.ToString()
                l_strCur = l_oRs.Fields("CURRENCY_AMOUNT").Value.ToString().Trim()
                If Not l_hashNb.ContainsKey(l_strStatus) Then
                    l_arrStatus.Add(l_strStatus)
                    l_hashNb(l_strStatus) = 0L
                    l_hashAmount(l_strStatus) = 0.0R
                End If
                l_hashNb(l_strStatus) = CLng(l_hashNb(l_strStatus)) + CLng(l_oRs.Fields("NB").Value)
                ' A total is converted to the entity currency by dividing by its rate, then to
                ' p_strDevRef by multiplying by that currency's rate. Example with rates USD 1.1
                ' and GBP 0.85 and p_strDevRef GBP: a total of 110 USD gives 110 / 1.1 * 0.85 =
                ' 85.
                If l_hashCours.ContainsKey(l_strCur) Then
                    l_hashAmount(l_strStatus) = CDbl(l_hashAmount(l_strStatus)) + _
                        CDbl(l_oRs.Fields("TOTAL").Value) / CDbl(l_hashCours(l_strCur)) * l_dblCoursRef
                ElseIf l_strNoCours.ToString().IndexOf("<c>" & l_strCur & "</c>") < 0 Then
                    l_strNoCours.Append("<c>" & l_strCur & "</c>")
                End If
                l_oRs.MoveNext()
            End While

            l_strXml.Append("<chart>")
            l_strXml.Append("<type>" & l_iType.ToString() & "</type>")
            l_strXml.Append("<devref>" & p_strDevRef & "</devref>")
            l_strXml.Append("<serie>")
            For Each l_strStatus In l_arrStatus
                l_strXml.Append("<item>")
                l_strXml.Append("<s>" & l_strStatus & "</s>")
                l_strXml.Append("<nb>" & l_hashNb(l_strStatus).ToString() & "</nb>")
                ' The amount is rounded to 2 decimals and written with the invariant culture, so
                ' the decimal separator is a point whatever the server's culture.
                l_strXml.Append("<amount>" & Math.Round(CDbl(l_hashAmount(l_strStatus)), 2).ToString(System.Globalization.CultureInfo.InvariantCulture) & "</amount>")
                l_strXml.Append("</item>")
            Next
            l_strXml.Append("</serie>")
            l_strXml.Append("<nc>" & l_strNoCours.ToString() & "</nc>")
            l_strXml.Append("</chart>")

            FreeDbContext(l_oRs, l_oCmd, l_oCnx)
            ImplGetChartData = l_strXml.ToString()

        Catch ex As Exception
            FreeDbContext(l_oRs, l_oCmd, l_oCnx)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[25000]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[25000]" & ex.Message)
            End If
        Finally
            l_strXml = Nothing
            l_strSQL = Nothing
            l_strNoCours = Nothing
        End Try
    End Function
#End Region

End Class
