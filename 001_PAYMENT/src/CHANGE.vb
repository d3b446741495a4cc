' Exposes cancellation, bulk modification, validation, authorization and listing of payment
' transactions to COM clients. Each call is forwarded to the matching Impl method inherited from
' ImplCHANGE. Methods that take a request object cast it from Object to REQUESTDATA first, so
' late-bound callers can pass it as a variant. The write-only properties only copy connection,
' user and report settings into inherited members. The class adds no logic between the COM
' boundary and the base class.
Imports System.Runtime.InteropServices

''' <summary>
''' ClassInterfaceType.None stops COM from generating a class interface, so clients reach these
''' members only through _CHANGE. The ProgId is the name used to create the object late-bound, and
''' the fixed Guid keeps the CLSID the same across builds so existing registrations keep working.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("PAYMENT.CHANGE")> _
<Guid("5FD1B9AF-0BC0-47d6-880D-C7D816125077")> _
Public Class CHANGE
    Inherits ImplCHANGE
    Implements _CHANGE

    Private m_strVpName As String = Nothing
    Private m_strDSN As String = Nothing

#Region "Cancelation"
    ''' <summary>
    ''' Cancels through ImplAnnulTrn. CType throws InvalidCastException if p_objValues holds
    ''' anything other than a REQUESTDATA, and passes Nothing through as Nothing. p_blnGoAsyncMode
    ''' and p_lngNbTrnAnnu are forwarded as the caller's own variables, so if the base method takes
    ''' them ByRef its writes reach the COM caller. p_blnAsyncMode is input only.
    ''' </summary>
    Public Function AnnulTrn(ByRef p_objValues As Object, ByVal p_strTypeTrans As String, ByRef p_blnGoAsyncMode As Boolean, ByRef p_lngNbTrnAnnu As Long, _
                              ByVal p_blnAsyncMode As Boolean) As String Implements _CHANGE.AnnulTrn
        AnnulTrn = ImplAnnulTrn(CType(p_objValues, REQUESTDATA), p_strTypeTrans, p_blnGoAsyncMode, p_lngNbTrnAnnu, p_blnAsyncMode)
    End Function

#End Region

#Region "Change Payment Order"
    ''' <summary>
    ''' Same forwarding pattern as AnnulTrn, with p_lngNbTrnMdf as the count handed back. The string
    ''' result of ImplMdfMasse is returned unchanged.
    ''' </summary>
    Public Function MdfMasse(ByRef p_objValues As Object, ByVal p_strTypeTrans As String, ByRef p_blnGoAsyncMode As Boolean, ByRef p_lngNbTrnMdf As Long, _
                              ByVal p_blnAsyncMode As Boolean) As String Implements _CHANGE.MdfMasse
        MdfMasse = ImplMdfMasse(CType(p_objValues, REQUESTDATA), p_strTypeTrans, p_blnGoAsyncMode, p_lngNbTrnMdf, p_blnAsyncMode)
    End Function
#End Region

#Region "Change Remittance"
    ''' <summary>
    ''' Unlike MdfMasse, this takes a batch identifier instead of a transaction type and has no
    ''' asynchronous flags.
    ''' </summary>
    Public Function MdfMasseRm(ByRef p_objValues As Object, ByVal p_lngIdBatch As Long, ByRef p_lngNbTrnMdf As Long) As String Implements _CHANGE.MdfMasseRm
        MdfMasseRm = ImplMdfMasseRm(CType(p_objValues, REQUESTDATA), p_lngIdBatch, p_lngNbTrnMdf)
    End Function
#End Region

#Region "Modify Encoder Payment"
    ''' <summary>
    ''' p_iTypeMod is optional for COM callers, and 0 is forwarded when it is omitted.
    ''' </summary>
    Public Function MdfValTrn(ByRef p_objValues As Object, ByVal p_lngIdVir As Long, Optional ByVal p_iTypeMod As Short = 0) As Boolean Implements _CHANGE.MdfValTrn
        MdfValTrn = ImplMdfValTrn(CType(p_objValues, REQUESTDATA), p_lngIdVir, p_iTypeMod)
    End Function
#End Region

#Region "List Payment To Be Modified"
    ''' <summary>
    ''' The three list methods take the payment type first and the request object second, the
    ''' reverse of the other methods, and forward the arguments in that order.
    ''' </summary>
    Public Function ListPayToBeMdf(ByVal p_strVirType As String, ByRef p_objValues As Object) As String Implements _CHANGE.ListPayToBeMdf
        ListPayToBeMdf = ImplListPayToBeMdf(p_strVirType, CType(p_objValues, REQUESTDATA))
    End Function
#End Region

#Region "List Payment To Be Validated"
    Public Function ListPayToBeVal(ByVal p_strVirType As String, ByRef p_objValues As Object) As String Implements _CHANGE.ListPayToBeVal
        ListPayToBeVal = ImplListPayToBeVal(p_strVirType, CType(p_objValues, REQUESTDATA))
    End Function
#End Region

#Region "List Payment To Be Authorized"
    Public Function ListPayToBeAut(ByVal p_strVirType As String, ByRef p_objValues As Object) As String Implements _CHANGE.ListPayToBeAut
        ListPayToBeAut = ImplListPayToBeAut(p_strVirType, CType(p_objValues, REQUESTDATA))
    End Function
#End Region

#Region "Validation"
    ''' <summary>
    ''' ValTrn and AutTrn share AnnulTrn's signature and pattern, with p_lngNbTrn as the count
    ''' passed back.
    ''' </summary>
    Public Function ValTrn(ByRef p_objValues As Object, ByVal p_strTypeTrans As String, ByRef p_blnGoAsyncMode As Boolean, ByRef p_lngNbTrn As Long, _
                              ByVal p_blnAsyncMode As Boolean) As String Implements _CHANGE.ValTrn
        ValTrn = ImplValTrn(CType(p_objValues, REQUESTDATA), p_strTypeTrans, p_blnGoAsyncMode, p_lngNbTrn, p_blnAsyncMode)
    End Function
#End Region

#Region "Authorization"
    Public Function AutTrn(ByRef p_objValues As Object, ByVal p_strTypeTrans As String, ByRef p_blnGoAsyncMode As Boolean, ByRef p_lngNbTrn As Long, _
                              ByVal p_blnAsyncMode As Boolean) As String Implements _CHANGE.AutTrn
        AutTrn = ImplAutTrn(CType(p_objValues, REQUESTDATA), p_strTypeTrans, p_blnGoAsyncMode, p_lngNbTrn, p_blnAsyncMode)
    End Function
#End Region

    ''' <summary>
    ''' Each setter below only copies its value into an inherited member. There is no getter, so COM
    ''' callers cannot read a setting back. A setting never assigned keeps whatever value the base
    ''' class starts it with.
    ''' </summary>
    Public WriteOnly Property EntityName() As String Implements _CHANGE.EntityName
        Set(ByVal Value As String)
            Entity_Name = Value
        End Set
    End Property

    Public WriteOnly Property UserName() As String Implements _CHANGE.UserName
        Set(ByVal Value As String)
            User_Name = Value
        End Set
    End Property

    Public WriteOnly Property AdministratingPrivilege() As Boolean Implements _CHANGE.AdministratingPrivilege
        Set(ByVal Value As Boolean)
            Administrating_Privilege = Value
        End Set
    End Property

    Public WriteOnly Property DsnFi() As String Implements _CHANGE.DsnFi
        Set(ByVal Value As String)
            Dsn_Fi = Value
        End Set
    End Property
    Public WriteOnly Property DsnFiType() As Short Implements _CHANGE.DsnFiType
        Set(ByVal Value As Short)
            Dsn_FiType = Value
        End Set
    End Property

    Public WriteOnly Property FullUserName() As String Implements _CHANGE.FullUserName
        Set(ByVal Value As String)
            FullUser_Name = Value
        End Set
    End Property

    Public WriteOnly Property ServiceName() As String Implements _CHANGE.ServiceName
        Set(ByVal Value As String)
            Service_Name = Value
        End Set
    End Property

    Public WriteOnly Property DbTO() As Integer Implements _CHANGE.DbTO
        Set(ByVal Value As Integer)
            Db_To = Value
        End Set
    End Property

    Public WriteOnly Property Dsn() As String Implements _CHANGE.Dsn
        Set(ByVal Value As String)
            Dsn_App = Value
        End Set
    End Property
    Public WriteOnly Property DbSessionInstructions() As String Implements _CHANGE.DbSessionInstructions
        Set(ByVal Value As String)
            DbSession_Instructions = Value
        End Set
    End Property
    Public WriteOnly Property GenRpt() As Boolean Implements _CHANGE.GenRpt
        Set(ByVal Value As Boolean)
            Gen_Rpt = Value
        End Set
    End Property
End Class
