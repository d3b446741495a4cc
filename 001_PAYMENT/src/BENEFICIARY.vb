Imports System.Runtime.InteropServices
''' <summary>
''' COM registration follows the same pattern, with access only through _BENEFICIARY. The base class
''' here is ImplBeneficiary.
''' </summary>
<Guid("58B78B4F-A0E8-4907-A310-4B7CB524AC9F"), _
  ClassInterface(ClassInterfaceType.None), _
  ProgId("PAYMENT.BENEFICIARY")> _
Public Class BENEFICIARY
    Inherits ImplBeneficiary
    Implements _BENEFICIARY

    ''' <summary>
    ''' The four optional strings default to empty, so a COM caller can pass only the entity and
    ''' paging values. All seven arguments keep their order when passed to the base method.
    ''' </summary>
    Public Function LstBenefAccess(ByVal p_strEntity As String, _
                                   ByVal p_strCurrentPage As String, _
                                   ByVal p_strPageSize As String, _
                                   Optional ByVal p_strNbRef As String = "", _
                                   Optional ByVal p_strNbRefRmv As String = "", _
                                   Optional ByVal p_NbRefAll As String = "", _
                                   Optional ByVal p_strGrp As String = "") As String _
                                   Implements _BENEFICIARY.LstBenefAccess

        Return Me.ImplLstBenefAccess(p_strEntity, _
                                     p_strCurrentPage, _
                                     p_strPageSize, _
                                     p_strNbRef, _
                                     p_strNbRefRmv, _
                                     p_NbRefAll, _
                                     p_strGrp)

    End Function

    ''' <summary>
    ''' The Object argument is cast to REQUESTDATA before it reaches the base method. A value of
    ''' another type raises InvalidCastException, and nothing is stored.
    ''' </summary>
    Public Sub SetBenefAccess(ByVal p_strEntity As String, _
                              ByRef p_objValues As Object) _
                              Implements _BENEFICIARY.SetBenefAccess

        Me.ImplSetBenefAccess(p_strEntity, CType(p_objValues, REQUESTDATA))

    End Sub

    ''' <summary>
    ''' Uses the same entity-plus-REQUESTDATA pattern as SetBenefAccess, with the same cast failure
    ''' on a wrong argument type.
    ''' </summary>
    Public Sub SetCreaBenefOption(ByVal p_strEntity As String, _
                                  ByRef p_objValues As Object) _
                                  Implements _BENEFICIARY.SetCreaBenefOption

        Me.ImplSetCreaBenefOption(p_strEntity, CType(p_objValues, REQUESTDATA))

    End Sub

    ''' <summary>
    ''' Takes the same three optional selection strings as LstPurge, each defaulting to empty, but
    ''' has no entity argument.
    ''' </summary>
    Public Function LstUsrCreaBenef(ByVal p_strCurrentPage As String, _
                                    ByVal p_strPageSize As String, _
                                    Optional ByVal p_strNbRef As String = "", _
                                    Optional ByVal p_strNbRefRmv As String = "", _
                                    Optional ByVal p_NbRefAll As String = "") As String _
                                    Implements _BENEFICIARY.LstUsrCreaBenef

        Return Me.ImplLstUsrCreaBenef(p_strCurrentPage, _
                                      p_strPageSize, _
                                      p_strNbRef, _
                                      p_strNbRefRmv, _
                                      p_NbRefAll)

    End Function

    ''' <summary>
    ''' Takes only the REQUESTDATA values, without an entity name, and returns nothing. Any outcome
    ''' is visible only through state changed by the base method.
    ''' </summary>
    Public Sub SetBenefUsrAccess(ByRef p_objValues As Object) _
                                 Implements _BENEFICIARY.SetBenefUsrAccess

        Me.ImplSetBenefUsrAccess(CType(p_objValues, REQUESTDATA))

    End Sub

    ''' <summary>
    ''' The element name, starting-value text and paging strings are all forwarded unchanged, in the
    ''' same order.
    ''' </summary>
    Public Function LstElmntBenef(ByVal p_strElmntName As String, _
                                  ByVal p_strElmntValStartBy As String, _
                                  ByVal p_strCurrentPage As String, _
                                  ByVal p_strPageSize As String) As String _
                                  Implements _BENEFICIARY.LstElmntBenef
        Return Me.ImplLstElmntBenef(p_strElmntName, _
                                     p_strElmntValStartBy, _
                                     p_strCurrentPage, _
                                     p_strPageSize)

    End Function


    ''' <summary>
    ''' The where text is required here, unlike the optional filter in BATCH.HstList, and is passed
    ''' through untouched.
    ''' </summary>
    Public Function LstBenefExclu(ByVal p_strCurrentPage As String, _
                                  ByVal p_strPageSize As String, _
                                  ByVal p_strWhere As String) As String _
                                  Implements _BENEFICIARY.LstBenefExclu
        Return Me.ImplLstBenefExclu(p_strCurrentPage, _
                                     p_strPageSize, _
                                     p_strWhere)

    End Function

    ''' <summary>
    ''' This is a setter only. The value lands in the inherited Entity_Name member, separate from
    ''' the p_strEntity arguments that individual methods receive.
    ''' </summary>
    Public WriteOnly Property EntityName() As String Implements _BENEFICIARY.EntityName
        Set(ByVal Value As String)

            Me.Entity_Name = Value

        End Set
    End Property


    Public WriteOnly Property DsnFi() As String Implements _BENEFICIARY.DsnFi
        Set(ByVal Value As String)

            Me.Dsn_Fi = Value

        End Set
    End Property


    Public WriteOnly Property UserName() As String Implements _BENEFICIARY.UserName
        Set(ByVal Value As String)

            Me.User_Name = Value

        End Set
    End Property

    Public WriteOnly Property DbTO() As Integer Implements _BENEFICIARY.DbTO
        Set(ByVal Value As Integer)

            Me.Db_To = Value

        End Set
    End Property


    ''' <summary>
    ''' The value is stored in the inherited DbSession_Instructions member without any check, like
    ''' every other setter in this class.
    ''' </summary>
    Public WriteOnly Property DbSessionInstructions() As String Implements _BENEFICIARY.DbSessionInstructions
        Set(ByVal Value As String)

            Me.DbSession_Instructions = Value

        End Set
    End Property
End Class
