Option Strict Off
Option Explicit On
Imports ADODB
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Xml
Imports Sage.Eb.Sync.Data
''' <summary>
''' Builds the XML views and performs the database writes behind the task list of one parent
''' identified by IDAP, over ADODB connections opened on Dsn_Fi. Each public Impl method opens its
''' own connection and command, while the private view and save helpers receive the caller's
''' command, so the statements of one public call share one connection and the create, modify and
''' delete paths wrap their writes in a transaction. Saving a task writes its AP_TASK row, replaces
''' its AP_TASK_DATA name/value rows through the helper chosen by TASKTYPE, then rebuilds its
''' AP_TASK_CAL schedule; the view side reads those rows back, turning each DATANAME into a
''' lowercased XML element. Numeric request values are checked by m_SqlNum before they are
''' concatenated into SQL, and text values have their single quotes doubled. Failures go to
''' RaiseComException with a bracketed code per method, and the stack trace is added only while the
''' inherited WriteStackTrace flag is still false.
''' </summary>
Public Class ImplAPTASK
	Inherits BASE
		''' <summary>
		''' Win32 GetThreadLocale returns the locale identifier of the calling thread. The code
		''' compares it with CLocaleId.CEnglish_United_States to decide whether dates are written
		''' and parsed month-first (MM/dd/yyyy) or day-first (dd/MM/yyyy), so the same request text
		''' is read differently depending on the thread that runs it.
		''' </summary>
		<DllImport("kernel32.dll", EntryPoint:="GetThreadLocale", CharSet:=CharSet.Auto)> Private Shared Function GetThreadLocale() As Integer
		End Function
		
		' FONCTION: m_SqlNum
		'
		' DESCRIPTION: Vérifier qu'une valeur insérée dans une requête est bien numérique
		'
		' PARAMETRES:
		'       	p_strValue :	Valeur à vérifier
		'           
		' VALEUR RETOURNEE
		' 	m_SqlNum : 	La valeur numérique
		'
		Private Shared Function m_SqlNum(ByVal p_strValue As String) As String
			' Guards numeric values that are concatenated into SQL text. The value must parse as a
			' Decimal under the invariant culture, with only an optional leading sign and a
			' decimal point allowed; otherwise an ArgumentException is thrown and the caller's
			' catch reports it. For example, " 12 " passes and "-3.50" passes, while "1,5", "1e3",
			' "12abc", an empty string and Nothing are all rejected.
			Dim l_decValue As Decimal
			If p_strValue Is Nothing OrElse Not Decimal.TryParse(p_strValue.Trim, NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, l_decValue) Then
				Throw New ArgumentException("Valeur numérique invalide")
			End If
			' The trimmed input text is returned rather than the parsed Decimal, so the caller's
			' exact digits are kept, such as the leading zero in "07" used by the date builders.
			Return p_strValue.Trim
		End Function
		
		' FONCTION: ImplSortTask
		'
		' DESCRIPTION: Déplacer une tâche dans la liste des tâches
		'
		' PARAMETRES:
		'       	p_strIdAp :	Id de la cible
		'       	p_strPos :	Position courante de la tâche
		'       	p_strUpOrDown : Direction du déplacement
		'           
		' VALEUR RETOURNEE
		' 	ImplSortTask : 	TRUE si erreur, FALSE si OK
		'
		Public Function ImplSortTask(ByVal p_strIdAp As String, ByVal p_strPos As String, ByVal p_strUpOrDown As String) As Boolean
			' Swaps one task with its neighbour in a single UPDATE on AP_TASK, using its own
			' connection and no transaction.
			Dim l_strSQL As New System.Text.StringBuilder("", 1024)
			Dim l_cnWork As New ADODB.Connection
			Dim l_cmdWork As New ADODB.Command
			' This is a pessimistic default. The result becomes False, meaning success, only at
			' the end of the Try block, so any exception leaves it True.
			ImplSortTask = True
			Try
				' InitCommand and InitConnection come from the base class. The command is bound to
				' the connection only after the connection has been opened and initialised.
				InitCommand(l_cmdWork, True)
				' The cursor location is set before Open, so recordsets created on this connection
				' use client-side cursors.
				l_cnWork.CursorLocation = CursorLocationEnum.adUseClient
				l_cnWork.Open(Dsn_Fi)
				InitConnection(l_cnWork)
				l_cmdWork.ActiveConnection = l_cnWork
				' The direction comparison is exact and case-sensitive. Only "UP" and "DOWN" do
				' anything; any other value, including "up", runs no statement and still returns
				' False.
				If String.Compare(p_strUpOrDown, "UP") = 0 Then
					' For UP at position 3, the statement touches the rows at TASKPOS 3 and 2. The
					' CASE sends the row at 3 to 2 and the other matched row to 3, so the two
					' tasks trade places in one statement with no temporary value.
					l_strSQL.Append("UPDATE AP_TASK SET TASKPOS = ")
					l_strSQL.Append("CASE WHEN TASKPOS = ")
					l_strSQL.Append(m_SqlNum(p_strPos))
					l_strSQL.Append(" THEN TASKPOS - 1 ")
					l_strSQL.Append("ELSE TASKPOS + 1 END ")
					' Restricting the update to IDAP keeps the swap inside one parent's list.
					' TASKPOS values repeat across parents because ImplDelTask numbers each parent
					' from 1.
					l_strSQL.Append("WHERE IDAP =")
					l_strSQL.Append(m_SqlNum(p_strIdAp))
					l_strSQL.Append(" AND TASKPOS in (")
					l_strSQL.Append(m_SqlNum(p_strPos))
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_strPos))
					' The subtraction is written into the SQL text and evaluated by the database,
					' giving IN (3,3-1) for position 3. At position 1 the list is (1,0), so only
					' the first task matches and its position becomes 0.
					l_strSQL.Append("-1")
					l_strSQL.Append(")")
					l_cmdWork.CommandText = l_strSQL.ToString
					l_cmdWork.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				ElseIf String.Compare(p_strUpOrDown, "DOWN") = 0 Then
					' DOWN mirrors UP. Position 3 matches the rows at 3 and 4; the row at 3 goes
					' to 4 and the row at 4 comes back to 3. For the last task no row sits at
					' position+1, so that task alone moves one step past the end.
					l_strSQL.Append("UPDATE AP_TASK SET TASKPOS = ")
					l_strSQL.Append("CASE WHEN TASKPOS = ")
					l_strSQL.Append(m_SqlNum(p_strPos))
					l_strSQL.Append(" THEN TASKPOS + 1 ")
					l_strSQL.Append("ELSE TASKPOS - 1 END ")
					l_strSQL.Append("WHERE IDAP =")
					l_strSQL.Append(m_SqlNum(p_strIdAp))
					l_strSQL.Append(" AND TASKPOS in (")
					l_strSQL.Append(m_SqlNum(p_strPos))
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_strPos))
					l_strSQL.Append("+1")
					l_strSQL.Append(")")
					l_cmdWork.CommandText = l_strSQL.ToString
					l_cmdWork.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				End If
				' On the normal path the command reference is dropped before the connection is
				' closed. On failure, FreeDbContext receives both instead, with no recordset and
				' transaction level 0, because this method opens no transaction.
				l_cmdWork = Nothing
				l_cnWork.Close()
				l_cnWork = Nothing
				l_strSQL = Nothing
				ImplSortTask = False
			Catch l_Err As Exception
				l_strSQL = Nothing
				Call FreeDbContext(, l_cmdWork, l_cnWork, 0)
				' Each catch in the class tests this inherited flag. The first catch reached while
				' it is false appends the stack trace inside an HTML comment marker and sets the
				' flag; later catches send only the bracketed code and the message.
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8009]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8009]" + l_Err.Message)
				End If
				
			End Try
		End Function
		
		' FONCTION: ImplLstTasks
		'
		' DESCRIPTION: Liste des tâches
		'
		' PARAMETRES:
		'       	p_strCurrentPage :	Page courante
		'       	p_strPageSize :	Nombre elmts par page
		'       	p_strIdAp : Id de la cible
		'           
		' VALEUR RETOURNEE
		' 	ImplLstTasks : 	Liste des tâches
		'
		Public Function ImplLstTasks(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, ByVal p_strIdAp As String) As String
			' Builds one page of a parent's task list as XML. The output is a pagination block
			' produced by GetPagination from a COUNT query, followed by a <lsttask> element with
			' one <row> per task in TASKPOS order. Page number and page size arrive as strings and
			' are converted with CInt, so a non-numeric value throws and ends in the [8000]
			' report.
			Dim l_strXmlLstTask As New System.Text.StringBuilder("", 4096)
			Dim l_strNumElmt As New System.Text.StringBuilder("", 1024)
			Dim l_strSQL As New System.Text.StringBuilder("", 1024)
			Dim l_cnWork As New ADODB.Connection
			Dim l_cmdWork As New ADODB.Command
			Dim l_rs As ADODB.Recordset = Nothing
			Dim l_arrRs As Array
			Dim l_int As Integer
			ImplLstTasks = ""
			Try
				' Without a parent id nothing is queried. A fixed pagination block reports zero
				' elements, one page and page 1, no <lsttask> element follows, and the page size
				' is echoed as given.
				If String.IsNullOrEmpty(p_strIdAp) Then
					l_strXmlLstTask.Append("<pagination><pagesize>")
					l_strXmlLstTask.Append(p_strPageSize)
					l_strXmlLstTask.Append("</pagesize><numelmt>0</numelmt><maxpages>1</maxpages><currentpage>1</currentpage></pagination>")
				Else
					InitCommand(l_cmdWork, True)
					l_cnWork.CursorLocation = CursorLocationEnum.adUseClient
					l_cnWork.Open(Dsn_Fi)
					InitConnection(l_cnWork)
					l_cmdWork.ActiveConnection = l_cnWork
					' The count query is not executed here. Its text is handed to GetPagination
					' together with the shared command, and CommandText is set again for the list
					' query afterwards.
					l_strNumElmt.Append("SELECT COUNT(*) AS NUMELMNT FROM AP_TASK WHERE AP_TASK.IDAP = ")
					l_strNumElmt.Append(m_SqlNum(p_strIdAp))
					'construction sql pr recuperer les infos pour les Tasks
					l_strSQL.Append("SELECT AP_TASK.IDTASK,AP_TASK.LABEL,AP_TASK.TASKPOS,AP_TASK.TASKTYPE,AP_TASK.RUNTASK ")
					l_strSQL.Append("FROM AP_TASK WHERE AP_TASK.IDAP = ")
					l_strSQL.Append(m_SqlNum(p_strIdAp))
					l_strSQL.Append(" ORDER BY AP_TASK.TASKPOS ASC")
					' GetPagination runs on l_cmdWork before the list query is assigned, and its
					' output becomes the first part of the returned XML.
					l_strXmlLstTask.Append(GetPagination(p_strCurrentPage, p_strPageSize, l_strNumElmt.ToString, l_cmdWork, ""))
					l_cmdWork.CommandText = l_strSQL.ToString
					' The builder is cleared right after its text is copied into CommandText, so
					' it is empty for the next use while the command keeps its own string.
					l_strSQL.Remove(0, l_strSQL.Length)
					l_rs = l_cmdWork.Execute
					If Not l_rs.EOF Then
						' Paging is done on the client over the full ordered result. Page 3 with
						' size 20 skips (3-1)*20 = 40 rows with Move, then GetRows(20) returns at
						' most the next 20 rows. Without a current page, the first page is taken.
						If Not String.IsNullOrEmpty(p_strCurrentPage) Then
							l_rs.Move((CInt(p_strCurrentPage) - 1) * CInt(p_strPageSize))
							' GetRows returns a two-dimensional array indexed [column, row].
							' GetLength(1) is therefore the number of rows fetched, and
							' GetValue(c, r) reads column c of row r.
							l_arrRs = l_rs.GetRows(CInt(p_strPageSize))
						Else
							l_arrRs = l_rs.GetRows(CInt(p_strPageSize))
						End If
						l_rs.Close()
						l_rs = Nothing
						'construction du flux xml pour les Tasks
						l_strXmlLstTask.Append("<lsttask>")
						' Columns 0 to 4 follow the SELECT order: IDTASK, LABEL, TASKPOS,
						' TASKTYPE, RUNTASK. Only the label is wrapped in CDATA; the other four
						' are written as their ToString text.
						For l_int = 0 To l_arrRs.GetLength(1) - 1
							l_strXmlLstTask.Append("<row>")
							l_strXmlLstTask.Append("<id>")
							l_strXmlLstTask.Append(l_arrRs.GetValue(0, l_int).ToString)
							l_strXmlLstTask.Append("</id>")
							l_strXmlLstTask.Append("<label><![CDATA[")
							l_strXmlLstTask.Append(l_arrRs.GetValue(1, l_int).ToString)
							l_strXmlLstTask.Append("]]></label>")
							l_strXmlLstTask.Append("<taskpos>")
							l_strXmlLstTask.Append(l_arrRs.GetValue(2, l_int).ToString)
							l_strXmlLstTask.Append("</taskpos>")
							l_strXmlLstTask.Append("<tasktype>")
							l_strXmlLstTask.Append(l_arrRs.GetValue(3, l_int).ToString)
							l_strXmlLstTask.Append("</tasktype>")
							l_strXmlLstTask.Append("<runtask>")
							l_strXmlLstTask.Append(l_arrRs.GetValue(4, l_int).ToString)
							l_strXmlLstTask.Append("</runtask>")
							l_strXmlLstTask.Append("</row>")
						Next
						l_strXmlLstTask.Append("</lsttask>")
					Else
						l_rs.Close()
						l_rs = Nothing
					End If
					l_cmdWork = Nothing
					l_cnWork.Close()
					l_cnWork = Nothing
				End If
			
				l_strNumElmt = Nothing
				l_strSQL = Nothing
				ImplLstTasks = l_strXmlLstTask.ToString
			Catch l_Err As Exception
				Call FreeDbContext(l_rs, l_cmdWork, l_cnWork, 0)
				l_strNumElmt = Nothing
				l_strSQL = Nothing
				' The code [8000] identifies this method in the error text; the WriteStackTrace
				' rule is the same as in every other catch.
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8000]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8000]" + l_Err.Message)
				End If
				
			End Try
		End Function
		
		''' <summary>
		''' Appends default schedule fields, derived from the current local date, to the caller's
		''' builder. The tag names are the lowercased forms of the DATANAME keys that
		''' m_insertStartTask saves (P0_NB_DAYS, P1_WEEK, P1_LUN and so on). The same form fields
		''' are therefore filled either by these defaults or by the stored rows read in
		''' m_ViewModTask.
		''' </summary>
		Private Sub m_initPlanifie(ByVal p_strXml As StringBuilder)
			Dim l_date As Date = Nothing
			Try
				' P0_NB_DAYS and P1_WEEK both default to 1, as do the P2 and P3 counters appended
				' below.
				p_strXml.Append("<p0_nb_days>1</p0_nb_days><p1_week>1</p1_week>")
				l_date = Date.Now()
				' Exactly one weekday flag is emitted, as an empty element for today: <p1_lun/>
				' for Monday through <p1_dim/> for Sunday. These match the P1_ keys that
				' m_insertStartTask stores.
				If l_date.DayOfWeek = DayOfWeek.Monday Then
					p_strXml.Append("<p1_lun/>")
				ElseIf l_date.DayOfWeek = DayOfWeek.Tuesday Then
					p_strXml.Append("<p1_mar/>")
				ElseIf l_date.DayOfWeek = DayOfWeek.Wednesday Then
					p_strXml.Append("<p1_mer/>")
				ElseIf l_date.DayOfWeek = DayOfWeek.Thursday Then
					p_strXml.Append("<p1_jeu/>")
				ElseIf l_date.DayOfWeek = DayOfWeek.Friday Then
					p_strXml.Append("<p1_ven/>")
				ElseIf l_date.DayOfWeek = DayOfWeek.Saturday Then
					p_strXml.Append("<p1_sam/>")
				ElseIf l_date.DayOfWeek = DayOfWeek.Sunday Then
					p_strXml.Append("<p1_dim/>")
				End If
				p_strXml.Append("<p2_numday>")
				' Day and month use two-digit formats. On the 5th of the 3rd month, p2_numday and
				' p3_days_0 are 05 and p3_month_0 is 03.
				p_strXml.Append(l_date.ToString("dd"))
				p_strXml.Append("</p2_numday>")
				p_strXml.Append("<p2_numday_month>1</p2_numday_month>")
				p_strXml.Append("<p2_days>")
				' CInt of DayOfWeek gives 0 for Sunday through 6 for Saturday, so on a Wednesday
				' both p2_days and p3_days_1 are 3.
				p_strXml.Append(CInt(l_date.DayOfWeek))
				p_strXml.Append("</p2_days>")
				p_strXml.Append("<p2_nieme>1</p2_nieme>")
				p_strXml.Append("<p2_nieme_month>1</p2_nieme_month>")
				p_strXml.Append("<p3_days_0>")
				p_strXml.Append(l_date.ToString("dd"))
				p_strXml.Append("</p3_days_0>")
				p_strXml.Append("<p3_month_0>")
				p_strXml.Append(l_date.ToString("MM"))
				p_strXml.Append("</p3_month_0>")
				p_strXml.Append("<p3_nieme>1</p3_nieme>")
				p_strXml.Append("<p3_days_1>")
				p_strXml.Append(CInt(l_date.DayOfWeek))
				p_strXml.Append("</p3_days_1>")
				p_strXml.Append("<p3_month_1>")
				p_strXml.Append(l_date.ToString("MM"))
				p_strXml.Append("</p3_month_1>")
				' Start and end date are both today. They use the same month-first or day-first
				' order that the save code applies when it splits STARTDATE and ENDDATE on '/'.
				If GetThreadLocale = CLocaleId.CEnglish_United_States Then
					p_strXml.Append("<startdate>")
					p_strXml.Append(l_date.ToString("MM/dd/yyyy"))
					p_strXml.Append("</startdate>")
					p_strXml.Append("<enddate>")
					p_strXml.Append(l_date.ToString("MM/dd/yyyy"))
					p_strXml.Append("</enddate>")
				Else
					p_strXml.Append("<startdate>")
					p_strXml.Append(l_date.ToString("dd/MM/yyyy"))
					p_strXml.Append("</startdate>")
					p_strXml.Append("<enddate>")
					p_strXml.Append(l_date.ToString("dd/MM/yyyy"))
					p_strXml.Append("</enddate>")
				End If
				l_date = Nothing
			Catch l_Err As Exception
				l_date = Nothing
				' Failures here are reported as [8021], with a space before and after the
				' bracketed code, unlike the other methods.
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException(" [8021] " + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException(" [8021] " + l_Err.Message)
				End If
				
			End Try
		End Sub
		
		' PROCEDURE: m_ViewAddTask
		'
		' DESCRIPTION: Mettre en forme le flux xml de la vue pour les Add/Mod Task
		'
		' PARAMETRES:
		'       	p_oCmd :	Command Active
		'       	p_strXml : 	String Builder
		'       	p_arrValues : 	Tableau des valeurs
		'           
		' VALEUR RETOURNEE
		Private Sub m_ViewAddTask(ByRef p_oCmd As ADODB.Command, ByVal p_strXml As StringBuilder, ByRef p_arrValues As REQUESTDATA)
			' Handles the ADDTASK view. With no IDTASK in the request, the default schedule is
			' written. With an IDTASK, the stored task is loaded exactly as for MODTASK through
			' m_ViewModTask. The builder and command belong to the caller, so nothing is opened or
			' closed here.
			Try
				If p_arrValues.Item("IDTASK") Is Nothing Then
					'valeurs par defaut pour une Task Mass/Planifi?
					m_initPlanifie(p_strXml)
				Else
					' IDAP must be present whenever IDTASK is, because ToString on a Nothing item
					' throws and is reported as [8010].
					m_ViewModTask(p_oCmd, p_strXml, p_arrValues.Item("IDAP").ToString, p_arrValues.Item("IDTASK").ToString)
				End If
			Catch l_Err As Exception
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8010]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8010]" + l_Err.Message)
				End If
				
			End Try
		End Sub
		
		' PROCEDURE: m_ViewModTask
		'
		' DESCRIPTION: Mettre en forme le flux xml de la vue pour les Mod Task
		'
		' PARAMETRES:
		'               p_oCmd :    Command Active
		' 				p_strIdAp :	Id de la cible
		'       		p_strIdTask : 	Id de la Task
		'           
		' VALEUR RETOURNEE
		Private Sub m_ViewModTask(ByRef p_oCmd As ADODB.Command, ByVal p_strXml As StringBuilder, ByVal p_strIdAp As String, ByVal p_strIdTask As String)
			' Appends the stored state of one task to the view XML in three stages on the caller's
			' command. First its AP_TASK row, then every AP_TASK_DATA name/value row, then either
			' its stored schedule (RUNTASK 0) or the same defaults a new task gets. Each stage
			' reuses l_strSQL and l_rs and closes the recordset before the next query.
			Dim l_strSQL As New System.Text.StringBuilder("", 1024)
			Dim l_rs As ADODB.Recordset = Nothing
			' A value of -1 marks "no AP_TASK row found". Since it is not 0, a task id that does
			' not belong to the given IDAP gets the default schedule instead of a stored one.
			Dim l_iRunTask As Integer = -1
			' Stays 0 when no AP_TASK_CAL row exists, which skips the AP_TASK_CAL_DATA query.
			Dim l_lngIdCal As Long = 0
			Try
				''''''''''''''''''''''''''''''
				' recuperer les infos globales
				''''''''''''''''''''''''''''''
				l_strSQL.Append("SELECT TASKPOS,LABEL,TASKTYPE,RUNTASK,MODEGESTBATCH FROM AP_TASK WHERE IDTASK = ")
				l_strSQL.Append(m_SqlNum(p_strIdTask))
				l_strSQL.Append(" AND IDAP = ")
				l_strSQL.Append(m_SqlNum(p_strIdAp))
				p_oCmd.CommandText = l_strSQL.ToString
				l_strSQL.Remove(0, l_strSQL.Length)
				l_rs = p_oCmd.Execute
				If Not l_rs.EOF Then
					p_strXml.Append("<taskpos>")
					p_strXml.Append(l_rs.Fields("TASKPOS").Value.ToString)
					p_strXml.Append("</taskpos>")
					p_strXml.Append("<tasklabel><![CDATA[")
					p_strXml.Append(l_rs.Fields("LABEL").Value.ToString)
					p_strXml.Append("]]></tasklabel>")
					p_strXml.Append("<tasktype>")
					p_strXml.Append(l_rs.Fields("TASKTYPE").Value.ToString)
					p_strXml.Append("</tasktype>")
					p_strXml.Append("<runtask>")
					p_strXml.Append(l_rs.Fields("RUNTASK").Value.ToString)
					p_strXml.Append("</runtask>")
					p_strXml.Append("<modegestbatch>")
					p_strXml.Append(l_rs.Fields("MODEGESTBATCH").Value.ToString)
					p_strXml.Append("</modegestbatch>")
					' RUNTASK is read again as a number to choose the schedule stage below; a null
					' value would make CInt throw.
					l_iRunTask = CInt(l_rs.Fields("RUNTASK").Value)
				End If
				l_rs.Close()
				l_rs = Nothing
				''''''''''''''''''''''''''''''''''
				' recuperer les infos des filtres
				''''''''''''''''''''''''''''''''''
				l_strSQL.Append("SELECT * FROM AP_TASK_DATA WHERE IDTASK =")
				l_strSQL.Append(m_SqlNum(p_strIdTask))
				p_oCmd.CommandText = l_strSQL.ToString
				l_strSQL.Remove(0, l_strSQL.Length)
				l_rs = p_oCmd.Execute
				' Each row is one setting. DATANAME, lowercased, gives the element name, and
				' whichever typed column is non-null gives the value. A null column's
				' Value.ToString() is empty, so it is skipped. For example, DATANAME 'ctrlgrp1'
				' with TVARCHAR 'A' becomes <ctrlgrp1><![CDATA[A]]></ctrlgrp1>, and 'OBX_ACCOUNT'
				' becomes <obx_account>. A row with two non-null columns would produce two
				' elements with the same name.
				While Not l_rs.EOF
					If Not String.IsNullOrEmpty(l_rs.Fields("TINTEGER").Value.ToString()) Then
						p_strXml.Append("<")
						p_strXml.Append(l_rs.Fields("DATANAME").Value.ToString().ToLower())
						p_strXml.Append(">")
						p_strXml.Append(l_rs.Fields("TINTEGER").Value.ToString())
						p_strXml.Append("</")
						p_strXml.Append(l_rs.Fields("DATANAME").Value.ToString().ToLower())
						p_strXml.Append(">")
					End If
					If Not String.IsNullOrEmpty(l_rs.Fields("TSHORT").Value.ToString()) Then
						p_strXml.Append("<")
						p_strXml.Append(l_rs.Fields("DATANAME").Value.ToString().ToLower())
						p_strXml.Append(">")
						p_strXml.Append(l_rs.Fields("TSHORT").Value.ToString())
						p_strXml.Append("</")
						p_strXml.Append(l_rs.Fields("DATANAME").Value.ToString().ToLower())
						p_strXml.Append(">")
					End If
					' Datetime values are written as a date only: month-first under the US locale
					' check and day-first otherwise, matching how the save side splits them back.
					If Not String.IsNullOrEmpty(l_rs.Fields("TDATETIME").Value.ToString()) Then
						p_strXml.Append("<")
						p_strXml.Append(l_rs.Fields("DATANAME").Value.ToString().ToLower())
						p_strXml.Append(">")
						If GetThreadLocale = CLocaleId.CEnglish_United_States Then
							p_strXml.Append(CDate(l_rs.Fields("TDATETIME").Value).ToString("MM/dd/yyyy"))
						Else
							p_strXml.Append(CDate(l_rs.Fields("TDATETIME").Value).ToString("dd/MM/yyyy"))
						End If
						p_strXml.Append("</")
						p_strXml.Append(l_rs.Fields("DATANAME").Value.ToString().ToLower())
						p_strXml.Append(">")
					End If
					' Only text values are wrapped in CDATA, so characters such as < or & in a
					' stored string are kept as literal text inside the element.
					If Not String.IsNullOrEmpty(l_rs.Fields("TVARCHAR").Value.ToString()) Then
						p_strXml.Append("<")
						p_strXml.Append(l_rs.Fields("DATANAME").Value.ToString().ToLower())
						p_strXml.Append("><![CDATA[")
						p_strXml.Append(l_rs.Fields("TVARCHAR").Value.ToString())
						p_strXml.Append("]]></")
						p_strXml.Append(l_rs.Fields("DATANAME").Value.ToString().ToLower())
						p_strXml.Append(">")
					End If
					If Not String.IsNullOrEmpty(l_rs.Fields("TFLOAT").Value.ToString()) Then
						p_strXml.Append("<")
						p_strXml.Append(l_rs.Fields("DATANAME").Value.ToString().ToLower())
						p_strXml.Append(">")
						p_strXml.Append(l_rs.Fields("TFLOAT").Value.ToString())
						p_strXml.Append("</")
						p_strXml.Append(l_rs.Fields("DATANAME").Value.ToString().ToLower())
						p_strXml.Append(">")
					End If
					l_rs.MoveNext()
				End While
				l_rs.Close()
				l_rs = Nothing
				''''''''''''''''''''''''''''''''''''''''''''''
				' recuperer les infos sur la planification
				''''''''''''''''''''''''''''''''''''''''''''''
				If l_iRunTask = 0 Then
					l_strSQL.Append("SELECT * FROM AP_TASK_CAL WHERE IDTASK =")
					l_strSQL.Append(m_SqlNum(p_strIdTask))
					p_oCmd.CommandText = l_strSQL.ToString
					l_strSQL.Remove(0, l_strSQL.Length)
					l_rs = p_oCmd.Execute
					' Only the first AP_TASK_CAL row is read. IDCAL is kept even when STARTDAYHOUR
					' is null; in that case starthour, startdate and period are left out.
					If Not l_rs.EOF Then
						l_lngIdCal = CLng(l_rs.Fields("IDCAL").Value)
						If Not String.IsNullOrEmpty(l_rs.Fields("STARTDAYHOUR").Value.ToString()) Then
							p_strXml.Append("<starthour>")
							' One datetime column holds both parts. HH:mm gives the 24-hour time,
							' for example 14:30, and the date part is formatted as for the data
							' rows above.
							p_strXml.Append(CDate(l_rs.Fields("STARTDAYHOUR").Value).ToString("HH:mm"))
							p_strXml.Append("</starthour>")
							p_strXml.Append("<startdate>")
							If GetThreadLocale = CLocaleId.CEnglish_United_States Then
								p_strXml.Append(CDate(l_rs.Fields("STARTDAYHOUR").Value).ToString("MM/dd/yyyy"))
							Else
								p_strXml.Append(CDate(l_rs.Fields("STARTDAYHOUR").Value).ToString("dd/MM/yyyy"))
							End If
							p_strXml.Append("</startdate>")
							p_strXml.Append("<period>")
							' CALTYPE is appended as the raw field value. It holds the PERIOD code
							' that m_insertStartTask stored.
							p_strXml.Append(l_rs.Fields("CALTYPE").Value)
							p_strXml.Append("</period>")
						End If
					End If
					l_rs.Close()
					l_rs = Nothing
					''''''''''''''''''''''''''''''''''''''''''''''''''''
					' recuperer les infos planification par periodicite
					''''''''''''''''''''''''''''''''''''''''''''''''''''
					If l_lngIdCal <> 0 Then
						l_strSQL.Append("SELECT * FROM AP_TASK_CAL_DATA WHERE IDCAL = ")
						l_strSQL.Append(l_lngIdCal.ToString)
						p_oCmd.CommandText = l_strSQL.ToString
						l_strSQL.Remove(0, l_strSQL.Length)
						l_rs = p_oCmd.Execute
						While Not l_rs.EOF
							If Not String.IsNullOrEmpty(l_rs.Fields("TINTEGER").Value.ToString()) Then
								p_strXml.Append("<")
								p_strXml.Append(l_rs.Fields("DATANAME").Value.ToString().ToLower())
								p_strXml.Append(">")
								p_strXml.Append(l_rs.Fields("TINTEGER").Value.ToString())
								p_strXml.Append("</")
								p_strXml.Append(l_rs.Fields("DATANAME").Value.ToString().ToLower())
								p_strXml.Append(">")
							End If
							If Not String.IsNullOrEmpty(l_rs.Fields("TSHORT").Value.ToString) Then
								p_strXml.Append("<")
								p_strXml.Append(l_rs.Fields("DATANAME").Value.ToString().ToLower())
								p_strXml.Append(">")
								p_strXml.Append(l_rs.Fields("TSHORT").Value.ToString)
								p_strXml.Append("</")
								p_strXml.Append(l_rs.Fields("DATANAME").Value.ToString().ToLower())
								p_strXml.Append(">")
							End If
							If Not String.IsNullOrEmpty(l_rs.Fields("TDATETIME").Value.ToString) Then
								p_strXml.Append("<")
								p_strXml.Append(l_rs.Fields("DATANAME").Value.ToString().ToLower())
								p_strXml.Append(">")
								If GetThreadLocale = CLocaleId.CEnglish_United_States Then
									p_strXml.Append(CDate(l_rs.Fields("TDATETIME").Value).ToString("MM/dd/yyyy"))
								Else
									p_strXml.Append(CDate(l_rs.Fields("TDATETIME").Value).ToString("dd/MM/yyyy"))
								End If
								p_strXml.Append("</")
								p_strXml.Append(l_rs.Fields("DATANAME").Value.ToString().ToLower())
								p_strXml.Append(">")
							End If
							l_rs.MoveNext()
						End While
						l_rs.Close()
						l_rs = Nothing
					End If
				Else
					' Tasks with a RUNTASK other than 0, or with no AP_TASK row, get today's
					' defaults so the schedule part of the form is still filled.
					m_initPlanifie(p_strXml)
				End If
				l_strSQL = Nothing
			Catch l_Err As Exception
				' Fresh Nothing references are passed so that FreeDbContext releases only the
				' recordset. The command and connection belong to the caller, which handles them
				' in its own catch.
				Dim l_oCmd As ADODB.Command = Nothing
				Dim l_oCnWork As ADODB.Connection = Nothing
				Call FreeDbContext(l_rs, l_oCmd, l_oCnWork, 0)
				l_strSQL = Nothing
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8011]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8011]" + l_Err.Message)
				End If
				
			End Try
		End Sub
		
		' FONCTION: ImplViewTask
		'
		' DESCRIPTION: Vue AddTask ou ModTask
		'
		' PARAMETRES:
		'       	p_strCmd : 	Commande Client
		'       	p_arrValues : 	Tableau des valeurs
		'           
		' VALEUR RETOURNEE
		' 	ImplViewTask : 	La vue
		Public Function ImplViewTask(ByVal p_strCmd As String, ByRef p_arrValues As REQUESTDATA) As String
			' Entry point for the add/modify task view. It opens its own connection and writes
			' <cmd>, then the lists from GetLstNotif, GetLstSchemaRp, GetFilterPay and
			' GetModelPay, then a <values> block that depends on DATATYPE and on whether p_strCmd
			' is ADDTASK or MODTASK. All these helpers share l_cmdWork, so they run one after
			' another on the same connection.
			Dim l_strXmlTask As New System.Text.StringBuilder("", 4096)
			Dim l_cnWork As New ADODB.Connection
			Dim l_cmdWork As New ADODB.Command
			ImplViewTask = ""
			Try
				InitCommand(l_cmdWork, True)
				l_cnWork.CursorLocation = CursorLocationEnum.adUseClient
				l_cnWork.Open(Dsn_Fi)
				InitConnection(l_cnWork)
				l_cmdWork.ActiveConnection = l_cnWork
				l_strXmlTask.Append("<cmd>")
				' p_strCmd is written into <cmd> without escaping and is then compared exactly.
				' Only the upper-case ADDTASK and MODTASK fill <values> beyond <openid>.
				l_strXmlTask.Append(p_strCmd)
				l_strXmlTask.Append("</cmd>")
				GetLstNotif(l_cmdWork, l_strXmlTask, Entity_Name)
				' DATATYPE must be present: its ToString is called here and again below, and
				' Nothing would throw into the [8001] report.
				GetLstSchemaRp(l_cmdWork, l_strXmlTask, Entity_Name, p_arrValues.Item("DATATYPE").ToString)
				' IDCATLST is defaulted to an empty string in the caller's REQUESTDATA, which is
				' passed ByRef, so it stays set after this call returns and the later ToString
				' calls cannot meet Nothing.
				If p_arrValues.Item("IDCATLST") Is Nothing Then
					p_arrValues.Item("IDCATLST") = ""
				End If
				' APLEVEL selects the argument pair. "0" passes "2" to GetFilterPay and "1" to
				' GetModelPay. A value such as "1", for which String.Compare returns 1, passes "3"
				' and "2" instead. A value that compares before "0" adds neither list.
				If String.Compare(p_arrValues.Item("APLEVEL").ToString, "0") = 0 Then
					GetFilterPay(l_cmdWork, l_strXmlTask, Entity_Name, User_Name, p_arrValues.Item("DATATYPE").ToString, p_arrValues.Item("IDCATLST").ToString, "2")
					GetModelPay(l_cmdWork, l_strXmlTask, Entity_Name, User_Name, "1", p_arrValues.Item("DATATYPE").ToString)
				ElseIf String.Compare(p_arrValues.Item("APLEVEL").ToString, "0") = 1 Then
					GetFilterPay(l_cmdWork, l_strXmlTask, Entity_Name, User_Name, p_arrValues.Item("DATATYPE").ToString, p_arrValues.Item("IDCATLST").ToString, "3")
					GetModelPay(l_cmdWork, l_strXmlTask, Entity_Name, User_Name, "2", p_arrValues.Item("DATATYPE").ToString)
				End If
				
				l_strXmlTask.Append("<values>")
				' <openid> is fixed by DATATYPE: 47 for "6", 450 for "7", and 45 for anything
				' else.
				If String.Compare(p_arrValues.Item("DATATYPE").ToString, "6") = 0 Then
					l_strXmlTask.Append("<openid>47</openid>")
				ElseIf String.Compare(p_arrValues.Item("DATATYPE").ToString, "7") = 0 Then
					l_strXmlTask.Append("<openid>450</openid>")
				Else
					l_strXmlTask.Append("<openid>45</openid>")
				End If
				' ADDTASK goes through m_ViewAddTask, which shows either defaults or an existing
				' task. MODTASK always reads the stored task and needs both IDAP and IDTASK.
				If String.Compare(p_strCmd, "ADDTASK") = 0 Then
					m_ViewAddTask(l_cmdWork, l_strXmlTask, p_arrValues)
				ElseIf String.Compare(p_strCmd, "MODTASK") = 0 Then
					m_ViewModTask(l_cmdWork, l_strXmlTask, p_arrValues.Item("IDAP").ToString, p_arrValues.Item("IDTASK").ToString)
				End If
				l_strXmlTask.Append("</values>")
				' Cleanup follows the other entry points: drop the command reference, close the
				' connection, then publish the XML. On failure the result stays an empty string.
				l_cmdWork = Nothing
				l_cnWork.Close()
				l_cnWork = Nothing
				ImplViewTask = l_strXmlTask.ToString
			Catch l_Err As Exception
				Dim l_rs As ADODB.Recordset = Nothing
				Call FreeDbContext(l_rs, l_cmdWork, l_cnWork, 0)
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8001]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8001]" + l_Err.Message)
				End If
				
			End Try
		End Function
		
		' PROCEDURE: m_insertEnrichdata
		'
		' DESCRIPTION: Créer/Modifier les filtres pour la Task d'enrichissement
		'
		' PARAMETRES:
		'       	p_arrValues : 	Tableau des valeurs
		' 			p_oCmd: command active
		'           
		' VALEUR RETOURNEE
		Private Sub m_insertEnrichdata(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal p_lngIdTask As Long)
			' Saves the settings of a TASKTYPE 1 task. It deletes all of the task's AP_TASK_DATA
			' rows and inserts one DATANAME row per supplied value, replacing the stored set with
			' what this request sent. Flags go to TSHORT after m_SqlNum, and the model name goes
			' to TVARCHAR with its quotes doubled. Runs on the caller's command, so it is inside
			' the caller's transaction for create and modify.
			Dim l_strSQL As New System.Text.StringBuilder("", 1024)
			Try
				' Deleting first means resending the same values leaves the same rows, and any
				' value omitted from the request disappears from storage.
				l_strSQL.Append("DELETE FROM AP_TASK_DATA WHERE IDTASK = ")
				l_strSQL.Append(p_lngIdTask.ToString)
				p_oCmd.CommandText = l_strSQL.ToString
				p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				l_strSQL.Remove(0, l_strSQL.Length)
				' apply_model is tested only for Nothing, so a present but empty value reaches
				' m_SqlNum, which throws, and the save fails with [8003]. By contrast,
				' model_for_nocat and enrichdatarpt are skipped when empty.
				If Not p_arrValues.Item("apply_model") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('apply_model',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("apply_model").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("apply_model_for_nocat") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('apply_model_for_nocat',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("apply_model_for_nocat").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' modele pour l'enrichissement
				If Not p_arrValues.Item("model_for_nocat") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("model_for_nocat").ToString) Then
					' Text is stored as an N'...' Unicode literal with each single quote doubled,
					' so l'achat becomes N'l''achat'.
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('model_for_nocat',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("model_for_nocat").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' force ?craser
				If Not p_arrValues.Item("force_model_values") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('force_model_values',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("force_model_values").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("enrichdatarpt") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("enrichdatarpt").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('enrichdatarpt',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("enrichdatarpt").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				l_strSQL = Nothing
			Catch l_Err As Exception
				l_strSQL = Nothing
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8003]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8003]" + l_Err.Message)
				End If
				
			End Try
			
		End Sub
		
		' PROCEDURE: m_insertCtrldata
		'
		' DESCRIPTION: Créer/Modifier les filtres pour la Task de controle
		'
		' PARAMETRES:
		'       	p_arrValues : 	Tableau des valeurs
		'           
		' VALEUR RETOURNEE
		Private Sub m_insertCtrldata(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal p_lngIdTask As Long)
			' Uses the same replace-all pattern for TASKTYPE 2. TSHORT holds ctrlsendrpt,
			' ctrlsendonlyerr, ctrlrpt and ctrldateexec; TVARCHAR holds ctrlgrp1, ctrlgrp2 and
			' ctrlrptlevel.
			Dim l_strSQL As New System.Text.StringBuilder("", 1024)
			Try
				l_strSQL.Append("DELETE FROM AP_TASK_DATA WHERE IDTASK = ")
				l_strSQL.Append(p_lngIdTask.ToString)
				p_oCmd.CommandText = l_strSQL.ToString
				p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				l_strSQL.Remove(0, l_strSQL.Length)
				' ctrlsendrpt is checked only for Nothing, so an empty string fails in m_SqlNum.
				' The other numeric keys below skip empty values.
				If Not p_arrValues.Item("ctrlsendrpt") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('ctrlsendrpt',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("ctrlsendrpt").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' ajout dans la table des params du group by1
				If Not p_arrValues.Item("ctrlgrp1") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("ctrlgrp1").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('ctrlgrp1',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("ctrlgrp1").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("ctrlgrp2") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("ctrlgrp2").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('ctrlgrp2',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("ctrlgrp2").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("ctrlsendonlyerr") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("ctrlsendonlyerr").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('ctrlsendonlyerr',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("ctrlsendonlyerr").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("ctrlrpt") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("ctrlrpt").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('ctrlrpt',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("ctrlrpt").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
					' ctrlrptlevel is nested under ctrlrpt: it is stored only when ctrlrpt is
					' present and non-empty, whatever the request sends for ctrlrptlevel on its
					' own.
					If Not p_arrValues.Item("ctrlrptlevel") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("ctrlrptlevel").ToString) Then
						l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('ctrlrptlevel',")
						l_strSQL.Append(p_lngIdTask.ToString)
						l_strSQL.Append(",N'")
						l_strSQL.Append(p_arrValues.Item("ctrlrptlevel").ToString.Replace("'", "''"))
						l_strSQL.Append("')")
						p_oCmd.CommandText = l_strSQL.ToString
						p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
						l_strSQL.Remove(0, l_strSQL.Length)
					End If
				End If
				If Not p_arrValues.Item("ctrldateexec") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("ctrldateexec").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('ctrldateexec',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("ctrldateexec").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				l_strSQL = Nothing
			Catch l_Err As Exception
				l_strSQL = Nothing
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8004]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8004]" + l_Err.Message)
				End If
				
			End Try
			
		End Sub
		
		' PROCEDURE: m_insertModmass
		'
		' DESCRIPTION: Créer/Modifier les filtres pour la Task de modification de masse pay
		'
		' PARAMETRES:
		'       	p_arrValues : 	Tableau des valeurs
		'           
		' VALEUR RETOURNEE
		Private Sub m_insertModmass(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal p_lngIdTask As Long)
			' Saves the TASKTYPE 3 settings with the same delete-then-insert pattern. TINTEGER
			' holds modmassfilter, TSHORT holds flags and small numbers, TVARCHAR holds the
			' account texts, and TDATETIME holds the two dates od1 and nd1. Those dates arrive as
			' text split on '/' and are rebuilt as ODBC timestamp literals according to the thread
			' locale.
			Dim l_strSQL As New System.Text.StringBuilder("", 4096)
			Dim l_arrDATE As String()
			Try
				'code metier pour la modif de masse
				l_strSQL.Append("DELETE FROM AP_TASK_DATA WHERE IDTASK = ")
				l_strSQL.Append(p_lngIdTask.ToString)
				p_oCmd.CommandText = l_strSQL.ToString
				p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				l_strSQL.Remove(0, l_strSQL.Length)
				' modmassfilter, activedate, olddate and activeacct are tested only for Nothing.
				' An empty value for any of them makes m_SqlNum throw, and the save fails with
				' [8005].
				If Not p_arrValues.Item("modmassfilter") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TINTEGER) VALUES ('modmassfilter',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("modmassfilter").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("activedate") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('activedate',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("activedate").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("olddate") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('olddate',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("olddate").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' db
				If Not p_arrValues.Item("od1") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("od1").ToString) Then
					' The date text is expected as three '/'-separated parts with the year last;
					' fewer parts make the access to index 2 throw. Each part goes through
					' m_SqlNum, so letters also fail.
					l_arrDATE = p_arrValues.Item("od1").ToString.Split("/")
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TDATETIME) VALUES ('od1',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append("{ts '")
					l_strSQL.Append(m_SqlNum(l_arrDATE(2)))
					l_strSQL.Append("-")
					' Under the US locale check the parts are read as month/day/year, otherwise as
					' day/month/year. Single-digit parts are padded to two digits. For example,
					' non-US "5/3/Y" becomes {ts 'Y-03-05 00:00:00'} and US "5/3/Y" becomes {ts
					' 'Y-05-03 00:00:00'}.
					If GetThreadLocale = CLocaleId.CEnglish_United_States Then
						If l_arrDATE(0).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrDATE(0)))
						l_strSQL.Append("-")
						If l_arrDATE(1).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrDATE(1)))
					Else
						If l_arrDATE(1).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrDATE(1)))
						l_strSQL.Append("-")
						If l_arrDATE(0).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrDATE(0)))
					End If
					' The time is fixed at midnight. The closing quote and brace are followed by
					' the ')' that ends the VALUES list.
					l_strSQL.Append(" 00:00:00'})")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' horizon
				If Not p_arrValues.Item("od2") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("od2").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('od2',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("od2").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' inclus/exclus
				If Not p_arrValues.Item("od3") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("od3").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('od3',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("od3").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' nd
				If Not p_arrValues.Item("newdate") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("newdate").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('newdate',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("newdate").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' nd1
				If Not p_arrValues.Item("nd1") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("nd1").ToString) Then
					' nd1 is built exactly like od1 above: same '/' split, same locale-dependent
					' order, and a midnight timestamp.
					l_arrDATE = p_arrValues.Item("nd1").ToString.Split("/")
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TDATETIME) VALUES ('nd1',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append("{ts '")
					l_strSQL.Append(m_SqlNum(l_arrDATE(2)))
					l_strSQL.Append("-")
					If GetThreadLocale = CLocaleId.CEnglish_United_States Then
						If l_arrDATE(0).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrDATE(0)))
						l_strSQL.Append("-")
						If l_arrDATE(1).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrDATE(1)))
					Else
						If l_arrDATE(1).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrDATE(1)))
						l_strSQL.Append("-")
						If l_arrDATE(0).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrDATE(0)))
					End If
					l_strSQL.Append(" 00:00:00'})")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' nd2
				If Not p_arrValues.Item("nd2") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("nd2").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('nd2',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("nd2").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("activeacct") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('activeacct',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("activeacct").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("oldcpte") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("oldcpte").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('oldcpte',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("oldcpte").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("oc1") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("oc1").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('oc1',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("oc1").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("oclist") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("oclist").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('oclist',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("oclist").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("OBX_ACCOUNT_TO") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("OBX_ACCOUNT_TO").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('OBX_ACCOUNT_TO',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("OBX_ACCOUNT_TO").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("OBX_ACCOUNT_TO_LABEL") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("OBX_ACCOUNT_TO_LABEL").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('OBX_ACCOUNT_TO_LABEL',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("OBX_ACCOUNT_TO_LABEL").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("OBX_ACCOUNT") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("OBX_ACCOUNT").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('OBX_ACCOUNT',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("OBX_ACCOUNT").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("OBX_ACCOUNT_LABEL") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("OBX_ACCOUNT_LABEL").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('OBX_ACCOUNT_LABEL',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("OBX_ACCOUNT_LABEL").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("OBX_ACCOUNT_ORDERPAY") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("OBX_ACCOUNT_ORDERPAY").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('OBX_ACCOUNT_ORDERPAY',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("OBX_ACCOUNT_ORDERPAY").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("OBX_ACCOUNT_ORDERPAY_LABEL") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("OBX_ACCOUNT_ORDERPAY_LABEL").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('OBX_ACCOUNT_ORDERPAY_LABEL',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("OBX_ACCOUNT_ORDERPAY_LABEL").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' bankemet is stored as TSHORT 1 only for the exact, case-sensitive text YES. Any
				' other value, or none, stores no row, so the view then has no bankemet element.
				If Not p_arrValues.Item("bankemet") Is Nothing AndAlso String.Compare(p_arrValues.Item("bankemet").ToString, "YES") = 0 Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('bankemet',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",1)")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				'AC-3762 : Component pourcentage co contrats affaires
				If Not p_arrValues.Item("CPTEADEBIT") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("CPTEADEBIT").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('CPTEADEBIT',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("CPTEADEBIT").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("CPTEACREDIT") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("CPTEACREDIT").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('CPTEACREDIT',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("CPTEACREDIT").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("CPTECOURANT") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("CPTECOURANT").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('CPTECOURANT',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("CPTECOURANT").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' rapport de modification
				If Not p_arrValues.Item("modmassrpt") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("modmassrpt").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('modmassrpt',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("modmassrpt").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				l_strSQL = Nothing
			Catch l_Err As Exception
				l_strSQL = Nothing
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8005]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8005]" + l_Err.Message)
				End If
				
			End Try
			
		End Sub
		
		' PROCEDURE: m_insertModmassrm
		'
		' DESCRIPTION: Créer/Modifier les filtres pour la Task de modification de masse pay
		'
		' PARAMETRES:
		'       	p_arrValues : 	Tableau des valeurs
		'           
		' VALEUR RETOURNEE
		Private Sub m_insertModmassrm(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal p_lngIdTask As Long)
			' This is the rm variant of the TASKTYPE 3 save, used for TASKTYPE 8. It has the same
			' structure and date handling, with keys suffixed rm and the keys activemotifrm,
			' oldmotifrm and newmotifrm in place of the account keys.
			Dim l_strSQL As New System.Text.StringBuilder("", 4096)
			Dim l_arrDATE As String()
			Try
				'code metier pour la modif de masse
				l_strSQL.Append("DELETE FROM AP_TASK_DATA WHERE IDTASK = ")
				l_strSQL.Append(p_lngIdTask.ToString)
				p_oCmd.CommandText = l_strSQL.ToString
				p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				l_strSQL.Remove(0, l_strSQL.Length)
				' modmassfilterrm, activedaterm, olddaterm and activemotifrm are checked only for
				' Nothing, so empty values fail in m_SqlNum and the save reports [8016].
				If Not p_arrValues.Item("modmassfilterrm") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TINTEGER) VALUES ('modmassfilterrm',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("modmassfilterrm").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("activedaterm") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('activedaterm',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("activedaterm").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("olddaterm") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('olddaterm',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("olddaterm").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' db
				If Not p_arrValues.Item("od1rm") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("od1rm").ToString) Then
					' Uses the same '/' split and locale-dependent day/month order as od1 in
					' m_insertModmass, producing a midnight ODBC timestamp.
					l_arrDATE = p_arrValues.Item("od1rm").ToString.Split("/")
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TDATETIME) VALUES ('od1rm',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append("{ts '")
					l_strSQL.Append(m_SqlNum(l_arrDATE(2)))
					l_strSQL.Append("-")
					If GetThreadLocale = CLocaleId.CEnglish_United_States Then
						If l_arrDATE(0).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrDATE(0)))
						l_strSQL.Append("-")
						If l_arrDATE(1).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrDATE(1)))
					Else
						If l_arrDATE(1).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrDATE(1)))
						l_strSQL.Append("-")
						If l_arrDATE(0).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrDATE(0)))
					End If
					l_strSQL.Append(" 00:00:00'})")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' horizon
				If Not p_arrValues.Item("od2rm") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("od2rm").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('od2rm',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("od2rm").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' inclus/exclus
				If Not p_arrValues.Item("od3rm") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("od3rm").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('od3rm',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("od3rm").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' nd
				If Not p_arrValues.Item("newdaterm") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("newdaterm").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('newdaterm',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("newdaterm").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' nd1
				If Not p_arrValues.Item("nd1rm") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("nd1rm").ToString) Then
					l_arrDATE = p_arrValues.Item("nd1rm").ToString.Split("/")
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TDATETIME) VALUES ('nd1rm',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append("{ts '")
					l_strSQL.Append(m_SqlNum(l_arrDATE(2)))
					l_strSQL.Append("-")
					If GetThreadLocale = CLocaleId.CEnglish_United_States Then
						If l_arrDATE(0).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrDATE(0)))
						l_strSQL.Append("-")
						If l_arrDATE(1).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrDATE(1)))
					Else
						If l_arrDATE(1).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrDATE(1)))
						l_strSQL.Append("-")
						If l_arrDATE(0).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrDATE(0)))
					End If
					l_strSQL.Append(" 00:00:00'})")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' nd2
				If Not p_arrValues.Item("nd2rm") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("nd2rm").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('nd2rm',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("nd2rm").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("activemotifrm") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('activemotifrm',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("activemotifrm").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("oldmotifrm") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("oldmotifrm").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('oldmotifrm',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("oldmotifrm").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' Text values are skipped when empty, unlike activemotifrm above, which is only
				' tested for Nothing.
				If Not p_arrValues.Item("newmotifrm") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("newmotifrm").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('newmotifrm',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("newmotifrm").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				' rapport de modification
				If Not p_arrValues.Item("modmassrmrpt") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("modmassrmrpt").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('modmassrmrpt',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("modmassrmrpt").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				l_strSQL = Nothing
			Catch l_Err As Exception
				l_strSQL = Nothing
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8016]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8016]" + l_Err.Message)
				End If
				
			End Try
			
		End Sub
		
		
		' PROCEDURE: m_insertConstirm
		'
		' DESCRIPTION: Créer/Modifier les filtres pour la Task de constirm pay
		'
		' PARAMETRES:
		'       	p_arrValues : 	Tableau des valeurs
		'           
		' VALEUR RETOURNEE
		Private Sub m_insertConstirm(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal p_lngIdTask As Long)
			' TASKTYPE 4 keeps a single setting, constirmrpt, as TSHORT, skipped when empty. The
			' delete still runs, so a request without it clears any earlier value.
			Dim l_strSQL As New System.Text.StringBuilder("", 1024)
			Try
				l_strSQL.Append("DELETE FROM AP_TASK_DATA WHERE IDTASK = ")
				l_strSQL.Append(p_lngIdTask.ToString)
				p_oCmd.CommandText = l_strSQL.ToString
				p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				l_strSQL.Remove(0, l_strSQL.Length)
				If Not p_arrValues.Item("constirmrpt") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("constirmrpt").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('constirmrpt',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("constirmrpt").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				l_strSQL = Nothing
			Catch l_Err As Exception
				l_strSQL = Nothing
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8006]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8006]" + l_Err.Message)
				End If
				
			End Try
			
		End Sub
		
		' PROCEDURE: m_insertRegrpop
		'
		' DESCRIPTION: Créer/Modifier les filtres pour la Task de regroupement de pop pay
		'
		' PARAMETRES:
		'       	p_arrValues : 	Tableau des valeurs
		'           
		' VALEUR RETOURNEE
		Private Sub m_insertRegrpop(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal p_lngIdTask As Long)
			' TASKTYPE 10 follows the same single-key pattern with regrpoprpt; errors are reported
			' as [8018].
			Dim l_strSQL As New System.Text.StringBuilder("", 1024)
			Try
				l_strSQL.Append("DELETE FROM AP_TASK_DATA WHERE IDTASK = ")
				l_strSQL.Append(p_lngIdTask.ToString)
				p_oCmd.CommandText = l_strSQL.ToString
				p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				l_strSQL.Remove(0, l_strSQL.Length)
				If Not p_arrValues.Item("regrpoprpt") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("regrpoprpt").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('regrpoprpt',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("regrpoprpt").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				l_strSQL = Nothing
			Catch l_Err As Exception
				l_strSQL = Nothing
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8018]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8018]" + l_Err.Message)
				End If
				
			End Try
			
		End Sub
		
		' PROCEDURE: m_insertTranslatopfi
		'
		' DESCRIPTION: Créer/Modifier les filtres pour la Task de translatopring opfip pay
		'
		' PARAMETRES:
		'       	p_arrValues : 	Tableau des valeurs
		'           
		' VALEUR RETOURNEE
		Private Sub m_insertTranslatopfi(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal p_lngIdTask As Long)
			' TASKTYPE 11 follows the same single-key pattern with translatopfirpt only; errors
			' are reported as [8019].
			Dim l_strSQL As New System.Text.StringBuilder("", 1024)
			Try
				l_strSQL.Append("DELETE FROM AP_TASK_DATA WHERE IDTASK = ")
				l_strSQL.Append(p_lngIdTask.ToString)
				p_oCmd.CommandText = l_strSQL.ToString
				p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				l_strSQL.Remove(0, l_strSQL.Length)
				If Not p_arrValues.Item("translatopfirpt") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("translatopfirpt").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('translatopfirpt',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("translatopfirpt").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				l_strSQL = Nothing
			Catch l_Err As Exception
				l_strSQL = Nothing
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8019]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8019]" + l_Err.Message)
				End If
				
			End Try
			
		End Sub
		
		' PROCEDURE: m_insertTranslatopcp
		'
		' DESCRIPTION: Créer/Modifier les filtres pour la Task de translatopring opcp pay
		'
		' PARAMETRES:
		'       	p_arrValues : 	Tableau des valeurs
		'           
		' VALEUR RETOURNEE
		Private Sub m_insertTranslatopcp(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal p_lngIdTask As Long)
			' TASKTYPE 12 follows the same single-key pattern with translatopcprpt only; errors
			' are reported as [8020].
			Dim l_strSQL As New System.Text.StringBuilder("", 1024)
			Try
				l_strSQL.Append("DELETE FROM AP_TASK_DATA WHERE IDTASK = ")
				l_strSQL.Append(p_lngIdTask.ToString)
				p_oCmd.CommandText = l_strSQL.ToString
				p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				l_strSQL.Remove(0, l_strSQL.Length)
				If Not p_arrValues.Item("translatopcprpt") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("translatopcprpt").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('translatopcprpt',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("translatopcprpt").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				l_strSQL = Nothing
			Catch l_Err As Exception
				l_strSQL = Nothing
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8020]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8020]" + l_Err.Message)
				End If
				
			End Try
			
		End Sub
		
		' PROCEDURE: m_insertMiseadispo
		'
		' DESCRIPTION: Créer/Modifier les filtres pour la Task de mise a dispo pay
		'
		' PARAMETRES:
		'       	p_arrValues : 	Tableau des valeurs
		'           
		' VALEUR RETOURNEE
		Private Sub m_insertMiseadispo(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal p_lngIdTask As Long)
			' TASKTYPE 6 stores actioncplmntii and miseadisporpt, both as TSHORT and both skipped
			' when empty. This save fails only on a non-numeric value, never on an empty one.
			Dim l_strSQL As New System.Text.StringBuilder("", 1024)
			Try
				'code metier
				l_strSQL.Append("DELETE FROM AP_TASK_DATA WHERE IDTASK = ")
				l_strSQL.Append(p_lngIdTask.ToString)
				p_oCmd.CommandText = l_strSQL.ToString
				p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				l_strSQL.Remove(0, l_strSQL.Length)
				If Not p_arrValues.Item("actioncplmntii") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("actioncplmntii").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('actioncplmntii',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("actioncplmntii").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("miseadisporpt") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("miseadisporpt").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('miseadisporpt',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("miseadisporpt").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				l_strSQL = Nothing
			Catch l_Err As Exception
				l_strSQL = Nothing
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8014]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8014]" + l_Err.Message)
				End If
				
			End Try
			
		End Sub
		
		' PROCEDURE: m_insertMiseadispoCp
		'
		' DESCRIPTION: Créer/Modifier les filtres pour la Task de mise a dispo cp pay
		'
		' PARAMETRES:
		'       	p_arrValues : 	Tableau des valeurs
		'           
		' VALEUR RETOURNEE
		Private Sub m_insertMiseadispoCp(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal p_lngIdTask As Long)
			' TASKTYPE 9 stores madcpfilter as TINTEGER, tested only for Nothing so an empty value
			' fails, and miseadispocprpt as TSHORT, skipped when empty.
			Dim l_strSQL As New System.Text.StringBuilder("", 1024)
			Try
				l_strSQL.Append("DELETE FROM AP_TASK_DATA WHERE IDTASK = ")
				l_strSQL.Append(p_lngIdTask.ToString)
				p_oCmd.CommandText = l_strSQL.ToString
				p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				l_strSQL.Remove(0, l_strSQL.Length)
				' filtre pour la validation pi
				If Not p_arrValues.Item("madcpfilter") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TINTEGER) VALUES ('madcpfilter',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("madcpfilter").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("miseadispocprpt") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("miseadispocprpt").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('miseadispocprpt',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("miseadispocprpt").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				l_strSQL = Nothing
			Catch l_Err As Exception
				l_strSQL = Nothing
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8017]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8017]" + l_Err.Message)
				End If
				
			End Try
			
		End Sub
		
		' PROCEDURE: m_insertRp
		'
		' DESCRIPTION: Créer/Modifier les filtres pour la Task de rapprochement pay
		'
		' PARAMETRES:
		'       	p_arrValues : 	Tableau des valeurs
		'           
		' VALEUR RETOURNEE
		Private Sub m_insertRp(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal p_lngIdTask As Long)
			' TASKTYPE 7 stores schema as TINTEGER and rprpt as TSHORT. schema is written whenever
			' it is present, so a present but empty value is rejected by m_SqlNum.
			Dim l_strSQL As New System.Text.StringBuilder("", 1024)
			Try
				'code metier pour rp
				l_strSQL.Append("DELETE FROM AP_TASK_DATA WHERE IDTASK = ")
				l_strSQL.Append(p_lngIdTask.ToString)
				p_oCmd.CommandText = l_strSQL.ToString
				p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				l_strSQL.Remove(0, l_strSQL.Length)
				' modele pour le difference
				If Not p_arrValues.Item("schema") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TINTEGER) VALUES ('schema',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("schema").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				If Not p_arrValues.Item("rprpt") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("rprpt").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('rprpt',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("rprpt").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				l_strSQL = Nothing
			Catch l_Err As Exception
				l_strSQL = Nothing
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8015]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8015]" + l_Err.Message)
				End If
				
			End Try
			
		End Sub
		
		' PROCEDURE: m_insertStartTask
		'
		' DESCRIPTION: Créer/Modifier la partie planification
		'
		' PARAMETRES:
		'       	p_arrValues : 	Tableau des valeurs
		'           
		' VALEUR RETOURNEE
		Private Sub m_insertStartTask(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal p_lngIdTask As Long)
			' Rebuilds the run settings of a task; both create and modify call it after the
			' TASKTYPE helper. The task's AP_TASK_CAL rows are deleted, then RUNTASK decides: "0"
			' inserts a new AP_TASK_CAL row with its AP_TASK_CAL_DATA details, "2" adds ACTIONMANU
			' to AP_TASK_DATA, and any other value leaves the task without calendar rows.
			Dim l_strSQL As New System.Text.StringBuilder("", 4096)
			Dim l_arrStartDay As String()
			Dim l_date As Date = Nothing
			Dim l_strRecdate As String
			Dim l_strRandom As String
			Dim l_lngIdCal As Long
			Dim l_rd As New Random
			Try
				l_strSQL.Append("DELETE FROM AP_TASK_CAL WHERE IDTASK = ")
				l_strSQL.Append(p_lngIdTask.ToString)
				p_oCmd.CommandText = l_strSQL.ToString
				p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				l_strSQL.Remove(0, l_strSQL.Length)
				' The timestamp is formatted with InvariantInfo and escaped literal characters.
				' The result is always the text {ts 'yyyy-MM-dd HH:mm:ss'} with digits filled in,
				' whatever the thread culture, and it is placed into SQL as is.
				l_date = Date.Now
				l_strRecdate = l_date.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
				l_date = Nothing
				'VI-213 Nous générons un nombre aléatoire pour différencier les lignes car la résolution de la date passée en argument ne suffit pas
				l_strRandom = l_rd.Next(l_rd.GetHashCode() And Integer.MaxValue).ToString()
				l_rd = Nothing
				' si le diff?ent sont coch? alors on active la tache sans planif
				If String.Compare(p_arrValues.Item("RUNTASK").ToString, "0") = 0 Then
					' STARTDATE is split on '/' and reassembled like the other dates, but the time
					' part comes from STARTHOUR. For example, "5/3/Y" with "14:30" under a non-US
					' locale gives {ts 'Y-03-05 14:30:00'}.
					l_arrStartDay = p_arrValues.Item("STARTDATE").ToString.Split("/")
					l_strSQL.Append("INSERT INTO AP_TASK_CAL (IDTASK,RECDATE,RANDOM,STARTDAYHOUR,CALTYPE) VALUES (")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(l_strRecdate)
					'VI-213 Ajout d'un random concatené à la date passé en argument pour la différenciée des lignes
					l_strSQL.Append(",")
					l_strSQL.Append(l_strRandom)
					l_strSQL.Append(",")
					l_strSQL.Append("{ts '")
					l_strSQL.Append(m_SqlNum(l_arrStartDay(2)))
					l_strSQL.Append("-")
					If GetThreadLocale = CLocaleId.CEnglish_United_States Then
						If l_arrStartDay(0).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrStartDay(0)))
						l_strSQL.Append("-")
						If l_arrStartDay(1).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrStartDay(1)))
					Else
						If l_arrStartDay(1).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrStartDay(1)))
						l_strSQL.Append("-")
						If l_arrStartDay(0).Length = 1 Then
							l_strSQL.Append("0")
						End If
						l_strSQL.Append(m_SqlNum(l_arrStartDay(0)))
					End If
					l_strSQL.Append(" ")
					' STARTHOUR does not go through m_SqlNum because it contains a colon; only its
					' single quotes are doubled. The ":00" appended after it supplies the seconds,
					' so the value is expected as HH:mm.
					l_strSQL.Append(p_arrValues.Item("STARTHOUR").ToString.Replace("'", "''"))
					l_strSQL.Append(":00'}")
					l_strSQL.Append(",")
					' PERIOD is stored as CALTYPE on the calendar row, which m_ViewModTask shows
					' back as <period>. It also selects which detail keys are stored below.
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("PERIOD").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
					'VI-213 On choisit le recdate auquel on ajoute un random pour la récupération de l'idcal auquel on ajoute le taskID donc la récupération de l'id de la ligne est précise
					l_strSQL.Append("SELECT IDCAL FROM AP_TASK_CAL WHERE RECDATE = ")
					l_strSQL.Append(l_strRecdate)
					l_strSQL.Append(" AND RANDOM = ")
					l_strSQL.Append(l_strRandom)
					p_oCmd.CommandText = l_strSQL.ToString
					' The new IDCAL is read from the first field of the first row matching both
					' RECDATE and RANDOM. If no row matches, this read fails and the save is
					' reported as [8012].
					l_lngIdCal = CType(p_oCmd.Execute.Fields(0).Value, Long)
					l_strSQL.Remove(0, l_strSQL.Length)
					' For PERIOD "0", P0_DAYS is stored, and only when P0_DAYS equals "0" is the
					' P0_NB_DAYS count added, as TINTEGER. m_initPlanifie shows 1 for that count
					' by default.
					If String.Compare(p_arrValues.Item("PERIOD").ToString, "0") = 0 Then
						If Not p_arrValues.Item("P0_DAYS") Is Nothing Then
							l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P0_DAYS',")
							l_strSQL.Append(l_lngIdCal.ToString)
							l_strSQL.Append(",")
							l_strSQL.Append(m_SqlNum(p_arrValues.Item("P0_DAYS").ToString))
							l_strSQL.Append(")")
							p_oCmd.CommandText = l_strSQL.ToString
							p_oCmd.Execute()
							l_strSQL.Remove(0, l_strSQL.Length)
							If String.Compare(p_arrValues.Item("P0_DAYS").ToString, "0") = 0 Then
								If Not p_arrValues.Item("P0_NB_DAYS") Is Nothing Then
									l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TINTEGER) VALUES ('P0_NB_DAYS',")
									l_strSQL.Append(l_lngIdCal.ToString)
									l_strSQL.Append(",")
									l_strSQL.Append(m_SqlNum(p_arrValues.Item("P0_NB_DAYS").ToString))
									l_strSQL.Append(")")
									p_oCmd.CommandText = l_strSQL.ToString
									p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
									l_strSQL.Remove(0, l_strSQL.Length)
								End If
							End If
						End If
						' si semaine
					ElseIf String.Compare(p_arrValues.Item("PERIOD").ToString, "1") = 0 Then
						' For PERIOD "1", P1_WEEK and each of the seven day flags P1_LUN to P1_DIM
						' are stored when present. Their lowercased names are the tags that
						' m_initPlanifie emits for Monday through Sunday.
						If Not p_arrValues.Item("P1_WEEK") Is Nothing Then
							l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P1_WEEK',")
							l_strSQL.Append(l_lngIdCal.ToString)
							l_strSQL.Append(",")
							l_strSQL.Append(m_SqlNum(p_arrValues.Item("P1_WEEK").ToString))
							l_strSQL.Append(")")
							p_oCmd.CommandText = l_strSQL.ToString
							p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
							l_strSQL.Remove(0, l_strSQL.Length)
						End If
						If Not p_arrValues.Item("P1_LUN") Is Nothing Then
							l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P1_LUN',")
							l_strSQL.Append(l_lngIdCal.ToString)
							l_strSQL.Append(",")
							l_strSQL.Append(m_SqlNum(p_arrValues.Item("P1_LUN").ToString))
							l_strSQL.Append(")")
							p_oCmd.CommandText = l_strSQL.ToString
							p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
							l_strSQL.Remove(0, l_strSQL.Length)
						End If
						If Not p_arrValues.Item("P1_MAR") Is Nothing Then
							l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P1_MAR',")
							l_strSQL.Append(l_lngIdCal.ToString)
							l_strSQL.Append(",")
							l_strSQL.Append(m_SqlNum(p_arrValues.Item("P1_MAR").ToString))
							l_strSQL.Append(")")
							p_oCmd.CommandText = l_strSQL.ToString
							p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
							l_strSQL.Remove(0, l_strSQL.Length)
						End If
						If Not p_arrValues.Item("P1_MER") Is Nothing Then
							l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P1_MER',")
							l_strSQL.Append(l_lngIdCal.ToString)
							l_strSQL.Append(",")
							l_strSQL.Append(m_SqlNum(p_arrValues.Item("P1_MER").ToString))
							l_strSQL.Append(")")
							p_oCmd.CommandText = l_strSQL.ToString
							p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
							l_strSQL.Remove(0, l_strSQL.Length)
						End If
						If Not p_arrValues.Item("P1_JEU") Is Nothing Then
							l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P1_JEU',")
							l_strSQL.Append(l_lngIdCal.ToString)
							l_strSQL.Append(",")
							l_strSQL.Append(m_SqlNum(p_arrValues.Item("P1_JEU").ToString))
							l_strSQL.Append(")")
							p_oCmd.CommandText = l_strSQL.ToString
							p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
							l_strSQL.Remove(0, l_strSQL.Length)
						End If
						If Not p_arrValues.Item("P1_VEN") Is Nothing Then
							l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P1_VEN',")
							l_strSQL.Append(l_lngIdCal.ToString)
							l_strSQL.Append(",")
							l_strSQL.Append(m_SqlNum(p_arrValues.Item("P1_VEN").ToString))
							l_strSQL.Append(")")
							p_oCmd.CommandText = l_strSQL.ToString
							p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
							l_strSQL.Remove(0, l_strSQL.Length)
						End If
						If Not p_arrValues.Item("P1_SAM") Is Nothing Then
							l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P1_SAM',")
							l_strSQL.Append(l_lngIdCal.ToString)
							l_strSQL.Append(",")
							l_strSQL.Append(m_SqlNum(p_arrValues.Item("P1_SAM").ToString))
							l_strSQL.Append(")")
							p_oCmd.CommandText = l_strSQL.ToString
							p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
							l_strSQL.Remove(0, l_strSQL.Length)
						End If
						If Not p_arrValues.Item("P1_DIM") Is Nothing Then
							l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P1_DIM',")
							l_strSQL.Append(l_lngIdCal.ToString)
							l_strSQL.Append(",")
							l_strSQL.Append(m_SqlNum(p_arrValues.Item("P1_DIM").ToString))
							l_strSQL.Append(")")
							p_oCmd.CommandText = l_strSQL.ToString
							p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
							l_strSQL.Remove(0, l_strSQL.Length)
						End If
						'si mensuel
					ElseIf String.Compare(p_arrValues.Item("PERIOD").ToString, "2") = 0 Then
						' For PERIOD "2", P2_MONTH picks the sub-mode. "0" stores P2_NUMDAY and
						' P2_NUMDAY_MONTH; "1" stores P2_NIEME, P2_DAYS and P2_NIEME_MONTH. Keys
						' of the unselected sub-mode are ignored even if sent. The default P2_DAYS
						' shown by m_initPlanifie is the weekday number with 0 for Sunday.
						If Not p_arrValues.Item("P2_MONTH") Is Nothing Then
							l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P2_MONTH',")
							l_strSQL.Append(l_lngIdCal.ToString)
							l_strSQL.Append(",")
							l_strSQL.Append(m_SqlNum(p_arrValues.Item("P2_MONTH").ToString))
							l_strSQL.Append(")")
							p_oCmd.CommandText = l_strSQL.ToString
							p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
							l_strSQL.Remove(0, l_strSQL.Length)
							If String.Compare(p_arrValues.Item("P2_MONTH").ToString, "0") = 0 Then
								If Not p_arrValues.Item("P2_NUMDAY") Is Nothing Then
									l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P2_NUMDAY',")
									l_strSQL.Append(l_lngIdCal.ToString)
									l_strSQL.Append(",")
									l_strSQL.Append(m_SqlNum(p_arrValues.Item("P2_NUMDAY").ToString))
									l_strSQL.Append(")")
									p_oCmd.CommandText = l_strSQL.ToString
									p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
									l_strSQL.Remove(0, l_strSQL.Length)
								End If
								If Not p_arrValues.Item("P2_NUMDAY_MONTH") Is Nothing Then
									l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P2_NUMDAY_MONTH',")
									l_strSQL.Append(l_lngIdCal.ToString)
									l_strSQL.Append(",")
									l_strSQL.Append(m_SqlNum(p_arrValues.Item("P2_NUMDAY_MONTH").ToString))
									l_strSQL.Append(")")
									p_oCmd.CommandText = l_strSQL.ToString
									p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
									l_strSQL.Remove(0, l_strSQL.Length)
								End If
							ElseIf String.Compare(p_arrValues.Item("P2_MONTH").ToString, "1") = 0 Then
								If Not p_arrValues.Item("P2_NIEME") Is Nothing Then
									l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P2_NIEME',")
									l_strSQL.Append(l_lngIdCal.ToString)
									l_strSQL.Append(",")
									l_strSQL.Append(m_SqlNum(p_arrValues.Item("P2_NIEME").ToString))
									l_strSQL.Append(")")
									p_oCmd.CommandText = l_strSQL.ToString
									p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
									l_strSQL.Remove(0, l_strSQL.Length)
								End If
								If Not p_arrValues.Item("P2_DAYS") Is Nothing Then
									l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P2_DAYS',")
									l_strSQL.Append(l_lngIdCal.ToString)
									l_strSQL.Append(",")
									l_strSQL.Append(m_SqlNum(p_arrValues.Item("P2_DAYS").ToString))
									l_strSQL.Append(")")
									p_oCmd.CommandText = l_strSQL.ToString
									p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
									l_strSQL.Remove(0, l_strSQL.Length)
								End If
								If Not p_arrValues.Item("P2_NIEME_MONTH") Is Nothing Then
									l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P2_NIEME_MONTH',")
									l_strSQL.Append(l_lngIdCal.ToString)
									l_strSQL.Append(",")
									l_strSQL.Append(m_SqlNum(p_arrValues.Item("P2_NIEME_MONTH").ToString))
									l_strSQL.Append(")")
									p_oCmd.CommandText = l_strSQL.ToString
									p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
									l_strSQL.Remove(0, l_strSQL.Length)
								End If
							End If
						End If
						' si annuel
					ElseIf String.Compare(p_arrValues.Item("PERIOD").ToString, "3") = 0 Then
						' For PERIOD "3", P3_YEAR picks between P3_DAYS_0 with P3_MONTH_0, and
						' P3_NIEME with P3_DAYS_1 and P3_MONTH_1. This mirrors the P2 branch with
						' the same 0/1 sub-mode test.
						If Not p_arrValues.Item("P3_YEAR") Is Nothing Then
							l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P3_YEAR',")
							l_strSQL.Append(l_lngIdCal.ToString)
							l_strSQL.Append(",")
							l_strSQL.Append(m_SqlNum(p_arrValues.Item("P3_YEAR").ToString))
							l_strSQL.Append(")")
							p_oCmd.CommandText = l_strSQL.ToString
							p_oCmd.Execute()
							l_strSQL.Remove(0, l_strSQL.Length)
							If String.Compare(p_arrValues.Item("P3_YEAR").ToString, "0") = 0 Then
								If Not p_arrValues.Item("P3_DAYS_0") Is Nothing Then
									l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P3_DAYS_0',")
									l_strSQL.Append(l_lngIdCal.ToString)
									l_strSQL.Append(",")
									l_strSQL.Append(m_SqlNum(p_arrValues.Item("P3_DAYS_0").ToString))
									l_strSQL.Append(")")
									p_oCmd.CommandText = l_strSQL.ToString
									p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
									l_strSQL.Remove(0, l_strSQL.Length)
								End If
								If Not p_arrValues.Item("P3_MONTH_0") Is Nothing Then
									l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P3_MONTH_0',")
									l_strSQL.Append(l_lngIdCal.ToString)
									l_strSQL.Append(",")
									l_strSQL.Append(m_SqlNum(p_arrValues.Item("P3_MONTH_0").ToString))
									l_strSQL.Append(")")
									p_oCmd.CommandText = l_strSQL.ToString
									p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
									l_strSQL.Remove(0, l_strSQL.Length)
								End If
							ElseIf String.Compare(p_arrValues.Item("P3_YEAR").ToString, "1") = 0 Then
								If Not p_arrValues.Item("P3_NIEME") Is Nothing Then
									l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P3_NIEME',")
									l_strSQL.Append(l_lngIdCal.ToString)
									l_strSQL.Append(",")
									l_strSQL.Append(m_SqlNum(p_arrValues.Item("P3_NIEME").ToString))
									l_strSQL.Append(")")
									p_oCmd.CommandText = l_strSQL.ToString
									p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
									l_strSQL.Remove(0, l_strSQL.Length)
								End If
								If Not p_arrValues.Item("P3_DAYS_1") Is Nothing Then
									l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P3_DAYS_1',")
									l_strSQL.Append(l_lngIdCal.ToString)
									l_strSQL.Append(",")
									l_strSQL.Append(m_SqlNum(p_arrValues.Item("P3_DAYS_1").ToString))
									l_strSQL.Append(")")
									p_oCmd.CommandText = l_strSQL.ToString
									p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
									l_strSQL.Remove(0, l_strSQL.Length)
								End If
								If Not p_arrValues.Item("P3_MONTH_1") Is Nothing Then
									l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('P3_MONTH_1',")
									l_strSQL.Append(l_lngIdCal.ToString)
									l_strSQL.Append(",")
									l_strSQL.Append(m_SqlNum(p_arrValues.Item("P3_MONTH_1").ToString))
									l_strSQL.Append(")")
									p_oCmd.CommandText = l_strSQL.ToString
									p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
									l_strSQL.Remove(0, l_strSQL.Length)
								End If
							End If
						End If
					End If
					' END is stored for every PERIOD. Only END "1" adds ENDDATE, which is parsed
					' like STARTDATE but stored at midnight as TDATETIME.
					If Not p_arrValues.Item("END") Is Nothing Then
						l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TSHORT) VALUES ('END',")
						l_strSQL.Append(l_lngIdCal.ToString)
						l_strSQL.Append(",")
						l_strSQL.Append(m_SqlNum(p_arrValues.Item("END").ToString))
						l_strSQL.Append(")")
						p_oCmd.CommandText = l_strSQL.ToString
						p_oCmd.Execute()
						l_strSQL.Remove(0, l_strSQL.Length)
						'si fin aaaa/mm/jj
						If String.Compare(p_arrValues.Item("END").ToString, "1") = 0 Then
							If Not p_arrValues.Item("ENDDATE") Is Nothing Then
								' The start-date array is reused for the end date; the same
								' three-part, year-last layout is required.
								l_arrStartDay = p_arrValues.Item("ENDDATE").ToString.Split("/")
								l_strSQL.Append("INSERT INTO AP_TASK_CAL_DATA (DATANAME,IDCAL,TDATETIME) VALUES ('ENDDATE',")
								l_strSQL.Append(l_lngIdCal.ToString)
								l_strSQL.Append(",")
								l_strSQL.Append("{ts '")
								l_strSQL.Append(m_SqlNum(l_arrStartDay(2)))
								l_strSQL.Append("-")
								If GetThreadLocale = CLocaleId.CEnglish_United_States Then
									If l_arrStartDay(0).Length = 1 Then
										l_strSQL.Append("0")
									End If
									l_strSQL.Append(m_SqlNum(l_arrStartDay(0)))
									l_strSQL.Append("-")
									If l_arrStartDay(1).Length = 1 Then
										l_strSQL.Append("0")
									End If
									l_strSQL.Append(m_SqlNum(l_arrStartDay(1)))
								Else
									If l_arrStartDay(1).Length = 1 Then
										l_strSQL.Append("0")
									End If
									l_strSQL.Append(m_SqlNum(l_arrStartDay(1)))
									l_strSQL.Append("-")
									If l_arrStartDay(0).Length = 1 Then
										l_strSQL.Append("0")
									End If
									l_strSQL.Append(m_SqlNum(l_arrStartDay(0)))
								End If
								l_strSQL.Append(" 00:00:00'})")
								p_oCmd.CommandText = l_strSQL.ToString
								p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
								l_strSQL.Remove(0, l_strSQL.Length)
							End If
						End If
					End If
					'suivant param diff?ent active manu
				ElseIf String.Compare(p_arrValues.Item("RUNTASK").ToString, "2") = 0 Then
					' RUNTASK "2" writes ACTIONMANU into AP_TASK_DATA rather than the calendar
					' tables. This row survives only because the TASKTYPE helper has already run
					' its own delete of AP_TASK_DATA; calling this method first would lose it.
					If Not p_arrValues.Item("ACTIONMANU") Is Nothing Then
						l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('ACTIONMANU',")
						l_strSQL.Append(p_lngIdTask.ToString)
						l_strSQL.Append(",")
						l_strSQL.Append(m_SqlNum(p_arrValues.Item("ACTIONMANU").ToString))
						l_strSQL.Append(")")
						p_oCmd.CommandText = l_strSQL.ToString
						p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
						l_strSQL.Remove(0, l_strSQL.Length)
					End If
				End If
				l_strSQL = Nothing
			Catch l_Err As Exception
				l_strSQL = Nothing
				l_date = Nothing
				l_rd = Nothing
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8012]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8012]" + l_Err.Message)
				End If
				
			End Try
			
		End Sub
		
		' PROCEDURE: m_insertExport
		'
		' DESCRIPTION: Créer/Modifier les filtres pour la Task d'export
		'
		' PARAMETRES:
		'       	p_arrValues : 	Tableau des valeurs
		'           
		' VALEUR RETOURNEE
		Private Sub m_insertExport(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal p_lngIdTask As Long)
			' TASKTYPE 5 stores expfilter, expmodel and expformat as TINTEGER and expsendrpt as
			' TSHORT, each tested only for Nothing, so an empty value fails in m_SqlNum. The two
			' group texts are skipped when empty.
			Dim l_strSQL As New System.Text.StringBuilder("", 4096)
			Try
				l_strSQL.Append("DELETE FROM AP_TASK_DATA WHERE IDTASK = ")
				l_strSQL.Append(p_lngIdTask.ToString)
				p_oCmd.CommandText = l_strSQL.ToString
				p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				l_strSQL.Remove(0, l_strSQL.Length)
				'filtre sur le model d'export/modif de masse
				If Not p_arrValues.Item("expfilter") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TINTEGER) VALUES ('expfilter',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("expfilter").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				'export/mass
				If Not p_arrValues.Item("expmodel") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TINTEGER) VALUES ('expmodel',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("expmodel").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				'export/format
				If Not p_arrValues.Item("expformat") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TINTEGER) VALUES ('expformat',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("expformat").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				'rapport dans sendmail
				If Not p_arrValues.Item("expsendrpt") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('expsendrpt',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("expsendrpt").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				'group1
				If Not p_arrValues.Item("expgrp1") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("expgrp1").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('expgrp1',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("expgrp1").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				'group2
				If Not p_arrValues.Item("expgrp2") Is Nothing AndAlso Not String.IsNullOrEmpty(p_arrValues.Item("expgrp2").ToString) Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TVARCHAR) VALUES ('expgrp2',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",N'")
					l_strSQL.Append(p_arrValues.Item("expgrp2").ToString.Replace("'", "''"))
					l_strSQL.Append("')")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				l_strSQL = Nothing
			Catch l_Err As Exception
				l_strSQL = Nothing
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8007]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8007]" + l_Err.Message)
				End If
				
			End Try
		End Sub
		
		' PROCEDURE: m_insertGenXuFile
		'
		' DESCRIPTION: Cr?r/Modifier les filtres pour la Task de g?ration de fichier pour l'AP Xu
		'
		' PARAMETRES:
		'       	p_arrValues : 	Tableau des valeurs
		'           
		' VALEUR RETOURNEE
		Private Sub m_insertGenXuFile(ByRef p_arrValues As REQUESTDATA, ByRef p_oCmd As ADODB.Command, ByVal p_lngIdTask As Long)
			' TASKTYPE 13 stores levelxu alone, as TSHORT. A present but empty value fails in
			' m_SqlNum and is reported as [8022].
			Dim l_strSQL As New System.Text.StringBuilder("", 4096)
			Try
				l_strSQL.Append("DELETE FROM AP_TASK_DATA WHERE IDTASK = ")
				l_strSQL.Append(p_lngIdTask.ToString)
				p_oCmd.CommandText = l_strSQL.ToString
				p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				l_strSQL.Remove(0, l_strSQL.Length)
				
				If Not p_arrValues.Item("levelxu") Is Nothing Then
					l_strSQL.Append("INSERT INTO AP_TASK_DATA (DATANAME,IDTASK,TSHORT) VALUES ('levelxu',")
					l_strSQL.Append(p_lngIdTask.ToString)
					l_strSQL.Append(",")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("levelxu").ToString))
					l_strSQL.Append(")")
					p_oCmd.CommandText = l_strSQL.ToString
					p_oCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
					l_strSQL.Remove(0, l_strSQL.Length)
				End If
				
			Catch l_Err As Exception
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8022]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8022]" + l_Err.Message)
				End If
				
			End Try
		End Sub
		
		' FONCTION: ImplDelTask
		'
		' DESCRIPTION: Suppression d'une tache
		'
		' PARAMETRES:
		' 			p_arrValues : 	Tableau des valeurs en entrée
		'           
		' VALEUR RETOURNEE
		' 	ImplDelTask : 	TRUE si erreur, FALSE si OK
		Public Function ImplDelTask(ByRef p_arrValues As REQUESTDATA) As Boolean
			' Deletes tasks of one parent inside a transaction, then renumbers the remaining tasks
			' 1..n in their current order. This keeps the position and position±1 lookup of
			' ImplSortTask working on a gap-free list. The ids to delete are read from
			' l_strListKey and larrKey after goAsyncMode has been called with them.
			Dim l_strSQL As New System.Text.StringBuilder("", 1024)
			Dim l_strNbRefa As String = ""
			Dim l_strNbRefb As String = ""
			Dim l_strOtherCond As String = ""
			Dim l_strOtherCondRq As String = ""
			Dim l_strListKey As New System.Text.StringBuilder("", 2048)
			Dim larrKey() As String = Nothing
			Dim l_cnWork As New ADODB.Connection
			Dim l_cmdWork As New ADODB.Command
			Dim l_rsWork As ADODB.Recordset = Nothing
			Dim l_arrRs As Array
			Dim l_int, l_intJ As Integer
			Dim l_transID As Integer = 0
			' True until the commit and cleanup have completed.
			ImplDelTask = True
			Try
				InitCommand(l_cmdWork, True)
				l_cnWork.CursorLocation = CursorLocationEnum.adUseClient
				l_cnWork.Open(Dsn_Fi)
				InitConnection(l_cnWork)
				l_cmdWork.ActiveConnection = l_cnWork
				' The four NB_REF items are optional and stay empty strings when missing before
				' being handed to goAsyncMode.
				If p_arrValues.Item("NB_REF") IsNot Nothing Then
					l_strNbRefa = p_arrValues.Item("NB_REF").ToString
				End If
				If p_arrValues.Item("NB_REF_RMV") IsNot Nothing Then
					l_strNbRefb = p_arrValues.Item("NB_REF_RMV").ToString
				End If
				If p_arrValues.Item("NB_REF_ALL") IsNot Nothing Then
					l_strOtherCond = p_arrValues.Item("NB_REF_ALL").ToString
				End If
				' Any non-empty NB_REF_RQ is replaced by a subquery built here from IDAP, so the
				' client's text only acts as an on/off switch and never reaches the SQL.
				If p_arrValues.Item("NB_REF_RQ") IsNot Nothing Then
					l_strOtherCondRq = p_arrValues.Item("NB_REF_RQ").ToString
					'La requete de selection est reconstruite cote serveur pour la cible
					If Not String.IsNullOrEmpty(l_strOtherCondRq) Then l_strOtherCondRq = "SELECT AP_TASK.IDTASK FROM AP_TASK WHERE AP_TASK.IDAP = " & m_SqlNum(p_arrValues.Item("IDAP").ToString)
				End If
				' goAsyncMode runs on the same command before the transaction starts. The code
				' below uses l_strListKey as a comma-separated id list in ALL mode and reads
				' larrKey entries as text=value otherwise.
				goAsyncMode(l_strOtherCond, l_strOtherCondRq, l_strNbRefb, l_strNbRefa, l_strListKey, larrKey, l_cmdWork, "AP_TASK", "AP_TASK.IDTASK", "", False)
				' BeginTrans returns the transaction nesting level, which is kept so FreeDbContext
				' receives it on failure.
				l_transID = l_cnWork.BeginTrans()
				'Action demand?
				If String.Compare(l_strOtherCond, "ALL") = 0 Then
					' In ALL mode nothing is deleted unless NB_REF_RQ was supplied non-empty. The
					' IN subquery and the IDAP test both limit the delete to this parent, and
					' l_strListKey, when filled, lists the ids to keep through NOT IN.
					If Not String.IsNullOrEmpty(l_strOtherCondRq) Then
						l_strSQL.Append("delete from AP_TASK WHERE AP_TASK.IDTASK in (")
						l_strSQL.Append(l_strOtherCondRq)
						l_strSQL.Append(") AND AP_TASK.IDAP = ")
						l_strSQL.Append(m_SqlNum(p_arrValues.Item("IDAP").ToString))
						If l_strListKey.Length <> 0 Then
							l_strSQL.Append(" and AP_TASK.IDTASK not in (")
							l_strSQL.Append(l_strListKey.ToString)
							l_strSQL.Append(")")
						End If
						l_cmdWork.CommandText = l_strSQL.ToString
						l_cmdWork.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
						l_strSQL.Remove(0, l_strSQL.Length)
					End If
				Else
					' Entries are read from index 1, so larrKey(0) is never used. The text after
					' the first '=' is taken as the id: "IDTASK=42" gives 42. An entry without '='
					' gives IndexOf -1 and is taken whole.
					For l_int = 1 To larrKey.GetLength(0) - 1
						l_intJ = larrKey(l_int).IndexOf("=")
						If l_strListKey.Length = 0 Then
							l_strListKey.Append(larrKey(l_int).Substring(l_intJ + 1, larrKey(l_int).Length - 1 - l_intJ))
						Else
							l_strListKey.Append(",")
							l_strListKey.Append(larrKey(l_int).Substring(l_intJ + 1, larrKey(l_int).Length - 1 - l_intJ))
						End If
						' Ids are flushed in batches: once the comma list passes 2500 characters,
						' or at the last entry, one DELETE runs for the batch and the list is
						' cleared, which bounds each statement's length. If larrKey holds only
						' index 0, the loop runs zero times and nothing is deleted.
						If l_strListKey.Length > 2500 Or l_int = larrKey.GetLength(0) - 1 Then
							l_strSQL.Append("delete from AP_TASK WHERE AP_TASK.IDTASK in (")
							l_strSQL.Append(l_strListKey.ToString)
							l_strSQL.Append(") AND AP_TASK.IDAP = ")
							l_strSQL.Append(m_SqlNum(p_arrValues.Item("IDAP").ToString))
							l_cmdWork.CommandText = l_strSQL.ToString
							l_strSQL.Remove(0, l_strSQL.Length)
							l_cmdWork.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
							l_strListKey.Remove(0, l_strListKey.Length)
						End If
					Next
				End If
				'on resync les positions
				If p_arrValues.Item("IDAP") IsNot Nothing Then
					' Renumbering reads the surviving ids in TASKPOS order and assigns 1, 2, 3 and
					' so on. Positions 1, 3, 4 left after deleting the task at 2 become 1, 2, 3.
					' One UPDATE per task is issued inside the same transaction.
					l_strSQL.Append("SELECT IDTASK FROM AP_TASK WHERE AP_TASK.IDAP =")
					l_strSQL.Append(m_SqlNum(p_arrValues.Item("IDAP").ToString))
					l_strSQL.Append(" ORDER BY TASKPOS ASC")
					l_cmdWork.CommandText = l_strSQL.ToString
					l_strSQL.Remove(0, l_strSQL.Length)
					l_rsWork = l_cmdWork.Execute
					If Not l_rsWork.EOF Then
						l_arrRs = l_rsWork.GetRows
						l_rsWork.Close()
						l_rsWork = Nothing
						For l_int = 0 To l_arrRs.GetLength(1) - 1
							l_strSQL.Append(" UPDATE AP_TASK SET TASKPOS =")
							l_strSQL.Append((l_int + 1).ToString)
							l_strSQL.Append(" WHERE IDAP =")
							l_strSQL.Append(m_SqlNum(p_arrValues.Item("IDAP").ToString))
							l_strSQL.Append(" AND IDTASK =")
							l_strSQL.Append(l_arrRs.GetValue(0, l_int).ToString)
							l_cmdWork.CommandText = l_strSQL.ToString
							l_strSQL.Remove(0, l_strSQL.Length)
							l_cmdWork.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
						Next
					End If
				End If
				' The commit happens only after both the delete and the renumbering succeed, so a
				' failure in either reaches FreeDbContext with the transaction level still set.
				l_cnWork.CommitTrans()
				l_cmdWork = Nothing
				l_cnWork.Close()
				l_cnWork = Nothing
				l_strSQL = Nothing
				l_strListKey = Nothing
				l_cnWork = Nothing
				ImplDelTask = False
			Catch l_Err As Exception
				l_strSQL = Nothing
				l_strListKey = Nothing
				Dim l_rs As ADODB.Recordset = Nothing
				Call FreeDbContext(l_rs, l_cmdWork, l_cnWork, l_transID)
				l_cnWork = Nothing
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8008]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8008]" + l_Err.Message)
				End If
				
			End Try
		End Function
		
		' FONCTION: ImplCreateTask
		'
		' DESCRIPTION: Création d'une tache
		'
		' PARAMETRES:
		' 			p_arrValues : 	Tableau des valeurs en entrée
		'           
		' VALEUR RETOURNEE
		' 	ImplCreateTask :  Id de la task
		Public Function ImplCreateTask(ByRef p_arrValues As REQUESTDATA) As Long
			' Creates a task and returns its IDTASK, or 0 if the Try block does not finish. The
			' AP_TASK insert, the lookup of the new id, the TASKTYPE helper and m_insertStartTask
			' all run on one command inside one transaction, committed at the end.
			Dim l_cnWork As New ADODB.Connection
			Dim l_cmdWork As New ADODB.Command
			Dim l_strSQL As New System.Text.StringBuilder("", 4096)
			Dim l_date As Date = Nothing
			Dim l_rd As New Random
			Dim l_strRecdate As String
			Dim l_strRandom As String
			Dim l_lngIdTask As Long
			Dim l_transID As Integer = 0
			ImplCreateTask = 0
			Try
				InitCommand(l_cmdWork, True)
				l_cnWork.CursorLocation = CursorLocationEnum.adUseClient
				l_cnWork.Open(Dsn_Fi)
				InitConnection(l_cnWork)
				' The transaction starts before the command is bound, and every statement below
				' goes through l_cmdWork on this connection.
				l_transID = l_cnWork.BeginTrans()
				l_cmdWork.ActiveConnection = l_cnWork
				l_date = Date.Now
				' RECDATE and RANDOM are produced as in m_insertStartTask; here they are the only
				' values used to find the AP_TASK row just inserted.
				l_strRecdate = l_date.ToString("{\t\s \'yyyy-MM-dd HH:mm:ss\'}", DateTimeFormatInfo.InvariantInfo)
				l_date = Nothing
				l_strRandom = l_rd.Next(l_rd.GetHashCode() And Integer.MaxValue).ToString
				l_rd = Nothing
				l_strSQL.Append("INSERT INTO AP_TASK (IDAP,RECDATE,RANDOM,TASKPOS,LABEL,TASKTYPE,RUNTASK) VALUES (")
				l_strSQL.Append(m_SqlNum(p_arrValues.Item("IDAP").ToString))
				l_strSQL.Append(",")
				l_strSQL.Append(l_strRecdate)
				l_strSQL.Append(",")
				l_strSQL.Append(l_strRandom)
				l_strSQL.Append(",")
				' TASKRANK from the request becomes TASKPOS directly; the positions of the other
				' tasks are not shifted here.
				l_strSQL.Append(m_SqlNum(p_arrValues.Item("TASKRANK").ToString))
				l_strSQL.Append(",N'")
				' TASKLABEL is required, since ToString on Nothing throws. The text is stored as
				' an N'' literal with its quotes doubled.
				l_strSQL.Append(p_arrValues.Item("TASKLABEL").ToString.Replace("'", "''"))
				l_strSQL.Append("',")
				l_strSQL.Append(m_SqlNum(p_arrValues.Item("TASKTYPE").ToString))
				l_strSQL.Append(",")
				l_strSQL.Append(m_SqlNum(p_arrValues.Item("RUNTASK").ToString))
				l_strSQL.Append(")")
				l_cmdWork.CommandText = l_strSQL.ToString
				l_cmdWork.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				l_strSQL.Remove(0, l_strSQL.Length)
				l_strSQL.Append("SELECT IDTASK FROM AP_TASK WHERE RECDATE = ")
				l_strSQL.Append(l_strRecdate)
				' VI-213 Random
				l_strSQL.Append(" AND RANDOM = ")
				l_strSQL.Append(l_strRandom)
				l_cmdWork.CommandText = l_strSQL.ToString
				' The new id is the first column of the first row matching both RECDATE and
				' RANDOM. Two creations in the same second are told apart only by RANDOM.
				l_lngIdTask = CType(l_cmdWork.Execute.Fields(0).Value, Long)
				l_strSQL.Remove(0, l_strSQL.Length)
				' TASKTYPE is compared as the text "1" to "13". Any other value inserts no
				' AP_TASK_DATA rows but still saves the schedule. Each helper has its own catch
				' that calls RaiseComException, and anything that propagates from there lands in
				' this catch.
				If String.Compare(p_arrValues.Item("TASKTYPE").ToString, "1") = 0 Then
					m_insertEnrichdata(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "2") = 0 Then
					m_insertCtrldata(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "3") = 0 Then
					m_insertModmass(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "4") = 0 Then
					m_insertConstirm(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "5") = 0 Then
					m_insertExport(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "6") = 0 Then
					m_insertMiseadispo(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "7") = 0 Then
					m_insertRp(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "8") = 0 Then
					m_insertModmassrm(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "9") = 0 Then
					m_insertMiseadispoCp(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "10") = 0 Then
					m_insertRegrpop(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "11") = 0 Then
					m_insertTranslatopfi(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "12") = 0 Then
					m_insertTranslatopcp(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "13") = 0 Then
					m_insertGenXuFile(p_arrValues, l_cmdWork, l_lngIdTask)
				End If
				' Called after the TASKTYPE helper so that its ACTIONMANU row is not removed by
				' the helper's AP_TASK_DATA delete.
				m_insertStartTask(p_arrValues, l_cmdWork, l_lngIdTask)
				l_cnWork.CommitTrans()
				l_strSQL = Nothing
				l_cmdWork = Nothing
				l_cnWork.Close()
				l_cnWork = Nothing
				ImplCreateTask = l_lngIdTask
			Catch l_Err As Exception
				l_strSQL = Nothing
				l_date = Nothing
				l_rd = Nothing
				Call FreeDbContext(, l_cmdWork, l_cnWork, l_transID)
				' If a helper's catch has already set WriteStackTrace, this outer report carries
				' only [8002] and the message.
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8002]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8002]" + l_Err.Message)
				End If
				
			End Try
		End Function
		
		' FONCTION: ImplModTask
		'
		' DESCRIPTION: Modification d'une tache
		'
		' PARAMETRES:
		' 			p_arrValues : 	Tableau des valeurs en entrée
		'           
		' VALEUR RETOURNEE
		' 	ImplModTask : 	TRUE si erreur, FALSE si OK
		Public Function ImplModTask(ByRef p_arrValues As REQUESTDATA) As Boolean
			' Updates an existing task. Only the RUNTASK column of AP_TASK is rewritten; then the
			' TASKTYPE helper replaces its AP_TASK_DATA rows and m_insertStartTask rebuilds its
			' schedule, all in one transaction. Label, type and position stored on AP_TASK are
			' left as they are, and TASKTYPE from the request only chooses the helper.
			Dim l_cnWork As New ADODB.Connection
			Dim l_cmdWork As New ADODB.Command
			Dim l_strSQL As New System.Text.StringBuilder("", 4096)
			Dim l_lngIdTask As Long
			Dim l_transID As Integer = 0
			ImplModTask = True
			Try
				InitCommand(l_cmdWork, True)
				l_cnWork.CursorLocation = CursorLocationEnum.adUseClient
				l_cnWork.Open(Dsn_Fi)
				InitConnection(l_cnWork)
				l_transID = l_cnWork.BeginTrans()
				l_cmdWork.ActiveConnection = l_cnWork
				' CLng converts the IDTASK item directly and throws if it is missing or not
				' numeric. The same value also goes through m_SqlNum for the UPDATE below.
				l_lngIdTask = CLng(p_arrValues.Item("IDTASK"))
				l_strSQL.Append("UPDATE AP_TASK SET RUNTASK = ")
				l_strSQL.Append(m_SqlNum(p_arrValues.Item("RUNTASK").ToString))
				l_strSQL.Append(" WHERE IDTASK = ")
				' The UPDATE filters on IDTASK alone, with no IDAP condition.
				l_strSQL.Append(m_SqlNum(p_arrValues.Item("IDTASK").ToString))
				l_cmdWork.CommandText = l_strSQL.ToString
				l_cmdWork.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)
				l_strSQL.Remove(0, l_strSQL.Length)
				If String.Compare(p_arrValues.Item("TASKTYPE").ToString, "1") = 0 Then
					m_insertEnrichdata(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "2") = 0 Then
					m_insertCtrldata(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "3") = 0 Then
					m_insertModmass(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "4") = 0 Then
					m_insertConstirm(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "5") = 0 Then
					m_insertExport(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "6") = 0 Then
					m_insertMiseadispo(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "7") = 0 Then
					m_insertRp(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "8") = 0 Then
					m_insertModmassrm(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "9") = 0 Then
					m_insertMiseadispoCp(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "10") = 0 Then
					m_insertRegrpop(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "11") = 0 Then
					m_insertTranslatopfi(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "12") = 0 Then
					m_insertTranslatopcp(p_arrValues, l_cmdWork, l_lngIdTask)
				ElseIf String.Compare(p_arrValues.Item("TASKTYPE").ToString, "13") = 0 Then
					m_insertGenXuFile(p_arrValues, l_cmdWork, l_lngIdTask)
				End If
				' Uses the same order as creation, schedule after settings, so ACTIONMANU is
				' written after the helper's delete.
				m_insertStartTask(p_arrValues, l_cmdWork, l_lngIdTask)
				l_cnWork.CommitTrans()
				l_strSQL = Nothing
				l_cmdWork = Nothing
				l_cnWork.Close()
				l_cnWork = Nothing
				' False is the success value here, as in ImplSortTask and ImplDelTask.
				ImplModTask = False
			Catch l_Err As Exception
				l_strSQL = Nothing
				Dim l_rs As ADODB.Recordset = Nothing
				Call FreeDbContext(l_rs, l_cmdWork, l_cnWork, l_transID)
				If Not WriteStackTrace Then
					WriteStackTrace = True
					Call RaiseComException("[8013]" + l_Err.Message + "<!--" + l_Err.StackTrace + "-->")
				Else
					Call RaiseComException("[8013]" + l_Err.Message)
				End If
				
			End Try
		End Function
	End Class
	
