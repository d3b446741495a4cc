' Exposes transaction operations to COM through _RTRANSACTIONS: paged listings returning strings,
' view, create, delete and modify calls on request data, and run routines with no arguments. Every
' member passes straight through to an Impl routine of the base class. The only work done here is
' casting Variant arguments to REQUESTDATA and storing configuration. The write-only properties,
' including an application DSN and a service name, fill inherited fields that stay on the instance
' for every later call.
Imports System.Runtime.InteropServices

<Guid("7D9330CD-EF01-4a6c-8F87-7B4462634374")> _
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("PAYMENT.RTRANSACTIONS")> _
Public Class RTRANSACTIONS
    Inherits ImplRTRANSACTIONS
    Implements _RTRANSACTIONS

    ''' <summary>
    ''' Page number and page size stay text and are forwarded unchanged, with no parsing or range
    ''' check at this level.
    ''' </summary>
    Public Overloads Function ListTypeInc(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String Implements _RTRANSACTIONS.ListTypeInc
        Return MyBase.ImplListTypeInc(p_strCurrentPage, p_strPageSize)
    End Function

    Public Overloads Function ViewTypeInc(ByVal p_strCmd As String, ByRef p_oValues As Object) As String Implements _RTRANSACTIONS.ViewTypeInc
        ' CType requires p_oValues to hold a REQUESTDATA, and any other object type raises
        ' InvalidCastException before the base is called. Only the cast result is passed, so the
        ' caller's variable is not replaced.
        Return MyBase.ImplViewTypeInc(p_strCmd, CType(p_oValues, REQUESTDATA))
    End Function

    Public Overloads Sub CreaTypeInc(ByRef p_oValues As Object) Implements _RTRANSACTIONS.CreaTypeInc
        MyBase.ImplCreaTypeInc(CType(p_oValues, REQUESTDATA))
    End Sub

    ''' <summary>
    ''' Unlike the Crea members, this one takes REQUESTDATA directly, so no runtime cast is needed
    ''' here. The extra parentheses make VB pass the argument by value, so even a ByRef base
    ''' parameter cannot replace the caller's reference.
    ''' </summary>
    Public Overloads Sub DelTypeIncUnit(ByRef p_oValues As REQUESTDATA) Implements _RTRANSACTIONS.DelTypeIncUnit
        MyBase.ImplDelTypeIncUnit((p_oValues))
    End Sub

    ''' <summary>
    ''' Forwards by value in the same way as DelTypeIncUnit, and the Boolean comes straight from
    ''' ImplModTypeInc.
    ''' </summary>
    Public Overloads Function ModTypeInc(ByRef p_oValues As REQUESTDATA) As Boolean Implements _RTRANSACTIONS.ModTypeInc
        Return MyBase.ImplModTypeInc((p_oValues))
    End Function

    Public Overloads Function ListRegRetrait(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String Implements _RTRANSACTIONS.ListRegRetrait
        Return MyBase.ImplListRegRetrait(p_strCurrentPage, p_strPageSize)
    End Function


    Public Overloads Function ViewRegRetrait(ByVal p_strCmd As String, ByRef p_oValues As Object) As String Implements _RTRANSACTIONS.ViewRegRetrait
        Return MyBase.ImplViewRegRetrait(p_strCmd, CType(p_oValues, REQUESTDATA))
    End Function


    Public Overloads Sub CreaRegRetrait(ByRef p_oValues As Object) Implements _RTRANSACTIONS.CreaRegRetrait
        MyBase.ImplCreaRegRetrait(CType(p_oValues, REQUESTDATA))
    End Sub


    ''' <summary>
    ''' The parentheses again force the request object to be passed by value.
    ''' </summary>
    Public Overloads Sub DelRegRetraitUnit(ByRef p_oValues As REQUESTDATA) Implements _RTRANSACTIONS.DelRegRetraitUnit
        MyBase.ImplDelRegRetraitUnit((p_oValues))
    End Sub


    Public Overloads Function ListRegleRep(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String Implements _RTRANSACTIONS.ListRegleRep
        Return MyBase.ImplListRegleRep(p_strCurrentPage, p_strPageSize)
    End Function

    Public Overloads Function ViewRegleRep(ByVal p_strCmd As String, ByRef p_oValues As Object) As String Implements _RTRANSACTIONS.ViewRegleRep
        Return MyBase.ImplViewRegleRep(p_strCmd, CType(p_oValues, REQUESTDATA))
    End Function

    Public Overloads Sub CreaRegleRep(ByRef p_oValues As Object) Implements _RTRANSACTIONS.CreaRegleRep
        MyBase.ImplCreaRegleRep(CType(p_oValues, REQUESTDATA))
    End Sub

    Public Overloads Sub DelRegleRepUnit(ByRef p_oValues As REQUESTDATA) Implements _RTRANSACTIONS.DelRegleRepUnit
        MyBase.ImplDelRegleRepUnit((p_oValues))
    End Sub

    ''' <summary>
    ''' The three optional counts default to empty strings. A caller that omits them still passes
    ''' every argument to the base, which receives "" for each one left out.
    ''' </summary>
    Public Overloads Function LstIncTrs(ByVal p_strType As String, ByVal p_strWhere As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String Implements _RTRANSACTIONS.LstIncTrs
        Return MyBase.ImplLstIncTrs(p_strType, p_strWhere, p_strCurrentPage, p_strPageSize, p_strNbRef, p_strNbRefRmv, p_NbRefAll)
    End Function

    ''' <summary>
    ''' SignalInc, RetraitInc and AnnulInc follow the same cast-and-forward pattern as CreaTypeInc
    ''' and are Subs, so the caller gets no result value back.
    ''' </summary>
    Public Overloads Sub SignalInc(ByRef p_oValues As Object) Implements _RTRANSACTIONS.SignalInc
        MyBase.ImplSignalInc(CType(p_oValues, REQUESTDATA))
    End Sub

    Public Overloads Function RunTypageInc() As String Implements _RTRANSACTIONS.RunTypageInc
        Return MyBase.ImplRunTypageInc()
    End Function

    Public Overloads Sub RetraitInc(ByRef p_oValues As Object) Implements _RTRANSACTIONS.RetraitInc
        MyBase.ImplRetraitInc(CType(p_oValues, REQUESTDATA))
    End Sub

    Public Overloads Sub AnnulInc(ByRef p_oValues As Object) Implements _RTRANSACTIONS.AnnulInc
        MyBase.ImplAnnulInc(CType(p_oValues, REQUESTDATA))
    End Sub
    Public Overloads Function RunRetraiteAuto() As String Implements _RTRANSACTIONS.RunRetraiteAuto
        Return MyBase.ImplRunRetraiteAuto()
    End Function

    ''' <summary>
    ''' This call has two filter strings instead of one, and they keep their order through the call.
    ''' If p_strWhereRight and p_strWhereFile are swapped at the caller, they reach the base swapped
    ''' as well.
    ''' </summary>
    Public Overloads Function LstIncFile(ByVal p_strType As String, ByVal p_strWhereRight As String, ByVal p_strWhereFile As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String Implements _RTRANSACTIONS.LstIncFile
        Return MyBase.ImplLstIncFile(p_strType, p_strWhereRight, p_strWhereFile, p_strCurrentPage, p_strPageSize, p_strNbRef, p_strNbRefRmv, p_NbRefAll)
    End Function

    Public Overloads Function LstIncRm(ByVal p_strType As String, ByVal p_strWhere As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String Implements _RTRANSACTIONS.LstIncRm
        Return MyBase.ImplLstIncRm(p_strType, p_strWhere, p_strCurrentPage, p_strPageSize, p_strNbRef, p_strNbRefRmv, p_NbRefAll)
    End Function

    ''' <summary>
    ''' Write-only: the value is stored in an inherited field and cannot be read back through the
    ''' interface.
    ''' </summary>
    Public WriteOnly Property EntityName() As String Implements _RTRANSACTIONS.EntityName
        Set(ByVal value As String)
            Entity_Name = value
        End Set
    End Property

    Public WriteOnly Property UserName() As String Implements _RTRANSACTIONS.UserName
        Set(ByVal value As String)
            User_Name = value
        End Set
    End Property

    Public WriteOnly Property DsnFi() As String Implements _RTRANSACTIONS.DsnFi
        Set(ByVal value As String)
            Dsn_Fi = value
        End Set
    End Property

    Public WriteOnly Property DsnFiType() As Short Implements _RTRANSACTIONS.DsnFiType
        Set(ByVal value As Short)
            Dsn_FiType = value
        End Set
    End Property

    Public WriteOnly Property DbTO() As Integer Implements _RTRANSACTIONS.DbTO
        Set(ByVal value As Integer)
            Db_To = value
        End Set
    End Property

    Public WriteOnly Property FullUserName() As String Implements _RTRANSACTIONS.FullUserName
        Set(ByVal value As String)
            FullUser_Name = value
        End Set
    End Property

    Public WriteOnly Property DbSessionInstructions() As String Implements _RTRANSACTIONS.DbSessionInstructions
        Set(ByVal value As String)
            DbSession_Instructions = value
        End Set
    End Property

    ''' <summary>
    ''' Dsn fills Dsn_App, a field separate from Dsn_Fi, which DsnFi sets. Setting one of them
    ''' leaves the other unchanged.
    ''' </summary>
    Public WriteOnly Property Dsn() As String Implements _RTRANSACTIONS.Dsn
        Set(ByVal value As String)
            Dsn_App = value
        End Set
    End Property

    Public WriteOnly Property ServiceName() As String Implements _RTRANSACTIONS.ServiceName
        Set(ByVal value As String)
            Service_Name = value
        End Set
    End Property
End Class
