' Exposes the recurrence operations of ImplRECURRENCE to COM clients through _RECURRENCE. Each
' method forwards its arguments unchanged, apart from one cast. PAYMENT.RECURRENCE sets the
' write-only properties right after construction, so the inherited fields are filled before any
' method is called. Unlike most sibling objects, there is no DbSessionInstructions setter here.
Option Explicit On
Option Strict On

Imports Sage.Eb.Sync.Data
Imports System.Runtime.InteropServices

<ClassInterfaceAttribute(ClassInterfaceType.None), _
Guid("1885BEA6-0942-4d9d-9572-A321A5C94985"), _
ProgId("PAYMENT.RECURRENCE")> _
Public Class RECURRENCE
    Inherits ImplRECURRENCE
    Implements _RECURRENCE

    Public Function DisplayEcheancier(ByVal p_strIdRec As String, ByVal p_strVirType As String) As String Implements _RECURRENCE.DisplayEcheancier
        Return ImplDisplayEcheancier(p_strIdRec, p_strVirType)
    End Function

    ''' <summary>
    ''' p_oValues is declared ByRef Object so COM can pass it, then CType casts it to REQUESTDATA.
    ''' Any other object type raises InvalidCastException before ImplMdfVirRec runs.
    ''' </summary>
    Public Sub MdfVirRec(ByVal p_strIdRec As String, ByVal p_strVirType As String, ByRef p_oValues As Object) Implements _RECURRENCE.MdfVirRec
        ImplMdfVirRec(p_strIdRec, p_strVirType, CType(p_oValues, REQUESTDATA))
    End Sub

    ''' <summary>
    ''' Both arguments are strings and are passed on with no conversion or checks.
    ''' </summary>
    Public Sub CreateVirFromRec(ByVal p_strVirType As String, ByVal p_strDayBeforeEchean As String) Implements _RECURRENCE.CreateVirFromRec
        ImplCreateVirFromRec(p_strVirType, p_strDayBeforeEchean)
    End Sub

    Public WriteOnly Property EntityName As String Implements _RECURRENCE.EntityName
        Set(value As String)
            Entity_Name = value
        End Set
    End Property
    Public WriteOnly Property FullEntityName As String Implements _RECURRENCE.FullEntityName
        Set(value As String)
            FullEntity_Name = value
        End Set
    End Property
    Public WriteOnly Property UserName As String Implements _RECURRENCE.UserName
        Set(value As String)
            User_Name = value
        End Set
    End Property
    Public WriteOnly Property DsnFi As String Implements _RECURRENCE.DsnFi
        Set(value As String)
            Dsn_Fi = value
        End Set
    End Property

    Public WriteOnly Property FullUserName As String Implements _RECURRENCE.FullUserName
        Set(value As String)
            FullUser_Name = value
        End Set
    End Property
    Public WriteOnly Property DbTO As Integer Implements _RECURRENCE.DbTO
        Set(value As Integer)
            Db_To = value
        End Set
    End Property
    Public WriteOnly Property DsnFiType As Short Implements _RECURRENCE.DsnFiType
        Set(value As Short)
            Dsn_FiType = value
        End Set
    End Property
End Class
