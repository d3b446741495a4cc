' Generates and installs database triggers that keep two table sets in step for a named product:
' the tables listed in UP_TCO_UNI_TAB and those in UP_TCO_SYS_TAB. ImplRunSyncData first refreshes
' the working model through m_InitUnipayModel, m_InitUnipayData and m_UpdateUnipayModel. It then
' reads the mapping tables once per direction, and an Oracle or SqlServer generator writes trigger
' text into a temporary script. That script is read back and run batch by batch on the same ADO
' connection. Dsn_Fi and Dsn_FiType pick the database and dialect, and the shared WriteStackTrace
' flag controls whether an error carries its stack trace.
Option Strict Off
Option Explicit On

Imports ADODB

Imports Sage.Eb.Sync.Data

Partial Public Class ImplAPRUN
	Inherits BASE
	
	''' <summary>
	''' p_strSysSchema and p_strUniSchema are dotted names; on SQL Server the text before the first
	''' dot goes into a USE statement. p_strFilePath is put directly in front of the XML file name,
	''' so it must end with a path separator. p_strProductName scopes every nature query through
	''' UP_TCO_PARAM.NAME.
	''' </summary>
	Public Sub ImplRunSyncData(ByVal p_strProductName As String, ByVal p_strSysSchema As String, ByVal p_strUniSchema As String, ByVal p_strHolding As String, ByVal p_strFilePath As String)

		Dim adoConnection As New ADODB.Connection
        Dim adoCommand As New ADODB.Command
        ' Holds the nesting level returned by BeginTrans while a transaction is open, and 0
        ' otherwise. It is passed to FreeDbContext on failure, so it is set back to 0 right after
        ' each commit; committed work is then never handed over as still pending.
        Dim El_transaction As Integer = 0
        ' One builder serves every query and, at the end, the script batches. Each use clears it
        ' with Remove right after it is copied to CommandText, so it is empty when the script
        ' reading loop starts appending lines.
        Dim l_strSqlCommand As New System.Text.StringBuilder("", 512)
        Dim l_rcsTable As ADODB.Recordset = Nothing
        Dim l_strLine As String = ""
        Dim l_strTempFileName As String = ""
        Dim l_fsFile As IO.FileStream = Nothing
        Dim l_sttFile As IO.StreamReader = Nothing
        Dim l_stwFile As IO.StreamWriter = Nothing
        Dim l_objDbTool As SqlServer = Nothing
        ' Filled by GetRows, so dimension 0 is the column index and dimension 1 the row index.
        Dim l_arrTabValue As Array
        Dim i As Integer
        Dim l_objDbOracle As Oracle = Nothing
        Dim l_blnChildTab As Boolean = False
        Dim l_blnDeletable As Boolean = False
        Dim l_xnavparams As System.Xml.XPath.XPathNavigator = Nothing

        Try

            'ouverture de la connexion
            Call InitCommand(adoCommand, True)

            ' 3 is adUseClient. A client-side cursor makes RecordCount exact, and the MoveFirst
            ' guards further down rely on that.
            adoConnection.CursorLocation = 3
            adoConnection.Open(Dsn_Fi)

            Call InitConnection(adoConnection)

            adoCommand.ActiveConnection = adoConnection

            ' The instead-of-map definitions load before any database work, so a missing or
            ' malformed file fails the call before any transaction starts. For example, path
            ' "C:\cfg\" with product "PAY" opens "C:\cfg\insteadofmap[PAY].xml".
            Dim l_xdocumentparamas As New System.Xml.XPath.XPathDocument(p_strFilePath & "insteadofmap[" & p_strProductName & "].xml")
            l_xnavparams = l_xdocumentparamas.CreateNavigator()

            ' Runs before BeginTrans, so its changes are outside both transactions that follow.
            Call m_InitUnipayModel(adoCommand, p_strSysSchema, p_strUniSchema, p_strHolding, p_strFilePath)

            El_transaction = adoConnection.BeginTrans

            ' initialisation du model unipay : table et champs de travail
            Call m_InitUnipayData(p_strProductName, adoCommand, p_strSysSchema, p_strUniSchema, p_strHolding, p_strFilePath)

            adoConnection.CommitTrans()
            ' The data initialisation and the model update each run in their own transaction. If
            ' the update fails, the data initialisation that was already committed stays in place.
            El_transaction = 0
            El_transaction = adoConnection.BeginTrans

            'actualisation du model unipay : table et champs modifies
            Call m_UpdateUnipayModel(adoCommand, p_strSysSchema, p_strUniSchema)

            adoConnection.CommitTrans()
            El_transaction = 0

            ' FileMode.Open throws when the file doesn't exist, so the returned name must already
            ' point to a created file. FileShare.None keeps other processes out while the script
            ' is written.
            l_strTempFileName = Get_TempFileName(IO.Path.GetTempPath, "syncdata", "sql")

            l_fsFile = IO.File.Open(l_strTempFileName, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.None)
            l_stwFile = New IO.StreamWriter(l_fsFile)
            ' Only one generator is created: type 2 gets Oracle and any other value gets
            ' SqlServer. Every later branch tests the same value, so the object left as Nothing is
            ' never called.
            If Dsn_FiType = 2 Then
                l_objDbOracle = New Oracle
            Else
                l_objDbTool = New SqlServer
            End If

            ' On SQL Server the script switches database before each direction, so triggers on
            ' UP_TCO_UNI_TAB tables are created in the database of p_strUniSchema. For example,
            ' "UNIDB.dbo" gives "USE UNIDB"; a name with no dot makes IndexOf return -1 and
            ' Substring throw.
            If Dsn_FiType <> 2 Then
                l_stwFile.WriteLine("USE " & p_strUniSchema.Substring(0, p_strUniSchema.IndexOf(".")))
                l_stwFile.WriteLine("GO")
            End If

            'gestion de la creation des trigger du sense systeme vers unipay
            l_strSqlCommand.Append( _
                    "SELECT " & _
                    "UP_TCO_UNI_TAB.IDUTAB," & _
                    "UP_TCO_UNI_TAB.NAME," & _
                    "UP_TCO_UNI_TAB.IDNAT," & _
                    "UP_TCO_UNI_TAB.CHILDOF," & _
                    "UP_TCO_UNI_TAB.ALIAS," & _
                    "UP_TCO_NAT.SYNCUNITOSYS_INSERT," & _
                    "UP_TCO_NAT.SYNCUNITOSYS_UPDATE," & _
                    "UP_TCO_NAT.SYNCUNITOSYS_DELETE," & _
                    "UP_TCO_NAT.SYNCUNITOSYS_INSTEADOFMAP_INSERT," & _
                    "UP_TCO_NAT.SYNCUNITOSYS_INSTEADOFMAP_UPDATE," & _
                    "UP_TCO_NAT.SYNCUNITOSYS_INSTEADOFMAP_DELETE " & _
                    "FROM UP_TCO_UNI_TAB,UP_TCO_NAT " & _
                    "WHERE " & _
                    "UP_TCO_UNI_TAB.IDNAT = UP_TCO_NAT.IDNAT AND " & _
                    "UP_TCO_NAT.SYNCUNITOSYS = 1 AND " & _
                    "UP_TCO_NAT.IDNAT IN (SELECT IDNAT FROM UP_TCO_NAT WHERE IDPARAM IN (SELECT IDPARAM FROM UP_TCO_PARAM WHERE NAME = '" & Replace(p_strProductName, "'", "''") & "')) " & _
                    "ORDER BY UP_TCO_UNI_TAB.IDUTAB ASC"
                )
            ' Returns one row per UP_TCO_UNI_TAB table whose nature has SYNCUNITOSYS = 1 and
            ' belongs to the product. Columns: 0 IDUTAB, 1 NAME, 2 IDNAT, 3 CHILDOF, 4 ALIAS, 5 to
            ' 7 the INSERT, UPDATE and DELETE switches, and 8 to 10 the instead-of-map names for
            ' the same three events. Quotes in the product name are doubled, so "A'B" is matched
            ' as the literal 'A''B'.
            adoCommand.CommandText = l_strSqlCommand.ToString
            l_strSqlCommand.Remove(0, l_strSqlCommand.Length)
            l_rcsTable = adoCommand.Execute()
            ' An empty result skips this direction entirely; only its USE lines reach the script.
            If l_rcsTable.EOF = False Then

                ' GetRows copies every row into memory, so the recordset can be closed and the
                ' same command reused for the per-table queries inside the loop.
                l_arrTabValue = l_rcsTable.GetRows()
                l_rcsTable.Close()
                l_rcsTable = Nothing

                ' GetLength(1) is the row count; with three tables, i runs 0, 1, 2.
                For i = 0 To l_arrTabValue.GetLength(1) - 1

                    l_blnDeletable = False

                    ' Only tables with no parent (CHILDOF is NULL) may receive a DELETE trigger
                    ' below.
                    If l_arrTabValue.GetValue(3, i) Is System.DBNull.Value Then
                        l_blnDeletable = True
                    End If

                    l_blnChildTab = False
                    ' The table counts as a parent when any other UP_TCO_UNI_TAB row holds its
                    ' IDUTAB in CHILDOF. Parent tables get no INSERT trigger below. The numeric
                    ' IDUTAB is appended without quotes.
                    l_strSqlCommand.Append("SELECT IDUTAB FROM UP_TCO_UNI_TAB WHERE CHILDOF =")
                    l_strSqlCommand.Append(l_arrTabValue.GetValue(0, i).ToString)

                    adoCommand.CommandText = l_strSqlCommand.ToString
                    l_strSqlCommand.Remove(0, l_strSqlCommand.Length)
                    l_rcsTable = adoCommand.Execute()

                    If l_rcsTable.EOF = False Then
                        l_blnChildTab = True
                    End If

                    l_rcsTable.Close()
                    l_rcsTable = Nothing

                    ' The first half of the UNION lists each element of this table that is mapped
                    ' through UP_TCO_MAP to a UP_TCO_SYS_ELM element. Each row carries the target
                    ' system table's NAME, CHILDOF, FORMULITE and WINSERTED, plus the target
                    ' element's length, key, insert and formula settings.
                    l_strSqlCommand.Append( _
                        " SELECT " & _
                        "UP_TCO_SYS_TAB.NAME," & _
                        "UP_TCO_SYS_TAB.CHILDOF," & _
                        "UP_TCO_SYS_TAB.FORMULITE," & _
                        "UP_TCO_SYS_TAB.WINSERTED," & _
                        "ELMTAB.ELM_INSERTED_IDTAB," & _
                        "ELMTAB.ELM_INSERTED," & _
                        "ELMTAB.ELM_INSERTED_NAT," & _
                        "ELMTAB.ELM_INSERTED_LNG," & _
                        "ELMTAB.ELM_TO_INSERT," & _
                        "ELMTAB.ELM_TO_INSERT_LNG," & _
                        "ELMTAB.ELM_TO_INSERT_PK," & _
                        "ELMTAB.ELM_TO_INSERT_CANINSERT," & _
                        "ELMTAB.ELMRULES " & _
                        "from UP_TCO_SYS_TAB, (" & _
                        "select UP_TCO_UNI_ELM.IDUTAB AS ELM_INSERTED_IDTAB, " & _
                        "UP_TCO_UNI_ELM.LNG AS ELM_INSERTED_LNG," & _
                        "UP_TCO_UNI_ELM.NATURE AS ELM_INSERTED_NAT," & _
                        "UP_TCO_UNI_ELM.NAME AS ELM_INSERTED, " & _
                        "UP_TCO_SYS_ELM.NAME AS ELM_TO_INSERT," & _
                        "UP_TCO_SYS_ELM.LNG AS ELM_TO_INSERT_LNG," & _
                        "UP_TCO_SYS_ELM.USETOPK AS ELM_TO_INSERT_PK," & _
                        "UP_TCO_SYS_ELM.CANINSERT AS ELM_TO_INSERT_CANINSERT, " & _
                        "UP_TCO_SYS_ELM.FORMULE AS ELMRULES, " & _
                        "UP_TCO_SYS_ELM.IDSTAB " & _
                        " from UP_TCO_UNI_ELM,UP_TCO_MAP,UP_TCO_SYS_ELM" & _
                        " where UP_TCO_UNI_ELM.IDUTAB = "
                    )
                    l_strSqlCommand.Append(l_arrTabValue.GetValue(0, i).ToString)
                    l_strSqlCommand.Append(" AND UP_TCO_UNI_ELM.IDUELM =UP_TCO_MAP.IDUELM AND UP_TCO_SYS_ELM.IDSELM = UP_TCO_MAP.IDSELM) ELMTAB " & _
                        "where ELMTAB.IDSTAB = UP_TCO_SYS_TAB.IDSTAB "
                    )

                    ' UNION also removes duplicate rows across both halves.
                    l_strSqlCommand.Append(" UNION ")

                    ' The second half adds the other elements of every system table reached by the
                    ' mapping, those not mapped from this table, with NULL in the four source
                    ' columns. Each target table therefore shows up with all of its elements.
                    l_strSqlCommand.Append( _
                        " SELECT " & _
                        "UP_TCO_SYS_TAB.NAME," & _
                        "UP_TCO_SYS_TAB.CHILDOF," & _
                        "UP_TCO_SYS_TAB.FORMULITE," & _
                        "UP_TCO_SYS_TAB.WINSERTED," & _
                        "NULL," & _
                        "NULL," & _
                        "NULL," & _
                        "NULL," & _
                        "UP_TCO_SYS_ELM.NAME AS ELM_TO_INSERT," & _
                        "UP_TCO_SYS_ELM.LNG AS ELM_TO_INSERT_LNG," & _
                        "UP_TCO_SYS_ELM.USETOPK AS ELM_TO_INSERT_PK," & _
                        "UP_TCO_SYS_ELM.CANINSERT AS ELM_TO_INSERT_CANINSERT," & _
                        "UP_TCO_SYS_ELM.FORMULE AS ELMRULES" & _
                        " from UP_TCO_SYS_ELM,UP_TCO_SYS_TAB" & _
                        " WHERE UP_TCO_SYS_TAB.IDSTAB = UP_TCO_SYS_ELM.IDSTAB AND UP_TCO_SYS_TAB.IDSTAB IN (select UP_TCO_SYS_ELM.IDSTAB from UP_TCO_UNI_ELM,UP_TCO_MAP,UP_TCO_SYS_ELM" & _
                        " where UP_TCO_UNI_ELM.IDUTAB = "
                    )
                    l_strSqlCommand.Append(l_arrTabValue.GetValue(0, i).ToString)
                    ' The GROUP BY subquery yields each reached system table once. The NOT IN
                    ' subquery drops the elements already returned by the first half.
                    l_strSqlCommand.Append(" AND UP_TCO_UNI_ELM.IDUELM =UP_TCO_MAP.IDUELM AND UP_TCO_SYS_ELM.IDSELM = UP_TCO_MAP.IDSELM GROUP BY UP_TCO_SYS_ELM.IDSTAB) AND UP_TCO_SYS_ELM.IDSELM NOT IN (")
                    l_strSqlCommand.Append("select UP_TCO_SYS_ELM.IDSELM from UP_TCO_UNI_ELM,UP_TCO_MAP,UP_TCO_SYS_ELM" & _
                        " where UP_TCO_UNI_ELM.IDUTAB = "
                    )
                    l_strSqlCommand.Append(l_arrTabValue.GetValue(0, i).ToString)
                    l_strSqlCommand.Append(" AND UP_TCO_UNI_ELM.IDUELM =UP_TCO_MAP.IDUELM AND UP_TCO_SYS_ELM.IDSELM = UP_TCO_MAP.IDSELM) ")
                    ' Rows sharing a target table have the same CHILDOF and NAME, so this ordering
                    ' keeps each target table's rows together.
                    l_strSqlCommand.Append(" order by UP_TCO_SYS_TAB.CHILDOF ASC, UP_TCO_SYS_TAB.NAME ASC ")

                    adoCommand.CommandText = l_strSqlCommand.ToString
                    l_strSqlCommand.Remove(0, l_strSqlCommand.Length)
                    ' This one recordset feeds every trigger body written for the current table,
                    ' which is why it is rewound between events.
                    l_rcsTable = adoCommand.Execute()

                    ' The Oracle generator never reads the XML. When an instead-of-map name is
                    ' set, only the header and footer are written for that event, and UPDATE
                    ' triggers always get a header and footer with no body.
                    If Dsn_FiType = 2 Then

                        'intance probleme avec l'instead of map
                        If l_blnChildTab = False Then
                            ' DBNull.ToString gives an empty string, and CInt of an empty string
                            ' throws, so the three event switches must hold numbers.
                            If CInt(l_arrTabValue.GetValue(5, i).ToString()) = 1 Then
                                ' Arguments: table name, event, writer, the pair
                                ' "0x01010101"/"0x01010102" in this order for this direction, and
                                ' the alias from column 4. The reverse direction passes the pair
                                ' swapped.
                                l_objDbOracle.TriggerHeader(l_arrTabValue.GetValue(1, i).ToString(), "INSERT", l_stwFile, "0x01010101", "0x01010102", l_arrTabValue.GetValue(4, i).ToString)
                                ' A NULL name also becomes an empty string here, so NULL and empty
                                ' both mean no instead-of-map.
                                If String.IsNullOrEmpty(l_arrTabValue.GetValue(8, i).ToString()) Then
                                    l_objDbOracle.TriggerBodyInsert(l_arrTabValue.GetValue(1, i).ToString(), l_rcsTable, l_stwFile, p_strSysSchema)
                                End If
                                l_objDbOracle.TriggerFooter(l_stwFile)
                            End If
                        End If

                        ' Rewinds the recordset, which the INSERT body may have moved. The
                        ' RecordCount test skips MoveFirst when there is no row to move to.
                        If l_rcsTable.RecordCount > 0 Then
                            Call l_rcsTable.MoveFirst()
                        End If

                        ' The UPDATE trigger depends on column 6 only, whether or not the table
                        ' has children.
                        If CInt(l_arrTabValue.GetValue(6, i).ToString()) = 1 Then
                            l_objDbOracle.TriggerHeader(l_arrTabValue.GetValue(1, i).ToString(), "UPDATE", l_stwFile, "0x01010101", "0x01010102", l_arrTabValue.GetValue(4, i).ToString)
                            l_objDbOracle.TriggerFooter(l_stwFile)
                        End If

                        'non prise en compte
                        If l_blnDeletable = True Then

                            If l_rcsTable.RecordCount > 0 Then
                                Call l_rcsTable.MoveFirst()
                            End If

                            If CInt(l_arrTabValue.GetValue(7, i).ToString()) = 1 Then
                                l_objDbOracle.TriggerHeader(l_arrTabValue.GetValue(1, i).ToString(), "DELETE", l_stwFile, "0x01010101", "0x01010102", l_arrTabValue.GetValue(4, i).ToString)
                                If String.IsNullOrEmpty(l_arrTabValue.GetValue(10, i).ToString()) Then
                                    l_objDbOracle.TriggerBodyDelete(l_arrTabValue.GetValue(1, i).ToString(), l_rcsTable, l_stwFile, p_strSysSchema)
                                End If
                                l_objDbOracle.TriggerFooter(l_stwFile)
                            End If

                        End If

                    Else

                        'intance probleme avec l'instead of map
                        If l_blnChildTab = False Then
                            ' On SQL Server a non-empty instead-of-map name replaces the generated
                            ' body. The body then comes from the XML node
                            ' /lsttrt/sqlserver/syncunitosys/trt whose n attribute equals that
                            ' name, with the holding passed along. Otherwise the body is built
                            ' from the mapping recordset. Example: column 8 "INS1" selects
                            ' trt[@n="INS1"].
                            If CInt(l_arrTabValue.GetValue(5, i).ToString()) = 1 Then
                                l_objDbTool.TriggerHeader(l_arrTabValue.GetValue(1, i).ToString(), "INSERT", l_stwFile, "0x01010101", "0x01010102", l_arrTabValue.GetValue(4, i).ToString)
                                If Not String.IsNullOrEmpty(l_arrTabValue.GetValue(8, i).ToString()) Then
                                    l_objDbTool.TriggerBodyInsert("/lsttrt/sqlserver/syncunitosys/trt[@n=""" & l_arrTabValue.GetValue(8, i).ToString() & """]", l_xnavparams, l_stwFile, p_strSysSchema, p_strHolding)
                                Else
                                    l_objDbTool.TriggerBodyInsert(l_arrTabValue.GetValue(1, i).ToString(), l_rcsTable, l_stwFile, p_strSysSchema)
                                End If
                                l_objDbTool.TriggerFooter(l_stwFile)
                            End If
                        End If

                        If l_rcsTable.RecordCount > 0 Then
                            Call l_rcsTable.MoveFirst()
                        End If

                        ' UPDATE follows the same choice using column 9.
                        If CInt(l_arrTabValue.GetValue(6, i).ToString()) = 1 Then
                            l_objDbTool.TriggerHeader(l_arrTabValue.GetValue(1, i).ToString(), "UPDATE", l_stwFile, "0x01010101", "0x01010102", l_arrTabValue.GetValue(4, i).ToString)
                            If Not String.IsNullOrEmpty(l_arrTabValue.GetValue(9, i).ToString()) Then
                                l_objDbTool.TriggerBodyUpdate("/lsttrt/sqlserver/syncunitosys/trt[@n=""" & l_arrTabValue.GetValue(9, i).ToString() & """]", l_xnavparams, l_stwFile, p_strSysSchema, p_strHolding)
                            Else
                                l_objDbTool.TriggerBodyUpdate(l_arrTabValue.GetValue(1, i).ToString(), l_rcsTable, l_stwFile, p_strSysSchema)
                            End If
                            l_objDbTool.TriggerFooter(l_stwFile)
                        End If

                        'non prise en compte
                        If l_blnDeletable = True Then

                            If l_rcsTable.RecordCount > 0 Then
                                Call l_rcsTable.MoveFirst()
                            End If

                            If CInt(l_arrTabValue.GetValue(7, i).ToString()) = 1 Then
                                l_objDbTool.TriggerHeader(l_arrTabValue.GetValue(1, i).ToString(), "DELETE", l_stwFile, "0x01010101", "0x01010102", l_arrTabValue.GetValue(4, i).ToString)
                                If Not String.IsNullOrEmpty(l_arrTabValue.GetValue(10, i).ToString()) Then
                                    l_objDbTool.TriggerBodyDelete("/lsttrt/sqlserver/syncunitosys/trt[@n=""" & l_arrTabValue.GetValue(10, i).ToString() & """]", l_xnavparams, l_stwFile, p_strSysSchema, p_strHolding)
                                Else
                                    l_objDbTool.TriggerBodyDelete(l_arrTabValue.GetValue(1, i).ToString(), l_rcsTable, l_stwFile, p_strSysSchema)
                                End If
                                l_objDbTool.TriggerFooter(l_stwFile)
                            End If

                        End If

                    End If

                    ' Closing here frees l_rcsTable for the next iteration. An exception before
                    ' this point leaves the recordset open for FreeDbContext.
                    l_rcsTable.Close()
                    l_rcsTable = Nothing

                Next

            End If

            ' Before the reverse direction, the SQL Server script switches to the database of
            ' p_strSysSchema, where triggers on UP_TCO_SYS_TAB tables are created.
            If Dsn_FiType <> 2 Then
                l_stwFile.WriteLine("USE " & p_strSysSchema.Substring(0, p_strSysSchema.IndexOf(".")))
                l_stwFile.WriteLine("GO")
            End If


            'gestion de la creation des trigger du sense unipay vers systeme
            l_strSqlCommand.Append( _
                    "SELECT " & _
                    "UP_TCO_SYS_TAB.IDSTAB," & _
                    "UP_TCO_SYS_TAB.NAME," & _
                    "UP_TCO_SYS_TAB.IDNAT," & _
                    "UP_TCO_SYS_TAB.CHILDOF," & _
                    "UP_TCO_SYS_TAB.ALIAS," & _
                    "UP_TCO_NAT.SYNCSYSTOUNI_INSERT," & _
                    "UP_TCO_NAT.SYNCSYSTOUNI_UPDATE," & _
                    "UP_TCO_NAT.SYNCSYSTOUNI_DELETE," & _
                    "SYNCSYSTOUNI_INSTEADOFMAP_INSERT," & _
                    "SYNCSYSTOUNI_INSTEADOFMAP_UPDATE," & _
                    "SYNCSYSTOUNI_INSTEADOFMAP_DELETE " & _
                    "FROM UP_TCO_SYS_TAB,UP_TCO_NAT " & _
                    "WHERE " & _
                    "UP_TCO_SYS_TAB.IDNAT = UP_TCO_NAT.IDNAT AND " & _
                    "UP_TCO_NAT.SYNCSYSTOUNI = 1 AND " & _
                    "UP_TCO_NAT.IDNAT IN (SELECT IDNAT FROM UP_TCO_NAT WHERE IDPARAM IN (SELECT IDPARAM FROM UP_TCO_PARAM WHERE NAME = '" & Replace(p_strProductName, "'", "''") & "')) " & _
                    "ORDER BY UP_TCO_SYS_TAB.IDSTAB ASC"
                )
            ' Mirror of the first query over UP_TCO_SYS_TAB and the SYNCSYSTOUNI switches. Columns
            ' 0 to 10 have the same meaning, so the loop below indexes them the same way.
            adoCommand.CommandText = l_strSqlCommand.ToString
            l_strSqlCommand.Remove(0, l_strSqlCommand.Length)
            l_rcsTable = adoCommand.Execute()
            If l_rcsTable.EOF = False Then

                l_arrTabValue = l_rcsTable.GetRows()
                l_rcsTable.Close()
                l_rcsTable = Nothing


                For i = 0 To l_arrTabValue.GetLength(1) - 1

                    l_blnDeletable = False
                    If l_arrTabValue.GetValue(3, i) Is System.DBNull.Value Then
                        l_blnDeletable = True
                    End If

                    l_blnChildTab = False
                    ' The parent check here runs against UP_TCO_SYS_TAB.CHILDOF.
                    l_strSqlCommand.Append("SELECT IDSTAB FROM UP_TCO_SYS_TAB WHERE CHILDOF =")
                    l_strSqlCommand.Append(l_arrTabValue.GetValue(0, i).ToString)

                    adoCommand.CommandText = l_strSqlCommand.ToString
                    l_strSqlCommand.Remove(0, l_strSqlCommand.Length)
                    l_rcsTable = adoCommand.Execute()

                    If l_rcsTable.EOF = False Then
                        l_blnChildTab = True
                    End If

                    l_rcsTable.Close()
                    l_rcsTable = Nothing

                    ' The mapping query with roles swapped: the sources are the UP_TCO_SYS_ELM
                    ' elements of this system table, and the targets are UP_TCO_UNI_ELM elements
                    ' with their UP_TCO_UNI_TAB data. The unmapped elements of those target tables
                    ' are added as before.
                    l_strSqlCommand.Append( _
                        " select " & _
                        "UP_TCO_UNI_TAB.NAME," & _
                        "UP_TCO_UNI_TAB.CHILDOF," & _
                        "UP_TCO_UNI_TAB.FORMULITE," & _
                        "UP_TCO_UNI_TAB.WINSERTED," & _
                        "ELMTAB.ELM_INSERTED_IDTAB," & _
                        "ELMTAB.ELM_INSERTED," & _
                        "ELMTAB.ELM_INSERTED_NAT," & _
                        "ELMTAB.ELM_INSERTED_LNG," & _
                        "ELMTAB.ELM_TO_INSERT," & _
                        "ELMTAB.ELM_TO_INSERT_LNG," & _
                        "ELMTAB.ELM_TO_INSERT_PK," & _
                        "ELMTAB.ELM_TO_INSERT_CANINSERT," & _
                        "ELMTAB.ELMRULES " & _
                        "from UP_TCO_UNI_TAB, (" & _
                        "select UP_TCO_SYS_ELM.IDSTAB AS ELM_INSERTED_IDTAB, " & _
                        "UP_TCO_SYS_ELM.LNG AS ELM_INSERTED_LNG," & _
                        "UP_TCO_SYS_ELM.NATURE AS ELM_INSERTED_NAT," & _
                        "UP_TCO_SYS_ELM.NAME AS ELM_INSERTED, " & _
                        "UP_TCO_UNI_ELM.NAME AS ELM_TO_INSERT," & _
                        "UP_TCO_UNI_ELM.LNG AS ELM_TO_INSERT_LNG," & _
                        "UP_TCO_UNI_ELM.USETOPK AS ELM_TO_INSERT_PK," & _
                        "UP_TCO_UNI_ELM.CANINSERT AS ELM_TO_INSERT_CANINSERT, " & _
                        "UP_TCO_UNI_ELM.FORMULE AS ELMRULES, " & _
                        "UP_TCO_UNI_ELM.IDUTAB " & _
                        " from UP_TCO_SYS_ELM,UP_TCO_MAP,UP_TCO_UNI_ELM" & _
                        " where UP_TCO_SYS_ELM.IDSTAB = "
                    )
                    l_strSqlCommand.Append(l_arrTabValue.GetValue(0, i).ToString)
                    l_strSqlCommand.Append(" AND UP_TCO_SYS_ELM.IDSELM =UP_TCO_MAP.IDSELM AND UP_TCO_UNI_ELM.IDUELM = UP_TCO_MAP.IDUELM) ELMTAB " & _
                        "where ELMTAB.IDUTAB = UP_TCO_UNI_TAB.IDUTAB "
                    )

                    l_strSqlCommand.Append(" UNION ")

                    l_strSqlCommand.Append( _
                        " select " & _
                        "UP_TCO_UNI_TAB.NAME," & _
                        "UP_TCO_UNI_TAB.CHILDOF," & _
                        "UP_TCO_UNI_TAB.FORMULITE," & _
                        "UP_TCO_UNI_TAB.WINSERTED," & _
                        "NULL," & _
                        "NULL," & _
                        "NULL," & _
                        "NULL," & _
                        "UP_TCO_UNI_ELM.NAME AS ELM_TO_INSERT," & _
                        "UP_TCO_UNI_ELM.LNG AS ELM_TO_INSERT_LNG," & _
                        "UP_TCO_UNI_ELM.USETOPK AS ELM_TO_INSERT_PK," & _
                        "UP_TCO_UNI_ELM.CANINSERT AS ELM_TO_INSERT_CANINSERT," & _
                        "UP_TCO_UNI_ELM.FORMULE AS ELMRULES" & _
                        " from UP_TCO_UNI_ELM,UP_TCO_UNI_TAB" & _
                        " WHERE UP_TCO_UNI_TAB.IDUTAB = UP_TCO_UNI_ELM.IDUTAB AND UP_TCO_UNI_TAB.IDUTAB IN (select UP_TCO_UNI_ELM.IDUTAB from UP_TCO_SYS_ELM,UP_TCO_MAP,UP_TCO_UNI_ELM" & _
                        " where UP_TCO_SYS_ELM.IDSTAB = "
                    )
                    l_strSqlCommand.Append(l_arrTabValue.GetValue(0, i).ToString)
                    l_strSqlCommand.Append(" AND UP_TCO_SYS_ELM.IDSELM =UP_TCO_MAP.IDSELM AND UP_TCO_UNI_ELM.IDUELM = UP_TCO_MAP.IDUELM GROUP BY UP_TCO_UNI_ELM.IDUTAB) AND UP_TCO_UNI_ELM.IDUELM NOT IN (")
                    l_strSqlCommand.Append("select UP_TCO_UNI_ELM.IDUELM from UP_TCO_SYS_ELM,UP_TCO_MAP,UP_TCO_UNI_ELM" & _
                        " where UP_TCO_SYS_ELM.IDSTAB = "
                    )
                    l_strSqlCommand.Append(l_arrTabValue.GetValue(0, i).ToString)
                    l_strSqlCommand.Append(" AND UP_TCO_SYS_ELM.IDSELM =UP_TCO_MAP.IDSELM AND UP_TCO_UNI_ELM.IDUELM = UP_TCO_MAP.IDUELM) ")
                    l_strSqlCommand.Append(" order by UP_TCO_UNI_TAB.CHILDOF ASC, UP_TCO_UNI_TAB.NAME ASC ")

                    adoCommand.CommandText = l_strSqlCommand.ToString
                    l_strSqlCommand.Remove(0, l_strSqlCommand.Length)
                    l_rcsTable = adoCommand.Execute()

                    ' Same event logic as the first direction, with three differences: the header
                    ' pair is swapped to "0x01010102"/"0x01010101", p_strUniSchema is the target
                    ' schema, and XML nodes are read under /lsttrt/sqlserver/syncsystouni.
                    If Dsn_FiType = 2 Then

                        'intance probleme avec l'instead of map
                        If l_blnChildTab = False Then
                            If CInt(l_arrTabValue.GetValue(5, i).ToString()) = 1 Then
                                l_objDbOracle.TriggerHeader(l_arrTabValue.GetValue(1, i).ToString(), "INSERT", l_stwFile, "0x01010102", "0x01010101", l_arrTabValue.GetValue(4, i).ToString)
                                If String.IsNullOrEmpty(l_arrTabValue.GetValue(8, i).ToString()) Then
                                    l_objDbOracle.TriggerBodyInsert(l_arrTabValue.GetValue(1, i).ToString(), l_rcsTable, l_stwFile, p_strUniSchema)
                                End If
                                l_objDbOracle.TriggerFooter(l_stwFile)
                            End If
                        End If

                        If l_rcsTable.RecordCount > 0 Then
                            Call l_rcsTable.MoveFirst()
                        End If

                        If CInt(l_arrTabValue.GetValue(6, i).ToString()) = 1 Then
                            l_objDbOracle.TriggerHeader(l_arrTabValue.GetValue(1, i).ToString(), "UPDATE", l_stwFile, "0x01010102", "0x01010101", l_arrTabValue.GetValue(4, i).ToString)
                            l_objDbOracle.TriggerFooter(l_stwFile)
                        End If

                        'non prise en compte
                        If l_blnDeletable = True Then

                            If l_rcsTable.RecordCount > 0 Then
                                Call l_rcsTable.MoveFirst()
                            End If

                            If CInt(l_arrTabValue.GetValue(7, i).ToString()) = 1 Then
                                l_objDbOracle.TriggerHeader(l_arrTabValue.GetValue(1, i).ToString(), "DELETE", l_stwFile, "0x01010102", "0x01010101", l_arrTabValue.GetValue(4, i).ToString)
                                If String.IsNullOrEmpty(l_arrTabValue.GetValue(10, i).ToString()) Then
                                    l_objDbOracle.TriggerBodyDelete(l_arrTabValue.GetValue(1, i).ToString(), l_rcsTable, l_stwFile, p_strUniSchema)
                                End If
                                l_objDbOracle.TriggerFooter(l_stwFile)
                            End If

                        End If

                    Else

                        'intance probleme avec l'instead of map
                        If l_blnChildTab = False Then
                            If CInt(l_arrTabValue.GetValue(5, i).ToString()) = 1 Then
                                l_objDbTool.TriggerHeader(l_arrTabValue.GetValue(1, i).ToString(), "INSERT", l_stwFile, "0x01010102", "0x01010101", l_arrTabValue.GetValue(4, i).ToString)
                                If Not String.IsNullOrEmpty(l_arrTabValue.GetValue(8, i).ToString()) Then
                                    l_objDbTool.TriggerBodyInsert("/lsttrt/sqlserver/syncsystouni/trt[@n=""" & l_arrTabValue.GetValue(8, i).ToString() & """]", l_xnavparams, l_stwFile, p_strUniSchema, p_strHolding)
                                Else
                                    l_objDbTool.TriggerBodyInsert(l_arrTabValue.GetValue(1, i).ToString(), l_rcsTable, l_stwFile, p_strUniSchema)
                                End If
                                l_objDbTool.TriggerFooter(l_stwFile)
                            End If
                        End If

                        If l_rcsTable.RecordCount > 0 Then
                            Call l_rcsTable.MoveFirst()
                        End If

                        If CInt(l_arrTabValue.GetValue(6, i).ToString()) = 1 Then
                            l_objDbTool.TriggerHeader(l_arrTabValue.GetValue(1, i).ToString(), "UPDATE", l_stwFile, "0x01010102", "0x01010101", l_arrTabValue.GetValue(4, i).ToString)
                            If Not String.IsNullOrEmpty(l_arrTabValue.GetValue(9, i).ToString()) Then
                                l_objDbTool.TriggerBodyUpdate("/lsttrt/sqlserver/syncsystouni/trt[@n=""" & l_arrTabValue.GetValue(9, i).ToString() & """]", l_xnavparams, l_stwFile, p_strUniSchema, p_strHolding)
                            Else
                                l_objDbTool.TriggerBodyUpdate(l_arrTabValue.GetValue(1, i).ToString(), l_rcsTable, l_stwFile, p_strUniSchema)
                            End If
                            l_objDbTool.TriggerFooter(l_stwFile)
                        End If

                        'non prise en compte
                        If l_blnDeletable = True Then

                            If l_rcsTable.RecordCount > 0 Then
                                Call l_rcsTable.MoveFirst()
                            End If

                            If CInt(l_arrTabValue.GetValue(7, i).ToString()) = 1 Then
                                l_objDbTool.TriggerHeader(l_arrTabValue.GetValue(1, i).ToString(), "DELETE", l_stwFile, "0x01010102", "0x01010101", l_arrTabValue.GetValue(4, i).ToString)
                                If Not String.IsNullOrEmpty(l_arrTabValue.GetValue(10, i).ToString()) Then
                                    l_objDbTool.TriggerBodyDelete("/lsttrt/sqlserver/syncsystouni/trt[@n=""" & l_arrTabValue.GetValue(10, i).ToString() & """]", l_xnavparams, l_stwFile, p_strUniSchema, p_strHolding)
                                Else
                                    l_objDbTool.TriggerBodyDelete(l_arrTabValue.GetValue(1, i).ToString(), l_rcsTable, l_stwFile, p_strUniSchema)
                                End If
                                l_objDbTool.TriggerFooter(l_stwFile)
                            End If

                        End If

                    End If

                    l_rcsTable.Close()
                    l_rcsTable = Nothing

                Next

            End If

            ' Closing the writer flushes buffered text to the file, which must happen before the
            ' file is reopened for reading.
            l_stwFile.Close()
            l_stwFile.Dispose()
            l_stwFile = Nothing

            l_fsFile.Close()
            l_fsFile.Dispose()
            l_fsFile = Nothing

            'Ouverture du fichier en lecture
            If IO.File.Exists(l_strTempFileName) Then

                l_fsFile = IO.File.Open(l_strTempFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
                l_sttFile = New IO.StreamReader(l_fsFile)

                'Lire le fichier puis le parcourir
                Do While l_sttFile.Peek() >= 0

                    ' ADO can't run GO separators, so the lines are grouped into batches here.
                    ' Trailing blanks are trimmed and case is ignored, so "go  " counts as a
                    ' separator, but a line with leading spaces stays SQL text.
                    l_strLine = l_sttFile.ReadLine().TrimEnd
                    ' A batch is sent only when a GO line is reached, so text after the last GO
                    ' line is never run. Example: "USE UNIDB", "GO", three trigger lines, then
                    ' "GO" give two Execute calls, the second with the three lines joined by line
                    ' breaks.
                    If String.Compare(l_strLine, "GO", True) = 0 Then
                        adoCommand.CommandText = l_strSqlCommand.ToString
                        l_strSqlCommand.Remove(0, l_strSqlCommand.Length)
                        ' adExecuteNoRecords tells ADO not to build a recordset. A USE batch
                        ' changes the connection's current database for every later batch.
                        adoCommand.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)
                    Else
                        l_strSqlCommand.Append(l_strLine)
                        l_strSqlCommand.Append(Environment.NewLine)
                    End If

                Loop

                l_sttFile.Close()
                l_sttFile.Dispose()
                l_sttFile = Nothing

                l_fsFile.Close()
                l_fsFile.Dispose()
                l_fsFile = Nothing

                ' The temp file is deleted only after every batch has run; an exception leaves it
                ' in the temp folder.
                IO.File.Delete(l_strTempFileName)

            End If

            adoCommand = Nothing

            adoConnection.Close()
            adoConnection = Nothing

            ' Leaving through Exit Sub still runs the Finally block, which then finds the streams
            ' already released.
            Exit Sub

        Catch ex As Exception

			' quelque soit le type d'erreur, on commence par effectuer un rollback
            Call FreeDbContext(l_rcsTable, adoCommand, adoConnection, El_transaction)

            ' The stack trace is added inside "<!--" and "-->" only while the shared
            ' WriteStackTrace flag is False. Setting the flag means later errors report just the
            ' message, all tagged [12016].
            If WriteStackTrace = False Then
                WriteStackTrace = True
                RaiseComException("[12016]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[12016]" & ex.Message)
            End If

        Finally

            l_strSqlCommand = Nothing
            l_strLine = Nothing
            l_strTempFileName = Nothing
            ' On the error path the writer, reader or FileStream may still be open. Disposing them
            ' releases the temp file, which was opened with FileShare.None.
            If Not l_stwFile Is Nothing Then
                l_stwFile.Dispose()
                l_stwFile = Nothing
            End If
            If Not l_sttFile Is Nothing Then
                l_sttFile.Dispose()
                l_sttFile = Nothing
            End If
            If Not l_fsFile Is Nothing Then
                l_fsFile.Dispose()
                l_fsFile = Nothing
            End If


        End Try

	End Sub

End Class
