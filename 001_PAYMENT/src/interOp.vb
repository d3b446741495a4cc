Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports System

''' <summary>
''' The Guid is the interface id that COM clients are bound to. Changing it, or any DispId in this
''' file, breaks callers built against the published contract.
''' </summary>
<Guid("BBA09741-9F54-4cc6-8AC6-174821CEA95F"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _AP
    ''' <summary>
    ''' This interface is dispatch-only, so calls resolve by DispId and not by member order. Members
    ''' may be reordered but not renumbered. Each accessor returns a late-bound Object whose type
    ''' this contract does not fix.
    ''' </summary>
    <DispId(1)> _
    Function APSERIES() As [Object]
    <DispId(2)> _
    Function APPURGE() As [Object]
    <DispId(3)> _
    Function APTASK() As [Object]
    <DispId(4)> _
    Function APRUN() As [Object]
End Interface

<Guid("5742F4FF-6AC3-4c93-8616-0D48D446A992"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _APPURGE
    ''' <summary>
    ''' Page number and page size arrive as strings. The three trailing optional arguments default
    ''' to empty strings, so a client may omit them.
    ''' </summary>
    <DispId(1)> _
    Function LstPurge(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String
    <DispId(2)> _
    Function ViewPurge(ByVal p_strCmd As String, ByVal p_strIdAp As String) As String
    ''' <summary>
    ''' A ByRef Object crosses as a VARIANT by reference, so the callee can replace what the
    ''' caller's variable holds. The Integer result is the only typed output.
    ''' </summary>
    <DispId(3)> _
    Function CreatePurge(ByRef p_arrValues As Object) As Integer
    <DispId(4)> _
    Function ModPurge(ByRef p_arrValues As Object) As Boolean
    <DispId(5)> _
    Function DelPurge(ByRef p_arrValues As Object) As Boolean
    <DispId(6)> _
    Function ChgStatusPurge(ByRef p_arrValues As Object, ByVal p_iStatus As Integer) As Boolean
    ''' <summary>
    ''' Properties are write-only, so a client can set context but never read it back. Ids from 100
    ''' up keep them apart from method ids within this interface.
    ''' </summary>
    <DispId(100)> _
    WriteOnly Property EntityName() As String
    <DispId(101)> _
    WriteOnly Property UserName() As String
    <DispId(102)> _
    WriteOnly Property DsnFi() As String
    <DispId(103)> _
    WriteOnly Property DbTO() As Int32
    <DispId(104)> _
    WriteOnly Property DbSessionInstructions() As String
End Interface

<Guid("67EC33B0-3500-4bb9-A8EC-DA660F2DE9FC"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _APRUN
    ''' <summary>
    ''' When a client omits p_strOption, the method receives "NNNN" from this declaration. Changing
    ''' the default only affects callers that omit the argument.
    ''' </summary>
    <DispId(1)> _
    Function SplitXmlFile(ByVal p_strXmlFilePath As String, ByVal p_strXmlFile As String, Optional ByVal p_strOption As String = "NNNN", Optional ByVal p_strVirType As String = "") As String
    ''' <summary>
    ''' The number of associated batches comes back through the ByRef argument. The return value
    ''' only reports success.
    ''' </summary>
    <DispId(2)> _
    Function AssoBatchWithAp(ByRef p_iNbOfBatchAsso As Integer) As Boolean
    ''' <summary>
    ''' Any warning text is returned through the ByRef p_strWarning, separately from the Boolean
    ''' result.
    ''' </summary>
    <DispId(3)> _
    Function RunApSeries(ByVal p_strDomaineUrl As String, ByRef p_strWarning As String) As Boolean
    <DispId(4)> _
    Function RunApPurges(ByVal p_strLevel As String) As Boolean
    ''' <summary>
    ''' This is a Sub, so the generated id reaches the caller only through the ByRef argument, which
    ''' is typed String.
    ''' </summary>
    <DispId(5)> _
    Sub GenIdBatch(ByVal p_strCpEntityName As String, ByVal p_strCpVuname As String, ByRef p_lngIdBatch As String)
    <DispId(6)> _
    Sub RunCloseMandat(ByVal p_iNumMonth As Integer, ByVal p_iDaysBefore As Integer, ByRef p_oNotif As Object)
    <DispId(7)> _
    Sub RunSyncData(ByVal p_strProductName As String, ByVal p_strSysSchema As String, ByVal p_strUniSchema As String, ByVal p_strHolding As String, ByVal p_strFilePath As String)
    <DispId(8)> _
    Sub RunMigrData(ByVal p_strProductName As String, ByVal p_strSysSchema As String, ByVal p_strSysGrantUser As String, ByVal p_strUniSchema As String, ByVal p_strUniGrantUser As String, ByVal p_strHolding As String, ByVal p_strFilePath As String)
    <DispId(9)> _
    Sub RunCleanSync(ByVal p_strProductName As String, ByVal p_strSysSchema As String, ByVal p_strUniSchema As String)
    <DispId(10)> _
    Sub RunCleanMigr(ByVal p_strProductName As String, ByVal p_strSysSchema As String, ByVal p_strUniSchema As String)
    <DispId(11)> _
    Sub RunCleanUpgrade(ByVal p_strProductName As String, ByVal p_strSysSchema As String, ByVal p_strUniSchema As String)
    <DispId(12)> _
    Sub RunUpgradeData(ByVal p_strProductName As String, ByVal p_strSysSchema As String, ByVal p_strSysGrantUser As String, ByVal p_strUniSchema As String, ByVal p_strUniGrantUser As String, ByVal p_strHolding As String, ByVal p_strFilePath As String)
    ''' <summary>
    ''' Property ids here start at 104, not 100. Ids are scoped per interface, so they stay as
    ''' published.
    ''' </summary>
    <DispId(104)> _
    WriteOnly Property EntityName() As String
    <DispId(105)> _
    WriteOnly Property UserName() As String
    <DispId(106)> _
    WriteOnly Property DsnFi() As String
    <DispId(107)> _
    WriteOnly Property DsnFiType() As Int16
    <DispId(108)> _
    WriteOnly Property DbTO() As Int32
    <DispId(109)> _
    WriteOnly Property DbSessionInstructions() As String
    <DispId(110)> _
    WriteOnly Property Dsn() As String
End Interface

<Guid("9A9F3A03-595F-42a0-AF84-27B9FFF21F79"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _APSERIES
    <DispId(1)> _
    Function LstSeries(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String
    <DispId(2)> _
    Function ViewSerie(ByVal p_strCmd As String, ByVal p_strIdAp As String) As String
    <DispId(3)> _
    Function CreateSerie(ByRef p_arrValues As Object) As Integer
    <DispId(4)> _
    Function ModSerie(ByRef p_arrValues As Object, ByVal p_iAll As Short) As Boolean
    <DispId(5)> _
    Function DelSerie(ByRef p_arrValues As Object) As Boolean
    <DispId(6)> _
    Function ChgStatusSerie(ByRef p_arrValues As Object, ByVal p_iStatus As Integer) As Boolean
    <DispId(7)> _
    Function LstHstSeries(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
    <DispId(8)> _
    Function EditHstSeries(ByVal p_strIdSerie As String, ByVal p_strIdBatch As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
    <DispId(9)> _
    Sub StartTaskNow(ByVal p_strIdAp As String, ByVal p_strIdBatch As String, ByVal p_strIdTask As String)
    <DispId(10)> _
    Sub StopSerieNow(ByVal p_strIdAp As String, ByVal p_strIdBatch As String)
    <DispId(100)> _
    WriteOnly Property EntityName() As String
    <DispId(101)> _
    WriteOnly Property UserName() As String
    <DispId(102)> _
    WriteOnly Property DsnFi() As String
    <DispId(103)> _
    WriteOnly Property FullUserName() As String
    <DispId(104)> _
    WriteOnly Property DbTO() As Int32
    <DispId(105)> _
    WriteOnly Property CPType() As Int16
    <DispId(106)> _
    WriteOnly Property DbSessionInstructions() As String
    <DispId(107)> _
    WriteOnly Property CPName() As String
End Interface

<Guid("9737C994-E078-4efd-BB28-23D8BF219DEE"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _APTASK
    <DispId(1)> _
    Function LstTasks(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, ByVal p_strIdAp As String) As String
    <DispId(2)> _
    Function ViewTask(ByVal p_strCmd As String, ByRef p_arrValues As Object) As String
    <DispId(3)> _
    Function DelTask(ByRef p_arrValues As Object) As Boolean
    <DispId(4)> _
    Function CreateTask(ByRef p_arrValues As Object) As Integer
    <DispId(5)> _
    Function SortTask(ByVal p_strIdAp As String, ByVal p_strPos As String, ByVal p_strUpOrDown As String) As Boolean
    <DispId(6)> _
    Function ModTask(ByRef p_arrValues As Object) As Boolean
    <DispId(100)> _
    WriteOnly Property EntityName() As String
    <DispId(101)> _
    WriteOnly Property UserName() As String
    <DispId(102)> _
    WriteOnly Property DsnFi() As String
    <DispId(103)> _
    WriteOnly Property DbTO() As Int32
    <DispId(104)> _
    WriteOnly Property DbSessionInstructions() As String
End Interface

<Guid("4FB838BA-24B6-461b-A4A3-5070C2891989"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _BATCH
    <DispId(1)> _
    Function List(ByVal p_strTitle As String, ByVal p_strHelp As String, ByVal p_strSQL As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
    <DispId(2)> _
    Function HstList(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strType As String = "", Optional ByVal p_strWhere As String = "") As String
    <DispId(3)> _
    Function HstViewList(ByVal p_strIdBatch As String) As String

    <DispId(100)> _
     WriteOnly Property DsnFi() As String
    <DispId(101)> _
     WriteOnly Property DbTO() As Int32
    <DispId(102)> _
     WriteOnly Property EntityName() As String
    <DispId(103)> _
     WriteOnly Property DbSessionInstructions() As String
    <DispId(104)> _
     WriteOnly Property DsnFiType() As Short
End Interface

<Guid("66AEBD1E-332F-4893-A7E9-AE575706AF79"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _BENEFICIARY
    <DispId(1)> _
    Function LstBenefAccess(ByVal p_strEntity As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "", Optional ByVal p_strGrp As String = "") As String
    <DispId(2)> _
    Sub SetBenefAccess(ByVal p_strEntity As String, ByRef p_objValues As Object)
    <DispId(3)> _
    Sub SetCreaBenefOption(ByVal p_strEntity As String, ByRef p_objValues As Object)
    <DispId(4)> _
    Function LstUsrCreaBenef(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String
    <DispId(5)> _
    Sub SetBenefUsrAccess(ByRef p_objValues As Object)
    <DispId(6)> _
    Function LstElmntBenef(ByVal p_strElmntName As String, ByVal p_strElmntValStartBy As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
    <DispId(7)> _
    Function LstBenefExclu(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, ByVal p_strWhere As String) As String
    <DispId(100)> _
     WriteOnly Property EntityName() As String
    <DispId(101)> _
     WriteOnly Property DsnFi() As String
    <DispId(102)> _
     WriteOnly Property UserName() As String
    <DispId(103)> _
     WriteOnly Property DbTO() As Int32
    <DispId(104)> _
     WriteOnly Property DbSessionInstructions() As String

End Interface

<Guid("D029952F-7396-46f7-842E-F81B265794B2"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface _CHANGE
    ''' <summary>
    ''' Long is 64-bit in VB.NET, so the count returned here is a 64-bit integer. p_blnGoAsyncMode
    ''' comes back ByRef while p_blnAsyncMode goes in ByVal; they are two separate flags.
    ''' </summary>
    <DispId(1)> _
    Function AnnulTrn(ByRef p_objValues As Object, ByVal p_strTypeTrans As String, ByRef p_blnGoAsyncMode As Boolean, ByRef p_lngNbTrnAnnu As Long, ByVal p_blnAsyncMode As Boolean) As String
    <DispId(2)> _
    Function MdfMasse(ByRef p_objValues As Object, ByVal p_strTypeTrans As String, ByRef p_blnGoAsyncMode As Boolean, ByRef p_lngNbTrnMdf As Long, ByVal p_blnAsyncMode As Boolean) As String
    ''' <summary>
    ''' The batch id is also a 64-bit Long, unlike the Int32 ids used in the other components.
    ''' </summary>
    <DispId(3)> _
    Function MdfMasseRm(ByRef p_objValues As Object, ByVal p_lngIdBatch As Long, ByRef p_lngNbTrnMdf As Long) As String
    ''' <summary>
    ''' p_iTypeMod defaults to 0 when omitted.
    ''' </summary>
    <DispId(4)> _
    Function MdfValTrn(ByRef p_objValues As Object, ByVal p_lngIdVir As Long, Optional ByVal p_iTypeMod As Short = 0) As Boolean
    <DispId(5)> _
    Function ListPayToBeMdf(ByVal p_strVirType As String, ByRef p_objValues As Object) As String
    <DispId(6)> _
    Function ListPayToBeVal(ByVal p_strVirType As String, ByRef p_objValues As Object) As String
    <DispId(7)> _
    Function ListPayToBeAut(ByVal p_strVirType As String, ByRef p_objValues As Object) As String
    <DispId(8)> _
    Function ValTrn(ByRef p_objValues As Object, ByVal p_strTypeTrans As String, ByRef p_blnGoAsyncMode As Boolean, ByRef p_lngNbTrn As Long, ByVal p_blnAsyncMode As Boolean) As String
    <DispId(9)> _
    Function AutTrn(ByRef p_objValues As Object, ByVal p_strTypeTrans As String, ByRef p_blnGoAsyncMode As Boolean, ByRef p_lngNbTrn As Long, ByVal p_blnAsyncMode As Boolean) As String

    <DispId(101)> _
     WriteOnly Property EntityName() As String
    <DispId(102)> _
     WriteOnly Property UserName() As String
    <DispId(103)> _
     WriteOnly Property DsnFi() As String
    <DispId(104)> _
     WriteOnly Property DsnFiType() As Short
    <DispId(105)> _
     WriteOnly Property FullUserName() As String
    <DispId(106)> _
     WriteOnly Property ServiceName() As String
    <DispId(107)> _
     WriteOnly Property AdministratingPrivilege() As Boolean
    <DispId(108)> _
    WriteOnly Property DbTO() As Int32
    <DispId(109)> _
    WriteOnly Property Dsn() As String
    <DispId(110)> _
     WriteOnly Property DbSessionInstructions() As String
    <DispId(111)> _
    WriteOnly Property GenRpt() As Boolean
End Interface

<Guid("7574D27D-AE12-43bf-B1BA-6AE429D1A65D"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _CONSTITUTE
    <DispId(1)> _
    Function CreateRemise(ByVal p_strTypeVir As String, ByVal p_lngIdbatch As Long, ByVal p_strRptFileName As String, ByRef p_iCompteurRemise As Integer) As Boolean
    <DispId(2)> _
    Sub AvailableRmForGen(ByVal p_strTypeVir As String, ByVal p_lngIdbatch As Long, ByVal p_strRptFileName As String, ByRef p_objOption As Object)

    <DispId(100)> _
     WriteOnly Property EntityName() As String
    <DispId(101)> _
     WriteOnly Property UserName() As String
    <DispId(102)> _
     WriteOnly Property DsnFi() As String
    <DispId(103)> _
     WriteOnly Property FullUserName() As String
    <DispId(104)> _
     WriteOnly Property ServiceName() As String
    <DispId(105)> _
     WriteOnly Property DsnFiType() As Short
    <DispId(106)> _
     WriteOnly Property DbTO() As Int32
    <DispId(107)> _
     WriteOnly Property DbSessionInstructions() As String
    <DispId(108)> _
    WriteOnly Property Dsn() As String
    <DispId(109)> _
    WriteOnly Property GenRpt() As Boolean
End Interface

<Guid("84C0B49E-7B22-4850-A9B1-FD0F6AE3DD72"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _CutOffTime
    ''' <summary>
    ''' In this interface the properties take ids 1 to 7 and the functions take 100 up, the reverse
    ''' of the other interfaces. Both ranges stay as published.
    ''' </summary>
    <DispId(1)> _
    WriteOnly Property EntityName() As String
    <DispId(2)> _
    WriteOnly Property UserName() As String
    <DispId(3)> _
    WriteOnly Property FullUserName() As String
    <DispId(4)> _
    WriteOnly Property DsnFi() As String
    <DispId(5)> _
    WriteOnly Property DsnFiType() As Short
    <DispId(6)> _
    WriteOnly Property DbTO() As Int32
    <DispId(7)> _
    WriteOnly Property DbSessionInstructions() As String

    ''' <summary>
    ''' Every argument is a ByRef Object, so any VARIANT can be passed and written back. The result
    ''' is Boolean only.
    ''' </summary>
    <DispId(100)> _
    Function CalculDateExecutionBatch(ByRef p_IDBATCH As Object) As Boolean
    <DispId(101)> _
     Function CalculDateExecutionVir(ByRef p_IDVIR As Object) As Boolean
    ''' <summary>
    ''' This variant takes the bank and currency calendars as two extra arguments that
    ''' CalculCutOffTime lacks.
    ''' </summary>
    <DispId(102)> _
     Function CalculCutOffTimeFull(ByRef p_VIR_TYPE As Object, ByRef p_IDCAT As Object, ByRef p_OP_DATE As Object, ByRef p_BANK As Object, ByRef p_BANK_CAL As Object, ByRef p_DEVISE As Object, ByRef p_DEVISE_CAL As Object) As Boolean
    <DispId(103)> _
     Function CalculCutOffTime(ByRef p_VIR_TYPE As Object, ByRef p_IDCAT As Object, ByRef p_OP_DATE As Object, ByRef p_BANK As Object, ByRef p_DEVISE As Object) As Boolean
    <DispId(104)> _
     Function CalculDateExecutionVirByWhere(ByRef p_SQLWHERE As Object) As Boolean
    <DispId(105)> _
    Function CalculDateExecutionVirTmpByWhere(ByRef p_SQLWHERE As Object) As Boolean
    <DispId(106)> _
     Function CalculDateValeur(ByRef p_VAL_DATE As Object, ByRef p_IDCAT As Object, ByRef p_BANK As Object) As Boolean
    <DispId(107)> _
     Function CalculDateValeurVir(ByRef p_IDVIR As Object) As Boolean

End Interface
