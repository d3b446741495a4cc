Imports COMMONPAY.TOOLS
Imports System.Xml.XPath
Imports ADODB
Imports System.Threading
Public Class BASE
    Inherits COMMONPAY.TOOLS

#Region "DECLARATIONS"
    'Name of the Virtual Plan  
    Private m_strVpName As String = Nothing
    'Name of the Virtual user
    Private m_strVuName As String = Nothing

    'The connection string used to connecte to the applicative database 
    Private m_strDSNApp As String = Nothing
    'The connection string used to connecte to the financial database 
    Private m_strDSNFi As String = Nothing
    'This property used to set the type of the financial database server 
    Private m_iDsnFiType As Short

    'The installation folder of the product (certificates for electronic signature lie in its MdteCertif folder)
    Private m_strInstallPath As String = Nothing

    'This property used to set the type of the component (paymentdatascrud.imp, paymentdataworkflow.imp, paymenttmpimp.imp)
    Private m_iCPType As Short
    'this property used to set the name of the component (paymentdatascrud, paymentdataworkflow, paymenttmpimp)
    Private m_strCPName As String = Nothing

    'The entity is the concatenation of the Virtual user and the virtual plan 
    Private m_strFullVuName As String = Nothing

    'Vp name with type E01_SYS_VP_TEST or E01_APP_VP_TEST
    Private m_strFullVpName As String = Nothing

    Private m_iVpNameType As Short

    'Type of the current  import ( M : Manual , A : Automatic )
    Private m_strTypeImp As String = Nothing
    'Name of the current configuration file
    Private m_strImpConfigFile As String = Nothing
    'Name of the current service
    Private m_strServiceName As String = Nothing

    'this property used to know if the validating tab of the filename dialog box is activated or not
    Private m_blnAdministratingPrivilege As Boolean = False
    Private m_blnValidatingPrivilege As Boolean = False

    'DOC and NAVIGATOR XML for the configuration file
    Private m_objDocXmlImpConfigFile As XPathDocument = Nothing
    Private m_objNavXmlImpConfigFile As XPathNavigator = Nothing

    'Write message error in log file
    Private m_blnWriteStackTrace As Boolean = False

    'Name of the current function
    Private m_strFuncName As String = Nothing

    ' This property is used in the function ImplGenerateRb to set the expression of the Modifiable Expression field
    Private m_strExpModExpField As String = Nothing

    Private m_iDbTo As Integer = 600
    Private m_strDbSessionInstructions As String = Nothing
    Private m_blnGenRpt As Boolean = False

    'Declaration of the timeout 
    Public TIMEOUT As Integer = Me.m_iDbTo * 1000

    Public Shared g_Semaphore As Semaphore = Nothing
#End Region

#Region "CONSTRUCTOR"
    Public Sub New()
        If g_Semaphore Is Nothing Then
            Dim objSemaphore As New Semaphore(1, 1)
            If Interlocked.CompareExchange(Of Semaphore)(g_Semaphore, objSemaphore, Nothing) IsNot Nothing Then
                objSemaphore.Close()
            End If
        End If

    End Sub
#End Region

#Region "METHODES"
    Public Sub RaiseComException(ByVal p_strErrDesc As String)
        Throw New ApplicationException(p_strErrDesc)
    End Sub
#End Region

#Region "PROPERTIES"

    ''' <summary>
    ''' The name of the current function name
    ''' </summary>
    Public Property Function_Name() As String
        Get
            Return Me.m_strFuncName
        End Get
        Set(ByVal Value As String)
            Me.m_strFuncName = Value
        End Set
    End Property

    ''' <summary>
    ''' The name of the Virtual plan
    ''' </summary>
    Public Property Entity_Name() As String
        Get
            Return Me.m_strVpName
        End Get
        Set(ByVal Value As String)
            Me.m_strVpName = Value
        End Set
    End Property

    Public Property Entity_Type() As Short
        Get
            Return Me.m_iVpNameType
        End Get
        Set(ByVal Value As Short)
            Me.m_iVpNameType = Value
        End Set
    End Property

    ''' <summary>
    ''' The name of the Virtual user
    ''' </summary>
    Public Property User_Name() As String
        Get
            Return Me.m_strVuName
        End Get
        Set(ByVal Value As String)
            Me.m_strVuName = Value
        End Set
    End Property

    ''' <summary>
    ''' The connection string of the financial database
    ''' </summary>
    Public Property Dsn_Fi() As String
        Get
            Return Me.m_strDSNFi
        End Get
        Set(ByVal Value As String)
            Me.m_strDSNFi = Value
        End Set
    End Property

    ''' <summary>
    ''' The connection string of the applicative database
    ''' </summary>
    Public Property Dsn_App() As String
        Get
            Return Me.m_strDSNApp
        End Get
        Set(ByVal Value As String)
            Me.m_strDSNApp = Value
        End Set
    End Property

    ''' <summary>
    ''' The type of the financial database server
    ''' </summary>
    Public Property Dsn_FiType() As Short
        Get
            Return Me.m_iDsnFiType
        End Get
        Set(ByVal Value As Short)
            Me.m_iDsnFiType = Value
        End Set
    End Property

    ''' <summary>
    ''' The installation folder of the product
    ''' </summary>
    Public Property Install_Path() As String
        Get
            Return Me.m_strInstallPath
        End Get
        Set(ByVal Value As String)
            Me.m_strInstallPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Name of the current Entity ( concatenation of the virtual user and the virtual plan )
    ''' </summary>
    Public Property FullUser_Name() As String
        Get
            Return Me.m_strFullVuName
        End Get
        Set(ByVal Value As String)
            Me.m_strFullVuName = Value
        End Set
    End Property

    Public Property FullEntity_Name() As String
        Get
            Return Me.m_strFullVpName
        End Get
        Set(ByVal Value As String)
            Me.m_strFullVpName = Value
        End Set
    End Property

    ''' <summary>
    ''' Name of the service
    ''' </summary>
    Public Property Service_Name() As String
        Get
            Return Me.m_strServiceName
        End Get
        Set(ByVal Value As String)
            Me.m_strServiceName = Value
        End Set
    End Property

    ''' <summary>
    ''' test if the validating button is present
    ''' </summary>
    Public Property Validating_Privilege() As Boolean
        Get
            Return Me.m_blnValidatingPrivilege
        End Get
        Set(ByVal Value As Boolean)
            Me.m_blnValidatingPrivilege = Value
        End Set
    End Property

    ''' <summary>
    ''' test if the modifying button is present
    ''' </summary>
    Public Property Administrating_Privilege() As Boolean
        Get
            Return Me.m_blnAdministratingPrivilege
        End Get
        Set(ByVal Value As Boolean)
            Me.m_blnAdministratingPrivilege = Value
        End Set
    End Property

    Public Property Type_Imp() As String
        Get
            Return Me.m_strTypeImp
        End Get
        Set(ByVal Value As String)
            If String.Compare(Value.ToString(), "M") = 0 Or _
               String.Compare(Value.ToString(), "A") = 0 Then
                Me.m_strTypeImp = Value
            Else
                Me.RaiseComException(" [ 0001 ] This property admit only two values M : Manual Or A : Automatic ")
            End If
        End Set
    End Property


    Public Property Imp_ConfigFile() As String
        Get
            Return Me.m_strImpConfigFile
        End Get
        Set(ByVal Value As String)
            Me.m_strImpConfigFile = Value
            If Not String.IsNullOrEmpty(Me.m_strImpConfigFile) Then
                Me.m_objDocXmlImpConfigFile = New XPathDocument(Me.m_strImpConfigFile)
                Me.m_objNavXmlImpConfigFile = Me.m_objDocXmlImpConfigFile.CreateNavigator()
            End If
        End Set
    End Property

    Public Property Exp_ModExpField() As String
        Get
            Return Me.m_strExpModExpField
        End Get
        Set(ByVal Value As String)
            Me.m_strExpModExpField = Value
        End Set
    End Property

    Public ReadOnly Property NavXmlImpConfigFile() As XPathNavigator
        Get
            Return Me.m_objNavXmlImpConfigFile
        End Get
    End Property

    Public Property WriteStackTrace() As Boolean
        Get
            Return Me.m_blnWriteStackTrace
        End Get
        Set(ByVal Value As Boolean)
            Me.m_blnWriteStackTrace = Value
        End Set
    End Property

    Public WriteOnly Property Db_To() As Integer
        Set(ByVal Value As Integer)

            Me.m_iDbTo = Value
            Me.TIMEOUT = Me.m_iDbTo * 1000

        End Set
    End Property

    Public WriteOnly Property DbSession_Instructions() As String
        Set(ByVal Value As String)

            Me.m_strDbSessionInstructions = Value

        End Set
    End Property


    Public Property CP_Type() As Short
        Get
            Return Me.m_iCPType
        End Get
        Set(ByVal Value As Short)
            Me.m_iCPType = Value
        End Set
    End Property

    Public Property CP_Name() As String
        Get
            Return Me.m_strCPName
        End Get
        Set(ByVal Value As String)
            Me.m_strCPName = Value
        End Set
    End Property

    Public Property Gen_Rpt() As Boolean
        Get
            Return Me.m_blnGenRpt
        End Get
        Set(ByVal Value As Boolean)
            Me.m_blnGenRpt = Value
        End Set
    End Property

    Public Sub InitConnection(ByRef p_oConn As ADODB.Connection)

        Dim strInstructions() As String
        Dim i As Integer

        If Not String.IsNullOrEmpty(Me.m_strDbSessionInstructions) Then

            strInstructions = Me.m_strDbSessionInstructions.Split(Convert.ToChar(10))

            For i = 0 To strInstructions.Length - 1
                If Not String.IsNullOrEmpty(strInstructions(i).Trim()) Then p_oConn.Execute(strInstructions(i).Trim())
            Next
        End If
    End Sub

    Public Sub InitCommand(ByRef p_oCmd As ADODB.Command, Optional ByVal p_blnPrepared As Boolean = True)
        p_oCmd.CommandTimeout = Me.m_iDbTo
        p_oCmd.Prepared = p_blnPrepared
    End Sub

    ''' <summary>
    ''' A command on p_oConn for p_strSQL, with one "?" parameter per value: Long as adBigInt,
    ''' anything else as text.
    ''' </summary>
    Protected Function m_NewCmd(ByRef p_oConn As ADODB.Connection, ByVal p_strSQL As String, ByVal ParamArray p_arrValues() As Object) As ADODB.Command
        Dim l_oCmd As ADODB.Command = New ADODB.Command
        InitCommand(l_oCmd, True)
        l_oCmd.ActiveConnection = p_oConn
        l_oCmd.CommandText = p_strSQL
        For Each l_oVal As Object In p_arrValues
            If TypeOf l_oVal Is Long Then
                l_oCmd.Parameters.Append(l_oCmd.CreateParameter("", DataTypeEnum.adBigInt, ParameterDirectionEnum.adParamInput, 0, l_oVal))
            Else
                l_oCmd.Parameters.Append(l_oCmd.CreateParameter("", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(l_oVal)), l_oVal))
            End If
        Next
        Return l_oCmd
    End Function

    ''' <summary>
    ''' The pagination of a count that takes values: GetPagination runs its count SQL without the
    ''' command's parameters, so the count runs here and is handed on as a number.
    ''' </summary>
    Protected Function m_GetPagination(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, ByVal p_strCountSQL As String, ByRef p_oCmd As ADODB.Command) As String
        Dim l_oRs As ADODB.Recordset
        Dim l_lngNb As Long
        p_oCmd.CommandText = p_strCountSQL
        l_oRs = p_oCmd.Execute()
        l_lngNb = CLng(l_oRs.Fields("NUMELMNT").Value)
        l_oRs.Close()
        Return GetPagination(p_strCurrentPage, p_strPageSize, "SELECT " & l_lngNb.ToString() & " AS NUMELMNT" & If(Dsn_FiType = 1, "", " FROM DUAL"), p_oCmd, "")
    End Function

    ''' <summary>
    ''' Returns the calling thread's locale id; the lists use it only to choose the date layout.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("kernel32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Private Shared Function GetThreadLocale() As Integer
    End Function

    ''' <summary>A date of a list in the layout of the thread's locale, with the time when asked; "" for none.</summary>
    Protected Function m_FormatDate(ByVal p_oDate As Object, Optional ByVal p_blnTime As Boolean = False) As String
        If IsDBNull(p_oDate) Then Return ""
        Return GetDateForRpt(CDate(p_oDate), GetThreadLocale(), p_blnTime)
    End Function

    ''' <summary>
    ''' Appends the pagination and the page of rows of p_strSQL under &lt;p_strRoot&gt;, one element per
    ''' column named by p_arrTags; a tag starting with "!" is written as CDATA, one starting with "@"
    ''' as a date. p_strCountSQL counts the rows; both take the values p_arrValues.
    ''' </summary>
    Protected Sub m_PagedList(ByRef p_strXml As System.Text.StringBuilder, ByRef p_oCnx As ADODB.Connection, _
                              ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, _
                              ByVal p_strCountSQL As String, ByVal p_strSQL As String, _
                              ByVal p_strRoot As String, ByVal p_arrTags() As String, ByVal ParamArray p_arrValues() As Object)
        Dim l_oCmd As ADODB.Command = m_NewCmd(p_oCnx, "", p_arrValues)
        Dim l_oRs As ADODB.Recordset
        Dim l_arrLst As System.Array
        Dim l_strTag As String
        Dim i, j As Integer

        If String.IsNullOrEmpty(p_strPageSize) Then p_strPageSize = "20"
        p_strXml.Append(m_GetPagination(p_strCurrentPage, p_strPageSize, p_strCountSQL, l_oCmd))

        l_oCmd.CommandText = p_strSQL
        l_oRs = l_oCmd.Execute()

        p_strXml.Append("<" & p_strRoot & ">")
        If Not String.IsNullOrEmpty(p_strCurrentPage) AndAlso Not l_oRs.EOF Then
            l_oRs.Move((CInt(p_strCurrentPage) - 1) * CInt(p_strPageSize))
        End If
        If Not l_oRs.EOF Then
            l_arrLst = l_oRs.GetRows(CInt(p_strPageSize))
            For i = 0 To l_arrLst.GetLength(1) - 1
                p_strXml.Append("<row>")
                For j = 0 To p_arrTags.Length - 1
                    l_strTag = p_arrTags(j)
                    If l_strTag.StartsWith("!") Then
                        l_strTag = l_strTag.Substring(1)
                        p_strXml.Append("<" & l_strTag & "><![CDATA[" & l_arrLst.GetValue(j, i).ToString() & "]]></" & l_strTag & ">")
                    ElseIf l_strTag.StartsWith("@") Then
                        l_strTag = l_strTag.Substring(1)
                        p_strXml.Append("<" & l_strTag & ">" & m_FormatDate(l_arrLst.GetValue(j, i)) & "</" & l_strTag & ">")
                    Else
                        p_strXml.Append("<" & l_strTag & ">" & l_arrLst.GetValue(j, i).ToString() & "</" & l_strTag & ">")
                    End If
                Next
                p_strXml.Append("</row>")
            Next
        End If
        p_strXml.Append("</" & p_strRoot & ">")
        l_oRs.Close()
    End Sub

    Public Sub FreeDbContext(Optional ByRef p_oRs As ADODB.Recordset = Nothing, _
                             Optional ByRef p_oCmd As ADODB.Command = Nothing, _
                             Optional ByRef p_oConn As ADODB.Connection = Nothing, _
                             Optional ByVal p_iTrans As Integer = 0)

        If Not p_oRs Is Nothing Then
            If p_oRs.State = 1 Then p_oRs.Close()
            p_oRs = Nothing
        End If

        If Not p_oCmd Is Nothing Then p_oCmd = Nothing

        If Not p_oConn Is Nothing Then
            If p_oConn.State = 1 Then
                If p_iTrans <> 0 Then
                    p_oConn.RollbackTrans()
                End If
                p_oConn.Close()
            End If
            p_oConn = Nothing
        End If

    End Sub

#End Region

End Class
