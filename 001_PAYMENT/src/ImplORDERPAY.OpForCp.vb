' Moves payment orders in ORDERPAYDATA through the statuses used for the CP, maintains the
' category access rows of an entity, and creates PAYBATCH rows. Each public Impl method opens its
' own ADODB connection with client cursors, starts a transaction, runs SQL text built in a reused
' StringBuilder (directly or through a private helper that receives the shared command), and
' commits at the end. Orders go from status 1, 2 or 4 to 14 in ImplAvailableOpForCp and from 14 to
' 15 in ImplGetOpFromFiToCp. Each moved order gets an ORDERPAYSTATUS entry through
' UpdateTableStatus and, when Gen_Rpt is set and a file name is given, a row in an XML report
' file. Every failure path passes the open objects to FreeDbContext and re-raises through
' RaiseComException with a numeric tag; the stack trace is attached only while the WriteStackTrace
' flag is still False.
Imports System.IO
Imports COMMONPAY

Partial Public Class ImplORDERPAY
    Inherits BASE

#Region "ImplSetCatAccess"

    '************************************************************************
    ' Nom de la methode : ImplSetCatAccess
    ' Description : Insertion / suppression des acces d'une entite aux categories
    ' Paramètres en entrée :	p_strEntity: Nom de l'entité
    '                           p_arrValues : valeurs XML 
    ' Date de derniere modification : 08/11/2005
    '*************************************************************************
    Public Sub ImplSetCatAccess(ByVal p_strEntity As String, ByRef p_arrValues As REQUESTDATA)

        ' The connection and command belong to this method: on success they are released after the
        ' commit, on failure they are handed to FreeDbContext together with the transaction value.
        Dim cnx As New ADODB.Connection
        Dim cmd As New ADODB.Command
        Dim sSQL As New System.Text.StringBuilder("", 512)
        Dim arrFieldToCheck() As String = Nothing
        ' Passed to goAsyncMode below. Whatever text it holds afterwards is placed verbatim inside
        ' a NOT IN (...) clause of the INSERT, so it has to end up either empty or a
        ' comma-separated list of category ids.
        Dim sInList As New System.Text.StringBuilder("", 3072)
        ' Receives the nesting level returned by BeginTrans so that the catch block can pass it to
        ' FreeDbContext.
        Dim sTransaction As Integer
        Dim sIdUser As String = ""
        Dim sIdPerm As String = ""
        Dim sLevelPerm As String = ""
        Dim sCheckAll As String = ""
        Dim sCat_Remove As String = ""

        Try
            '$$IGNORE THREADING$$ : OK

            ' Initialisation de la commande SQL
            ' ---------------------------------
            InitCommand(cmd, True)
            ' Connexion BDD
            '--------------
            cnx.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' The connection must be open before InitConnection and before the command is
            ' attached. BeginTrans comes last so that the DELETE and the INSERT below share one
            ' transaction.
            cnx.Open(Dsn_Fi)
            InitConnection(cnx)
            cmd.ActiveConnection = cnx
            sTransaction = cnx.BeginTrans()

            ' Traduction des variables
            ' ---------------------------------------------------------
            If Not p_arrValues("NB_REF") Is Nothing Then
                ' Every key is optional; a missing key leaves its variable at "", and an empty
                ' NB_REF_ALL means no access row is changed at all.
                sIdUser = p_arrValues("NB_REF").ToString
            End If

            If Not p_arrValues("NB_REF_RMV") Is Nothing Then
                sIdPerm = p_arrValues("NB_REF_RMV").ToString
            End If

            If Not p_arrValues("NB_REF_ALL") Is Nothing Then
                sLevelPerm = p_arrValues("NB_REF_ALL").ToString
            End If
            If Not p_arrValues("NB_REF_RQ") Is Nothing Then
                ' NB_REF_RQ arrives Base64-encoded; the decoded text is the comma-separated list
                ' of category ids that m_ToIdList checks further down.
                sCheckAll = Base64ToTxt(p_arrValues("NB_REF_RQ").ToString)
            End If

            ' All four request values, the shared command and the table and column names go to
            ' goAsyncMode; the only output this method reads back is the content of sInList.
            goAsyncMode(sLevelPerm, sCheckAll, sIdPerm, sIdUser, sInList, arrFieldToCheck, cmd, "ORDERPAYACCESS", "ORDERPAYACCESS.IDCAT", "", False)

            '-- Suppression des acces
            If UCase(CStr(sLevelPerm)) = "ALL" Then

                ' Suppression des acces aux categories demandees
                ' --------------------------------------------------------------
                sCat_Remove = m_ToIdList(sCheckAll)
                ' The list is rebuilt from validated numbers, e.g. " 12, ,+7" gives "12,7". An
                ' empty or all-blank list gives "", so nothing is deleted or inserted, yet the
                ' transaction is still committed.
                If sCat_Remove.Length > 0 Then
                    ' Removes the entity's existing access rows for exactly the requested
                    ' categories, so the INSERT below cannot create duplicates for them.
                    sSQL.Append(" DELETE FROM ORDERPAYACCESS WHERE ORDERPAYACCESS.IDCAT in (")
                    sSQL.Append(sCat_Remove)
                    sSQL.Append(") ")
                    sSQL.Append(" AND ORDERPAYACCESS.VPNAME = '")
                    ' A null entity name becomes "". Quotes are doubled to keep the SQL literal
                    ' closed, e.g. A'B is written as 'A''B'.
                    sSQL.Append(If(p_strEntity, "").Replace("'", "''"))
                    sSQL.Append("'")
                    cmd.CommandText = sSQL.ToString
                    ' The builder is reused: without clearing it here, the INSERT text would be
                    ' appended to the DELETE statement.
                    sSQL.Remove(0, sSQL.Length)
                    cmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                    ' Insertion des acces
                    ' --------------------------------------
                    sSQL.Append(" INSERT INTO ORDERPAYACCESS (VPNAME,IDCAT) SELECT '")
                    ' The INSERT selects from CAT_TRANS_PAY, so a requested id that has no
                    ' category row there gets no access row.
                    sSQL.Append(If(p_strEntity, "").Replace("'", "''"))
                    sSQL.Append("',CAT_TRANS_PAY.IDCAT FROM CAT_TRANS_PAY WHERE CAT_TRANS_PAY.IDCAT in (")
                    sSQL.Append(sCat_Remove)
                    sSQL.Append(") ")
                    ' Only a non-empty exclusion list is added, because an empty NOT IN () is not
                    ' valid SQL.
                    If sInList.Length() <> 0 Then
                        sSQL.Append(" and CAT_TRANS_PAY.IDCAT not in (")
                        sSQL.Append(sInList.ToString())
                        sSQL.Append(")")
                    End If
                    cmd.CommandText = sSQL.ToString
                    cmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                End If

            End If

            ' The commit comes before the objects are dropped; nothing here is written outside the
            ' transaction.
            cnx.CommitTrans()
            cmd = Nothing
            cnx.Close()
            cnx = Nothing
            sSQL = Nothing
            sInList = Nothing
        Catch eOrderPay As Exception
            sSQL = Nothing
            sInList = Nothing
            ' The transaction level from BeginTrans is passed so FreeDbContext gets the same
            ' context that was opened; the Nothing recordset argument reflects that no recordset
            ' is kept open here.
            FreeDbContext(Nothing, cmd, cnx, sTransaction)
            ' Only the first reported error carries the stack trace, wrapped in an HTML/XML
            ' comment; the flag is then set, and nothing in this file resets it.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16012]" & eOrderPay.Message & "<!--" & eOrderPay.StackTrace & "-->")
            Else
                RaiseComException("[16012]" & eOrderPay.Message)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Turns a comma-separated text into a list of integers safe to place inside SQL IN (...). A
    ''' null input is treated as "". Blank items are skipped, and any item that is not a whole
    ''' number throws an ArgumentException named after NB_REF_RQ; the caller's catch turns it into a
    ''' [16012] error.
    ''' </summary>
    Private Shared Function m_ToIdList(ByVal p_strList As String) As String
        Dim sResult As New System.Text.StringBuilder()
        For Each sItem As String In If(p_strList, "").Split(","c)
            Dim sValue As String = sItem.Trim()
            If sValue.Length = 0 Then Continue For
            Dim lngId As Long
            ' NumberStyles.Integer with the invariant culture accepts surrounding white space and
            ' one leading sign, but no thousands separators or decimals, so "1,000" is read as the
            ' two ids 1 and 0.
            If Not Long.TryParse(sValue, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, lngId) Then
                Throw New ArgumentException("NB_REF_RQ")
            End If
            If sResult.Length <> 0 Then sResult.Append(",")
            ' Each id is written back in invariant form, so "+007" becomes "7" and no original
            ' text reaches the SQL.
            sResult.Append(lngId.ToString(Globalization.CultureInfo.InvariantCulture))
        Next
        Return sResult.ToString()
    End Function

#End Region

#Region "m_ProcessOpForCp"
    '************************************************************************
    ' Nom de la methode : m_ProcessOpForCp
    ' Description : Gere la mise a disposition des operations vers le CP QUAND ExtractDefault = 2 ou 3
    ' Paramètres en entrée : P_oCmd
    '
    '                       
    ' Date de derniere modification : 29/10/2014
    '
    '*************************************************************************

    Private Sub m_ProcessOpForCp(ByRef p_oCmd As ADODB.Command)

        ' One builder serves the SELECT and every per-row UPDATE; it is cleared after each use.
        Dim strSQLSelect As New System.Text.StringBuilder("", 512)
        Dim oRs As ADODB.Recordset = Nothing

        Try

            ' Candidates are orders in status 1, 2 or 4 that have no row in ORDERPAYVAL or
            ' ORDERPAYAUT, are not attached to a batch, and belong to an entity whose IS_CP is not
            ' 1.
            strSQLSelect.Append("SELECT IDTRSVIR,ACCT_FROM,AMOUNT,CURRENCY_AMOUNT,OP_DATE,REFERENCE FROM ORDERPAYDATA WHERE (STATUS = 1 OR STATUS = 2 OR STATUS = 4)" & _
                " AND IDTRSVIR not in (select IDTRSVIR from ORDERPAYVAL UNION select IDTRSVIR from ORDERPAYAUT)" & _
                " AND VPNAME NOT IN (SELECT VPNAME FROM ENTITE WHERE IS_CP = 1) AND IDBATCH is null ")

            ' Execution de la requete SQL
            p_oCmd.CommandText = strSQLSelect.ToString
            strSQLSelect.Remove(0, strSQLSelect.Length)
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            ' The result set is read on the connection the caller opened, so the per-row UPDATEs
            ' below run inside the caller's transaction.
            oRs = p_oCmd.Execute()

            ' Orders are moved one by one: each gets its own UPDATE to status 14, followed by a
            ' status entry.
            Do While Not oRs.EOF
                strSQLSelect.Append("UPDATE ORDERPAYDATA SET STATUS = 14 WHERE IDTRSVIR = ")
                strSQLSelect.Append(oRs("IDTRSVIR").Value.ToString())
                'Execution de la requete SQL
                p_oCmd.CommandText = strSQLSelect.ToString
                strSQLSelect.Remove(0, strSQLSelect.Length)
                p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                ' Here the entry is recorded under the "$SYSTEM$" marker for both user fields,
                ' unlike the batch variant, which uses the current user.
                UpdateTableStatus(p_oCmd, oRs("IDTRSVIR").Value.ToString(), "14", "$SYSTEM$", "$SYSTEM$", "", "", "", "", "", "ORDERPAYSTATUS", "")
                oRs.MoveNext()
            Loop

            ' Only the recordset is passed; the command and connection stay with
            ' ImplAvailableOpForCp, which commits or releases them.
            FreeDbContext(oRs, Nothing, Nothing, 0)
            strSQLSelect = Nothing

        Catch eOrderPay As Exception
            strSQLSelect = Nothing
            FreeDbContext(oRs, Nothing, Nothing, 0)
            ' Same single-stack-trace rule as the other methods, tagged [16015].
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16015]" & eOrderPay.Message & "<!--" & eOrderPay.StackTrace & "-->")
            Else
                RaiseComException("[16015]" & eOrderPay.Message)
            End If
        End Try
    End Sub

#End Region

#Region "m_ProcessOpForCp"
    '************************************************************************
    ' Nom de la methode : m_ProcessOpForCp
    ' Description : Gere la mise a disposition des operations vers le CP 
    ' Paramètres en entrée : P_oCmd
    '                       p_lngIdBatch : Identifiant du batch de traitement des operations a mettre a disposition du CP
    '                       p_strRptFileName : Nom du fichier rapport + path
    ' Date de derniere modification : 25/11/2013
    '
    '*************************************************************************

    Private Sub m_ProcessOpForCp(ByRef p_oCmd As ADODB.Command, _
            ByVal p_lngIdBatch As Long, _
            ByVal p_strRptFileName As String)

        ' The writer is created only when a report is wanted, so it stays Nothing whenever Gen_Rpt
        ' is False or no file name is given.
        Dim oReportFile As IO.StreamWriter = Nothing
        Dim strSQLSelect As New System.Text.StringBuilder("", 512)
        Dim oRs As ADODB.Recordset = Nothing
        Dim sOpDate As String

        Try
            'openRptFile
            If (Not String.IsNullOrEmpty(p_strRptFileName)) AndAlso _
               (Gen_Rpt = True) Then

                ' File.CreateText overwrites an existing file and writes UTF-8, which matches the
                ' encoding declared in the header line written next.
                oReportFile = File.CreateText(p_strRptFileName)
                oReportFile.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?><root>")

            End If


            ' A single set-based UPDATE moves the batch's eligible orders (status 1, 2 or 4, with
            ' no ORDERPAYVAL or ORDERPAYAUT row) to 14, limited to this batch id and to VPNAME
            ' equal to the instance's Entity_Name.
            strSQLSelect.Append("UPDATE ORDERPAYDATA SET STATUS = 14 WHERE (STATUS = 1 OR STATUS = 2 OR STATUS = 4)" & _
                " AND IDTRSVIR not in (select IDTRSVIR from ORDERPAYVAL UNION select IDTRSVIR from ORDERPAYAUT)" & _
                " AND IDBATCH = ")
            strSQLSelect.Append(p_lngIdBatch)
            strSQLSelect.Append(" AND VPNAME = '")
            strSQLSelect.Append(If(Entity_Name, "").Replace("'", "''"))
            strSQLSelect.Append("'")

            'Execution de la requete SQL
            p_oCmd.CommandText = strSQLSelect.ToString
            strSQLSelect.Remove(0, strSQLSelect.Length)
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            ' The read-back takes every status-14 order of this batch and entity, including any
            ' that were already at 14 before this call, so each of them gets a status entry and a
            ' report row.
            strSQLSelect.Append("SELECT IDTRSVIR,ACCT_FROM,AMOUNT,CURRENCY_AMOUNT,OP_DATE,REFERENCE FROM ORDERPAYDATA WHERE STATUS = 14" & _
                " AND IDBATCH = ")
            strSQLSelect.Append(p_lngIdBatch)
            strSQLSelect.Append(" AND VPNAME = '")
            strSQLSelect.Append(If(Entity_Name, "").Replace("'", "''"))
            strSQLSelect.Append("'")

            'Execution de la requete SQL
            p_oCmd.CommandText = strSQLSelect.ToString
            strSQLSelect.Remove(0, strSQLSelect.Length)
            oRs = p_oCmd.Execute()

            Do While Not oRs.EOF

                ' Records the move to 14 for each order read back, under User_Name and
                ' FullUser_Name.
                UpdateTableStatus(p_oCmd, oRs("IDTRSVIR").Value.ToString(), "14", User_Name, FullUser_Name, "", "", "", "", "", "ORDERPAYSTATUS", "")

                If p_lngIdBatch <> 0 Then

                    'Here, the batch was created, report file is needed
                    If (Not String.IsNullOrEmpty(p_strRptFileName)) Then

                        ' The date format follows the thread locale: 29 Oct 2014 is written as
                        ' 10/29/2014 under US English and as 29/10/2014 under any other locale.
                        If GetThreadLocale() = CLocaleId.CEnglish_United_States Then 'Anglais
                            Dim oOpDate As Date
                            oOpDate = CDate(oRs("OP_DATE").Value)
                            sOpDate = oOpDate.ToString("MM/dd/yyyy")
                        Else 'les autres
                            Dim oOpDate As Date
                            oOpDate = CDate(oRs("OP_DATE").Value)
                            sOpDate = oOpDate.ToString("dd/MM/yyyy")
                        End If

                        If (Gen_Rpt = True) Then
                            ' Each row is written without a line break. Only the reference is
                            ' wrapped in CDATA. The amount is rounded to three decimals before
                            ' FormatISOAmount formats it with the currency code, which is also
                            ' written again in the cur element.
                            oReportFile.Write("<row idbatch=""{0}""><id>{1}</id><ref><![CDATA[{2}]]></ref><opdate>{3}</opdate><acct>{4}</acct><a>{5}</a><cur>{6}</cur></row>", _
                                            p_lngIdBatch, _
                                            oRs("IDTRSVIR").Value.ToString(), _
                                            oRs("REFERENCE").Value.ToString(), _
                                            sOpDate, _
                                            oRs("ACCT_FROM").Value.ToString(), _
                                            FormatISOAmount(oRs("CURRENCY_AMOUNT").Value.ToString(), Math.Round(AmountToDbl(oRs("AMOUNT").Value.ToString()), 3)), _
                                            oRs("CURRENCY_AMOUNT").Value.ToString())
                        End If

                    End If

                End If

                oRs.MoveNext()
            Loop

            FreeDbContext(oRs, Nothing, Nothing, 0)
            strSQLSelect = Nothing

            ' The closing tag and the file close follow the same conditions as the writes, plus a
            ' non-zero batch id; the only caller here passes this overload a non-zero id.
            If (p_lngIdBatch <> 0) AndAlso _
               (Not String.IsNullOrEmpty(p_strRptFileName)) AndAlso (Gen_Rpt = True) Then
                oReportFile.WriteLine("</root>")
                oReportFile.Close()
                oReportFile.Dispose()
                oReportFile = Nothing
            End If

        Catch eOrderPay As Exception
            strSQLSelect = Nothing
            ' On failure the writer is only disposed, so the report keeps whatever was written
            ' without its closing root tag.
            If (oReportFile IsNot Nothing) Then
                oReportFile.Dispose()
                oReportFile = Nothing
            End If
            FreeDbContext(oRs, Nothing, Nothing, 0)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16016]" & eOrderPay.Message & "<!--" & eOrderPay.StackTrace & "-->")
            Else
                RaiseComException("[16016]" & eOrderPay.Message)
            End If
        End Try
    End Sub

#End Region

#Region "ImplAvailableOpForCp"
    '************************************************************************
    ' Nom de la methode : ImplAvailableOpForCp
    ' Description : Gere la mise a disposition des operations vers le CP 
    ' Paramètres en entrée : p_lngIdBatch : Identifiant du batch de traitement des operations a mettre a disposition du CP
    '                       p_strRptFileName : Nom du fichier rapport + path
    ' Date de derniere modification : 26/02/2007
    '
    '*************************************************************************
    Public Sub ImplAvailableOpForCp(ByVal p_lngIdBatch As Long, _
        ByVal p_strRptFileName As String)
        Dim cnx As New ADODB.Connection
        Dim cmd As New ADODB.Command
        Dim lngTrans As Integer = 0

        Try
            '$$IGNORE THREADING$$ : OK

            ' Initialisation de la commande SQL
            InitCommand(cmd, True)

            ' Ajout d'une mise en lecture non bloquante lors de la recuperation des operations en attente
            ' Connexion BDD
            cnx.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' When Dsn_FiType is 1 the connection reads uncommitted data, so gathering pending
            ' orders does not wait on locks held by other transactions.
            If (Dsn_FiType = 1) Then
                cnx.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadUncommitted
            End If
            cnx.Open(Dsn_Fi)
            InitConnection(cnx)
            cmd.ActiveConnection = cnx
            lngTrans = cnx.BeginTrans()


            ' For a Long, Nothing is 0, so any non-zero batch id takes the batch and report
            ' overload and 0 takes the overload for orders outside a batch.
            If (p_lngIdBatch <> Nothing) Then
                'Here, the batch was created, report file is needed

                m_ProcessOpForCp(cmd, p_lngIdBatch, p_strRptFileName)
            Else
                m_ProcessOpForCp(cmd)
            End If

            ' Both helpers only run statements on cmd, so the commit here applies all of their
            ' updates and status entries at once.
            cnx.CommitTrans()

            ' Nettoyage
            ' ---------
            cmd = Nothing
            cnx.Close()
            cnx = Nothing
        Catch eOrderPay As Exception
            ' The helper has already raised its own tagged error; this catch releases the
            ' connection and transaction and raises again with tag [16014].
            FreeDbContext(Nothing, cmd, cnx, lngTrans)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16014]" & eOrderPay.Message & "<!--" & eOrderPay.StackTrace & "-->")
            Else
                RaiseComException("[16014]" & eOrderPay.Message)
            End If
        End Try
    End Sub
#End Region

#Region "GetOpFromFiToCp"
    '************************************************************************
    ' Nom de la methode : ImplGetOpFromFiToCp
    ' Description : récupérer les ordres de paiement que le FI a annulé suite à 
    '               l'abandon d'un executif par un CP (appel à partir de l'IHM)
    ' Paramètres en entrée : p_lngIdBatch : id du batch
    '                        p_strRptFileName : Nom du fichier report
    ' Date de derniere modification : 17/09/2010
    '*************************************************************************
    Public Sub ImplGetOpFromFiToCp(ByVal p_lngIdBatch As Long, ByVal p_strRptFileName As String)
        Dim cnx As New ADODB.Connection
        Dim cmd As New ADODB.Command
        Dim sSQL As New System.Text.StringBuilder("", 1024)
        Dim lngTrans As Integer = 0
        Dim oReportFile As IO.StreamWriter = Nothing
        Dim rstIdCat As ADODB.Recordset = Nothing
        Dim sListIdCat As New System.Text.StringBuilder("", 512)

        Try
            ' The whole method does nothing unless CP_Type is 1; in that case no connection is
            ' opened and only the local references are cleared.
            If (CP_Type = 1) Then

                '$$IGNORE THREADING$$ : OK
                ' Initialisation de la commande SQL
                ' ---------------------------------
                InitCommand(cmd, True)

                ' Connexion BDD
                '--------------
                cnx.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' Unlike ImplAvailableOpForCp, this method reads only committed data.
                cnx.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadCommitted
                cnx.Open(Dsn_Fi)
                InitConnection(cnx)
                cmd.ActiveConnection = cnx
                lngTrans = cnx.BeginTrans()


                ' The report is opened before any query, so it is created even when no order ends
                ' up matching.
                If (Not String.IsNullOrEmpty(p_strRptFileName)) AndAlso (Gen_Rpt = True) Then
                    oReportFile = File.CreateText(p_strRptFileName)
                    oReportFile.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?><root>")
                End If

                ' Collects the category ids linked, through AP_CAT, to the AP_EXEC rows of this
                ' batch.
                sSQL.Append(" SELECT AP_CAT.IDCAT" & _
                    " FROM AP_EXEC,AP_CAT" & _
                    " WHERE AP_EXEC.IDAP = AP_CAT.IDAP" & _
                    " AND AP_EXEC.IDBATCH = ")
                sSQL.Append(p_lngIdBatch)

                ' Execution de la requete SQL
                cmd.CommandText = sSQL.ToString
                sSQL.Remove(0, sSQL.Length)
                rstIdCat = cmd.Execute()


                ' Builds a comma-separated list from the rows read, e.g. categories 3 and 8 give
                ' "3,8"; the separator goes before every id except the first.
                While Not rstIdCat.EOF
                    If (sListIdCat.Length <> 0) Then
                        sListIdCat.Append(",")
                    End If
                    sListIdCat.Append(rstIdCat.Fields("IDCAT").Value)
                    rstIdCat.MoveNext()
                End While
                rstIdCat = Nothing

                ' Orders of those categories still at status 14 move to 15 and are stamped with
                ' this batch in IDBATCHOPCP, which is what the next query selects on.
                sSQL.Append(" UPDATE ORDERPAYDATA SET STATUS=15, IDBATCHOPCP=")
                sSQL.Append(p_lngIdBatch)
                sSQL.Append(" WHERE IDCAT IN (")
                sSQL.Append(sListIdCat.ToString)
                sSQL.Append(") AND ")
                sSQL.Append(" STATUS = 14 ")

                'Execution de la requete SQL
                cmd.CommandText = sSQL.ToString
                sSQL.Remove(0, sSQL.Length)
                cmd.Execute()

                ' Ajout de la securite entite
                sSQL.Append("SELECT IDTRSVIR,ACCT_FROM,AMOUNT,CURRENCY_AMOUNT,OP_DATE,REFERENCE,DONORDRE,IDBATCH FROM ORDERPAYDATA WHERE STATUS = 15" & _
                        " AND IDBATCHOPCP = ")
                ' The read-back filters on PAYEUR equal to Entity_Name, whereas the UPDATE above
                ' is not limited to one entity.
                sSQL.Append(p_lngIdBatch)
                sSQL.Append(" AND PAYEUR = '")
                sSQL.Append(If(Entity_Name, "").Replace("'", "''"))
                sSQL.Append("'")
                ' Execution de la requete SQL
                cmd.CommandText = sSQL.ToString
                sSQL.Remove(0, sSQL.Length)
                rstIdCat = cmd.Execute()

                Dim sOpDate As String
                While Not rstIdCat.EOF
                    ' Each order read back gets a status-15 entry under the current user, whether
                    ' or not a report row is written.
                    UpdateTableStatus(cmd, rstIdCat("IDTRSVIR").Value.ToString(), "15", User_Name, FullUser_Name, "", "", "", "", "", "ORDERPAYSTATUS", "")

                    ' A row is written only for a non-zero batch and a non-empty file name, and
                    ' the inner check also requires Gen_Rpt, so oReportFile is only used when it
                    ' was opened.
                    If p_lngIdBatch <> Nothing AndAlso Not String.IsNullOrEmpty(p_strRptFileName) Then
                        'Here, the batch was created, report file is needed

                        If GetThreadLocale() = CLocaleId.CEnglish_United_States Then 'Anglais
                            sOpDate = CType(rstIdCat("OP_DATE").Value, Date).ToString("MM/dd/yyyy")
                        Else 'les autres
                            sOpDate = CType(rstIdCat("OP_DATE").Value, Date).ToString("dd/MM/yyyy")
                        End If
                        If (Gen_Rpt = True) Then
                            ' Same layout as the status-14 report, plus the DONORDRE value and the
                            ' order's original IDBATCH in idbatchori.
                            oReportFile.Write("<row idbatch=""{0}""><id>{1}</id><ref><![CDATA[{2}]]></ref><opdate>{3}</opdate><acct>{4}</acct><a>{5}</a><cur>{6}</cur><donordre>{7}</donordre><idbatchori>{8}</idbatchori></row>", _
                                           p_lngIdBatch, _
                                           rstIdCat("IDTRSVIR").Value.ToString(), _
                                           rstIdCat("REFERENCE").Value.ToString(), _
                                           sOpDate, _
                                           rstIdCat("ACCT_FROM").Value.ToString(), _
                                           FormatISOAmount(rstIdCat("CURRENCY_AMOUNT").Value.ToString(), Math.Round(AmountToDbl(rstIdCat("AMOUNT").Value.ToString()), 3)), _
                                           rstIdCat("CURRENCY_AMOUNT").Value.ToString(), _
                                           rstIdCat("DONORDRE").Value.ToString(), _
                                           rstIdCat("IDBATCH").Value.ToString())
                        End If
                    End If

                    rstIdCat.MoveNext()
                End While


                ' The file is closed under the same conditions that opened it, and before the
                ' commit, so a commit failure still leaves a complete report on disk.
                If (Not String.IsNullOrEmpty(p_strRptFileName)) AndAlso (Gen_Rpt = True) Then
                    oReportFile.WriteLine("</root>")
                    oReportFile.Close()
                    oReportFile.Dispose()
                    oReportFile = Nothing
                End If

                ' The status-15 updates and their status entries become visible together here.
                cnx.CommitTrans()

                ' Nettoyage
                ' ---------
                cnx.Close()
            End If
            ' These references are cleared on both paths, including when CP_Type is not 1.
            cmd = Nothing
            cnx = Nothing
            sSQL = Nothing
        Catch eOrderPay As Exception
            sSQL = Nothing
            If oReportFile IsNot Nothing Then
                oReportFile.Dispose()
                oReportFile = Nothing
            End If
            ' The second recordset is still held in rstIdCat at this point, so it is passed along
            ' with the command, connection and transaction level.
            FreeDbContext(rstIdCat, cmd, cnx, lngTrans)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16027]" & eOrderPay.Message & "<!--" & eOrderPay.StackTrace & "-->")
            Else
                RaiseComException("[16027]" & eOrderPay.Message)
            End If
        End Try
    End Sub

#End Region

#Region "m_CreateOpBatchId"
    '************************************************************************
    ' Nom de la methode : m_CreateOpBatchId
    ' Description : Cree l'id du batch de generation des ordres que va recuperer le CP 
    ' Paramètres en entrée : p_oCmd
    '                       p_lngIdBatch : Identifiant du batch cree (en sortie)
    '                       p_lngIdCatCorresp : Identifiant Fi de la categorie de la transaction
    '                       p_iVirType : Type de virement
    '                       p_strLabelCat : Libelle de la categorie de transaction Fi
    ' Date de derniere modification : 26/02/2007
    '
    '*************************************************************************

    Private Sub m_CreateOpBatchId(ByRef p_oCmd As ADODB.Command, ByRef p_lngIdBatch As Long, ByVal p_lngIdCatCorresp As Long, ByRef p_iVirType As Short, ByRef p_strLabelCat As String)
        Dim strSQLSelect As New System.Text.StringBuilder("", 512)
        Dim oRs As ADODB.Recordset = Nothing
        Dim strRandom As String = Nothing
        Dim strDate As String = Nothing
        Dim dNow As Date = Nothing
        Dim strTypeMsg As String = ""
        Dim obj As New System.Random()

        Try

            dNow = System.DateTime.Now
            ' Produces an ODBC timestamp literal, e.g. 29 Oct 2014 14:05:09 becomes {ts
            ' '2014-10-29 14:05:09'}. The same text is stored in DATE_TIME_CREAT and reused in the
            ' lookup below.
            strDate = dNow.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            ' The hash code is masked with Integer.MaxValue to clear the sign bit, because
            ' Random.Next throws when its upper bound is negative; a bound of 0 gives 0.
            strRandom = obj.Next(obj.GetHashCode() And Integer.MaxValue).ToString

            ' When the category is not found, p_iVirType and p_strLabelCat keep the values the
            ' caller passed in, because both are ByRef.
            strSQLSelect.Append("select TYPETRANS,LIBELLE from CAT_TRANS_PAY where IDCAT = ")
            strSQLSelect.Append(p_lngIdCatCorresp)
            p_oCmd.CommandText = strSQLSelect.ToString

            strSQLSelect.Remove(0, strSQLSelect.Length)
            oRs = p_oCmd.Execute()
            If Not oRs.EOF Then
                p_iVirType = CShort(oRs("TYPETRANS").Value)
                p_strLabelCat = CStr(oRs("LIBELLE").Value)
            End If

            FreeDbContext(oRs, Nothing, Nothing, 0)

            ' Transfer types 1 to 6 map to a short code stored in IMPTYPE; any other value leaves
            ' it as "".
            If p_iVirType = 1 Then
                strTypeMsg = "vts"
            ElseIf p_iVirType = 2 Then
                strTypeMsg = "vdom"
            ElseIf p_iVirType = 3 Then
                strTypeMsg = "vint"
            ElseIf p_iVirType = 4 Then
                strTypeMsg = "vcom"
            ElseIf p_iVirType = 5 Then
                strTypeMsg = "chq"
            ElseIf p_iVirType = 6 Then
                strTypeMsg = "prelev"
            End If

            'Create batch
            strSQLSelect.Append("INSERT INTO PAYBATCH (FILENAME,APP_ORI,APP_DESC,STATUS,RANDOM,REC_DATE,DATE_TIME_CREAT,VUNAME,IMPLEVEL,IMPSOURCE,IMPTYPE,IDFILE) VALUES ('$GENIDBATCHBYCORRESP$','XBE','',6,")
            ' The new batch is inserted with status 6 and the random value and timestamp generated
            ' above. REC_DATE comes from the ODBC {fn now()} function, while DATE_TIME_CREAT gets
            ' the literal, so the two can differ.
            strSQLSelect.Append(strRandom)
            strSQLSelect.Append(",{fn now()},")
            strSQLSelect.Append(strDate.ToString())
            strSQLSelect.Append(",'")
            strSQLSelect.Append(If(User_Name, "").Replace("'", "''"))
            strSQLSelect.Append("',0,1,'")
            strSQLSelect.Append(strTypeMsg)
            strSQLSelect.Append("',null)")

            ' Execution de la requete SQL
            p_oCmd.CommandText = strSQLSelect.ToString
            strSQLSelect.Remove(0, strSQLSelect.Length)
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            ' The generated IDBATCH is found again by the random value and timestamp pair written
            ' by the INSERT.
            strSQLSelect.Append("select IDBATCH from PAYBATCH where RANDOM = ")
            strSQLSelect.Append(strRandom)
            strSQLSelect.Append(" AND DATE_TIME_CREAT = ")
            strSQLSelect.Append(strDate.ToString())
            'Execution de la requete SQL
            p_oCmd.CommandText = strSQLSelect.ToString
            strSQLSelect.Remove(0, strSQLSelect.Length)
            oRs = p_oCmd.Execute()

            ' The first row is read without an EOF check, so this step depends on the INSERT above
            ' having produced a matching row.
            p_lngIdBatch = CType(oRs("IDBATCH").Value, Long)

            FreeDbContext(oRs, Nothing, Nothing, 0)

            'Init Status at 6
            strSQLSelect.Append("INSERT INTO STATUS_PAYBATCH (IDBATCH,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) values (")
            ' The initial status history row repeats status 6 and the same timestamp, under the
            ' current user's names.
            strSQLSelect.Append(p_lngIdBatch.ToString())
            strSQLSelect.Append(",6,")
            strSQLSelect.Append(strDate.ToString())
            strSQLSelect.Append(",'")
            strSQLSelect.Append(If(User_Name, "").Replace("'", "''"))
            strSQLSelect.Append("','")
            strSQLSelect.Append(FullUser_Name.Replace("'", "''"))
            strSQLSelect.Append("')")

            'Execution de la requete SQL
            p_oCmd.CommandText = strSQLSelect.ToString
            strSQLSelect.Remove(0, strSQLSelect.Length)
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            obj = Nothing
            dNow = Nothing
            strRandom = Nothing
            strSQLSelect = Nothing

        Catch ePayMsg As Exception
            ' The same release and single-stack-trace pattern as the other methods, tagged
            ' [16029].
            FreeDbContext(oRs, Nothing, Nothing, 0)
            obj = Nothing
            dNow = Nothing
            strRandom = Nothing
            strSQLSelect = Nothing
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16029]" & ePayMsg.Message & "<!--" & ePayMsg.StackTrace & "-->")
            Else
                RaiseComException("[16029]" & ePayMsg.Message)
            End If

        End Try

    End Sub

#End Region


End Class
