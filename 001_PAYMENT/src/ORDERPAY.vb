' Exposes payment-order functions to COM clients. It lists applicants, categories and category
' rules, manages rules and category access, and creates, shows and modifies orders. It also
' prepares orders for remittance. Each method forwards to an inherited Impl member, casting
' request objects to REQUESTDATA. LstApplicant and the two CP entity properties pass a local
' ADODB.Command that is never assigned here, and only the returned string reaches the caller.
' Settings are write-only and kept in inherited members.
Imports System.Runtime.InteropServices

''' <summary>
''' No generated class interface, so COM clients use _ORDERPAY, created by this ProgId.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("PAYMENT.ORDERPAY")> _
<Guid("5F4E7E18-96A7-4dca-AAEE-34284476A65E")> _
Public Class ORDERPAY
    Inherits ImplORDERPAY
    Implements _ORDERPAY

#Region " List Definition"
    ''' <summary>
    ''' l_objCommand is declared but not created, so ImplLstApplicant receives Nothing for it.
    ''' Anything the base method puts into it is dropped when this method returns. Page number and
    ''' size travel as strings.
    ''' </summary>
    Public Overloads Function LstApplicant(ByVal p_strCurPage As String, ByVal p_strPageSize As String) As String Implements _ORDERPAY.LstApplicant
        Dim l_objCommand As ADODB.Command
        LstApplicant = ImplLstApplicant(p_strCurPage, p_strPageSize, l_objCommand)
    End Function
    Public Function LstCat() As String Implements _ORDERPAY.LstCat
        LstCat = ImplLstCat()
    End Function
    ''' <summary>
    ''' The three trailing arguments are optional and default to empty strings when omitted.
    ''' LstCatAccess takes the same three.
    ''' </summary>
    Public Function LstDefCatRule(ByVal p_strCatName As String, ByVal p_strDefType As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional p_strNbRef As String = "", Optional p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String Implements _ORDERPAY.LstDefCatRule
        LstDefCatRule = ImplLstDefCatRule(p_strCatName, p_strDefType, p_strCurrentPage, p_strPageSize, p_strNbRef, p_strNbRefRmv, p_NbRefAll)
    End Function
    ''' <summary>
    ''' The rule kind comes from p_strDefType, and the rule data comes from the request after the
    ''' cast to REQUESTDATA.
    ''' </summary>
    Public Sub CreaDefRule(ByRef p_objValues As Object, ByVal p_strDefType As String) Implements _ORDERPAY.CreaDefRule
        ImplCreaDefRule(CType(p_objValues, REQUESTDATA), p_strDefType)
    End Sub
    Public Function MdfValDefRule(ByRef p_objValues As Object, ByVal p_lngIdDef As Long) As Boolean Implements _ORDERPAY.MdfValDefRule
        MdfValDefRule = ImplMdfValDefRule(CType(p_objValues, REQUESTDATA), p_lngIdDef)
    End Function
    Public Sub DelDefRule(ByRef p_objValues As Object) Implements _ORDERPAY.DelDefRule
        ImplDelDefRule(CType(p_objValues, REQUESTDATA))
    End Sub
    Public Function LstCatAccess(ByVal p_strEntity As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional p_strNbRef As String = "", Optional p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String Implements _ORDERPAY.LstCatAccess
        LstCatAccess = ImplLstCatAccess(p_strEntity, p_strCurrentPage, p_strPageSize, p_strNbRef, p_strNbRefRmv, p_NbRefAll)
    End Function
    ''' <summary>
    ''' The entity is given separately from the request object, which is cast before forwarding.
    ''' </summary>
    Public Sub SetCatAccess(ByVal p_strEntity As String, ByRef p_objValues As Object) Implements _ORDERPAY.SetCatAccess
        ImplSetCatAccess(p_strEntity, CType(p_objValues, REQUESTDATA))
    End Sub
#End Region

#Region "Get Select"
    Public Function GetSelectPage(ByRef p_objValues As Object) As String Implements _ORDERPAY.GetSelectPage
        GetSelectPage = ImplGetSelectPage(CType(p_objValues, REQUESTDATA))
    End Function
#End Region
#Region " Create Order Payment"
    ''' <summary>
    ''' CreateOrderPay, DisplayOrderPay and MdfOrderPay all take p_strFileData and forward it as
    ''' given.
    ''' </summary>
    Public Function CreateOrderPay(ByRef p_objValues As Object, ByVal p_strFileData As String) As String Implements _ORDERPAY.CreateOrderPay
        CreateOrderPay = ImplCreateOrderPay(CType(p_objValues, REQUESTDATA), p_strFileData)
    End Function
#End Region
#Region " Display Order Payment"
    ''' <summary>
    ''' Takes the order id as a string and no request object.
    ''' </summary>
    Public Function DisplayOrderPay(ByVal p_strIdVir As String, ByVal p_strFileData As String) As String Implements _ORDERPAY.DisplayOrderPay
        DisplayOrderPay = ImplDisplayOrderPay(p_strIdVir, p_strFileData)
    End Function
#End Region
#Region " Modify OrderPay"
    Public Function MdfOrderPay(ByRef p_objValues As Object, ByVal p_strFileData As String) As String Implements _ORDERPAY.MdfOrderPay
        MdfOrderPay = ImplMdfOrderPay(CType(p_objValues, REQUESTDATA), p_strFileData)
    End Function
#End Region
#Region "Constitute Remittance"
    ''' <summary>
    ''' These remittance steps are Subs, so no result value comes back through COM. The caller
    ''' supplies the batch id and report file name.
    ''' </summary>
    Public Sub AvailableOpForCp(ByVal p_lngIdBatch As Long, ByVal p_strRptFileName As String) Implements _ORDERPAY.AvailableOpForCp
        ImplAvailableOpForCp(p_lngIdBatch, p_strRptFileName)
    End Sub
    Public Sub GetOpFromFiToCp(ByVal p_lngIdBatch As Long, ByVal p_strRptFileName As String) Implements _ORDERPAY.GetOpFromFiToCp
        ImplGetOpFromFiToCp(p_lngIdBatch, p_strRptFileName)
    End Sub
    Public Sub TranslatOpToVir(ByVal p_lngIdBatch As Long, ByVal p_strRptFileName As String, ByVal p_iType As Short) Implements _ORDERPAY.TranslatOpToVir
        ImplTranslatOpToVir(p_lngIdBatch, p_strRptFileName, p_iType)
    End Sub
    Public Sub AvailOpManuCp(ByVal p_strCpEntityName As String, ByVal p_strCpVuname As String) Implements _ORDERPAY.AvailOpManuCp
        ImplAvailOpManuCp(p_strCpEntityName, p_strCpVuname)
    End Sub
#End Region

    Public WriteOnly Property EntityName() As String Implements _ORDERPAY.EntityName
        Set(ByVal Value As String)
            Entity_Name = Value
        End Set
    End Property

    Public WriteOnly Property UserName() As String Implements _ORDERPAY.UserName
        Set(ByVal Value As String)
            User_Name = Value
        End Set
    End Property

    Public WriteOnly Property DsnFi() As String Implements _ORDERPAY.DsnFi
        Set(ByVal Value As String)
            Dsn_Fi = Value
        End Set
    End Property

    Public WriteOnly Property DsnFiType() As Short Implements _ORDERPAY.DsnFiType
        Set(ByVal Value As Short)
            Dsn_FiType = Value
        End Set
    End Property

    Public WriteOnly Property FullUserName() As String Implements _ORDERPAY.FullUserName
        Set(ByVal Value As String)
            FullUser_Name = Value
        End Set
    End Property

    Public WriteOnly Property FullEntityName() As String Implements _ORDERPAY.FullEntityName
        Set(ByVal Value As String)
            FullEntity_Name = Value
        End Set
    End Property

    Public WriteOnly Property ServiceName() As String Implements _ORDERPAY.ServiceName
        Set(ByVal Value As String)
            Service_Name = Value
        End Set
    End Property
    ''' <summary>
    ''' A read-only parameterised property, read by COM callers as CPEntityName(entity). Each read
    ''' calls ImplCPEntityName again with a fresh, unassigned ADODB.Command, so nothing is cached
    ''' between reads.
    ''' </summary>
    Public ReadOnly Property CPEntityName(ByVal p_strEntity As String) As String Implements _ORDERPAY.CPEntityName
        Get
            Dim l_objCommand As ADODB.Command
            CPEntityName = ImplCPEntityName(p_strEntity, l_objCommand)
        End Get
    End Property
    ''' <summary>
    ''' Same pattern as CPEntityName, through ImplCPFullEntityName.
    ''' </summary>
    Public ReadOnly Property CPFullEntityName(ByVal p_strEntity As String) As String Implements _ORDERPAY.CPFullEntityName
        Get
            Dim l_objCommand As ADODB.Command
            CPFullEntityName = ImplCPFullEntityName(p_strEntity, l_objCommand)
        End Get
    End Property
    ''' <summary>
    ''' Settings from here on are write-only, like the ones above.
    ''' </summary>
    Public WriteOnly Property FunctionName() As String Implements _ORDERPAY.FunctionName
        Set(Value As String)
            Function_Name = Value
        End Set
    End Property

    Public WriteOnly Property CPType() As Short Implements _ORDERPAY.CPType
        Set(Value As Short)
            CP_Type = Value
        End Set
    End Property

    Public WriteOnly Property CPName() As String Implements _ORDERPAY.CPName
        Set(Value As String)
            CP_Name = Value
        End Set
    End Property

    Public WriteOnly Property DbSessionInstructions() As String Implements _ORDERPAY.DbSessionInstructions
        Set(Value As String)
            DbSession_Instructions = Value
        End Set
    End Property

    Public WriteOnly Property DbTO() As Integer Implements _ORDERPAY.DbTO
        Set(Value As Integer)
            Db_To = Value
        End Set
    End Property

    Public WriteOnly Property GenRpt() As Boolean Implements _ORDERPAY.GenRpt
        Set(Value As Boolean)
            Gen_Rpt = Value
        End Set
    End Property
End Class
