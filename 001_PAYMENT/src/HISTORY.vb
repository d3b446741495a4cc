Imports System.Runtime.InteropServices

''' <summary>
''' COM class registered under this GUID and ProgId. With ClassInterfaceType.None, clients see only
''' the _HISTORY members.
''' </summary>
<Guid("34740391-3187-4b4b-ABC5-A1BF2C5548FE"), _
ClassInterfaceAttribute(ClassInterfaceType.None), _
ProgIdAttribute("PAYMENT.HISTORY")> _
Public Class HISTORY
    Inherits ImplHISTORY
    Implements _HISTORY

    ''' <summary>
    ''' Page number and page size stay strings here and are passed straight to the implementation.
    ''' </summary>
    Public Function LstHstRm(ByVal p_strType As String, ByVal p_strSqlWhere As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String Implements _HISTORY.LstHstRm
        Return ImplLstHstRm(p_strType, p_strSqlWhere, p_strCurrentPage, p_strPageSize)
    End Function

    ''' <summary>
    ''' Passes both strings through unchanged, so the returned string is whatever
    ''' ImplHstRmStatusList builds.
    ''' </summary>
    Public Function HstRmStatusList(ByVal p_strType As String, ByVal p_strIdRemise As String) As String Implements _HISTORY.HstRmStatusList
        Return ImplHstRmStatusList(p_strType, p_strIdRemise)
    End Function
    ''' <summary>
    ''' Works like LstHstRm but for transactions. The filter, page number and page size stay
    ''' strings, and any parsing is left to ImplLstHstTrs.
    ''' </summary>
    Public Function LstHstTrs(ByVal p_strType As String, ByVal p_strSqlWhere As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String Implements _HISTORY.LstHstTrs
        Return ImplLstHstTrs(p_strType, p_strSqlWhere, p_strCurrentPage, p_strPageSize)
    End Function

    ''' <summary>
    ''' ResumeHstBatch and ResumeHstRm implement no _HISTORY member. COM clients using that
    ''' interface cannot reach them; .NET callers can.
    ''' </summary>
    Public Function ResumeHstBatch(ByVal p_strIdBatch As String, ByVal p_strType As String) As String
        ' The batch id comes first here, while the status-list methods take the type first. The
        ' arguments are forwarded in the order received.
        Return ImplResumeHstBatch(p_strIdBatch, p_strType)
    End Function

    ''' <summary>
    ''' Like ResumeHstBatch, this takes the remittance id before the type.
    ''' </summary>
    Public Function ResumeHstRm(ByVal p_strIdRemise As String, ByVal p_strType As String) As String
        Return ImplResumeHstRm(p_strIdRemise, p_strType)
    End Function

    ''' <summary>
    ''' Keyed on a transaction id rather than a remittance id; otherwise it mirrors HstRmStatusList.
    ''' </summary>
    Public Function HstTrsStatusList(ByVal p_strType As String, ByVal p_strIdTrs As String) As String Implements _HISTORY.HstTrsStatusList
        Return ImplHstTrsStatusList(p_strType, p_strIdTrs)
    End Function
    ''' <summary>
    ''' Returns the Boolean from ImplProcessStatusFile as is. This class adds no check on the file
    ''' name and no exception handling around the call.
    ''' </summary>
    Public Function ProcessStatusFile(ByVal p_strFileName As String) As Boolean Implements _HISTORY.ProcessStatusFile
        Return ImplProcessStatusFile(p_strFileName)
    End Function
    ''' <summary>
    ''' Takes a file name like ProcessStatusFile but goes to a separate implementation,
    ''' ImplProcessStatusEbics.
    ''' </summary>
    Public Function ProcessStatusEbics(ByVal p_strFileName As String) As Boolean Implements _HISTORY.ProcessStatusEbics
        Return ImplProcessStatusEbics(p_strFileName)
    End Function
    ''' <summary>
    ''' The only member here that returns an Integer, which comes back unchanged from
    ''' ImplHstUpdateStatus.
    ''' </summary>
    Public Function HstUpdateStatus(ByVal p_strType As String, ByVal p_strStatus As String, ByVal p_strIdTrs As String) As Integer Implements _HISTORY.HstUpdateStatus
        Return ImplHstUpdateStatus(p_strType, p_strStatus, p_strIdTrs)
    End Function
    ''' <summary>
    ''' Unlike the other list methods, this takes two separate where strings, forwarded in order
    ''' ahead of the page number and page size.
    ''' </summary>
    Public Function LstHstFile(ByVal p_strType As String, ByVal p_strWhereRight As String, ByVal p_strWhereFile As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String Implements _HISTORY.LstHstFile
        Return ImplLstHstFile(p_strType, p_strWhereRight, p_strWhereFile, p_strCurrentPage, p_strPageSize)
    End Function

    ''' <summary>
    ''' Like the other setters, this only stores the value in the base field, with no checks.
    ''' </summary>
    Public WriteOnly Property ServiceName() As String Implements _HISTORY.ServiceName
        Set(ByVal Value As String)
            Service_Name = Value
        End Set
    End Property
    ''' <summary>
    ''' Being WriteOnly, this and the following properties can be set by callers but never read back
    ''' through this class.
    ''' </summary>
    Public WriteOnly Property EntityName() As String Implements _HISTORY.EntityName
        Set(ByVal Value As String)
            Entity_Name = Value
        End Set
    End Property
    Public WriteOnly Property UserName() As String Implements _HISTORY.UserName
        Set(ByVal Value As String)
            User_Name = Value
        End Set
    End Property
    Public WriteOnly Property DsnFi() As String Implements _HISTORY.DsnFi
        Set(ByVal Value As String)
            Dsn_Fi = Value
        End Set
    End Property

    ''' <summary>
    ''' The Short is stored unchanged in Dsn_FiType, so any allowed range is not enforced here.
    ''' </summary>
    Public WriteOnly Property DsnFiType() As Short Implements _HISTORY.DsnFiType
        Set(ByVal Value As Short)
            Dsn_FiType = Value
        End Set
    End Property


    ''' <summary>
    ''' The Integer is stored unchanged in Db_To. Zero or negative values are not rejected at this
    ''' point.
    ''' </summary>
    Public WriteOnly Property DbTO() As Integer Implements _HISTORY.DbTO
        Set(ByVal Value As Integer)
            Db_To = Value
        End Set
    End Property

    ''' <summary>
    ''' The Short is stored as given in CP_Type.
    ''' </summary>
    Public WriteOnly Property CPType() As Short Implements _HISTORY.CPType
        Set(ByVal Value As Short)
            CP_Type = Value
        End Set
    End Property

    Public WriteOnly Property FullUserName() As String Implements _HISTORY.FullUserName
        Set(ByVal Value As String)
            FullUser_Name = Value
        End Set
    End Property

    ''' <summary>
    ''' The whole string is kept as one value in DbSession_Instructions, with no splitting or
    ''' parsing here.
    ''' </summary>
    Public WriteOnly Property DbSessionInstructions() As String Implements _HISTORY.DbSessionInstructions
        Set(ByVal Value As String)
            DbSession_Instructions = Value
        End Set
    End Property

End Class
