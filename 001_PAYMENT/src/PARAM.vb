' Exposes base URL maintenance to COM clients: a paged list, creation and deletion. Each is
' forwarded to an inherited Impl member, with the request object cast to REQUESTDATA. The
' write-only properties store entity, connection and user settings in inherited members.
Imports System.Runtime.InteropServices

''' <summary>
''' The ProgId is PAYMENT.PARAMETERS, not PAYMENT.PARAM, so late-bound clients create the object by
''' that name.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("PAYMENT.PARAMETERS")> _
<Guid("6D3C3DC2-36D3-4010-AAFB-073D7EB2EC50")> _
Public Class PARAM
    Inherits ImplPARAM
    Implements _PARAM

#Region " List Base URL"
    ''' <summary>
    ''' Page number and size are strings and are forwarded unconverted.
    ''' </summary>
    Public Function LstBaseUrl(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String Implements _PARAM.LstBaseUrl
        LstBaseUrl = ImplLstBaseUrl(p_strCurrentPage, p_strPageSize)
    End Function
#End Region

#Region " Create Base URL"
    Public Sub CreaBaseUrl(ByRef p_oValues As Object) Implements _PARAM.CreaBaseUrl
        ImplCreaBaseUrl(CType(p_oValues, REQUESTDATA))
    End Sub
#End Region
#Region " Delete Base URL"
    ''' <summary>
    ''' Unlike CreaBaseUrl, deletion reports its outcome as the Boolean from ImplDelBaseUrl.
    ''' </summary>
    Public Function DelBaseUrl(ByRef p_oValues As Object) As Boolean Implements _PARAM.DelBaseUrl
        DelBaseUrl = ImplDelBaseUrl(CType(p_oValues, REQUESTDATA))
    End Function
#End Region
    ''' <summary>
    ''' Setters only, and none can be read back through COM.
    ''' </summary>
    Public WriteOnly Property EntityName() As String Implements _PARAM.EntityName
        Set(ByVal Value As String)
            Entity_Name = Value
        End Set
    End Property

    Public WriteOnly Property DsnFi() As String Implements _PARAM.DsnFi
        Set(ByVal Value As String)
            Dsn_Fi = Value
        End Set
    End Property

    Public WriteOnly Property UserName() As String Implements _PARAM.UserName
        Set(ByVal Value As String)
            User_Name = Value
        End Set
    End Property

    Public WriteOnly Property DbTO() As Integer Implements _PARAM.DbTO
        Set(ByVal Value As Integer)
            Db_To = Value
        End Set
    End Property

    Public WriteOnly Property DbSessionInstructions() As String Implements _PARAM.DbSessionInstructions
        Set(ByVal Value As String)
            DbSession_Instructions = Value
        End Set
    End Property

    Public WriteOnly Property EntityType() As Short Implements _PARAM.EntityType
        Set(ByVal Value As Short)
            Entity_Type = Value
        End Set
    End Property

    Public WriteOnly Property DsnFiType() As Short Implements _PARAM.DsnFiType
        Set(ByVal Value As Short)
            Dsn_FiType = Value
        End Set
    End Property

    Public WriteOnly Property FullEntityName() As String Implements _PARAM.FullEntityName
        Set(ByVal Value As String)
            FullEntity_Name = Value
        End Set
    End Property


End Class
