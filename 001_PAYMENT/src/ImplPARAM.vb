Imports System.Text
Imports ADODB

''' <summary>
''' Parameters of the entity: the base URLs (table BASEURL) that the document links of the
''' transfers (URLVIR.URLBASE) start with. Every statement is limited to Entity_Name.
''' </summary>
Public Class ImplPARAM
    Inherits BASE

#Region "List Base URL"
    ''' <summary>
    ''' Returns one page of the entity's base URLs as XML, built by m_PagedList. The count query
    ''' sizes the list and the ordered query fills the page. Each query takes Entity_Name as the
    ''' value for its one placeholder. The three tags name the three selected columns, IDURL,
    ''' URLBASE and LIBELLE, in that order.
    ''' </summary>
    Public Function ImplLstBaseUrl(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
        Dim l_strXml As New StringBuilder("", 4096)
        Dim l_oCnx As ADODB.Connection = New ADODB.Connection

        ImplLstBaseUrl = ""

        Try
            ' The cursor location is set before Open, so the recordsets of the paged list are
            ' client-side.
            l_oCnx.CursorLocation = CursorLocationEnum.adUseClient
            l_oCnx.Open(Dsn_Fi)
            InitConnection(l_oCnx)

            m_PagedList(l_strXml, l_oCnx, p_strCurrentPage, p_strPageSize, _
                        "SELECT COUNT(*) AS NUMELMNT FROM BASEURL WHERE VPNAME = ?", _
                        "SELECT IDURL,URLBASE,LIBELLE FROM BASEURL WHERE VPNAME = ? ORDER BY IDURL", _
                        "lsturl", New String() {"id", "!url", "!label"}, Entity_Name)

            ' The connection is freed on both paths: here before the XML is returned, and in the
            ' Catch when the query fails.
            FreeDbContext(Nothing, Nothing, l_oCnx)
            ImplLstBaseUrl = l_strXml.ToString()

        Catch ex As Exception
            FreeDbContext(Nothing, Nothing, l_oCnx)
            ' Only the first error reported while WriteStackTrace is False carries the stack
            ' trace, wrapped in an XML comment after the message. Setting the flag makes later
            ' errors carry the message alone. The [24000] prefix tells which method failed.
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[24000]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[24000]" & ex.Message)
            End If
        Finally
            l_strXml = Nothing
        End Try
    End Function
#End Region

#Region "Create Base URL"
    ''' <summary>
    ''' Adds the base URL p_oValues("URLBASE") with its label p_oValues("LABEL"). An empty URL is
    ''' refused with IDS_PARAM_URL_EMPTY.
    ''' </summary>
    Public Sub ImplCreaBaseUrl(ByVal p_oValues As REQUESTDATA)
        Dim l_oCnx As ADODB.Connection = New ADODB.Connection
        Dim l_oCmd As ADODB.Command = Nothing
        Dim l_oRs As ADODB.Recordset = Nothing
        Dim l_strUrl As String = ""
        Dim l_strLabel As String = ""
        Dim l_oRandom As Random = New Random()

        Try
            ' A missing key leaves the value empty. The URL is trimmed, so a URL of blanks counts
            ' as empty. The label is stored as given.
            If p_oValues.Item("URLBASE") IsNot Nothing Then l_strUrl = p_oValues.Item("URLBASE").ToString().Trim()
            If p_oValues.Item("LABEL") IsNot Nothing Then l_strLabel = p_oValues.Item("LABEL").ToString()
            ' This check runs before any connection is opened, so a refused URL never touches the
            ' database.
            If String.IsNullOrEmpty(l_strUrl) Then RaiseComException("IDS_PARAM_URL_EMPTY")

            l_oCnx.CursorLocation = CursorLocationEnum.adUseClient
            l_oCnx.Open(Dsn_Fi)
            InitConnection(l_oCnx)

            ' The database fills RECDATE through the ODBC escape {fn now()}. RANDOM gets a
            ' non-negative Int32 from Random.Next, widened to Long. No check is made for a URL
            ' already listed, so the same URL can be added twice.
            l_oCmd = m_NewCmd(l_oCnx, "INSERT INTO BASEURL (VPNAME,URLBASE,LIBELLE,RECDATE,RANDOM) VALUES (?,?,?,{fn now()},?)", _
                              Entity_Name, l_strUrl, l_strLabel, CLng(l_oRandom.Next()))
            l_oCmd.Execute(, , ExecuteOptionEnum.adExecuteNoRecords)

            FreeDbContext(l_oRs, l_oCmd, l_oCnx)

        Catch ex As Exception
            FreeDbContext(l_oRs, l_oCmd, l_oCnx)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[24001]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[24001]" & ex.Message)
            End If
        Finally
            l_oRandom = Nothing
        End Try
    End Sub
#End Region

#Region "Delete Base URL"
    ''' <summary>
    ''' Deletes the base URL whose id is p_oValues("IDURL"). True when a URL of the entity was
    ''' deleted, False when none has that id.
    ''' </summary>
    Public Function ImplDelBaseUrl(ByVal p_oValues As REQUESTDATA) As Boolean
        Dim l_oCnx As ADODB.Connection = New ADODB.Connection
        Dim l_oCmd As ADODB.Command = Nothing
        Dim l_oRs As ADODB.Recordset = Nothing
        Dim l_oNbLine As Object = Nothing

        ImplDelBaseUrl = False

        Try
            l_oCnx.CursorLocation = CursorLocationEnum.adUseClient
            l_oCnx.Open(Dsn_Fi)
            InitConnection(l_oCnx)

            ' VPNAME in the condition keeps an id of another entity from matching, which gives
            ' False instead of a deletion. A missing IDURL key or an id that is not a number fails
            ' in ToString or Long.Parse and is reported with [24002].
            l_oCmd = m_NewCmd(l_oCnx, "DELETE FROM BASEURL WHERE IDURL = ? AND VPNAME = ?", _
                              Long.Parse(p_oValues.Item("IDURL").ToString()), Entity_Name)
            ' With adExecuteNoRecords no recordset comes back, but the RecordsAffected argument
            ' l_oNbLine still receives the number of rows deleted.
            l_oCmd.Execute(l_oNbLine, , ExecuteOptionEnum.adExecuteNoRecords)

            FreeDbContext(l_oRs, l_oCmd, l_oCnx)
            ImplDelBaseUrl = CInt(l_oNbLine) > 0

        Catch ex As Exception
            FreeDbContext(l_oRs, l_oCmd, l_oCnx)
            If Not WriteStackTrace Then
                WriteStackTrace = True
                RaiseComException("[24002]" & ex.Message & "<!--" & ex.StackTrace & "-->")
            Else
                RaiseComException("[24002]" & ex.Message)
            End If
        End Try
    End Function
#End Region

End Class
