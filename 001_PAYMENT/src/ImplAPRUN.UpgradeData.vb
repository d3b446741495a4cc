' Runs a data upgrade in stages. It opens the Dsn_Fi connection and calls the model and data
' initialisation routines, the second inside a transaction. It then writes one upgrade procedure
' script per qualifying system table to a temp file, using the Oracle or SqlServer generator, and
' replays that file batch by batch, splitting on GO lines. Every query shares one ADODB command
' and one StringBuilder, which is cleared after each use. A separate private routine adds UP_ key
' columns and after-insert triggers to the tables listed in UP_TCO_SYS_PK and UP_TCO_UNI_PK, on
' non-Oracle servers only.
Imports System
Imports ADODB
Imports SERVEROBRLib
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports Sage.Eb.Sync.Data
Imports TRANSCODAGELib
Imports System.Text
Imports System.Collections.Generic
Imports COMMONPAY

Partial Public Class ImplAPRUN
    Inherits BASE

    ''' <summary>
    ''' Public entry point for the data upgrade. p_strProductName goes only to m_InitUnipayData,
    ''' p_strSysGrantUser goes to each procedure footer, and p_strSysSchema supplies the database
    ''' name for the USE line. Any exception is turned into a COM error prefixed [12023] after the
    ''' database objects are freed.
    ''' </summary>
    Public Overloads Sub ImplRunUpgradeData(ByVal p_strProductName As String, _
                                            ByVal p_strSysSchema As String, _
                                            ByVal p_strSysGrantUser As String, _
                                            ByVal p_strUniSchema As String, _
                                            ByVal p_strUniGrantUser As String, _
                                            ByVal p_strHolding As String, _
                                            ByVal p_strFilePath As String)

        Dim oConnection As ADODB.Connection = New ADODB.Connection() ' Instance de la connexion ADO
        Dim oCmdGen As New ADODB.Command
        ' Nonzero only between BeginTrans and CommitTrans, so the catch block can tell
        ' FreeDbContext whether a transaction is still open.
        Dim lTransLevel As Integer = 0
        Dim strSQL As New Text.StringBuilder("", 512)
        Dim oRs As ADODB.Recordset = Nothing
        Dim strLine As String = ""
        Dim strTempFile As String = ""
        Dim fsIn As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Dim sw As StreamWriter = Nothing

        Dim objSqlServer As SqlServer = Nothing
        Dim tabpkkey As Array
        Dim row As Integer
        Dim ora As Oracle = Nothing
        Dim bMakeInsert As Boolean = False

        Try

            InitCommand(oCmdGen, True)

            ' Sets client-side cursors (value 3) before Open, so every recordset from oCmdGen
            ' comes back client-side and can be read in full with GetRows.
            oConnection.CursorLocation = 3 ' adUseClient

            ' Ouverture de la connexion vers la base
            '---------------------------------------
            oConnection.Open(Dsn_Fi)
            InitConnection(oConnection)

            ' Initialiser la transaction par la propriété des commandes
            oCmdGen.ActiveConnection = oConnection

            ' Initialisation des scripts de la modélisation
            '----------------------------------------------

            Call m_InitUnipayModel(oCmdGen, _
                                   p_strSysSchema, _
                                   p_strUniSchema, _
                                   p_strHolding, _
                                   p_strFilePath)

            ' Démarrer l'initialisation
            '--------------------------

            lTransLevel = oConnection.BeginTrans()

            ' Runs after BeginTrans, so only the data initialisation is inside the transaction;
            ' m_InitUnipayModel above runs outside it and is not undone by a rollback.
            Call m_InitUnipayData(p_strProductName, _
                                   oCmdGen, _
                                   p_strSysSchema, _
                                   p_strUniSchema, _
                                   p_strHolding, _
                                   p_strFilePath)

            ' Fermer la transaction
            '----------------------

            oConnection.CommitTrans()
            ' Resets the level right after commit, so a later failure does not pass a finished
            ' transaction to FreeDbContext.
            lTransLevel = 0

            '------------------------------------------------------
            'NOUVEAU : recherche de la directive pk
            strTempFile = Get_TempFileName(Path.GetTempPath, "migrdata", "sql")
            ' FileMode.Open throws if the file named by Get_TempFileName is not there, and that
            ' error surfaces as [12023]. FileShare.None keeps other processes out while the script
            ' is written.
            fsIn = File.Open(strTempFile, FileMode.Open, FileAccess.Write, FileShare.None)
            sw = New StreamWriter(fsIn)

            ' Exactly one generator is created, chosen by Dsn_FiType; every later branch tests the
            ' same flag, so the unused one stays Nothing.
            If (Dsn_FiType = ServerType.SERVER_ORACLE) Then
                ora = New Oracle
            Else
                objSqlServer = New SqlServer
            End If
            If Not (Dsn_FiType = ServerType.SERVER_ORACLE) Then
                ' Takes the database part of the schema before the first dot, so "SYSDB.dbo"
                ' writes "USE SYSDB". A schema with no dot makes IndexOf return -1 and Substring
                ' throw.
                sw.WriteLine("USE " & p_strSysSchema.Substring(0, p_strSysSchema.IndexOf(".")))
                sw.WriteLine("GO")
            End If
            ' Picks the system tables whose nature has MANSYSTOUNI = 1, in MANSYSTOUNIORDER order.
            ' Each row holds columns 0 IDSTAB, 1 NAME, 2 IDNAT, 3 CHILDOF and 4 ALIAS.
            strSQL.Append("SELECT UP_TCO_SYS_TAB.IDSTAB,UP_TCO_SYS_TAB.NAME,UP_TCO_SYS_TAB.IDNAT,UP_TCO_SYS_TAB.CHILDOF,UP_TCO_SYS_TAB.ALIAS FROM UP_TCO_SYS_TAB, UP_TCO_NAT WHERE UP_TCO_SYS_TAB.IDNAT = UP_TCO_NAT.IDNAT AND UP_TCO_NAT.MANSYSTOUNI = 1 ORDER BY UP_TCO_NAT.MANSYSTOUNIORDER ASC")
            oCmdGen.CommandText = strSQL.ToString
            strSQL.Remove(0, strSQL.Length)

            oRs = oCmdGen.Execute
            If Not (oRs.EOF) Then
                ' GetRows returns a two-dimensional array indexed (field, row). With 3 tables the
                ' array is 5 by 3, GetLength(1) is 3, and the loop runs rows 0 to 2.
                tabpkkey = oRs.GetRows()
                oRs.Close()
                oRs = Nothing


                For row = 0 To tabpkkey.GetLength(1) - 1
                    'pour la table : Tab.Name & " Table parente = " & Tab.ChildOf IsNot Nothing
                    Dim testtabparent As Object = tabpkkey.GetValue(3, row)

                    'est-ce que la table parente a des pk ? s'il y en a alors on fera tout dedans et pas pour cette table
                    'en fait : si une table est dans la table pk alors, s'il y a une table parente, elle a un enregistrement a coup sur
                    bMakeInsert = False
                    ' Looks for any system table whose CHILDOF points at this one. If one exists,
                    ' bMakeInsert becomes True and no procedure is written for this table.
                    strSQL.Append("SELECT IDSTAB FROM UP_TCO_SYS_TAB WHERE CHILDOF =")
                    strSQL.Append(tabpkkey.GetValue(0, row).ToString)
                    oCmdGen.CommandText = strSQL.ToString
                    strSQL.Remove(0, strSQL.Length)
                    oRs = oCmdGen.Execute
                    If (Not (oRs.EOF)) Then
                        bMakeInsert = True
                    End If
                    oRs.Close()
                    oRs = Nothing

                    'reprendre tous les champs
                    strSQL.Append(" select UP_TCO_UNI_TAB.NAME,UP_TCO_UNI_TAB.CHILDOF,UP_TCO_UNI_TAB.FORMULITE,UP_TCO_UNI_TAB.WINSERTED,ELMTAB.ELM_INSERTED_IDTAB,ELMTAB.ELM_INSERTED,ELMTAB.ELM_INSERTED_NAT,ELMTAB.ELM_INSERTED_LNG,ELMTAB.ELM_TO_INSERT,ELMTAB.ELM_TO_INSERT_LNG,ELMTAB.ELM_TO_INSERT_PK,ELMTAB.ELM_TO_INSERT_CANINSERT,ELMTAB.ELMRULES from UP_TCO_UNI_TAB, (select UP_TCO_SYS_ELM.IDSTAB AS ELM_INSERTED_IDTAB, UP_TCO_SYS_ELM.LNG AS ELM_INSERTED_LNG,UP_TCO_SYS_ELM.NATURE AS ELM_INSERTED_NAT,UP_TCO_SYS_ELM.NAME AS ELM_INSERTED, UP_TCO_UNI_ELM.NAME AS ELM_TO_INSERT,UP_TCO_UNI_ELM.LNG AS ELM_TO_INSERT_LNG,UP_TCO_UNI_ELM.USETOPK AS ELM_TO_INSERT_PK,UP_TCO_UNI_ELM.CANINSERT AS ELM_TO_INSERT_CANINSERT, UP_TCO_UNI_ELM.FORMULE AS ELMRULES, UP_TCO_UNI_ELM.IDUTAB  from UP_TCO_SYS_ELM,UP_TCO_MAP,UP_TCO_UNI_ELM where UP_TCO_SYS_ELM.IDSTAB = ")
                    ' First UNION branch: each target element mapped through UP_TCO_MAP from an
                    ' element of this system table, with the source name, nature and length beside
                    ' it.
                    strSQL.Append(tabpkkey.GetValue(0, row).ToString)
                    strSQL.Append(" AND UP_TCO_SYS_ELM.IDSELM =UP_TCO_MAP.IDSELM AND UP_TCO_UNI_ELM.IDUELM = UP_TCO_MAP.IDUELM) ELMTAB where ELMTAB.IDUTAB = UP_TCO_UNI_TAB.IDUTAB ")
                    strSQL.Append(" UNION ")
                    ' Second UNION branch: target elements of the same target tables that have no
                    ' mapping from this system table. The source columns come back as NULL, so the
                    ' body generator still sees every target column.
                    strSQL.Append(" select UP_TCO_UNI_TAB.NAME,UP_TCO_UNI_TAB.CHILDOF,UP_TCO_UNI_TAB.FORMULITE,UP_TCO_UNI_TAB.WINSERTED,NULL,NULL,NULL,NULL,UP_TCO_UNI_ELM.NAME AS ELM_TO_INSERT,UP_TCO_UNI_ELM.LNG AS ELM_TO_INSERT_LNG,UP_TCO_UNI_ELM.USETOPK AS ELM_TO_INSERT_PK,UP_TCO_UNI_ELM.CANINSERT AS ELM_TO_INSERT_CANINSERT,UP_TCO_UNI_ELM.FORMULE AS ELMRULES from UP_TCO_UNI_ELM,UP_TCO_UNI_TAB WHERE UP_TCO_UNI_TAB.IDUTAB = UP_TCO_UNI_ELM.IDUTAB AND UP_TCO_UNI_TAB.IDUTAB IN (select UP_TCO_UNI_ELM.IDUTAB from UP_TCO_SYS_ELM,UP_TCO_MAP,UP_TCO_UNI_ELM where UP_TCO_SYS_ELM.IDSTAB = ")
                    strSQL.Append(tabpkkey.GetValue(0, row).ToString)
                    strSQL.Append(" AND UP_TCO_SYS_ELM.IDSELM =UP_TCO_MAP.IDSELM AND UP_TCO_UNI_ELM.IDUELM = UP_TCO_MAP.IDUELM GROUP BY UP_TCO_UNI_ELM.IDUTAB) AND UP_TCO_UNI_ELM.IDUELM NOT IN (select UP_TCO_UNI_ELM.IDUELM from UP_TCO_SYS_ELM,UP_TCO_MAP,UP_TCO_UNI_ELM where UP_TCO_SYS_ELM.IDSTAB = ")
                    strSQL.Append(tabpkkey.GetValue(0, row).ToString)
                    strSQL.Append(" AND UP_TCO_SYS_ELM.IDSELM =UP_TCO_MAP.IDSELM AND UP_TCO_UNI_ELM.IDUELM = UP_TCO_MAP.IDUELM) ")

                    ' Ordering by CHILDOF and then NAME keeps all rows of one target table
                    ' together, and puts parent tables ahead of their children, for
                    ' ProcBodyUpgrade.
                    strSQL.Append(" order by UP_TCO_UNI_TAB.CHILDOF ASC, UP_TCO_UNI_TAB.NAME ASC ")
                    oCmdGen.CommandText = strSQL.ToString
                    strSQL.Remove(0, strSQL.Length)
                    oRs = oCmdGen.Execute


                    'generation d'un script SQL qui discriminera entre les PK, les fiches et se chargera du recalcul

                    If (Dsn_FiType = ServerType.SERVER_ORACLE) Then
                        If bMakeInsert = False Then
                            ' Header, body and footer are written in this order into the same
                            ' stream. The body reads the open recordset, p_strUniSchema is passed
                            ' for both schema arguments, and the literal arguments are passed
                            ' through unchanged.
                            ora.ProcHeaderUpgrade(tabpkkey.GetValue(1, row).ToString, "INSERT", sw, "0x01010102", tabpkkey.GetValue(4, row).ToString)
                            ora.ProcBodyUpgrade(tabpkkey.GetValue(1, row).ToString, oRs, sw, p_strUniSchema, p_strUniSchema)
                            ora.ProcFooterUpgrade(sw, tabpkkey.GetValue(4, row).ToString, p_strSysGrantUser)
                        End If
                    Else
                        If bMakeInsert = False Then
                            objSqlServer.ProcHeaderUpgrade(tabpkkey.GetValue(1, row).ToString, "INSERT", sw, "0x01010102", tabpkkey.GetValue(4, row).ToString)
                            objSqlServer.ProcBodyUpgrade(tabpkkey.GetValue(1, row).ToString, oRs, sw, p_strUniSchema, p_strUniSchema)
                            objSqlServer.ProcFooterUpgrade(sw, tabpkkey.GetValue(4, row).ToString, p_strSysGrantUser)
                        End If
                    End If
                    ' Closed whether or not a procedure was written, so the next iteration can
                    ' reuse oRs.
                    oRs.Close()
                    oRs = Nothing

                Next
            End If

            ' Closing the writer flushes its buffered text into the file. The FileShare.None
            ' handle must also be released before the file is reopened for reading.
            sw.Close()
            sw.Dispose()
            sw = Nothing
            fsIn.Close()
            fsIn.Dispose()
            fsIn = Nothing


            ' Replays the script. Lines build up in strSQL until a line equal to GO (ignoring case
            ' and trailing blanks) sends them as one batch with no recordset. Only text followed
            ' by a GO line is executed, and these batches run after the commit, outside any
            ' transaction.
            If File.Exists(strTempFile) Then
                fsIn = File.Open(strTempFile, FileMode.Open, FileAccess.Read, FileShare.None)
                sr = New StreamReader(fsIn)

                While sr.Peek() >= 0
                    strLine = sr.ReadLine.TrimEnd
                    If (String.Compare(strLine, "GO", True) = 0) Then
                        ' strSQL is empty when the replay starts because it was cleared after the
                        ' last query of the loop, so the first batch holds only file lines.
                        oCmdGen.CommandText = strSQL.ToString
                        strSQL.Remove(0, strSQL.Length)
                        oCmdGen.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
                    Else
                        strSQL.Append(strLine)
                        strSQL.Append(Environment.NewLine)
                    End If
                End While
                sr.Close()
                sr.Dispose()
                sr = Nothing
                fsIn.Close()
                fsIn.Dispose()
                fsIn = Nothing
                ' The temp file is deleted only when the replay finishes without error.
                File.Delete(strTempFile)
            End If
            'fin Recherche directive pk
            '-----------------------------------------------------------


            oCmdGen = Nothing

            oConnection.Close()
            oConnection = Nothing

        Catch ex As Exception

            ' Frees whatever is still open; oRs may already be Nothing, and lTransLevel tells it
            ' whether a transaction is pending.
            FreeDbContext(oRs, oCmdGen, oConnection, lTransLevel)

            ' WriteStackTrace is shared state: only the first error raised while it is False
            ' carries the stack trace in a comment marker, and later errors send the message
            ' alone.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[12023]" & _
                                  ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[12023]" & _
                                  ex.Message)
            End If
        Finally
            ' On failure the streams may still be open, so the Finally block disposes any reader,
            ' writer or file handle that was not already set to Nothing.
            strSQL = Nothing
            strLine = Nothing
            strTempFile = Nothing
            If Not sw Is Nothing Then
                sw.Dispose()
                sw = Nothing
            End If
            If Not sr Is Nothing Then
                sr.Dispose()
                sr = Nothing
            End If
            If Not fsIn Is Nothing Then
                fsIn.Dispose()
                fsIn = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' For each key row, adds a nullable UP_&lt;FIELDNAME&gt; column if missing and rebuilds an
    ''' UP_&lt;table&gt;_PK after-insert trigger. The trigger copies the PKNAME value into that
    ''' column. Nothing is done for Oracle rows, and the statements run on whatever connection and
    ''' transaction p_oCmd already carries. Errors are raised as [12024].
    ''' </summary>
    Private Sub m_UpdateUnipayModel(ByRef p_oCmd As Command, _
                                    ByVal p_strSysSchema As String, _
                                    ByVal p_strUniSchema As String)
        Dim strSQL As New Text.StringBuilder("", 512)
        Dim oRs As Recordset = Nothing
        Dim tab As Array
        Dim row As Integer

        Try
            'ajout de la colonne clé input
            strSQL.Append("SELECT STABNAME,FIELDNAME,NATURE,LNG,PKNAME,PKNATURE,PKLNG FROM UP_TCO_SYS_PK")
            p_oCmd.CommandText = strSQL.ToString
            strSQL.Remove(0, strSQL.Length)
            oRs = p_oCmd.Execute
            ' Row columns are 0 STABNAME, 1 FIELDNAME, 2 NATURE, 3 LNG, 4 PKNAME, 5 PKNATURE and 6
            ' PKLNG.
            If Not (oRs.EOF) Then
                tab = oRs.GetRows()
                oRs.Close()
                oRs = Nothing

                For row = 0 To tab.GetLength(1) - 1
                    If Not (Dsn_FiType = ServerType.SERVER_ORACLE) Then 'sqlserver + db2 + informix
                        ' Checking syscolumns first lets the step be re-run: a row
                        ' ("CUST","ID","varchar","20",…) adds UP_ID varchar(20) NULL to CUST only
                        ' once.
                        strSQL.Append(" IF NOT EXISTS(select 1 from syscolumns where OBJECT_NAME(syscolumns.id)= '")
                        strSQL.Append(tab.GetValue(0, row).ToString)
                        strSQL.Append("' and syscolumns.name= 'UP_")
                        strSQL.Append(tab.GetValue(1, row).ToString)
                        strSQL.Append("') ")
                        strSQL.Append(" BEGIN ")

                        strSQL.Append(" ALTER TABLE ")
                        strSQL.Append(tab.GetValue(0, row).ToString)
                        strSQL.Append(" ADD UP_")
                        strSQL.Append(tab.GetValue(1, row).ToString)
                        strSQL.Append(" ")
                        strSQL.Append(tab.GetValue(2, row).ToString)
                        strSQL.Append("(")
                        strSQL.Append(tab.GetValue(3, row).ToString)
                        strSQL.Append(") NULL ")

                        strSQL.Append(" END ")

                        p_oCmd.CommandText = strSQL.ToString
                        strSQL.Remove(0, strSQL.Length)
                        ' Option 128 is adExecuteNoRecords: the DDL returns no rows, so no
                        ' recordset is built.
                        p_oCmd.Execute(, , 128)

                        ' The trigger is dropped first because CREATE TRIGGER fails when the name
                        ' exists. It must also be its own batch, which is why the drop and the
                        ' create use separate Execute calls.
                        strSQL.Append("IF EXISTS (select 1 from sysobjects where id = object_id('UP_")
                        strSQL.Append(tab.GetValue(0, row).ToString)
                        strSQL.Append("_PK') and type = 'TR')")
                        strSQL.Append(" BEGIN ")

                        strSQL.Append(" DROP TRIGGER UP_")
                        strSQL.Append(tab.GetValue(0, row).ToString)
                        strSQL.Append("_PK ")

                        strSQL.Append(" END ")
                        p_oCmd.CommandText = strSQL.ToString
                        strSQL.Remove(0, strSQL.Length)
                        p_oCmd.Execute(, , 128)


                        ' @@ROWCOUNT is read as the first statement, before anything resets it. A
                        ' cursor then walks inserted rows whose UP_ column is NULL. With a PKNAME
                        ' of CODE and an inserted CODE 'A1', it runs UPDATE CUST SET UP_ID = 'A1'
                        ' WHERE CODE = 'A1'.
                        strSQL.AppendLine("CREATE TRIGGER UP_" & tab.GetValue(0, row).ToString() & "_PK ON " & tab.GetValue(0, row).ToString() & " AFTER INSERT ")
                        strSQL.AppendLine("AS")
                        strSQL.AppendLine("DECLARE @NUMROWS INT")
                        strSQL.AppendLine("SELECT @NUMROWS=@@ROWCOUNT")
                        strSQL.AppendLine("IF @NUMROWS >  0")
                        strSQL.AppendLine("BEGIN")
                        strSQL.AppendLine("SET NOCOUNT ON")
                        ' The loop variable is typed from PKNATURE(PKLNG), so it matches the key
                        ' column being copied.
                        strSQL.AppendLine("DECLARE @NEW_" & tab.GetValue(4, row).ToString() & " " & tab.GetValue(5, row).ToString() & "(" & tab.GetValue(6, row).ToString() & ")")

                        strSQL.AppendLine("DECLARE curData" & tab.GetValue(0, row).ToString() & " CURSOR FOR SELECT NEW." & tab.GetValue(4, row).ToString() & " FROM inserted NEW WHERE NEW.UP_" & tab.GetValue(1, row).ToString() & " IS NULL")
                        strSQL.AppendLine("OPEN curData" & tab.GetValue(0, row).ToString())
                        strSQL.AppendLine("FETCH curData" & tab.GetValue(0, row).ToString() & " INTO @NEW_" & tab.GetValue(4, row).ToString() & "")
                        strSQL.AppendLine("WHILE (@@FETCH_STATUS = 0)")
                        strSQL.AppendLine("BEGIN")
                        strSQL.AppendLine("   UPDATE " & tab.GetValue(0, row).ToString() & " SET UP_" & tab.GetValue(1, row).ToString() & " = @NEW_" & tab.GetValue(4, row).ToString() & " WHERE " & tab.GetValue(4, row).ToString() & " = @NEW_" & tab.GetValue(4, row).ToString())
                        strSQL.AppendLine("   FETCH curData" & tab.GetValue(0, row).ToString() & " INTO @NEW_" & tab.GetValue(4, row).ToString())
                        strSQL.AppendLine("END")
                        strSQL.AppendLine("CLOSE curData" & tab.GetValue(0, row).ToString())
                        strSQL.AppendLine("DEALLOCATE curData" & tab.GetValue(0, row).ToString())
                        strSQL.AppendLine("END")

                        p_oCmd.CommandText = strSQL.ToString
                        strSQL.Remove(0, strSQL.Length)
                        p_oCmd.Execute(, , 128)
                    End If
                Next
            End If

            'ajout de la colonne clé output
            strSQL.Append("SELECT UTABNAME,FIELDNAME,NATURE,LNG,PKNAME,PKNATURE,PKLNG FROM UP_TCO_UNI_PK")
            ' Same steps for target tables, with UTABNAME in column 0. The trigger name depends
            ' only on the table, so a table listed in both queries, or twice in one, keeps only
            ' the trigger built from its last row.
            p_oCmd.CommandText = strSQL.ToString
            strSQL.Remove(0, strSQL.Length)
            oRs = p_oCmd.Execute
            If Not (oRs.EOF) Then
                tab = oRs.GetRows()
                oRs.Close()
                oRs = Nothing

                For row = 0 To tab.GetLength(1) - 1
                    If Not (Dsn_FiType = ServerType.SERVER_ORACLE) Then 'sqlserver + db2 + informix
                        strSQL.Append(" IF NOT EXISTS(select 1 from syscolumns where OBJECT_NAME(syscolumns.id)= '")
                        strSQL.Append(tab.GetValue(0, row).ToString)
                        strSQL.Append("' and syscolumns.name= 'UP_")
                        strSQL.Append(tab.GetValue(1, row).ToString)
                        strSQL.Append("') ")
                        strSQL.Append(" BEGIN ")

                        strSQL.Append(" ALTER TABLE ")
                        strSQL.Append(tab.GetValue(0, row).ToString)
                        strSQL.Append(" ADD UP_")
                        strSQL.Append(tab.GetValue(1, row).ToString)
                        strSQL.Append(" ")
                        strSQL.Append(tab.GetValue(2, row).ToString)
                        strSQL.Append("(")
                        strSQL.Append(tab.GetValue(3, row).ToString)
                        strSQL.Append(") NULL ")

                        strSQL.Append(" END ")
                        p_oCmd.CommandText = strSQL.ToString
                        strSQL.Remove(0, strSQL.Length)
                        p_oCmd.Execute(, , 128)


                        strSQL.Append("IF EXISTS (select 1 from sysobjects where id = object_id('UP_")
                        strSQL.Append(tab.GetValue(0, row).ToString)
                        strSQL.Append("_PK') and type = 'TR')")
                        strSQL.Append(" BEGIN ")

                        strSQL.Append(" DROP TRIGGER UP_")
                        strSQL.Append(tab.GetValue(0, row).ToString)
                        strSQL.Append("_PK ")

                        strSQL.Append(" END ")
                        p_oCmd.CommandText = strSQL.ToString
                        strSQL.Remove(0, strSQL.Length)
                        p_oCmd.Execute(, , 128)

                        strSQL.AppendLine("CREATE TRIGGER UP_" & tab.GetValue(0, row).ToString() & "_PK ON " & tab.GetValue(0, row).ToString() & " AFTER INSERT ")
                        strSQL.AppendLine("AS")
                        strSQL.AppendLine("DECLARE @NUMROWS INT")
                        strSQL.AppendLine("SELECT @NUMROWS=@@ROWCOUNT")
                        strSQL.AppendLine("IF @NUMROWS >  0")
                        strSQL.AppendLine("BEGIN")
                        strSQL.AppendLine("SET NOCOUNT ON")
                        strSQL.AppendLine("DECLARE @NEW_" & tab.GetValue(4, row).ToString() & " " & tab.GetValue(5, row).ToString() & "(" & tab.GetValue(6, row).ToString() & ")")

                        strSQL.AppendLine("DECLARE curData" & tab.GetValue(0, row).ToString() & " CURSOR FOR SELECT NEW." & tab.GetValue(4, row).ToString() & " FROM inserted NEW WHERE NEW.UP_" & tab.GetValue(1, row).ToString() & " IS NULL")
                        strSQL.AppendLine("OPEN curData" & tab.GetValue(0, row).ToString())
                        strSQL.AppendLine("FETCH curData" & tab.GetValue(0, row).ToString() & " INTO @NEW_" & tab.GetValue(4, row).ToString() & "")
                        strSQL.AppendLine("WHILE (@@FETCH_STATUS = 0)")
                        strSQL.AppendLine("BEGIN")
                        strSQL.AppendLine("   UPDATE " & tab.GetValue(0, row).ToString() & " SET UP_" & tab.GetValue(1, row).ToString() & " = @NEW_" & tab.GetValue(4, row).ToString() & " WHERE " & tab.GetValue(4, row).ToString() & " = @NEW_" & tab.GetValue(4, row).ToString())
                        strSQL.AppendLine("   FETCH curData" & tab.GetValue(0, row).ToString() & " INTO @NEW_" & tab.GetValue(4, row).ToString())
                        strSQL.AppendLine("END")
                        strSQL.AppendLine("CLOSE curData" & tab.GetValue(0, row).ToString())
                        strSQL.AppendLine("DEALLOCATE curData" & tab.GetValue(0, row).ToString())
                        strSQL.AppendLine("END")

                        p_oCmd.CommandText = strSQL.ToString
                        strSQL.Remove(0, strSQL.Length)
                        p_oCmd.Execute(, , 128)
                    End If
                Next
            End If

        Catch ex As Exception
            ' Same one-time stack trace rule as the public method, with error code [12024].
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[12024]" & _
                                  ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[12024]" & _
                                  ex.Message)
            End If

        Finally
            ' Drops the builder reference on every exit path.
            strSQL = Nothing
        End Try

    End Sub

End Class
