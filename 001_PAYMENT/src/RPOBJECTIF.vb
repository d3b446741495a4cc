' Exposes objective processing to COM clients as a thin facade: each member of _RPObjectif
' forwards to the matching Impl routine of the base class and returns its Boolean result
' unchanged. Settings arrive through write-only properties that store into inherited fields, so
' they stay on this instance for every later call. Because of ClassInterfaceType.None, COM callers
' reach the object only through _RPObjectif.
Imports System.Runtime.InteropServices

<Guid("EFDE20FD-04E0-464f-9867-86AD2F2B8526")> _
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("PAYMENT.RPObjectif")> _
Public Class RPObjectif
    Inherits ImplRPObjectif
    Implements _RPObjectif

    Public Overloads Function RunObjectifTask() As Boolean Implements _RPObjectif.RunObjectifTask
        Return MyBase.ImplRunObjectifTask()
    End Function

    ''' <summary>
    ''' CInt converts the Variant before forwarding: "42" becomes 42, 3.5 rounds to 4 and 2.5 to 2
    ''' (banker's rounding), while non-numeric text raises InvalidCastException. The base receives
    ''' only the converted copy, so the caller's variable is never updated despite ByRef.
    ''' </summary>
    Public Overloads Function RunFirstPool(ByRef p_iIDOBJ As Object) As Boolean Implements _RPObjectif.RunFirstPool
        Return MyBase.ImplRunFirstPool(CInt(p_iIDOBJ))
    End Function
    Public Overloads Function RunPool(ByRef p_iIDOBJ As Object) As Boolean Implements _RPObjectif.RunPool
        Return MyBase.ImplRunPool(CInt(p_iIDOBJ))
    End Function
    Public Overloads Function RunAllPools() As Boolean Implements _RPObjectif.RunAllPools
        Return MyBase.ImplRunAllPools()
    End Function
    Public Overloads Function RunFirstQuota(ByRef p_iIDOBJ As Object) As Boolean Implements _RPObjectif.RunFirstQuota
        Return MyBase.ImplRunFirstQuota(CInt(p_iIDOBJ))
    End Function
    Public Overloads Function RunQuota(ByRef p_iIDOBJ As Object) As Boolean Implements _RPObjectif.RunQuota
        Return MyBase.ImplRunQuota(CInt(p_iIDOBJ))
    End Function
    Public Overloads Function RunAllQuotas() As Boolean Implements _RPObjectif.RunAllQuotas
        Return MyBase.ImplRunAllQuotas()
    End Function

    ''' <summary>
    ''' There is no getter, so a value set here cannot be read back through the interface, and the
    ''' last assignment replaces any earlier one.
    ''' </summary>
    Public WriteOnly Property EntityName() As String Implements _RPObjectif.EntityName
        Set(ByVal value As String)
            Entity_Name = value
        End Set
    End Property

    Public WriteOnly Property UserName() As String Implements _RPObjectif.UserName
        Set(ByVal value As String)
            User_Name = value
        End Set
    End Property

    Public WriteOnly Property DsnFi() As String Implements _RPObjectif.DsnFi
        Set(ByVal value As String)
            Dsn_Fi = value
        End Set
    End Property

    Public WriteOnly Property DsnFiType() As Short Implements _RPObjectif.DsnFiType
        Set(ByVal value As Short)
            Dsn_FiType = value
        End Set
    End Property

    Public WriteOnly Property DbTO() As Integer Implements _RPObjectif.DbTO
        Set(ByVal value As Integer)
            Db_To = value
        End Set
    End Property

    Public WriteOnly Property DbSessionInstructions() As String Implements _RPObjectif.DbSessionInstructions
        Set(ByVal value As String)
            DbSession_Instructions = value
        End Set
    End Property

End Class
