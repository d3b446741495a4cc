' Exposes the series operations inherited from ImplAPSERIES to COM clients through _APSERIES. Each
' public method forwards straight to its Impl counterpart. Arguments arrive as Object so that COM
' can pass them, and they are cast to REQUESTDATA before forwarding. AP.APSERIES sets the
' write-only properties right after construction, so the inherited fields are filled before any
' operation is called.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
<ClassInterfaceAttribute(ClassInterfaceType.None), _
Guid("5FCF0EF1-3100-4264-836A-4D8196C2833A"), _
ProgId("PAYMENT.APSERIES")> _
Public Class APSERIES

    Inherits ImplAPSERIES
    Implements _APSERIES

    ''' <summary>
    ''' CType throws InvalidCastException when p_arrValues is not a REQUESTDATA, while a Nothing
    ''' argument passes through as Nothing. CreateSerie, ModSerie and DelSerie use the same cast.
    ''' </summary>
    Public Function ChgStatusSerie(ByRef p_arrValues As Object, ByVal p_iStatus As Integer) As Boolean Implements _APSERIES.ChgStatusSerie
        Return ImplChgStatusSerie(CType(p_arrValues, REQUESTDATA), p_iStatus)
    End Function

    ''' <summary>
    ''' Page number and page size travel as strings. The three optional filters default to empty
    ''' strings when a COM caller omits them. All five values are handed on unchanged.
    ''' </summary>
    Public Function LstSeries(ByVal p_strCurrentPage As String,
                              ByVal p_strPageSize As String,
                              Optional ByVal p_strNbRef As String = "",
                              Optional ByVal p_strNbRefRmv As String = "",
                              Optional ByVal p_NbRefAll As String = "") As String Implements _APSERIES.LstSeries
        Return ImplLstSeries(p_strCurrentPage, p_strPageSize, p_strNbRef, p_strNbRefRmv, p_NbRefAll)
    End Function

    Public Function ViewSerie(p_strCmd As String, p_strIdAp As String) As String Implements _APSERIES.ViewSerie
        Return ImplViewSerie(p_strCmd, p_strIdAp)
    End Function

    ''' <summary>
    ''' CInt turns the inherited result into an Integer, so the COM caller always receives an
    ''' Integer. A numeric result outside the Integer range would raise OverflowException here.
    ''' </summary>
    Public Function CreateSerie(ByRef p_arrValues As Object) As Integer Implements _APSERIES.CreateSerie
        Return CInt(ImplCreateSerie(CType(p_arrValues, REQUESTDATA)))
    End Function

    Public Function ModSerie(ByRef p_arrValues As Object, ByVal p_iAll As Short) As Boolean Implements _APSERIES.ModSerie
        Return ImplModSerie(CType(p_arrValues, REQUESTDATA), p_iAll)
    End Function

    Public Function DelSerie(ByRef p_arrValues As Object) As Boolean Implements _APSERIES.DelSerie
        Return ImplDelSerie(CType(p_arrValues, REQUESTDATA))
    End Function

    Public Function LstHstSeries(ByVal p_strCurrentPage As String,
                              ByVal p_strPageSize As String) As String Implements _APSERIES.LstHstSeries

        Return ImplLstHstSeries(p_strCurrentPage, p_strPageSize)

    End Function

    Public Function EditHstSeries(ByVal p_strIdSerie As String, ByVal p_strIdBatch As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String Implements _APSERIES.EditHstSeries
        Return ImplEditHstSeries(p_strIdSerie, p_strIdBatch, p_strCurrentPage, p_strPageSize)
    End Function

    ''' <summary>
    ''' StartTaskNow and StopSerieNow are Subs, so the caller receives no status value back from the
    ''' inherited routines.
    ''' </summary>
    Public Sub StartTaskNow(ByVal p_strIdAp As String, ByVal p_strIdBatch As String, ByVal p_strIdTask As String) Implements _APSERIES.StartTaskNow
        ImplStartTaskNow(p_strIdAp, p_strIdBatch, p_strIdTask)
    End Sub

    Public Sub StopSerieNow(ByVal p_strIdAp As String, ByVal p_strIdBatch As String) Implements _APSERIES.StopSerieNow
        ImplStopSerieNow(p_strIdAp, p_strIdBatch)
    End Sub

    ''' <summary>
    ''' These are setters only, so COM clients can assign the values but cannot read them back
    ''' through _APSERIES. There is no DsnFiType or Dsn setter, which matches what AP.APSERIES
    ''' assigns.
    ''' </summary>
    Public WriteOnly Property EntityName As String Implements _APSERIES.EntityName
        Set(value As String)
            Entity_Name = value
        End Set
    End Property
    Public WriteOnly Property UserName As String Implements _APSERIES.UserName
        Set(value As String)
            User_Name = value
        End Set
    End Property
    Public WriteOnly Property DsnFi As String Implements _APSERIES.DsnFi
        Set(value As String)
            Dsn_Fi = value
        End Set
    End Property

    Public WriteOnly Property FullUserName As String Implements _APSERIES.FullUserName
        Set(value As String)
            FullUser_Name = value
        End Set
    End Property
    Public WriteOnly Property DbTO As Integer Implements _APSERIES.DbTO
        Set(value As Integer)
            Db_To = value
        End Set
    End Property
    Public WriteOnly Property CPType As Short Implements _APSERIES.CPType
        Set(value As Short)
            CP_Type = value
        End Set
    End Property
    Public WriteOnly Property DbSessionInstructions As String Implements _APSERIES.DbSessionInstructions
        Set(value As String)
            DbSession_Instructions = value
        End Set
    End Property
    Public WriteOnly Property CPName As String Implements _APSERIES.CPName
        Set(value As String)
            CP_Name = value
        End Set
    End Property
End Class
