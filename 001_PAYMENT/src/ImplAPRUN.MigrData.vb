Imports System.Text
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Data
Imports ADODB
Imports Sage.Eb.Sync.Data

Imports COMMONPAY.CheckAccessLib
Imports COMMONPAY.StringHelper
Imports COMMONPAY.PayModelMgr
Imports COMMONPAY.Logger

Imports TRANSCODAGELib
Imports SERVEROBRLib

Partial Public Class ImplAPRUN
    Inherits BASE

#Region "Constructeur(s)/Destructeur"

#End Region

#Region "Propriète(s) private(s)"
#End Region

#Region "Méthode(s) private(s)"
#End Region

#Region "Méthode(s) public(s)"

    'IMPORTANT : CETTE METHODE EST RESERVEE POUR USAGE INTERNE : NE PAS DEVOILER
    Public Sub ImplRunMigrData(ByVal p_strProductName As String, ByVal p_strSysSchema As String, ByVal p_strSysGrantUser As String, ByVal p_strUniSchema As String, ByVal p_strUniGrantUser As String, ByVal p_strHolding As String, ByVal p_strFilePath As String)
        ' A single connection and command are shared by every step in this method. That includes
        ' the model script, the data script, the model update, the catalogue queries and the
        ' replay of the generated script.
        Dim oConnection As New ADODB.Connection
        Dim oCmd As New ADODB.Command
        ' iTraceID holds the value returned by BeginTrans while a transaction is open and is reset
        ' to 0 after each commit. The catch passes it to FreeDbContext together with the open
        ' recordset, command and connection.
        Dim iTraceID As Integer = 0
        Dim sbSQLQuery As New StringBuilder("", 512)
        Dim rs As Recordset = Nothing
        Dim strLine As String = ""
        Dim strTempFileName As String = ""
        Dim FileStream As System.IO.FileStream = Nothing
        Dim StreamReader As System.IO.StreamReader = Nothing
        Dim StreamWriter As System.IO.StreamWriter = Nothing

        ' Only one of oSqlServer and oOracle is created, depending on Dsn_FiType. Each branch
        ' below uses only the object created for its database type.
        Dim oSqlServer As SqlServer = Nothing
        Dim arrData As Array
        Dim iLoop As Integer
        Dim oOracle As Oracle = Nothing
        Dim bAlreadyInstalled As Boolean = False

        ' The navigator is read only by the SQL Server branches, and only for natures that name a
        ' specific insteadofmap treatment.
        Dim oXPathNav As XPathNavigator = Nothing

        Try

            Call InitCommand(oCmd, True)

            oConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            oConnection.Open(Me.Dsn_Fi)
            Call InitConnection(oConnection)

            oCmd.ActiveConnection = oConnection

            ' The mapping file name is built from the folder path and the product name. For
            ' example, folder "D:\setup\" and product "PAY" give "D:\setup\insteadofmap[PAY].xml",
            ' so p_strFilePath has to end with a separator.
            Dim oXPathDoc As New XPathDocument(p_strFilePath & "insteadofmap[" & p_strProductName & "].xml")
            oXPathNav = oXPathDoc.CreateNavigator()

            ' The model script runs before any transaction is opened, so its statements are not
            ' part of the two transactions that follow.
            Call m_InitUnipayModel(oCmd, p_strSysSchema, p_strUniSchema, p_strHolding, p_strFilePath)

            'Part I - Initialisation the unipay's data from the unipaydata.sql file
            iTraceID = oConnection.BeginTrans
            ' The data script runs in its own transaction, which is committed before the model
            ' update starts. The update therefore runs against data that is already committed.
            Call m_InitUnipayData(p_strProductName, oCmd, p_strSysSchema, p_strUniSchema, p_strHolding, p_strFilePath)
            oConnection.CommitTrans()
            iTraceID = 0

            iTraceID = oConnection.BeginTrans
            ' The model update gets a second transaction. It is opened only after the data commit,
            ' so a failure here leaves the loaded data in place.
            Call m_UpdateUnipayModel(oCmd, p_strSysSchema, p_strUniSchema)
            oConnection.CommitTrans()
            iTraceID = 0

            'Part II - In Unipay - Construct table's name for migrate data
            'Cree un fichier temporaire

            strTempFileName = Get_TempFileName(Path.GetTempPath(), "migrdata", "sql")

            ' FileMode.Open requires the temporary file to exist already. FileShare.None keeps the
            ' file exclusive while the generated script is written.
            FileStream = New System.IO.FileStream(strTempFileName, FileMode.Open, FileAccess.Write, FileShare.None)
            'une fois ouvert on ecrit dedans
            StreamWriter = New System.IO.StreamWriter(FileStream)

            If Me.Dsn_FiType = DATABASE_TYPE.ORACLE Then
                oOracle = New Oracle()
            Else
                oSqlServer = New SqlServer()
            End If

            If Me.Dsn_FiType <> DATABASE_TYPE.ORACLE Then
                ' The database name is the part of the schema before the first dot, so "SYSDB.dbo"
                ' gives "USE SYSDB". A schema without a dot makes IndexOf return -1, and Substring
                ' then throws.
                StreamWriter.WriteLine("USE " & p_strSysSchema.Substring(0, p_strSysSchema.IndexOf(".")))
                StreamWriter.WriteLine("GO")
            End If

            'La branche du systèmes</>
            sbSQLQuery.Append("SELECT UP_TCO_SYS_TAB.IDSTAB,UP_TCO_SYS_TAB.NAME,UP_TCO_SYS_TAB.IDNAT,UP_TCO_SYS_TAB.CHILDOF,UP_TCO_SYS_TAB.ALIAS,UP_TCO_NAT.MIGRSYSTOUNI_INSTEADOFMAP FROM UP_TCO_SYS_TAB, UP_TCO_NAT WHERE UP_TCO_SYS_TAB.IDNAT = UP_TCO_NAT.IDNAT AND UP_TCO_NAT.MIGRSYSTOUNI = 1 ORDER BY UP_TCO_NAT.MIGRSYSTOUNIORDER ASC")
            ' This selects system tables whose nature has MIGRSYSTOUNI = 1, in the nature's
            ' migration order. The columns are read by index below: 0 IDSTAB, 1 NAME, 2 IDNAT, 3
            ' CHILDOF, 4 ALIAS and 5 the insteadofmap treatment name.
            oCmd.CommandText = sbSQLQuery.ToString
            ' The builder is cleared right after each CommandText assignment so that the next
            ' query starts empty. Every query in this method follows the same pattern.
            sbSQLQuery.Remove(0, sbSQLQuery.Length)

            rs = oCmd.Execute()

            If rs.EOF = False Then

                ' GetRows returns a (column, row) array, so GetLength(1) is the row count. The
                ' recordset is closed here so that rs can be reused for the per-table queries
                ' inside the loop.
                arrData = rs.GetRows()
                rs.Close()
                rs = Nothing
                For iLoop = 0 To arrData.GetLength(1) - 1

                    bAlreadyInstalled = False

                    ' A table with at least one row whose CHILDOF points to its id is flagged, and
                    ' no procedure is generated for it.
                    sbSQLQuery.Append("SELECT IDSTAB FROM UP_TCO_SYS_TAB WHERE CHILDOF =")
                    sbSQLQuery.Append(arrData.GetValue(0, iLoop).ToString)
                    oCmd.CommandText = sbSQLQuery.ToString
                    sbSQLQuery.Remove(0, sbSQLQuery.Length)
                    rs = oCmd.Execute()
                    If rs.EOF = False Then
                        bAlreadyInstalled = True
                    End If
                    rs.Close()
                    rs = Nothing

                    ' This builds the column map for the current system table. The first half of
                    ' the UNION pairs each mapped system element with its unified target element.
                    ' The second half adds the unmapped elements of the same target tables, with
                    ' NULL in the four source columns. The rows are ordered by CHILDOF, then by
                    ' NAME.
                    sbSQLQuery.Append(" select UP_TCO_UNI_TAB.NAME,UP_TCO_UNI_TAB.CHILDOF,UP_TCO_UNI_TAB.FORMULITE,UP_TCO_UNI_TAB.WINSERTED,ELMTAB.ELM_INSERTED_IDTAB,ELMTAB.ELM_INSERTED,ELMTAB.ELM_INSERTED_NAT,ELMTAB.ELM_INSERTED_LNG,ELMTAB.ELM_TO_INSERT,ELMTAB.ELM_TO_INSERT_LNG,ELMTAB.ELM_TO_INSERT_PK,ELMTAB.ELM_TO_INSERT_CANINSERT,ELMTAB.ELMRULES from UP_TCO_UNI_TAB, (select UP_TCO_SYS_ELM.IDSTAB AS ELM_INSERTED_IDTAB, UP_TCO_SYS_ELM.LNG AS ELM_INSERTED_LNG,UP_TCO_SYS_ELM.NATURE AS ELM_INSERTED_NAT,UP_TCO_SYS_ELM.NAME AS ELM_INSERTED, UP_TCO_UNI_ELM.NAME AS ELM_TO_INSERT,UP_TCO_UNI_ELM.LNG AS ELM_TO_INSERT_LNG,UP_TCO_UNI_ELM.USETOPK AS ELM_TO_INSERT_PK,UP_TCO_UNI_ELM.CANINSERT AS ELM_TO_INSERT_CANINSERT, UP_TCO_UNI_ELM.FORMULE AS ELMRULES, UP_TCO_UNI_ELM.IDUTAB  from UP_TCO_SYS_ELM,UP_TCO_MAP,UP_TCO_UNI_ELM where UP_TCO_SYS_ELM.IDSTAB = ")
                    sbSQLQuery.Append(arrData.GetValue(0, iLoop).ToString)
                    sbSQLQuery.Append(" AND UP_TCO_SYS_ELM.IDSELM =UP_TCO_MAP.IDSELM AND UP_TCO_UNI_ELM.IDUELM = UP_TCO_MAP.IDUELM) ELMTAB where ELMTAB.IDUTAB = UP_TCO_UNI_TAB.IDUTAB ")
                    sbSQLQuery.Append(" UNION ")
                    sbSQLQuery.Append(" select UP_TCO_UNI_TAB.NAME,UP_TCO_UNI_TAB.CHILDOF,UP_TCO_UNI_TAB.FORMULITE,UP_TCO_UNI_TAB.WINSERTED,NULL,NULL,NULL,NULL,UP_TCO_UNI_ELM.NAME AS ELM_TO_INSERT,UP_TCO_UNI_ELM.LNG AS ELM_TO_INSERT_LNG,UP_TCO_UNI_ELM.USETOPK AS ELM_TO_INSERT_PK,UP_TCO_UNI_ELM.CANINSERT AS ELM_TO_INSERT_CANINSERT,UP_TCO_UNI_ELM.FORMULE AS ELMRULES from UP_TCO_UNI_ELM,UP_TCO_UNI_TAB WHERE UP_TCO_UNI_TAB.IDUTAB = UP_TCO_UNI_ELM.IDUTAB AND UP_TCO_UNI_TAB.IDUTAB IN (select UP_TCO_UNI_ELM.IDUTAB from UP_TCO_SYS_ELM,UP_TCO_MAP,UP_TCO_UNI_ELM where UP_TCO_SYS_ELM.IDSTAB = ")
                    sbSQLQuery.Append(arrData.GetValue(0, iLoop).ToString)
                    sbSQLQuery.Append(" AND UP_TCO_SYS_ELM.IDSELM =UP_TCO_MAP.IDSELM AND UP_TCO_UNI_ELM.IDUELM = UP_TCO_MAP.IDUELM GROUP BY UP_TCO_UNI_ELM.IDUTAB) AND UP_TCO_UNI_ELM.IDUELM NOT IN (select UP_TCO_UNI_ELM.IDUELM from UP_TCO_SYS_ELM,UP_TCO_MAP,UP_TCO_UNI_ELM where UP_TCO_SYS_ELM.IDSTAB = ")
                    sbSQLQuery.Append(arrData.GetValue(0, iLoop).ToString)
                    sbSQLQuery.Append(" AND UP_TCO_SYS_ELM.IDSELM =UP_TCO_MAP.IDSELM AND UP_TCO_UNI_ELM.IDUELM = UP_TCO_MAP.IDUELM) ")
                    sbSQLQuery.Append(" order by UP_TCO_UNI_TAB.CHILDOF ASC, UP_TCO_UNI_TAB.NAME ASC ")
                    oCmd.CommandText = sbSQLQuery.ToString
                    sbSQLQuery.Remove(0, sbSQLQuery.Length)
                    ' This query runs even for a flagged table, whose procedure is skipped. The
                    ' recordset is closed at the end of the iteration in every case.
                    rs = oCmd.Execute()

                    If Me.Dsn_FiType = DATABASE_TYPE.ORACLE Then

                        'Début pour ajouter la ligne
                        If bAlreadyInstalled = False Then
                            ' The Oracle branch always builds the body from the column map. In
                            ' this direction it passes p_strUniSchema for both schema arguments
                            ' and grants to p_strSysGrantUser.
                            oOracle.ProcHeader(arrData.GetValue(1, iLoop).ToString, "INSERT", StreamWriter, "0x01010102", arrData.GetValue(4, iLoop).ToString)
                            oOracle.ProcBodyMigr(arrData.GetValue(1, iLoop).ToString, rs, StreamWriter, p_strUniSchema, p_strUniSchema)
                            oOracle.ProcFooter(StreamWriter, arrData.GetValue(4, iLoop).ToString, p_strSysGrantUser)
                        End If
                        'Fin pour ajouter une ligne

                    Else

                        'Début pour ajouter la ligne
                        If bAlreadyInstalled = False Then
                            ' Header, body and footer are written in sequence to the same writer,
                            ' so each generated procedure is one contiguous block of the script.
                            ' The name comes from column 1 and the alias from column 4.
                            oSqlServer.ProcHeader(arrData.GetValue(1, iLoop).ToString, "INSERT", StreamWriter, "0x01010102", arrData.GetValue(4, iLoop).ToString)
                            ' Si mappage spécifique TRT (INSTEADOFMAP)
                            If Not String.IsNullOrEmpty(arrData.GetValue(5, iLoop).ToString) Then
                                ' The treatment name selects one trt node. For example, "X"
                                ' selects /lsttrt/sqlserver/migrsystouni/trt[@n="X"]. A NULL
                                ' column comes back as DBNull, whose ToString is empty, so such
                                ' rows use the column map instead.
                                oSqlServer.ProcBodyMigr("/lsttrt/sqlserver/migrsystouni/trt[@n=""" & arrData.GetValue(5, iLoop).ToString & """]", oXPathNav, StreamWriter, p_strUniSchema, p_strHolding)
                            Else
                                oSqlServer.ProcBodyMigr(arrData.GetValue(1, iLoop).ToString, rs, StreamWriter, p_strUniSchema, p_strUniSchema)
                            End If
                            oSqlServer.ProcFooter(StreamWriter, arrData.GetValue(4, iLoop).ToString, p_strSysGrantUser)
                        End If
                        'Fin pour ajouter une ligne

                    End If
                    ' The per-table recordset is closed in both branches, including when the
                    ' procedure was skipped.
                    rs.Close()
                    rs = Nothing
                Next iLoop
            End If

            If Me.Dsn_FiType <> DATABASE_TYPE.ORACLE Then
                ' Before the reverse pass the script switches to the unified database, named by
                ' the part of p_strUniSchema before its first dot.
                StreamWriter.WriteLine("USE " & p_strUniSchema.Substring(0, p_strUniSchema.IndexOf(".")))
                StreamWriter.WriteLine("GO")
            End If

            ' This is the reverse pass: unified tables whose nature has MIGRUNITOSYS = 1, in that
            ' nature's order. The column layout matches the first query, so index 0 is the id, 1
            ' the name, 4 the alias and 5 the treatment name.
            sbSQLQuery.Append("SELECT UP_TCO_UNI_TAB.IDUTAB,UP_TCO_UNI_TAB.NAME,UP_TCO_UNI_TAB.IDNAT,UP_TCO_UNI_TAB.CHILDOF,UP_TCO_UNI_TAB.ALIAS,UP_TCO_NAT.MIGRUNITOSYS_INSTEADOFMAP FROM UP_TCO_UNI_TAB,UP_TCO_NAT WHERE UP_TCO_UNI_TAB.IDNAT = UP_TCO_NAT.IDNAT AND UP_TCO_NAT.MIGRUNITOSYS = 1 ORDER BY UP_TCO_NAT.MIGRUNITOSYSORDER ASC")
            oCmd.CommandText = sbSQLQuery.ToString
            sbSQLQuery.Remove(0, sbSQLQuery.Length)

            rs = oCmd.Execute()
            If rs.EOF = False Then
                arrData = rs.GetRows()
                rs.Close()
                rs = Nothing
                For iLoop = 0 To arrData.GetLength(1) - 1

                    bAlreadyInstalled = False

                    ' This is the same child-table check, made against UP_TCO_UNI_TAB.
                    sbSQLQuery.Append("SELECT IDUTAB FROM UP_TCO_UNI_TAB WHERE CHILDOF =")
                    sbSQLQuery.Append(arrData.GetValue(0, iLoop).ToString)
                    oCmd.CommandText = sbSQLQuery.ToString
                    sbSQLQuery.Remove(0, sbSQLQuery.Length)
                    rs = oCmd.Execute()
                    If rs.EOF = False Then
                        bAlreadyInstalled = True
                    End If
                    rs.Close()
                    rs = Nothing

                    ' This mirrors the first column-map query with the system and unified sides
                    ' swapped. Unified elements are the sources and system elements are the
                    ' targets.
                    sbSQLQuery.Append(" SELECT UP_TCO_SYS_TAB.NAME,UP_TCO_SYS_TAB.CHILDOF,UP_TCO_SYS_TAB.FORMULITE,UP_TCO_SYS_TAB.WINSERTED,ELMTAB.ELM_INSERTED_IDTAB,ELMTAB.ELM_INSERTED,ELMTAB.ELM_INSERTED_NAT,ELMTAB.ELM_INSERTED_LNG,ELMTAB.ELM_TO_INSERT,ELMTAB.ELM_TO_INSERT_LNG,ELMTAB.ELM_TO_INSERT_PK,ELMTAB.ELM_TO_INSERT_CANINSERT,ELMTAB.ELMRULES from UP_TCO_SYS_TAB, (select UP_TCO_UNI_ELM.IDUTAB AS ELM_INSERTED_IDTAB, UP_TCO_UNI_ELM.LNG AS ELM_INSERTED_LNG,UP_TCO_UNI_ELM.NATURE AS ELM_INSERTED_NAT,UP_TCO_UNI_ELM.NAME AS ELM_INSERTED, UP_TCO_SYS_ELM.NAME AS ELM_TO_INSERT,UP_TCO_SYS_ELM.LNG AS ELM_TO_INSERT_LNG,UP_TCO_SYS_ELM.USETOPK AS ELM_TO_INSERT_PK,UP_TCO_SYS_ELM.CANINSERT AS ELM_TO_INSERT_CANINSERT, UP_TCO_SYS_ELM.FORMULE AS ELMRULES, UP_TCO_SYS_ELM.IDSTAB  from UP_TCO_UNI_ELM,UP_TCO_MAP,UP_TCO_SYS_ELM where UP_TCO_UNI_ELM.IDUTAB = ")
                    sbSQLQuery.Append(arrData.GetValue(0, iLoop).ToString)
                    sbSQLQuery.Append(" AND UP_TCO_UNI_ELM.IDUELM =UP_TCO_MAP.IDUELM AND UP_TCO_SYS_ELM.IDSELM = UP_TCO_MAP.IDSELM) ELMTAB where ELMTAB.IDSTAB = UP_TCO_SYS_TAB.IDSTAB ")
                    sbSQLQuery.Append(" UNION ")
                    sbSQLQuery.Append(" SELECT UP_TCO_SYS_TAB.NAME,UP_TCO_SYS_TAB.CHILDOF,UP_TCO_SYS_TAB.FORMULITE,UP_TCO_SYS_TAB.WINSERTED,NULL,NULL,NULL,NULL,UP_TCO_SYS_ELM.NAME AS ELM_TO_INSERT,UP_TCO_SYS_ELM.LNG AS ELM_TO_INSERT_LNG,UP_TCO_SYS_ELM.USETOPK AS ELM_TO_INSERT_PK,UP_TCO_SYS_ELM.CANINSERT AS ELM_TO_INSERT_CANINSERT,UP_TCO_SYS_ELM.FORMULE AS ELMRULES from UP_TCO_SYS_ELM,UP_TCO_SYS_TAB WHERE UP_TCO_SYS_TAB.IDSTAB = UP_TCO_SYS_ELM.IDSTAB AND UP_TCO_SYS_TAB.IDSTAB IN (select UP_TCO_SYS_ELM.IDSTAB from UP_TCO_UNI_ELM,UP_TCO_MAP,UP_TCO_SYS_ELM where UP_TCO_UNI_ELM.IDUTAB = ")
                    sbSQLQuery.Append(arrData.GetValue(0, iLoop).ToString)
                    sbSQLQuery.Append(" AND UP_TCO_UNI_ELM.IDUELM =UP_TCO_MAP.IDUELM AND UP_TCO_SYS_ELM.IDSELM = UP_TCO_MAP.IDSELM GROUP BY UP_TCO_SYS_ELM.IDSTAB) AND UP_TCO_SYS_ELM.IDSELM NOT IN (select UP_TCO_SYS_ELM.IDSELM from UP_TCO_UNI_ELM,UP_TCO_MAP,UP_TCO_SYS_ELM where UP_TCO_UNI_ELM.IDUTAB = ")
                    sbSQLQuery.Append(arrData.GetValue(0, iLoop).ToString)
                    sbSQLQuery.Append(" AND UP_TCO_UNI_ELM.IDUELM =UP_TCO_MAP.IDUELM AND UP_TCO_SYS_ELM.IDSELM = UP_TCO_MAP.IDSELM) ")
                    sbSQLQuery.Append(" order by UP_TCO_SYS_TAB.CHILDOF ASC, UP_TCO_SYS_TAB.NAME ASC ")
                    oCmd.CommandText = sbSQLQuery.ToString
                    sbSQLQuery.Remove(0, sbSQLQuery.Length)
                    rs = oCmd.Execute()

                    If Me.Dsn_FiType = DATABASE_TYPE.ORACLE Then

                        'Début pour ajouter la ligne
                        If bAlreadyInstalled = False Then
                            ' In this direction the target schema is p_strSysSchema and the grant
                            ' goes to p_strUniGrantUser. The fourth header argument also differs
                            ' from the first pass.
                            oOracle.ProcHeader(arrData.GetValue(1, iLoop).ToString, "INSERT", StreamWriter, "0x01010101", arrData.GetValue(4, iLoop).ToString)
                            oOracle.ProcBodyMigr(arrData.GetValue(1, iLoop).ToString, rs, StreamWriter, p_strSysSchema, p_strUniSchema)
                            oOracle.ProcFooter(StreamWriter, arrData.GetValue(4, iLoop).ToString, p_strUniGrantUser)
                        End If
                        'Fin pour ajouter une ligne

                    Else

                        'Début pour ajouter la ligne
                        If bAlreadyInstalled = False Then
                            oSqlServer.ProcHeader(arrData.GetValue(1, iLoop).ToString, "INSERT", StreamWriter, "0x01010101", arrData.GetValue(4, iLoop).ToString)
                            ' Si mappage spécifique TRT (INSTEADOFMAP)
                            If Not String.IsNullOrEmpty(arrData.GetValue(5, iLoop).ToString) Then
                                ' The treatment is looked up under the migrunitosys node instead
                                ' of migrsystouni. The system schema and the holding are passed.
                                oSqlServer.ProcBodyMigr("/lsttrt/sqlserver/migrunitosys/trt[@n=""" & arrData.GetValue(5, iLoop).ToString & """]", oXPathNav, StreamWriter, p_strSysSchema, p_strHolding)
                            Else
                                oSqlServer.ProcBodyMigr(arrData.GetValue(1, iLoop).ToString, rs, StreamWriter, p_strSysSchema, p_strUniSchema)
                            End If
                            oSqlServer.ProcFooter(StreamWriter, arrData.GetValue(4, iLoop).ToString, p_strUniGrantUser)
                        End If
                        'Fin pour ajouter une ligne

                    End If
                    rs.Close()
                    rs = Nothing
                Next iLoop
            End If

            ' The writer is closed first so that its buffered text reaches the file. The stream is
            ' then closed, which releases the exclusive share so the file can be reopened for
            ' reading.
            StreamWriter.Close()
            StreamWriter.Dispose()
            StreamWriter = Nothing
            FileStream.Close()
            FileStream.Dispose()
            FileStream = Nothing
            If System.IO.File.Exists(strTempFileName) = True Then
                FileStream = New System.IO.FileStream(strTempFileName, FileMode.Open, FileAccess.Read, FileShare.None)
                StreamReader = New System.IO.StreamReader(FileStream)

                ' The script is replayed one batch at a time. Lines accumulate until a line equal
                ' to GO (case-insensitive, trailing spaces trimmed), and the collected text is
                ' then executed without a recordset. Text after the last GO is never executed.
                ' These batches run with no transaction open.
                While StreamReader.Peek() >= 0
                    strLine = StreamReader.ReadLine.TrimEnd()

                    If String.Compare(strLine, "GO", True) = 0 Then
                        oCmd.CommandText = sbSQLQuery.ToString
                        sbSQLQuery.Remove(0, sbSQLQuery.Length)
                        oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    Else
                        sbSQLQuery.Append(strLine)
                        sbSQLQuery.Append(System.Environment.NewLine)
                    End If

                End While

                StreamReader.Close()
                StreamReader.Dispose()
                StreamReader = Nothing
                FileStream.Close()
                FileStream.Dispose()
                FileStream = Nothing

                ' The temporary file is deleted only when every batch has run. An exception during
                ' the replay leaves the file on disk.
                File.Delete(strTempFileName)

            End If

            oCmd = Nothing
            oConnection.Close()
            oConnection = Nothing

        Catch ex As Exception
            ' The error is raised with code [12017]. The stack trace, inside comment markers, is
            ' attached only to the first error while WriteStackTrace is False.
            Call Me.FreeDbContext(rs, oCmd, oConnection, iTraceID)
            If Me.WriteStackTrace = False Then
                Me.WriteStackTrace = True
                Me.RaiseComException("[12017]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                Me.RaiseComException("[12017]" & ex.Message)
            End If
        Finally
            sbSQLQuery = Nothing
            strLine = Nothing
            strTempFileName = Nothing
            oXPathNav = Nothing

            ' Each reader, writer and stream is set to Nothing after its normal close. These
            ' disposals therefore act only when an exception interrupted the file work.
            If Not StreamWriter Is Nothing Then
                StreamWriter.Dispose()
                StreamWriter = Nothing
            End If
            If Not StreamReader Is Nothing Then
                StreamReader.Dispose()
                StreamReader = Nothing
            End If
            If Not FileStream Is Nothing Then
                FileStream.Dispose()
                FileStream = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads unipaymodel.sql and sends the whole file as a single command. GO lines are dropped
    ''' rather than used as separators, so the file has to work as one batch. No placeholders are
    ''' replaced, so the schema and holding arguments are not used.
    ''' </summary>
    Private Sub m_InitUnipayModel(ByRef p_oCmd As ADODB.Command, _
                                        ByVal p_strSysSchema As String, ByVal p_strUniSchema As String, ByVal p_strHolding As String, ByVal p_strFilePath As String)

        Dim sbSQLQuery As New StringBuilder("", 512)
        Dim strLine As String = ""
        Dim FileStream As System.IO.FileStream = Nothing
        Dim StreamReader As System.IO.StreamReader = Nothing

        Try

            ' FileShare.None makes the open fail if another handle already has the file open.
            FileStream = New System.IO.FileStream(p_strFilePath & "unipaymodel.sql", FileMode.Open, FileAccess.Read, FileShare.None)
            StreamReader = New System.IO.StreamReader(FileStream)

            While StreamReader.Peek() >= 0

                ' Only trailing whitespace is trimmed, so an indented "  GO" is kept as ordinary
                ' text.
                strLine = StreamReader.ReadLine.TrimEnd()

                If String.Compare(strLine, "GO", True) <> 0 Then
                    sbSQLQuery.Append(strLine)
                    sbSQLQuery.Append(System.Environment.NewLine)
                End If
            End While

            StreamReader.Close()
            StreamReader.Dispose()
            StreamReader = Nothing

            FileStream.Close()
            FileStream.Dispose()
            FileStream = Nothing

            ' The whole file becomes one CommandText. The caller opens no transaction for this
            ' step, so statements that ran before a failure are not undone here.
            p_oCmd.CommandText = sbSQLQuery.ToString
            sbSQLQuery.Remove(0, sbSQLQuery.Length)

            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

        Catch ex As Exception
            If Me.WriteStackTrace = False Then
                Me.WriteStackTrace = True
                Me.RaiseComException("[12018]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                Me.RaiseComException("[12018]" & ex.Message)
            End If
        Finally
            sbSQLQuery = Nothing
            strLine = Nothing
            If Not StreamReader Is Nothing Then
                StreamReader.Dispose()
                StreamReader = Nothing
            End If
            If Not FileStream Is Nothing Then
                FileStream.Dispose()
                FileStream = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Works like the model reader, with two differences: the file name carries the product, and
    ''' four placeholders are replaced in each non-GO line before it is appended.
    ''' </summary>
    Private Sub m_InitUnipayData(ByVal p_strProductName As String, _
                                    ByRef p_oCmd As ADODB.Command, _
                                    ByVal p_strSysSchema As String, ByVal p_strUniSchema As String, ByVal p_strHolding As String, ByVal p_strFilePath As String)

        Dim sbSQLQuery As New StringBuilder("", 512)
        Dim strLine As String = ""
        Dim FileStream As System.IO.FileStream = Nothing
        Dim StreamReader As System.IO.StreamReader = Nothing

        Try

            ' For product "PAY", this reads "unipaydata[PAY].sql" from p_strFilePath.
            FileStream = New System.IO.FileStream(p_strFilePath & "unipaydata[" & p_strProductName & "].sql", FileMode.Open, FileAccess.Read, FileShare.None)
            StreamReader = New System.IO.StreamReader(FileStream)

            While StreamReader.Peek() >= 0

                strLine = StreamReader.ReadLine.TrimEnd()

                If String.Compare(strLine, "GO", True) <> 0 Then
                    ' Replacement works line by line, so a placeholder split across two lines is
                    ' not replaced. $VUNAME$ takes the current User_Name.
                    strLine = strLine.Replace("$SYS_SCHEMA$", p_strSysSchema)
                    strLine = strLine.Replace("$UNI_SCHEMA$", p_strUniSchema)
                    strLine = strLine.Replace("$UNI_HOLDING$", p_strHolding)
                    strLine = strLine.Replace("$VUNAME$", Me.User_Name)
                    sbSQLQuery.Append(strLine)
                    sbSQLQuery.Append(System.Environment.NewLine)
                End If
            End While

            StreamReader.Close()
            StreamReader.Dispose()
            StreamReader = Nothing

            FileStream.Close()
            FileStream.Dispose()
            FileStream = Nothing

            p_oCmd.CommandText = sbSQLQuery.ToString
            sbSQLQuery.Remove(0, sbSQLQuery.Length)

            ' This runs inside the transaction opened by ImplRunMigrData, which commits it only
            ' after this method returns.
            p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

        Catch ex As Exception
            If Me.WriteStackTrace = False Then
                Me.WriteStackTrace = True
                Me.RaiseComException("[12019]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                Me.RaiseComException("[12019]" & ex.Message)
            End If
        Finally
            sbSQLQuery = Nothing
            strLine = Nothing
            If Not StreamReader Is Nothing Then
                StreamReader.Dispose()
                StreamReader = Nothing
            End If
            If Not FileStream Is Nothing Then
                FileStream.Dispose()
                FileStream = Nothing
            End If
        End Try

    End Sub

#End Region

End Class
