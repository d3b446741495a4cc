' Exposes report chart data to COM clients through GetChartData, which forwards its type and
' reference strings to the inherited ImplGetChartData and returns its string. The write-only
' properties store connection, user and counterparty settings in inherited members.
Imports System.Runtime.InteropServices

''' <summary>
''' No generated class interface, so COM clients use _PAYRPT, created by this ProgId.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("PAYMENT.PAYRPT")> _
<Guid("AC1176FA-E1C6-4323-8E47-CF99C4601EE0")> _
Public Class PAYRPT
    Inherits ImplPAYRPT
    Implements _PAYRPT


#Region "Report"
    ''' <summary>
    ''' Both arguments pass through as strings, and the string result is returned unchanged.
    ''' </summary>
    Public Function GetChartData(ByVal p_strType As String, ByVal p_strDevRef As String) As String Implements _PAYRPT.GetChartData
        GetChartData = ImplGetChartData(p_strType, p_strDevRef)
    End Function
#End Region

    ''' <summary>
    ''' Each setter only copies its value into an inherited member. There is no way to read it back.
    ''' </summary>
    Public WriteOnly Property ServiceName() As String Implements _PAYRPT.ServiceName
        Set(ByVal Value As String)
            Service_Name = Value
        End Set
    End Property
    Public WriteOnly Property EntityName() As String Implements _PAYRPT.EntityName
        Set(ByVal Value As String)
            Entity_Name = Value
        End Set
    End Property

    Public WriteOnly Property UserName() As String Implements _PAYRPT.UserName
        Set(ByVal Value As String)
            User_Name = Value
        End Set
    End Property

    Public WriteOnly Property DsnFi() As String Implements _PAYRPT.DsnFi
        Set(ByVal Value As String)
            Dsn_Fi = Value
        End Set
    End Property
    Public WriteOnly Property DsnFiType() As Short Implements _PAYRPT.DsnFiType
        Set(ByVal Value As Short)
            Dsn_FiType = Value
        End Set
    End Property
    Public WriteOnly Property DbTO() As Integer Implements _PAYRPT.DbTO
        Set(ByVal Value As Integer)
            Db_To = Value
        End Set
    End Property

    Public WriteOnly Property CPType() As Short Implements _PAYRPT.CPType
        Set(ByVal Value As Short)
            CP_Type = Value
        End Set
    End Property
    Public WriteOnly Property FullUserName() As String Implements _PAYRPT.FullUserName
        Set(ByVal Value As String)
            FullUser_Name = Value
        End Set
    End Property
    Public WriteOnly Property DbSessionInstructions() As String Implements _PAYRPT.DbSessionInstructions
        Set(ByVal Value As String)
            DbSession_Instructions = Value
        End Set
    End Property

End Class
