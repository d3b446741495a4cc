' Exposes remittance building to COM clients. CreateRemise and AvailableRmForGen forward to the
' inherited ImplCreateRemise and ImplAvailableRmForGen, and the write-only properties copy
' database, user and report settings into members inherited from ImplCONSTITUTE.
Imports System.Runtime.InteropServices
''' <summary>
''' Same COM wiring as the other payment classes: no generated class interface, so clients use
''' _CONSTITUTE and create the object by the ProgId shown.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("PAYMENT.CONSTITUTE")> _
<Guid("9C92C1E6-6242-42af-8544-7B8E7CE113B2")> _
Public Class CONSTITUTE
    Inherits ImplCONSTITUTE
    Implements _CONSTITUTE


    ''' <summary>
    ''' Overloads declares this method alongside any same-named base members instead of hiding them.
    ''' p_iCompteurRemise is forwarded as the caller's variable, so a counter the base method writes
    ''' through a ByRef parameter reaches the caller.
    ''' </summary>
    Public Overloads Function CreateRemise(ByVal p_strTypeVir As String, ByVal p_lngIdbatch As Long, ByVal p_strRptFileName As String, ByRef p_iCompteurRemise As Integer) As Boolean Implements _CONSTITUTE.CreateRemise
        CreateRemise = ImplCreateRemise(p_strTypeVir, p_lngIdbatch, p_strRptFileName, p_iCompteurRemise)
    End Function
    ''' <summary>
    ''' Only the options argument is cast. A non-REQUESTDATA object makes CType throw
    ''' InvalidCastException before the base method runs.
    ''' </summary>
    Public Sub AvailableRmForGen(ByVal p_strTypeVir As String, ByVal p_lngIdbatch As Long, ByVal p_strRptFileName As String, ByRef p_objOption As Object) Implements _CONSTITUTE.AvailableRmForGen
        ImplAvailableRmForGen(p_strTypeVir, p_lngIdbatch, p_strRptFileName, CType(p_objOption, REQUESTDATA))
    End Sub

    ''' <summary>
    ''' Settings are write-only and cannot be read back through COM.
    ''' </summary>
    Public WriteOnly Property EntityName() As String Implements _CONSTITUTE.EntityName
        Set(ByVal Value As String)
            Entity_Name = Value
        End Set
    End Property

    Public WriteOnly Property UserName() As String Implements _CONSTITUTE.UserName
        Set(ByVal Value As String)
            User_Name = Value
        End Set
    End Property

    Public WriteOnly Property DsnFi() As String Implements _CONSTITUTE.DsnFi
        Set(ByVal Value As String)
            Dsn_Fi = Value
        End Set
    End Property

    Public WriteOnly Property FullUserName() As String Implements _CONSTITUTE.FullUserName
        Set(ByVal Value As String)
            FullUser_Name = Value
        End Set
    End Property

    Public WriteOnly Property ServiceName() As String Implements _CONSTITUTE.ServiceName
        Set(ByVal Value As String)
            Service_Name = Value
        End Set
    End Property

    Public WriteOnly Property DsnFiType() As Short Implements _CONSTITUTE.DsnFiType
        Set(ByVal Value As Short)
            Dsn_FiType = Value
        End Set
    End Property

    Public WriteOnly Property DbTO() As Integer Implements _CONSTITUTE.DbTO
        Set(ByVal Value As Integer)
            Db_To = Value
        End Set
    End Property

    Public WriteOnly Property DbSessionInstructions() As String Implements _CONSTITUTE.DbSessionInstructions
        Set(ByVal Value As String)
            DbSession_Instructions = Value
        End Set
    End Property


    Public WriteOnly Property Dsn() As String Implements _CONSTITUTE.Dsn
        Set(ByVal Value As String)
            Dsn_App = Value
        End Set
    End Property

    Public WriteOnly Property GenRpt() As Boolean Implements _CONSTITUTE.GenRpt
        Set(ByVal Value As Boolean)
            Gen_Rpt = Value
        End Set
    End Property
End Class
