' Exposes cut-off time, execution date and value date calculations to COM clients under the
' PAYMENT.CutOffTime ProgId. Each loosely typed Object argument is converted to an integer, string
' or date and handed to the matching Imp method inherited from ImplCutOffTime. The date-taking
' methods accept either a DateTime or a text date parsed with the calling thread's locale. They
' write the converted date back into the same by-reference argument. The write-only properties
' only store connection and user settings in inherited fields.
Imports System.Runtime.InteropServices

<Guid("627DCBAD-C095-4F2D-9578-CE47519DD42A"), _
ClassInterfaceAttribute(ClassInterfaceType.None), _
ProgId("PAYMENT.CutOffTime")> _
Public Class CutOffTime
    Inherits ImplCutOffTime
    Implements _CutOffTime

    ''' <summary>
    ''' Win32 call returning the locale identifier of the calling thread; it is passed to CStrToDate
    ''' so text dates are read with that locale and a '/' separator.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetThreadLocale", CharSet:=CharSet.Auto)> _
    Private Shared Function GetThreadLocale() As Integer
    End Function

    Public Function CalculDateExecutionBatch(ByRef p_IDBATCH As Object) As Boolean Implements _CutOffTime.CalculDateExecutionBatch
        ' CInt rounds a fractional number to the nearest even integer on ties, e.g. 2.5 becomes 2,
        ' and throws if the value cannot be converted, before the base method runs.
        Return ImpCalculDateExecutionBatch(CInt(p_IDBATCH))
    End Function

    Public Function CalculDateExecutionVir(ByRef p_IDVIR As Object) As Boolean Implements _CutOffTime.CalculDateExecutionVir
        Return ImpCalculDateExecutionVir(CInt(p_IDVIR))
    End Function

    Public Function CalculCutOffTimeFull(ByRef p_VIR_TYPE As Object, ByRef p_IDCAT As Object, ByRef p_OP_DATE As Object, ByRef p_BANK As Object, ByRef p_BANK_CAL As Object, ByRef p_DEVISE As Object, ByRef p_DEVISE_CAL As Object) As Boolean Implements _CutOffTime.CalculCutOffTimeFull
        ' Assigning Nothing to a DateTime yields its default value, so dtOpDate.GetType() below
        ' reports DateTime and serves as the type to compare the argument against.
        Dim dtOpDate As DateTime = Nothing
        Dim blnResult As Boolean

        ' A boxed DateTime is unboxed as is; any other value goes through CStr and is parsed, and
        ' a Nothing argument fails at GetType before either branch runs.
        dtOpDate = If(p_OP_DATE.GetType() Is dtOpDate.GetType(), CDate(p_OP_DATE), MyBase.CStrToDate(CStr(p_OP_DATE), GetThreadLocale(), "/"c))
        blnResult = ImpCalculCutOffTimeFull(CInt(p_VIR_TYPE), CInt(p_IDCAT), dtOpDate, CStr(p_BANK), CStr(p_BANK_CAL), CStr(p_DEVISE), CStr(p_DEVISE_CAL))
        ' The caller's p_OP_DATE is overwritten with dtOpDate after the calculation, so text input
        ' comes back as a DateTime value.
        p_OP_DATE = dtOpDate
        Return blnResult
    End Function

    Public Function CalculCutOffTime(ByRef p_VIR_TYPE As Object, ByRef p_IDCAT As Object, ByRef p_OP_DATE As Object, ByRef p_BANK As Object, ByRef p_DEVISE As Object) As Boolean Implements _CutOffTime.CalculCutOffTime
        Dim dtOpDate As DateTime = Nothing
        Dim blnResult As Boolean

        ' Same conversion and write-back as CalculCutOffTimeFull, without the separate bank and
        ' currency calendar arguments.
        dtOpDate = If(p_OP_DATE.GetType() Is dtOpDate.GetType(), CDate(p_OP_DATE), MyBase.CStrToDate(CStr(p_OP_DATE), GetThreadLocale(), "/"c))
        blnResult = ImpCalculCutOffTime(CInt(p_VIR_TYPE), CInt(p_IDCAT), dtOpDate, CStr(p_BANK), CStr(p_DEVISE))
        p_OP_DATE = dtOpDate
        Return blnResult
    End Function

    Public Function CalculDateExecutionVirByWhere(ByRef p_SQLWHERE As Object) As Boolean Implements _CutOffTime.CalculDateExecutionVirByWhere
        ' The WHERE text is converted with CStr and passed on unchanged.
        Return ImpCalculDateExecutionVirByWhere(CStr(p_SQLWHERE))
    End Function

    Public Function CalculDateExecutionVirTmpByWhere(ByRef p_SQLWHERE As Object) As Boolean Implements _CutOffTime.CalculDateExecutionVirTmpByWhere
        Return ImpCalculDateExecutionVirTmpByWhere(CStr(p_SQLWHERE))
    End Function

    Public Function CalculDateValeur(ByRef p_VAL_DATE As Object, ByRef p_IDCAT As Object, ByRef p_BANK As Object) As Boolean Implements _CutOffTime.CalculDateValeur
        Dim dtValDate As DateTime = Nothing
        Dim blnResult As Boolean

        ' The value date goes through the same DateTime-or-text conversion, and the converted
        ' value is written back to p_VAL_DATE after the calculation.
        dtValDate = If(p_VAL_DATE.GetType() Is dtValDate.GetType(), CDate(p_VAL_DATE), MyBase.CStrToDate(CStr(p_VAL_DATE), GetThreadLocale(), "/"c))
        blnResult = ImpCalculDateValeur(dtValDate, CInt(p_IDCAT), CStr(p_BANK))
        p_VAL_DATE = dtValDate
        Return blnResult
    End Function

    Public Function CalculDateValeurVir(ByRef p_IDVIR As Object) As Boolean Implements _CutOffTime.CalculDateValeurVir
        Return ImpCalculDateValeurVir(CInt(p_IDVIR))
    End Function

    ''' <summary>
    ''' Setters only store values in inherited fields; with no getter, COM callers cannot read them
    ''' back.
    ''' </summary>
    Public WriteOnly Property EntityName() As String Implements _CutOffTime.EntityName
        Set(ByVal Value As String)
            Entity_Name = Value
        End Set
    End Property

    Public WriteOnly Property UserName() As String Implements _CutOffTime.UserName
        Set(ByVal Value As String)
            User_Name = Value
        End Set
    End Property

    Public WriteOnly Property FullUserName() As String Implements _CutOffTime.FullUserName
        Set(ByVal Value As String)
            FullUser_Name = Value
        End Set
    End Property

    Public WriteOnly Property DsnFi() As String Implements _CutOffTime.DsnFi
        Set(ByVal Value As String)
            Dsn_Fi = Value
        End Set
    End Property

    Public WriteOnly Property DsnFiType() As Short Implements _CutOffTime.DsnFiType
        Set(ByVal Value As Short)
            Dsn_FiType = Value
        End Set
    End Property

    Public WriteOnly Property DbTO() As Integer Implements _CutOffTime.DbTO
        Set(ByVal Value As Integer)
            Db_To = Value
        End Set
    End Property

    Public WriteOnly Property DbSessionInstructions() As String Implements _CutOffTime.DbSessionInstructions
        Set(ByVal Value As String)
            DbSession_Instructions = Value
        End Set
    End Property

End Class
