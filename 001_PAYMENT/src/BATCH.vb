Imports System.Runtime.InteropServices
''' <summary>
''' COM registration works as in the sibling classes, with _BATCH as the only route to the members.
''' </summary>
<Guid("44509DF6-6F00-4f61-ADAD-FB30D7319379"), _
  ClassInterface(ClassInterfaceType.None), _
  ProgId("PAYMENT.BATCH")> _
Public Class BATCH
    Inherits ImplBATCH
    Implements _BATCH

    ''' <summary>
    ''' Unlike the other classes, BATCH exposes no UserName setter. Only these connection values and
    ''' EntityName can be set on it.
    ''' </summary>
    Public WriteOnly Property DsnFi() As String Implements _BATCH.DsnFi
        Set(ByVal Value As String)

            Me.Dsn_Fi = Value

        End Set
    End Property

    ''' <summary>
    ''' The value is declared as Short, so a COM value outside the Short range is rejected before
    ''' the setter runs.
    ''' </summary>
    Public WriteOnly Property DsnFiType() As Short Implements _BATCH.DsnFiType
        Set(ByVal Value As Short)

            Me.Dsn_FiType = Value

        End Set
    End Property


    Public WriteOnly Property DbTO() As Integer Implements _BATCH.DbTO
        Set(ByVal Value As Integer)

            Me.Db_To = Value

        End Set
    End Property


    Public WriteOnly Property EntityName() As String Implements _BATCH.EntityName
        Set(ByVal Value As String)

            Me.Entity_Name = Value

        End Set
    End Property

    ''' <summary>
    ''' The title, help text, SQL text and paging strings are forwarded unchanged to ImplList. The
    ''' wrapper does not build or inspect the query.
    ''' </summary>
    Public Function List(ByVal p_strTitle As String, _
                          ByVal p_strHelp As String, _
                          ByVal p_strSQL As String, _
                          ByVal p_strCurrentPage As String, _
                          ByVal p_strPageSize As String) As String _
                         Implements _BATCH.List

        Return Me.ImplList(p_strTitle, p_strHelp, p_strSQL, p_strCurrentPage, p_strPageSize)

    End Function

    ''' <summary>
    ''' When a caller omits the type and where filters, the base method receives empty strings.
    ''' </summary>
    Public Function HstList(ByVal p_strCurrentPage As String, _
                             ByVal p_strPageSize As String, _
                             Optional ByVal p_strType As String = "", _
                             Optional ByVal p_strWhere As String = "") As String _
                             Implements _BATCH.HstList


        Return Me.ImplHstList(p_strCurrentPage, _
                              p_strPageSize, _
                              p_strType, _
                              p_strWhere)


    End Function


    ''' <summary>
    ''' A single batch id is passed through and the base method's string result is returned as is.
    ''' </summary>
    Public Function HstViewList(ByVal p_strIdBatch As String) As String _
                                Implements _BATCH.HstViewList
        Return Me.ImplHstViewList(p_strIdBatch)
    End Function


    ''' <summary>
    ''' The value is stored in the inherited DbSession_Instructions member without any check.
    ''' </summary>
    Public WriteOnly Property DbSessionInstructions() As String Implements _BATCH.DbSessionInstructions
        Set(ByVal Value As String)

            Me.DbSession_Instructions = Value

        End Set
    End Property

End Class
