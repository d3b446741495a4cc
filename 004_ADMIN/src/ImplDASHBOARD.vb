Imports COMMONPAY
Imports ADODB
Imports System.Text


''' <summary>
''' Profile access to dashboards for the current entity: ImplListAccess lists profiles and one
''' profile's dashboards as XML, and ImplSetAccess replaces that profile's dashboard rows.
''' </summary>
Public Class ImplDASHBOARD
    Inherits BASE


    ''' <summary>
    ''' Returns profil with every profile of the entity, the values block echoing the selection
    ''' parameters, and access with the IDDASHBOARD and ISDEFAULT rows of profile p_strIdPrf.
    ''' </summary>
    Public Function ImplListAccess(ByVal p_strIdPrf As String, _
        Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", _
        Optional ByVal p_NbRefAll As String = "") As String


        Dim rst As ADODB.Recordset = Nothing
        Dim l_oDBCom As ADODB.Command = New ADODB.CommandClass
        Dim l_oDBConn As ADODB.Connection = New ADODB.ConnectionClass
        Dim sXML As New Text.StringBuilder("", 4096)
        Dim strNumElmnt As New Text.StringBuilder("", 256)
        Dim strSqlCount As New Text.StringBuilder("", 1024)

        ImplListAccess = ""
        Try

            InitCommand(l_oDBCom)
            l_oDBConn.CursorLocation = CursorLocationEnum.adUseClient
            l_oDBConn.Open(Dsn_Fi)
            InitConnection(l_oDBConn)
            l_oDBCom.ActiveConnection = l_oDBConn

            ' This builder holds the profile query here, not a count; it is reused for the access
            ' query later.
            strSqlCount.Append("SELECT IDPRF, PROFIL FROM PRF WHERE VPNAME = '")
            strSqlCount.Append(Entity_Name)
            strSqlCount.Append("'")

            l_oDBCom.CommandText = strSqlCount.ToString
            ' CommandText already holds the text, so the builder can be cleared for reuse.
            strSqlCount.Remove(0, strSqlCount.Length)

            rst = l_oDBCom.Execute
            sXML.Append("<profil>")
            If Not rst.EOF Then
                While Not rst.EOF
                    sXML.Append("<row>")
                    ' Each row's fields are written into sXML by DbDataBinding between row tags.
                    DbDataBinding(sXML, rst, False)
                    sXML.Append("</row>")
                    rst.MoveNext()
                End While

            End If
            sXML.Append("</profil>")
            rst.Close()
            rst = Nothing



            sXML.Append("<values>")

            sXML.Append("<nb_ref><![CDATA[")
            sXML.Append(p_strNbRef.ToString())
            sXML.Append("]]></nb_ref>")

            sXML.Append("<nb_ref_rmv><![CDATA[")
            sXML.Append(p_strNbRefRmv.ToString())
            sXML.Append("]]></nb_ref_rmv>")

            sXML.Append("<nb_ref_all><![CDATA[")
            sXML.Append(p_NbRefAll.Trim)
            sXML.Append("]]></nb_ref_all>")

            sXML.Append("<nb_ref_rq><![CDATA[")
            strNumElmnt.Append("SELECT IDDASHBOARD AS NUMELMNT FROM DASHBOARDACCESS WHERE VPNAME = '")
            strNumElmnt.Append(Entity_Name)
            strNumElmnt.Append("' AND IDPRF = ")
            ' Long.Parse accepts only an integer, so " 42 " or "042" both give 42, and a
            ' non-numeric id throws and is reported as 50200.
            strNumElmnt.Append(Long.Parse(p_strIdPrf).ToString())
            ' The Enc variant is used here, matching Base64ToTxtEnc in ImplSetAccess.
            sXML.Append(TxtToBase64Enc(strNumElmnt.ToString))

            sXML.Append("]]></nb_ref_rq>")

            sXML.Append("</values>")

            strSqlCount.Append("SELECT IDDASHBOARD,ISDEFAULT FROM DASHBOARDACCESS WHERE VPNAME = '")
            strSqlCount.Append(Entity_Name)
            strSqlCount.Append("' AND IDPRF =")
            strSqlCount.Append(Long.Parse(p_strIdPrf).ToString())


            l_oDBCom.CommandText = strSqlCount.ToString
            strSqlCount.Remove(0, strSqlCount.Length)

            rst = l_oDBCom.Execute
            ' The attribute repeats p_strIdPrf as received, not in its parsed form.
            sXML.Append("<access idprf=""")
            sXML.Append(p_strIdPrf)
            sXML.Append(""">")
            If Not rst.EOF Then
                While Not rst.EOF
                    sXML.Append("<row>")
                    DbDataBinding(sXML, rst, False)
                    sXML.Append("</row>")
                    rst.MoveNext()
                End While

            End If
            sXML.Append("</access>")
            rst.Close()
            rst = Nothing

            l_oDBCom = Nothing
            l_oDBConn.Close()
            l_oDBConn = Nothing

            ImplListAccess = sXML.ToString
        Catch e As Exception
            ' The recordset is not passed here, and the transaction id is 0 because no transaction
            ' is opened.
            FreeDbContext(Nothing, l_oDBCom, l_oDBConn, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException(" [ 50200 ] " + e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException(" [ 50200 ] " + e.Message)
            End If
        Finally
            ' Finally runs on success and on failure alike.
            strSqlCount = Nothing
            strNumElmnt = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Replaces all dashboard access rows of one profile with the ids in l_Arr, marking as default
    ''' the id equal to p_strIdDefault, all in one transaction.
    ''' </summary>
    Public Sub ImplSetAccess(ByVal p_strIdPrf As String, ByVal p_strIdDefault As String, _
                             ByVal p_strNbRef As String, ByVal p_strNbRefRmv As String, ByVal p_strNbRefAll As String, ByVal p_strNbRefRq As String)

        Dim l_oDBConn As ADODB.Connection = New ADODB.ConnectionClass
        Dim l_oDBCom As ADODB.Command = New ADODB.CommandClass
        Dim strSql As New Text.StringBuilder("", 256)
        Dim strList As New StringBuilder("", 3072)
        Dim l_Arr() As String = Nothing
        Dim l_j As Integer
        Dim j As Integer
        Dim l_lngTransID As Integer
        Dim l_idDashb As String = Nothing
        Dim rst As ADODB.Recordset = Nothing
        Try

            InitCommand(l_oDBCom)
            l_oDBConn.CursorLocation = CursorLocationEnum.adUseClient
            l_oDBConn.Open(Dsn_Fi)
            InitConnection(l_oDBConn)
            l_oDBCom.ActiveConnection = l_oDBConn

            l_lngTransID = l_oDBConn.BeginTrans()

            If p_strNbRef Is Nothing Then p_strNbRef = ""
            If p_strNbRefRmv Is Nothing Then p_strNbRefRmv = ""
            If p_strNbRefAll Is Nothing Then p_strNbRefAll = ""
            If p_strNbRefRq Is Nothing Then p_strNbRefRq = ""

            ' As in ImplDelDev, a non-empty decoded query is replaced by one built here for this
            ' entity and profile.
            p_strNbRefRq = Base64ToTxtEnc(p_strNbRefRq)
            If Not String.IsNullOrEmpty(p_strNbRefRq) Then
                'La requete de selection est reconstruite cote serveur pour l'entite et le profil courants
                p_strNbRefRq = "SELECT IDDASHBOARD AS NUMELMNT FROM DASHBOARDACCESS WHERE VPNAME = '" & Entity_Name & "' AND IDPRF = " & Long.Parse(p_strIdPrf).ToString()
            End If


            goAsyncMode(p_strNbRefAll, p_strNbRefRq, p_strNbRefRmv, p_strNbRef, strList, l_Arr, l_oDBCom, "DASHBOARDACCESS", "DASHBOARDACCESS.IDDASHBOARD")
            If String.Compare(p_strNbRefAll, "ALL") = 0 Then
                If Not String.IsNullOrEmpty(p_strNbRefRq) Then
                    'Tableaux de bord de la requête, hors ceux retirés, lus avant la suppression
                    l_oDBCom.CommandText = p_strNbRefRq
                    ' The ids are read before the DELETE below, because the query selects from the
                    ' same table and would return nothing afterwards.
                    rst = l_oDBCom.Execute
                    p_strNbRef = ""
                    While Not rst.EOF
                        ' Ids listed quoted in strList are skipped. Matching on "'2'" keeps id 2
                        ' even when strList holds '12'.
                        If Not strList.ToString.Contains("'" & rst.Fields(0).Value & "'") Then p_strNbRef &= "&NUMELMNT=" & rst.Fields(0).Value
                        rst.MoveNext()
                    End While
                    rst.Close()
                    ' The string starts with '&', so the split leaves an empty element 0, which
                    ' the insert loop skips.
                    l_Arr = p_strNbRef.Split("&"c)
                End If
            End If

            'Suppression pour le profil des tableaux de bord affichés
            strSql.Append("DELETE FROM DASHBOARDACCESS WHERE VPNAME = '")
            ' Every row of the profile is deleted, then the loop rebuilds the set. An empty l_Arr
            ' leaves the profile with no dashboard access.
            strSql.Append(Entity_Name)
            strSql.Append("' AND IDPRF =")
            strSql.Append(Long.Parse(p_strIdPrf).ToString())
            l_oDBCom.CommandText = strSql.ToString
            l_oDBCom.Execute(Options:=ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            strSql.Remove(0, strSql.Length)

            For j = 1 To l_Arr.GetLength(0) - 1
                l_j = l_Arr(j).IndexOf("="c)
                'Cas ou le AccessProfil = insertCheck ''insertuncheck et uncheck
                l_idDashb = l_Arr(j).Substring(l_j + 1, l_Arr(j).Length - 1 - l_j)
                strSql.Append("INSERT INTO DASHBOARDACCESS (VPNAME, IDPRF, IDDASHBOARD, ISDEFAULT) VALUES ('")
                strSql.Append(Entity_Name)
                strSql.Append("',")
                strSql.Append(Long.Parse(p_strIdPrf).ToString())
                strSql.Append(",")
                ' A non-numeric id throws here, and the error is reported as 50201.
                strSql.Append(Long.Parse(l_idDashb).ToString())
                strSql.Append(",")
                ' The default is matched by string comparison, so default "7" marks id "7" with 1,
                ' but "07" against "7" gives 0 even though both are stored as 7.
                strSql.Append(If(String.Compare(p_strIdDefault, l_idDashb) = 0, 1, 0))
                strSql.Append(")")

                l_oDBCom.CommandText = strSql.ToString
                l_oDBCom.Execute(Options:=ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                strSql.Remove(0, strSql.Length)
            Next

            ' The delete and all inserts are committed together.
            l_oDBConn.CommitTrans()

            l_oDBCom = Nothing
            l_oDBConn.Close()
            l_oDBConn = Nothing
            strSql = Nothing

        Catch e As Exception
            ' rst may still be set from the ALL query and is passed to cleanup with the
            ' transaction id.
            FreeDbContext(rst, l_oDBCom, l_oDBConn, l_lngTransID)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException(" [ 50201 ] " + e.Message & "<!--" & e.StackTrace & "-->")
            Else
                RaiseComException(" [ 50201 ] " + e.Message)
            End If
        Finally
            l_idDashb = Nothing
            strSql = Nothing
        End Try
    End Sub
End Class
