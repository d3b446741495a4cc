Imports System.Runtime.InteropServices
''' <summary>
''' The fixed Guid keeps the COM class identity stable from one build to the next.
''' ClassInterfaceType.None stops an automatic class interface from being generated, so COM callers
''' reach these members only through _APPURGE. The ProgId lets script clients create the object by
''' name.
''' </summary>
<Guid("5C9B1C59-0CE1-47e1-980A-50A1F84BE148"), _
  ClassInterface(ClassInterfaceType.None), _
  ProgId("PAYMENT.APPURGE")> _
Public Class APPURGE
    Inherits ImplAPPURGE
    Implements _APPURGE

    ''' <summary>
    ''' The late-bound Object argument is cast to REQUESTDATA before it is handed to the base
    ''' implementation. An argument that cannot be converted raises InvalidCastException at the
    ''' cast, so the base method is never entered.
    ''' </summary>
    Public Function ChgStatusPurge(ByRef p_arrValues As Object, _
                                   ByVal p_iStatus As Integer) As Boolean _
                                   Implements _APPURGE.ChgStatusPurge

        ' CInt on a value already typed Integer changes nothing, so the status reaches the base
        ' method as given.
        Return Me.ImplChgStatusPurge(CType(p_arrValues, REQUESTDATA), _
                                     CInt(p_iStatus))

    End Function

    ''' <summary>
    ''' All three optional strings default to empty, so a COM caller may leave them out and the base
    ''' method still receives "" for each.
    ''' </summary>
    Public Function LstPurge(ByVal p_strCurrentPage As String, _
                             ByVal p_strPageSize As String, _
                             Optional ByVal p_strNbRef As String = "", _
                             Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String _
                             Implements _APPURGE.LstPurge

        Return Me.ImplLstPurge(p_strCurrentPage, _
                               p_strPageSize, _
                               p_strNbRef, p_strNbRefRmv, p_NbRefAll)

    End Function

    Public Function ViewPurge(ByVal p_strCmd As String, _
                              ByVal p_strIdAp As String) As String _
                              Implements _APPURGE.ViewPurge

        Return Me.ImplViewPurge(p_strCmd, _
                                p_strIdAp)

    End Function

    ''' <summary>
    ''' The base result is passed through CInt to match the Integer return that _APPURGE declares.
    ''' </summary>
    Public Function CreatePurge(ByRef p_arrValues As Object) As Integer _
                                Implements _APPURGE.CreatePurge

        Return CInt(Me.ImplCreatePurge(CType(p_arrValues, REQUESTDATA)))

    End Function

    ''' <summary>
    ''' Uses the same Object-to-REQUESTDATA cast as ChgStatusPurge, with the same
    ''' InvalidCastException on a wrong argument type.
    ''' </summary>
    Public Function ModPurge(ByRef p_arrValues As Object) As Boolean _
                              Implements _APPURGE.ModPurge
        Return Me.ImplModPurge(CType(p_arrValues, REQUESTDATA))

    End Function

    Public Function DelPurge(ByRef p_arrValues As Object) As Boolean _
                             Implements _APPURGE.DelPurge
        Return Me.ImplDelPurge(CType(p_arrValues, REQUESTDATA))

    End Function

    ''' <summary>
    ''' This is a setter only. The value is stored in the inherited Entity_Name member, and _APPURGE
    ''' offers no way to read it back.
    ''' </summary>
    Public WriteOnly Property EntityName() As String Implements _APPURGE.EntityName
        Set(ByVal Value As String)

            Me.Entity_Name = Value

        End Set
    End Property

    Public WriteOnly Property UserName() As String Implements _APPURGE.UserName
        Set(ByVal Value As String)

            Me.User_Name = Value

        End Set
    End Property

    ''' <summary>
    ''' Like the other setters in this class, it copies the value into an inherited member as is,
    ''' with no check on its content.
    ''' </summary>
    Public WriteOnly Property DsnFi() As String Implements _APPURGE.DsnFi
        Set(ByVal Value As String)

            Me.Dsn_Fi = Value

        End Set
    End Property

    Public WriteOnly Property DbTO() As Integer Implements _APPURGE.DbTO
        Set(ByVal Value As Integer)

            Me.Db_To = Value

        End Set
    End Property

    Public WriteOnly Property DbSessionInstructions() As String Implements _APPURGE.DbSessionInstructions
        Set(ByVal Value As String)

            Me.DbSession_Instructions = Value

        End Set
    End Property


End Class
