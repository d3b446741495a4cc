' Copies pending payment-order rows from ORDERPAYDATA into VIR_TMP inside one transaction on the
' Dsn_Fi connection, optionally writing an XML report of each row's outcome. ImplTranslatOpToVir
' selects the source rows by batch and type, loads each into a column-to-value hashtable, and
' looks up a matching category. Unmatched rows are set to status 17. Matched rows are inserted
' into VIR_TMP, read back by their RANDOM and creation stamp, given recalculated execution and
' value dates through CutOffTime, extended with beneficiary and invoice rows, and then set to
' status 16. m_CreateOpBatchId inserts a new PAYBATCH row, recovers its IDBATCH the same way, and
' adds matching STATUS_PAYBATCH and AP_EXEC rows.
Imports System.Globalization
Imports ADODB
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class ImplORDERPAY
    Inherits BASE

#Region "Translation"
    ''' <summary>
    ''' p_iType selects the source rows: 0 takes status-15 rows whose IDBATCHOPCP is p_lngIdBatch,
    ''' and 1 takes status 1, 2 or 4 rows of IDBATCH p_lngIdBatch. Every write, including those made
    ''' through CutOffTime on the same connection, belongs to one transaction that is committed only
    ''' after the last row and the report are done.
    ''' </summary>
    Public Sub ImplTranslatOpToVir(ByVal p_lngIdBatch As Long, _
                                    ByVal p_strRptFileName As String, _
                                    ByVal p_iType As Short)

        Dim l_oCnx As New ADODB.Connection
        Dim l_oCmd As New ADODB.Command
        ' Holds the INSERT column list. It is built only while handling the first matched row and
        ' is reused for every later row, so each row's keys must come out of the hashtable
        ' enumeration in the same order.
        Dim l_strFieldInsert As New System.Text.StringBuilder("", 4096)
        ' Holds the VALUES list for the current row only. It is emptied after each INSERT, while
        ' the column list is kept.
        Dim l_strValueInsert As New System.Text.StringBuilder("", 4096)
        Dim l_strValue As String = ""
        ' Nesting level returned by BeginTrans. It stays 0 if the failure happens before the
        ' transaction starts, and it is handed to FreeDbContext in the catch block.
        Dim l_iTransLevel As Integer = 0
        Dim l_oRs, l_oRs2 As ADODB.Recordset
        Dim l_lngCatId As Long
        Dim l_Key As System.Collections.IDictionaryEnumerator
        Dim l_txt As System.IO.StreamWriter
        Dim l_sql As New System.Text.StringBuilder("", 512)
        ' Maps a column name to its value for the current source row. It is refilled for each
        ' record and is also where the shifted OP_DATE is written back.
        Dim l_hVirTmpDataValue As New Hashtable(128)
        ' Maps a column name to the type name that FormatValue uses to turn the raw value into an
        ' SQL literal.
        Dim l_hDataType As New Hashtable(128)
        ' Maps a category id (a Long key) to the batch id that its rows are written under. The
        ' other two category tables below are also read with l_lngCatId as the key.
        Dim l_hCatToIdBatchVirCP As New Hashtable(128)
        ' SQL expression for today's date without a time part, chosen per database type. The
        ' source query compares OP_DATE against it.
        Dim l_strGetDate As String = ""
        Dim l_hIdBatchVirCpToVirType As New Hashtable(128)
        Dim l_hIdBatchVirCpToCustLabel As New Hashtable(128)
        ' SQL-formatted DATE_TIME_CREAT of the row just inserted. Together with RANDOM it is used
        ' to find the new VIR_TMP row again.
        Dim l_strCreationDate As String = ""
        Dim l_strIdTrsVir As String = ""
        ' True until the first matched row has been enumerated. After that the column list is
        ' frozen.
        Dim l_bIsFirstField As Boolean = True
        Dim l_oCutOffTime As CutOffTime = Nothing
        ' Reference date AFB120
        Dim l_iIdDateAnt As Integer
        ' Day offsets read from GESTION_DATE. They are added to OP_DATE when the date is already
        ' past (ANT) or is today (EGA).
        Dim l_iIdDateEga As Integer
        Dim l_dtRefDateEga As DateTime
        Dim l_dtRefDateAnt As DateTime

        Try
            InitCommand(l_oCmd, True)
            ' Client-side cursors let recordsets opened on this connection stay usable while other
            ' commands run on it.
            l_oCnx.CursorLocation = CursorLocationEnum.adUseClient

            ' Ouverture cnx fichier intermediaire
            If Dsn_FiType = 1 Then 'SQL Server
                ' Set before BeginTrans so that, on SQL Server, the transaction opened below reads
                ' uncommitted data.
                l_oCnx.IsolationLevel = IsolationLevelEnum.adXactReadUncommitted
            End If

            l_oCnx.Open(Dsn_Fi)
            InitConnection(l_oCnx)
            l_oCmd.ActiveConnection = l_oCnx

            l_iTransLevel = l_oCnx.BeginTrans()

            If Dsn_FiType = 2 Then 'Oracle
                l_strGetDate = " trunc(sysdate) "
            ElseIf Dsn_FiType = 3 Then 'DB2
                l_strGetDate = " CURRENT_DATE "
            Else 'SQL
                ' On SQL Server a datetime cast to float gives whole days plus a fraction for the
                ' time. For example, 45000.75 floors to 45000, which casts back to midnight of
                ' that day.
                l_strGetDate = " CAST(FLOOR(CAST( getdate() AS float)) AS datetime) "
            End If

            ' The report is opened only when a file name is given and Gen_Rpt is set. The root
            ' element is closed after the loop.
            If Not String.IsNullOrEmpty(p_strRptFileName) AndAlso Gen_Rpt = True Then
                l_txt = System.IO.File.CreateText(p_strRptFileName)
                l_txt.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?><root>")
            End If

            ' Manage Dates
            l_sql.Append("select DATE_ANT_OPA,DATE_EGA_OPA from GESTION_DATE WHERE VPNAME = '")
            ' Quotes in the entity name are doubled so they can sit inside the SQL string literal.
            l_sql.Append(Replace(Entity_Name, "'", "''"))
            l_sql.Append("'")
            l_oCmd.CommandText = l_sql.ToString()
            l_sql.Remove(0, l_sql.Length)

            l_oRs = l_oCmd.Execute()
            ' With no GESTION_DATE row for the entity, both offsets are 0, so OP_DATE is left
            ' unshifted.
            If Not l_oRs.EOF Then
                l_iIdDateAnt = CInt(l_oRs.Fields("DATE_ANT_OPA").Value)
                l_iIdDateEga = CInt(l_oRs.Fields("DATE_EGA_OPA").Value)
            Else
                l_iIdDateAnt = 0
                l_iIdDateEga = 0
            End If
            l_oRs.Close()
            l_oRs = Nothing

            ' Get Credit TRS
            If p_iType = 0 Then
                ' DATE_ANT comes out as 1 when OP_DATE is before today, and DATE_EGA comes out as
                ' 1 when it equals today. The loop uses these flags to pick which day offset to
                ' apply.
                l_sql.Append("SELECT ORDERPAYDATA.*,CASE WHEN OP_DATE < ")
                l_sql.Append(l_strGetDate)
                l_sql.Append(" THEN 1 ELSE 0 END AS DATE_ANT,CASE WHEN OP_DATE = ")
                l_sql.Append(l_strGetDate)
                l_sql.Append(" THEN 1 ELSE 0 END AS DATE_EGA FROM ORDERPAYDATA WHERE ORDERPAYDATA.STATUS=15 AND ORDERPAYDATA.IDBATCHOPCP=")
                l_sql.Append(p_lngIdBatch)
            ElseIf p_iType = 1 Then
                l_sql.Append("SELECT ORDERPAYDATA.*,CASE WHEN OP_DATE < ")
                l_sql.Append(l_strGetDate)
                l_sql.Append(" THEN 1 ELSE 0 END AS DATE_ANT,CASE WHEN OP_DATE = ")
                l_sql.Append(l_strGetDate)
                ' Rows whose IDTRSVIR already appears in ORDERPAYVAL or ORDERPAYAUT are left out.
                l_sql.Append(" THEN 1 ELSE 0 END AS DATE_EGA FROM ORDERPAYDATA WHERE (STATUS = 1 OR STATUS = 2 OR STATUS = 4) AND IDTRSVIR not in (select IDTRSVIR from ORDERPAYVAL UNION select IDTRSVIR from ORDERPAYAUT) AND ORDERPAYDATA.IDBATCH=")
                l_sql.Append(p_lngIdBatch)

            End If

            l_oCmd.CommandText = l_sql.ToString()
            l_sql.Remove(0, l_sql.Length)

            l_oRs = l_oCmd.Execute()
            ' Line counter passed to SetDataToHash and advanced once per source record.
            Dim l_iLineNumber As Integer = 1

            ' A single CutOffTime instance serves the whole run and carries the entity, user and
            ' DSN used by its date calculations.
            l_oCutOffTime = New CutOffTime
            l_oCutOffTime.EntityName = Entity_Name
            l_oCutOffTime.UserName = User_Name
            l_oCutOffTime.FullUserName = FullUser_Name
            l_oCutOffTime.Dsn_Fi = Dsn_Fi

            While Not l_oRs.EOF
                SetDataToHash(l_hVirTmpDataValue, l_hDataType, l_oRs, l_iLineNumber)

                ' After this call, l_lngCatId is read as the matched category, where 0 means none.
                ' The three category tables are passed in so the lookup can fill them for later
                ' rows.
                m_GetIdCatCorresp(l_lngCatId, _
                                l_hVirTmpDataValue.Item("IDTRSVIR").ToString(), _
                                l_oCmd, _
                                l_hCatToIdBatchVirCP, _
                                l_hIdBatchVirCpToCustLabel, _
                                l_hIdBatchVirCpToVirType)

                Dim l_strFormatDate As String = String.Empty
                Dim l_strFormatRefDate As String = String.Empty

                ' The unshifted OP_DATE is kept as the reference date. It goes into the status
                ' history and the report's reference format.
                l_dtRefDateAnt = CStrToDate(l_hVirTmpDataValue.Item("OP_DATE").ToString, _
                                            CLocaleId.CEnglish_United_States, _
                                            "-"c)

                ' Example: OP_DATE is yesterday and DATE_ANT_OPA is 2, so DATE_ANT is 1 and the
                ' new date is tomorrow. A row dated today takes DATE_EGA_OPA instead. A future
                ' date is kept as it is.
                If CInt(l_hVirTmpDataValue.Item("DATE_ANT")) <> 0 Then
                    l_dtRefDateEga = l_dtRefDateAnt.AddDays(l_iIdDateAnt)
                ElseIf CInt(l_hVirTmpDataValue.Item("DATE_EGA")) <> 0 Then
                    l_dtRefDateEga = l_dtRefDateAnt.AddDays(l_iIdDateEga)
                Else
                    l_dtRefDateEga = l_dtRefDateAnt
                End If

                ' The shifted date is stored as MM/dd/yyyy regardless of thread locale, so both
                ' the INSERT and the later status-16 update write the shifted date. Only the
                ' report strings follow the locale.
                l_hVirTmpDataValue.Item("OP_DATE") = l_dtRefDateEga.ToString("MM/dd/yyyy")
                If GetThreadLocale() = CLocaleId.CEnglish_United_States Then
                    l_strFormatDate = l_dtRefDateEga.ToString("MM/dd/yyyy")
                    l_strFormatRefDate = l_dtRefDateAnt.ToString("MM/dd/yyyy")
                Else
                    l_strFormatDate = l_dtRefDateEga.ToString("dd/MM/yyyy")
                    l_strFormatRefDate = l_dtRefDateAnt.ToString("dd/MM/yyyy")
                End If

                ' Hors catalogue corresp, statut à 17
                If l_lngCatId = 0 Then
                    ' A row with no category is not copied. It is marked 17, and the status change
                    ' is recorded through UpdateTableStatus.
                    l_sql.Append("UPDATE ORDERPAYDATA SET STATUS=17 WHERE IDTRSVIR=")
                    l_sql.Append(l_hVirTmpDataValue.Item("IDTRSVIR").ToString)
                    l_oCmd.CommandText = l_sql.ToString()
                    l_sql.Remove(0, l_sql.Length)

                    l_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    UpdateTableStatus(l_oCmd, l_hVirTmpDataValue.Item("IDTRSVIR").ToString, "17", _
                                        User_Name, FullUser_Name, "", "", "", "", "", "ORDERPAYSTATUS", "3")
                    If Gen_Rpt = True Then
                        ' Report row for status 17. The amount is rounded to 3 decimals before
                        ' FormatISOAmount formats it for the row's currency.
                        l_txt.Write("<row s=""17"" idbatch=""{0}"">" & _
                                    "<id>{1}</id>" & _
                                    "<ref><![CDATA[{2}]]></ref>" & _
                                    "<opdate>{3}</opdate>" & _
                                    "<acct>{4}</acct>" & _
                                    "<a>{5}</a>" & _
                                    "<cur>{6}</cur>" & _
                                    "<donordre>{7}</donordre>" & _
                                    "<idbatchori>{8}</idbatchori>" & _
                                    "</row>", _
                                    p_lngIdBatch, _
                                    l_hVirTmpDataValue.Item("IDTRSVIR").ToString, _
                                    l_hVirTmpDataValue.Item("REFERENCE").ToString, _
                                    l_strFormatDate, _
                                    l_hVirTmpDataValue.Item("ACCT_FROM").ToString, _
                                    FormatISOAmount(l_hVirTmpDataValue.Item("CURRENCY_AMOUNT").ToString, _
                                                    System.Math.Round(AmountToDbl(l_hVirTmpDataValue.Item("AMOUNT").ToString()), 3)), _
                                    l_hVirTmpDataValue.Item("CURRENCY_AMOUNT").ToString, _
                                    l_hVirTmpDataValue.Item("DONORDRE").ToString, _
                                    l_hVirTmpDataValue.Item("IDBATCH").ToString)
                    End If
                Else

                    ' Génération des valeurs pour chaque champ
                    l_Key = l_hVirTmpDataValue.GetEnumerator()

                    ' Preparing value and fields 
                    While l_Key.MoveNext()
                        ' These four columns are skipped: the two batch links of the source row
                        ' and the two flags computed by the query, which are not copied to
                        ' VIR_TMP.
                        If String.Compare(l_Key.Key.ToString(), "IDBATCHVIRCP") = 0 _
                            OrElse String.Compare(l_Key.Key.ToString(), "IDBATCHOPCP") = 0 _
                            OrElse String.Compare(l_Key.Key.ToString(), "DATE_ANT") = 0 _
                            OrElse String.Compare(l_Key.Key.ToString(), "DATE_EGA") = 0 Then
                            Continue While
                        End If

                        ' Value Preparing
                        l_strValue = ""
                        ' Columns are named only on the first matched row. The source IDTRSVIR is
                        ' written into IDTRSOP, which leaves VIR_TMP's own IDTRSVIR to be read
                        ' back after the insert.
                        If l_bIsFirstField = True Then
                            If l_strFieldInsert.Length = 0 Then
                                If String.Compare(l_Key.Key.ToString(), "IDTRSVIR") = 0 Then
                                    l_strFieldInsert.Append("IDTRSOP")
                                Else
                                    l_strFieldInsert.Append(l_Key.Key.ToString())
                                End If
                            Else
                                l_strFieldInsert.Append(",")
                                If String.Compare(l_Key.Key.ToString(), "IDTRSVIR") = 0 Then
                                    l_strFieldInsert.Append("IDTRSOP")
                                Else
                                    l_strFieldInsert.Append(l_Key.Key.ToString())
                                End If
                            End If
                        End If

                        ' The ODBC escape {fn now()} is left unquoted, so REC_DATE takes the
                        ' database server's current time.
                        If String.Compare(l_Key.Key.ToString(), "REC_DATE") = 0 Then
                            ' Ajout des deux champs de historiques
                            l_strValue = "{fn now()}"
                        ElseIf String.Compare(l_Key.Key.ToString(), "VUNAME") = 0 Then
                            ' User, full user and entity values come from the running session
                            ' rather than from the source row.
                            l_strValue = User_Name
                            FormatValue(l_strValue, l_hDataType.Item(l_Key.Key.ToString()).ToString())
                        ElseIf String.Compare(l_Key.Key.ToString(), "FULLVUNAME") = 0 Then
                            l_strValue = FullUser_Name
                            FormatValue(l_strValue, l_hDataType.Item(l_Key.Key.ToString()).ToString())
                        ElseIf String.Compare(l_Key.Key.ToString(), "VPNAME") = 0 Then
                            l_strValue = Entity_Name
                            FormatValue(l_strValue, l_hDataType.Item(l_Key.Key.ToString()).ToString())
                        ElseIf String.Compare(l_Key.Key.ToString(), "IDBATCH") = 0 Then
                            ' IDBATCH is replaced with the batch id assigned to the row's
                            ' category.
                            l_strValue = l_hCatToIdBatchVirCP.Item(l_lngCatId).ToString()
                            FormatValue(l_strValue, l_hDataType.Item(l_Key.Key.ToString()).ToString())
                        ElseIf String.Compare(l_Key.Key.ToString(), "IDCAT") = 0 Then
                            l_strValue = l_lngCatId.ToString()
                            FormatValue(l_strValue, l_hDataType.Item(l_Key.Key.ToString()).ToString())
                        ElseIf String.Compare(l_Key.Key.ToString(), "STATUS") = 0 Then
                            ' Every copied row enters VIR_TMP with status 12, whatever its source
                            ' status.
                            l_strValue = "12"
                            FormatValue(l_strValue, l_hDataType.Item(l_Key.Key.ToString()).ToString())
                            '-------traitement de l'id facture tq microsoft-----------
                        ElseIf String.Compare(l_Key.Key.ToString(), "NBR_FACTURE") = 0 Then
                            l_strValue = l_Key.Value.ToString()
                            ' An empty invoice count is written as 0 rather than as an empty
                            ' value.
                            If String.IsNullOrEmpty(l_strValue) Then l_strValue = "0"
                            FormatValue(l_strValue, l_hDataType.Item(l_Key.Key.ToString()).ToString())
                        ElseIf String.Compare(l_Key.Key.ToString(), "VIR_TYPE") = 0 Then
                            l_strValue = l_hIdBatchVirCpToVirType.Item(l_lngCatId).ToString()
                            FormatValue(l_strValue, l_hDataType.Item(l_Key.Key.ToString()).ToString())
                        ElseIf String.Compare(l_Key.Key.ToString(), "DATE_TIME_CREAT") = 0 Then
                            ' The formatted creation stamp is kept because, together with RANDOM,
                            ' it is how the inserted row is found again.
                            l_strValue = l_Key.Value.ToString()
                            FormatValue(l_strValue, l_hDataType.Item(l_Key.Key.ToString()).ToString())
                            l_strCreationDate = String.Copy(l_strValue)
                        ElseIf String.Compare(l_Key.Key.ToString(), "IS_PAYE_TIERS_OCC") = 0 _
                                OrElse String.Compare(l_Key.Key.ToString(), "IS_BENEF_NAME_TIERS_OCC") = 0 Then
                            ' These two flags are always written as 0.
                            l_strValue = "0"
                            FormatValue(l_strValue, l_hDataType.Item(l_Key.Key.ToString()).ToString())
                        Else
                            ' All remaining columns are copied as they are, formatted according to
                            ' their recorded type.
                            l_strValue = l_Key.Value.ToString()
                            FormatValue(l_strValue, l_hDataType.Item(l_Key.Key.ToString()).ToString())
                        End If

                        If l_strValueInsert.Length = 0 Then
                            l_strValueInsert.Append(l_strValue.ToString())
                        Else
                            l_strValueInsert.Append(",")
                            l_strValueInsert.Append(l_strValue.ToString())
                        End If

                    End While

                    ' From here on, only values are appended, so later rows depend on the column
                    ' list built above.
                    l_bIsFirstField = False 'End first time to add insert fields

                    ' Eight fixed columns lead the list: seven nulls, then VIR_MODE set to 2.
                    ' Their values are listed in the same order ahead of the row's own values.
                    l_sql.Append(" INSERT INTO VIR_TMP (ALERTBENEF,ALERTBENEFMODE,ALERTBENEFBQ,ALERTBENEFBQMODE,REGCONTRAT,REGEXCLUSIF,IDNECBENEF,VIR_MODE,")
                    l_sql.Append(l_strFieldInsert.ToString())
                    l_sql.Append(") VALUES (null,null,null,null,null,null,null,2,")
                    l_sql.Append(l_strValueInsert)
                    l_sql.Append(")")

                    l_oCmd.CommandText = l_sql.ToString()
                    l_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    l_sql.Remove(0, l_sql.Length)
                    l_strValueInsert.Remove(0, l_strValueInsert.Length)

                    'récupération de l'idtrsvir pour les updates
                    l_sql.Append("SELECT IDTRSVIR FROM VIR_TMP WHERE IDBATCH = ")
                    ' The new row is looked up by target batch, RANDOM and creation stamp. If
                    ' nothing matches, reading the field below raises, and the catch block runs
                    ' before any commit.
                    l_sql.Append(l_hCatToIdBatchVirCP.Item(l_lngCatId).ToString)
                    l_sql.Append(" AND RANDOM = ")
                    l_sql.Append(l_hVirTmpDataValue.Item("RANDOM").ToString)
                    l_sql.Append(" AND DATE_TIME_CREAT = ")
                    l_sql.Append(l_strCreationDate)
                    l_oCmd.CommandText = l_sql.ToString()
                    l_sql.Remove(0, l_sql.Length)
                    l_oRs2 = l_oCmd.Execute()

                    l_strIdTrsVir = l_oRs2.Fields("IDTRSVIR").Value.ToString()

                    'libération recordset
                    FreeDbContext(l_oRs2, Nothing, Nothing, 0)

                    'recalcul des dates d'exec et de valeur
                    'Mise à jour de la date d'exec initiale
                    l_oCmd.CommandText = "UPDATE VIR_TMP SET OP_DATE_INIT = OP_DATE WHERE IDTRSVIR = " & l_strIdTrsVir
                    ' The shifted OP_DATE is preserved as OP_DATE_INIT before the CutOffTime calls
                    ' recalculate dates.
                    l_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                    'mise à jour de la date de valeur initiale
                    l_oCmd.CommandText = "UPDATE VIR_TMP SET VAL_DATE = OP_DATE WHERE VAL_DATE IS NULL AND IDTRSVIR = " & l_strIdTrsVir
                    ' VAL_DATE falls back to OP_DATE only when the copied row had no value date.
                    l_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

                    'calcul de la date d'exec + af 112
                    l_oCutOffTime._CalculDateExecutionVirTmpByWhere(l_oCmd.ActiveConnection, " IDTRSVIR = " & l_strIdTrsVir)
                    ' The value-date call runs after the execution-date call. Both are limited to
                    ' the new row by the same WHERE clause and use the connection inside the open
                    ' transaction.
                    l_oCutOffTime._CalculDateValueFromExecuteDateVirTmpByWhere(l_oCmd.ActiveConnection, " IDTRSVIR = " & l_strIdTrsVir)

                    'insertion des valeurs dans la bennef
                    m_insertBenef(l_oCmd, l_strIdTrsVir, l_hVirTmpDataValue.Item("PAYE").ToString())

                    'insertion des valeurs dans la ventile
                    m_insertFact(l_oCmd, _
                                l_strIdTrsVir, _
                                l_hVirTmpDataValue.Item("IDTRSVIR").ToString())



                    'Mise à jour du statut: 16

                    l_strValue = l_hVirTmpDataValue.Item("OP_DATE").ToString()
                    ' FormatValue turns the stored MM/dd/yyyy string into a DATE literal for the
                    ' UPDATE below.
                    FormatValue(l_strValue, "DATE")

                    ' The source row is marked 16, linked to its target batch, and given the
                    ' shifted OP_DATE, so it is not selected again by the status filters above.
                    l_sql.Append("UPDATE ORDERPAYDATA SET STATUS=16, IDBATCHVIRCP=")
                    l_sql.Append(l_hCatToIdBatchVirCP.Item(l_lngCatId).ToString())
                    l_sql.Append(", OP_DATE = ")
                    l_sql.Append(l_strValue)
                    l_sql.Append("  WHERE IDTRSVIR=")
                    l_sql.Append(l_hVirTmpDataValue.Item("IDTRSVIR").ToString())
                    l_oCmd.CommandText = l_sql.ToString()
                    l_sql.Remove(0, l_sql.Length)
                    l_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    ' The history entry receives the unshifted reference date in the locale's
                    ' display format.
                    UpdateTableStatus(l_oCmd, _
                                        l_hVirTmpDataValue.Item("IDTRSVIR").ToString, _
                                        "16", _
                                        User_Name, _
                                        FullUser_Name, _
                                        "", _
                                        "", _
                                        "", _
                                        l_strFormatRefDate, _
                                        "", _
                                        "ORDERPAYSTATUS", "")

                    If Gen_Rpt = True Then
                        ' Report row for status 16. It also carries the new batch id and the
                        ' category label.
                        l_txt.Write("<row s=""16"" newidbatch=""{9}"" idbatch=""{0}"">" & _
                                    "<id>{1}</id>" & _
                                    "<ref><![CDATA[{2}]]></ref>" & _
                                    "<opdate>{3}</opdate>" & _
                                    "<acct>{4}</acct>" & _
                                    "<a>{5}</a>" & _
                                    "<cur>{6}</cur>" & _
                                    "<donordre>{7}</donordre>" & _
                                    "<idbatchori>{8}</idbatchori>" & _
                                    "<labelcat><![CDATA[{10}]]></labelcat>" & _
                                    "</row>", _
                                    p_lngIdBatch, _
                                    l_hVirTmpDataValue.Item("IDTRSVIR").ToString, _
                                    l_hVirTmpDataValue.Item("REFERENCE").ToString, _
                                    l_strFormatDate, _
                                    l_hVirTmpDataValue.Item("ACCT_FROM").ToString, _
                                    FormatISOAmount(l_hVirTmpDataValue.Item("CURRENCY_AMOUNT").ToString, _
                                                    System.Math.Round(AmountToDbl(l_hVirTmpDataValue.Item("AMOUNT").ToString()), 3)), _
                                    l_hVirTmpDataValue.Item("CURRENCY_AMOUNT").ToString, _
                                    l_hVirTmpDataValue.Item("DONORDRE").ToString, _
                                    l_hVirTmpDataValue.Item("IDBATCH").ToString, _
                                    l_hCatToIdBatchVirCP.Item(l_lngCatId).ToString, _
                                    l_hIdBatchVirCpToCustLabel.Item(l_lngCatId).ToString)
                    End If

                End If
                l_oRs.MoveNext()
                l_iLineNumber += 1
            End While
            ' The source recordset is released before the report is closed and the transaction is
            ' committed.
            FreeDbContext(l_oRs, Nothing, Nothing, 0)
            l_oCutOffTime = Nothing

            'Fermeture du fichier rapport
            If Not String.IsNullOrEmpty(p_strRptFileName) AndAlso Gen_Rpt = True Then
                l_txt.WriteLine("<lstbatch>")
                ' Lists every batch id held in the category table. Keys are converted with CLng
                ' because the table is keyed by Long values.
                l_Key = l_hCatToIdBatchVirCP.GetEnumerator()
                While l_Key.MoveNext
                    l_txt.WriteLine("<item>{0}</item>", l_hCatToIdBatchVirCP.Item(CLng(l_Key.Key)).ToString)

                End While
                l_txt.WriteLine("</lstbatch>")
                l_txt.WriteLine("</root>")
                l_txt.Close()
                l_txt.Dispose()
                l_txt = Nothing
            End If

            ' The commit happens only here, after every row and the report have succeeded.
            l_oCnx.CommitTrans()
            l_oCnx.Close()
            l_oCmd = Nothing
            l_oCnx = Nothing
            l_sql = Nothing
            l_strFieldInsert = Nothing
            l_strValueInsert = Nothing
            l_hVirTmpDataValue = Nothing
            l_hDataType = Nothing
            l_hCatToIdBatchVirCP = Nothing
            l_hIdBatchVirCpToVirType = Nothing
            l_hIdBatchVirCpToCustLabel = Nothing

        Catch l_excp As System.Exception
            l_sql = Nothing
            l_hVirTmpDataValue = Nothing
            l_hDataType = Nothing
            l_hCatToIdBatchVirCP = Nothing
            l_hIdBatchVirCpToCustLabel = Nothing
            l_strFieldInsert = Nothing
            l_strValueInsert = Nothing
            l_hIdBatchVirCpToVirType = Nothing

            If Not l_txt Is Nothing Then
                l_txt = Nothing
            End If

            ' The connection, command and transaction level are passed to FreeDbContext.
            ' CommitTrans has not been reached on this path.
            FreeDbContext(l_oRs, l_oCmd, l_oCnx, l_iTransLevel)
            FreeDbContext(l_oRs2, Nothing, Nothing, 0)

            ' The first error raised while WriteStackTrace is false includes the stack trace
            ' inside an XML comment and sets the flag. Later errors carry only the message,
            ' prefixed with code 16026.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16026]" _
                                & l_excp.Message() & "<!--" & l_excp.StackTrace & "-->")
            Else
                RaiseComException("[16026]" _
                                & l_excp.Message())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the new PAYBATCH IDBATCH. The result stays 0 if a step fails before the final
    ''' assignment.
    ''' </summary>
    Private Function m_CreateOpBatchId(ByRef p_oCmd As ADODB.Command, _
                                            ByVal p_strCpEntityName As String, _
                                            ByVal p_strCpVuname As String, _
                                            ByVal p_strApId As String) As Long
        Dim l_CurrentDate As Date = New Date
        Dim l_lngIdBatchReturn As Long
        Dim l_StrDateCreation As String
        Dim l_strRandom As String = Nothing
        Dim l_oRandom As Random = New Random()
        Dim l_sSQL As New System.Text.StringBuilder("", 512)
        Dim l_oRsIdBatch As ADODB.Recordset = Nothing
        m_CreateOpBatchId = 0
        Dim l_iRandomValue As Integer

        Try
            l_CurrentDate = DateTime.Now
            ' The backslash escapes keep t, s and the quotes literal, which produces an ODBC {ts
            ' '...'} timestamp in invariant digits. The same literal is used for the insert and
            ' for the lookup.
            l_StrDateCreation = l_CurrentDate.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
            'Insert dans la PAYBATCH
            'génération du random value
            l_iRandomValue = l_oRandom.Next(l_oRandom.GetHashCode() And Integer.MaxValue)
            ' The random value lies between 0 and a bound taken from the generator's hash code,
            ' masked so it cannot be negative. Paired with the timestamp, it identifies the
            ' inserted batch.
            l_strRandom = l_iRandomValue.ToString()
            ' The new batch starts at status 0, and quotes in the user name are doubled for the
            ' SQL literal.
            l_sSQL.Append("INSERT INTO PAYBATCH (FILENAME,APP_ORI,APP_DESC,STATUS,RANDOM,REC_DATE,DATE_TIME_CREAT,VUNAME,IMPLEVEL,IMPSOURCE,IMPTYPE,IDFILE) " _
            & "VALUES ('$AVAILOPMANUCP$','XBE','',0,")
            l_sSQL.Append(l_strRandom)
            l_sSQL.Append(",{fn now()},")
            l_sSQL.Append(l_StrDateCreation.ToString)
            l_sSQL.Append(",'")
            l_sSQL.Append(Replace(p_strCpVuname, "'", "''"))
            l_sSQL.Append("',0,1,'op',null)")
            p_oCmd.CommandText = l_sSQL.ToString
            l_sSQL.Remove(0, l_sSQL.Length)
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            ' The batch is read back by RANDOM and the identical timestamp literal.
            l_sSQL.Append("select IDBATCH from PAYBATCH where RANDOM = ")
            l_sSQL.Append(l_strRandom)
            l_sSQL.Append(" AND DATE_TIME_CREAT = ")
            l_sSQL.Append(l_StrDateCreation.ToString)
            p_oCmd.CommandText = l_sSQL.ToString()
            l_sSQL.Remove(0, l_sSQL.Length)
            l_oRsIdBatch = p_oCmd.Execute()
            l_lngIdBatchReturn = CLng(l_oRsIdBatch.Fields("IDBATCH").Value)

            'libération recordset
            FreeDbContext(l_oRsIdBatch, Nothing, Nothing, 0)

            'Insert dans STATUS_PAYBATCH
            l_sSQL.Append("INSERT INTO STATUS_PAYBATCH (IDBATCH,STATUS,STATUS_DATE,STATUS_VUNAME,STATUS_FULLVUNAME) values (")
            ' The initial status history row reuses the creation timestamp and records '$SYSTEM$'
            ' as the user.
            l_sSQL.Append(l_lngIdBatchReturn.ToString)
            l_sSQL.Append(",0,")
            l_sSQL.Append(l_StrDateCreation.ToString)
            l_sSQL.Append(",'$SYSTEM$','$SYSTEM$')")
            p_oCmd.CommandText = l_sSQL.ToString
            l_sSQL.Remove(0, l_sSQL.Length)
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            'Insert dans AP_EXEC
            l_sSQL.Append("INSERT INTO AP_EXEC (IDAP,IDBATCH,STATUS,ISNOTIFSENT,ISLOCKBY) VALUES (?,")
            l_sSQL.Append(l_lngIdBatchReturn)
            l_sSQL.Append(",0,0,0)")
            ' A separate command binds IDAP through the ? placeholder instead of concatenating it.
            ' It shares the caller's connection and timeout.
            Dim l_oCmdApExec As New ADODB.Command
            l_oCmdApExec.ActiveConnection = p_oCmd.ActiveConnection
            l_oCmdApExec.CommandTimeout = p_oCmd.CommandTimeout
            l_oCmdApExec.CommandType = CommandTypeEnum.adCmdText
            l_oCmdApExec.CommandText = l_sSQL.ToString
            l_sSQL.Remove(0, l_sSQL.Length)
            ' The declared size is kept at least 1, because Len returns 0 for an empty or Nothing
            ' id.
            l_oCmdApExec.Parameters.Append(l_oCmdApExec.CreateParameter("IDAP", _
                                                                        DataTypeEnum.adVarWChar, _
                                                                        ParameterDirectionEnum.adParamInput, _
                                                                        System.Math.Max(1, Len(p_strApId)), _
                                                                        p_strApId))
            l_oCmdApExec.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
            l_oCmdApExec = Nothing
            l_oRandom = Nothing
            l_CurrentDate = Nothing
            l_strRandom = Nothing
            l_sSQL = Nothing
            ' The id is returned only after all three inserts have run.
            m_CreateOpBatchId = l_lngIdBatchReturn

        Catch l_excp As System.Exception
            FreeDbContext(l_oRsIdBatch, Nothing, Nothing, 0)
            l_oRandom = Nothing
            l_CurrentDate = Nothing
            l_strRandom = Nothing
            l_sSQL = Nothing
            ' Same stack-trace rule as above, with error code 16028.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[16028]" _
                                & l_excp.Message() & "<!--" & l_excp.StackTrace & "-->")
            Else
                RaiseComException("[16028]" _
                                & l_excp.Message())
            End If
        End Try
    End Function

#End Region


End Class
