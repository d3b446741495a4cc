Imports System.Runtime.InteropServices
''' <summary>
''' COM registration follows the same pattern as the other classes: a stable Guid, access only
''' through _APTASK, and creation by ProgId.
''' </summary>
<Guid("6AA225D7-1FAA-44c5-9FC9-A2799153F3E3"), _
  ClassInterface(ClassInterfaceType.None), _
  ProgId("PAYMENT.APTASK")> _
Public Class APTASK
    Inherits ImplAPTASK
    Implements _APTASK

    ''' <summary>
    ''' All three arguments are strings, including the position and the direction. Any parsing of
    ''' them happens in ImplSortTask.
    ''' </summary>
    Public Function SortTask(ByVal p_strIdAp As String, _
                             ByVal p_strPos As String, _
                             ByVal p_strUpOrDown As String) As Boolean Implements _APTASK.SortTask
        Return Me.ImplSortTask(p_strIdAp, _
                               p_strPos, _
                               p_strUpOrDown)
    End Function

    ''' <summary>
    ''' Unlike the purge and beneficiary lists, this one takes no optional selection strings. The
    ''' page number and size are passed as text alongside the id.
    ''' </summary>
    Public Function LstTasks(ByVal p_strCurrentPage As String, _
                             ByVal p_strPageSize As String, _
                             ByVal p_strIdAp As String) As String Implements _APTASK.LstTasks
        Return Me.ImplLstTasks(p_strCurrentPage, _
                               p_strPageSize, _
                               p_strIdAp)
    End Function

    Public Function ViewTask(ByVal p_strCmd As String, _
                             ByRef p_arrValues As Object) As String Implements _APTASK.ViewTask
        ' CStr on an argument already typed String changes nothing. The Object argument is cast to
        ' REQUESTDATA and raises InvalidCastException if it cannot be converted.
        Return Me.ImplViewTask(CStr(p_strCmd), _
                               CType(p_arrValues, REQUESTDATA))
    End Function

    ''' <summary>
    ''' Delete and modify both return the base method's Boolean unchanged after the REQUESTDATA
    ''' cast.
    ''' </summary>
    Public Function DelTask(ByRef p_arrValues As Object) As Boolean Implements _APTASK.DelTask
        Return Me.ImplDelTask(CType(p_arrValues, REQUESTDATA))
    End Function

    Public Function ModTask(ByRef p_arrValues As Object) As Boolean Implements _APTASK.ModTask
        Return Me.ImplModTask(CType(p_arrValues, REQUESTDATA))
    End Function

    Public Function CreateTask(ByRef p_arrValues As Object) As Integer Implements _APTASK.CreateTask
        ' The base result is converted with CInt to fit the Integer return that _APTASK declares.
        Return CInt(Me.ImplCreateTask(CType(p_arrValues, REQUESTDATA)))
    End Function

    ''' <summary>
    ''' This is a setter only. The value is kept in the inherited Entity_Name member, and COM
    ''' callers cannot read it back.
    ''' </summary>
    Public WriteOnly Property EntityName() As String Implements _APTASK.EntityName
        Set(ByVal Value As String)

            Me.Entity_Name = Value

        End Set
    End Property

    Public WriteOnly Property UserName() As String Implements _APTASK.UserName
        Set(ByVal Value As String)

            Me.User_Name = Value

        End Set
    End Property

    Public WriteOnly Property DsnFi() As String Implements _APTASK.DsnFi
        Set(ByVal Value As String)

            Me.Dsn_Fi = Value

        End Set
    End Property


    Public WriteOnly Property DbTO() As Integer Implements _APTASK.DbTO
        Set(ByVal Value As Integer)

            Me.Db_To = Value

        End Set
    End Property

    Public WriteOnly Property DbSessionInstructions() As String Implements _APTASK.DbSessionInstructions
        Set(ByVal Value As String)

            Me.DbSession_Instructions = Value

        End Set
    End Property

End Class
