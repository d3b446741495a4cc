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
    ''' <summary>
    ''' A script client binding by name gets this number from GetIDsOfNames, so both the name
    ''' APPURGE and the id 2 belong to the contract. Renaming the function breaks name-bound callers
    ''' even when the id stays.
    ''' </summary>
    <DispId(2)> _
    Function APPURGE() As [Object]
    <DispId(3)> _
    Function APTASK() As [Object]
    <DispId(4)> _
    Function APRUN() As [Object]
End Interface

''' <summary>
''' The methods here return a String, an Integer or a Boolean, and every argument that can carry
''' data back is a ByRef Object. The context properties sit at ids 100 to 104, above the six method
''' ids 1 to 6.
''' </summary>
<Guid("5742F4FF-6AC3-4c93-8616-0D48D446A992"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _APPURGE
    ''' <summary>
    ''' Page number and page size arrive as strings. The three trailing optional arguments default
    ''' to empty strings, so a client may omit them.
    ''' </summary>
    <DispId(1)> _
    Function LstPurge(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String
    ''' <summary>
    ''' Both arguments are Strings, so an id such as 42 reaches the method as the text "42". The
    ''' result comes back as one String, not through a ByRef argument.
    ''' </summary>
    <DispId(2)> _
    Function ViewPurge(ByVal p_strCmd As String, ByVal p_strIdAp As String) As String
    ''' <summary>
    ''' A ByRef Object crosses as a VARIANT by reference, so the callee can replace what the
    ''' caller's variable holds. The Integer result is the only typed output.
    ''' </summary>
    <DispId(3)> _
    Function CreatePurge(ByRef p_arrValues As Object) As Integer
    ''' <summary>
    ''' The Boolean result crosses IDispatch as a VARIANT_BOOL, where True is -1 and False is 0. A
    ''' script that tests for 1 instead of nonzero misreads success.
    ''' </summary>
    <DispId(4)> _
    Function ModPurge(ByRef p_arrValues As Object) As Boolean
    ''' <summary>
    ''' DelPurge has the same shape as ModPurge, a ByRef Object in and a Boolean out. To a client
    ''' the two differ by name and id alone.
    ''' </summary>
    <DispId(5)> _
    Function DelPurge(ByRef p_arrValues As Object) As Boolean
    ''' <summary>
    ''' The status travels ByVal as a 32-bit Integer beside the ByRef values holder. A value such as
    ''' 3 is copied in, and any change the method makes to it never reaches the caller.
    ''' </summary>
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
    ''' <summary>
    ''' Int32 and Integer name the same 32-bit type in VB.NET, so DbTO here has the same wire type
    ''' as the DbTO properties declared As Integer in other interfaces. A timeout above 2147483647
    ''' cannot be passed.
    ''' </summary>
    <DispId(103)> _
    WriteOnly Property DbTO() As Int32
    <DispId(104)> _
    WriteOnly Property DbSessionInstructions() As String
End Interface

''' <summary>
''' The Subs RunSyncData, RunMigrData, RunUpgradeData and the three RunClean methods have no ByRef
''' argument and no result. An exception thrown inside them reaches the client as a failing HRESULT,
''' the only sign the call went wrong.
''' </summary>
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
    ''' <summary>
    ''' p_strLevel is the sole input and goes in ByVal, so apart from raising an error the method
    ''' can report back through its Boolean result alone.
    ''' </summary>
    <DispId(4)> _
    Function RunApPurges(ByVal p_strLevel As String) As Boolean
    ''' <summary>
    ''' This is a Sub, so the generated id reaches the caller only through the ByRef argument, which
    ''' is typed String.
    ''' </summary>
    <DispId(5)> _
    Sub GenIdBatch(ByVal p_strCpEntityName As String, ByVal p_strCpVuname As String, ByRef p_lngIdBatch As String)
    ''' <summary>
    ''' Two 32-bit counts go in by value. p_oNotif is a ByRef VARIANT, the one argument through
    ''' which this Sub can hand data back.
    ''' </summary>
    <DispId(6)> _
    Sub RunCloseMandat(ByVal p_iNumMonth As Integer, ByVal p_iDaysBefore As Integer, ByRef p_oNotif As Object)
    ''' <summary>
    ''' IDispatch also lets a client pass arguments by name, matched against the parameter names.
    ''' Renaming p_strSysSchema or its neighbours therefore breaks named-argument callers, just as
    ''' reordering breaks positional ones. All five are ByVal Strings.
    ''' </summary>
    <DispId(7)> _
    Sub RunSyncData(ByVal p_strProductName As String, ByVal p_strSysSchema As String, ByVal p_strUniSchema As String, ByVal p_strHolding As String, ByVal p_strFilePath As String)
    ''' <summary>
    ''' Compared with RunSyncData, a grant-user String follows each schema. Positions run product,
    ''' p_strSysSchema, p_strSysGrantUser, p_strUniSchema, p_strUniGrantUser, holding, file path. A
    ''' positional caller moving between the two methods must shift the holding from 4th to 6th
    ''' place.
    ''' </summary>
    <DispId(8)> _
    Sub RunMigrData(ByVal p_strProductName As String, ByVal p_strSysSchema As String, ByVal p_strSysGrantUser As String, ByVal p_strUniSchema As String, ByVal p_strUniGrantUser As String, ByVal p_strHolding As String, ByVal p_strFilePath As String)
    ''' <summary>
    ''' RunCleanSync, RunCleanMigr and RunCleanUpgrade share this three-String signature: product,
    ''' then p_strSysSchema, then p_strUniSchema. A client switching between them changes only the
    ''' member it calls.
    ''' </summary>
    <DispId(9)> _
    Sub RunCleanSync(ByVal p_strProductName As String, ByVal p_strSysSchema As String, ByVal p_strUniSchema As String)
    <DispId(10)> _
    Sub RunCleanMigr(ByVal p_strProductName As String, ByVal p_strSysSchema As String, ByVal p_strUniSchema As String)
    <DispId(11)> _
    Sub RunCleanUpgrade(ByVal p_strProductName As String, ByVal p_strSysSchema As String, ByVal p_strUniSchema As String)
    ''' <summary>
    ''' RunUpgradeData repeats the seven-String order of RunMigrData argument for argument, so the
    ''' same positional list fits both.
    ''' </summary>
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
    ''' <summary>
    ''' Int16 is the 16-bit Short that other interfaces use for DsnFiType. A VARIANT holding a
    ''' number outside -32768 to 32767, such as 40000, cannot be coerced, so the put fails with an
    ''' overflow error.
    ''' </summary>
    <DispId(107)> _
    WriteOnly Property DsnFiType() As Int16
    <DispId(108)> _
    WriteOnly Property DbTO() As Int32
    <DispId(109)> _
    WriteOnly Property DbSessionInstructions() As String
    ''' <summary>
    ''' Dsn at 110 and DsnFi at 106 are separate dispatch members, each with its own put call, and
    ''' both take a String.
    ''' </summary>
    <DispId(110)> _
    WriteOnly Property Dsn() As String
End Interface

''' <summary>
''' LstSeries repeats the five-argument form of LstPurge: page and page size are required, then
''' three optional Strings default to empty strings. A call with two arguments is therefore
''' complete.
''' </summary>
<Guid("9A9F3A03-595F-42a0-AF84-27B9FFF21F79"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _APSERIES
    <DispId(1)> _
    Function LstSeries(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String
    <DispId(2)> _
    Function ViewSerie(ByVal p_strCmd As String, ByVal p_strIdAp As String) As String
    <DispId(3)> _
    Function CreateSerie(ByRef p_arrValues As Object) As Integer
    ''' <summary>
    ''' p_iAll is a 16-bit Short, unlike the 32-bit status Integer of ChgStatusSerie, so it accepts
    ''' -32768 to 32767. The values holder is ByRef, as in the other Mod methods.
    ''' </summary>
    <DispId(4)> _
    Function ModSerie(ByRef p_arrValues As Object, ByVal p_iAll As Short) As Boolean
    <DispId(5)> _
    Function DelSerie(ByRef p_arrValues As Object) As Boolean
    <DispId(6)> _
    Function ChgStatusSerie(ByRef p_arrValues As Object, ByVal p_iStatus As Integer) As Boolean
    ''' <summary>
    ''' Unlike LstSeries, this list has no optional trailing arguments. A client passes exactly the
    ''' page and the page size, both as Strings.
    ''' </summary>
    <DispId(7)> _
    Function LstHstSeries(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
    ''' <summary>
    ''' Positions are serie id, batch id, page, page size. All four are Strings, so ids and paging
    ''' numbers alike cross as text.
    ''' </summary>
    <DispId(8)> _
    Function EditHstSeries(ByVal p_strIdSerie As String, ByVal p_strIdBatch As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
    ''' <summary>
    ''' The three ids go in ByVal and the Sub returns nothing, so the caller learns of a failure
    ''' only through the error the call raises.
    ''' </summary>
    <DispId(9)> _
    Sub StartTaskNow(ByVal p_strIdAp As String, ByVal p_strIdBatch As String, ByVal p_strIdTask As String)
    ''' <summary>
    ''' StopSerieNow takes the same first two ids as StartTaskNow, without the task id.
    ''' </summary>
    <DispId(10)> _
    Sub StopSerieNow(ByVal p_strIdAp As String, ByVal p_strIdBatch As String)
    <DispId(100)> _
    WriteOnly Property EntityName() As String
    <DispId(101)> _
    WriteOnly Property UserName() As String
    <DispId(102)> _
    WriteOnly Property DsnFi() As String
    ''' <summary>
    ''' FullUserName takes 103 here, which pushes DbTO to 104, whereas _APPURGE has DbTO at 103. A
    ''' client that reuses one interface's ids on another would call the wrong member.
    ''' </summary>
    <DispId(103)> _
    WriteOnly Property FullUserName() As String
    <DispId(104)> _
    WriteOnly Property DbTO() As Int32
    ''' <summary>
    ''' CPType is a Short and CPName at 107 is a String. Neither is declared on _APPURGE or _APTASK,
    ''' so those interfaces accept no such context.
    ''' </summary>
    <DispId(105)> _
    WriteOnly Property CPType() As Int16
    <DispId(106)> _
    WriteOnly Property DbSessionInstructions() As String
    <DispId(107)> _
    WriteOnly Property CPName() As String
End Interface

''' <summary>
''' LstTasks requires the parent id as its third argument. Unlike LstPurge and LstSeries, it has no
''' optional arguments.
''' </summary>
<Guid("9737C994-E078-4efd-BB28-23D8BF219DEE"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _APTASK
    <DispId(1)> _
    Function LstTasks(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, ByVal p_strIdAp As String) As String
    ''' <summary>
    ''' ViewTask takes its id data in a ByRef Object, where ViewPurge and ViewSerie take a plain
    ''' String id. In all three the command String comes first, by value.
    ''' </summary>
    <DispId(2)> _
    Function ViewTask(ByVal p_strCmd As String, ByRef p_arrValues As Object) As String
    <DispId(3)> _
    Function DelTask(ByRef p_arrValues As Object) As Boolean
    ''' <summary>
    ''' CreateTask follows CreatePurge and CreateSerie: one ByRef Object goes in and a 32-bit
    ''' Integer comes out.
    ''' </summary>
    <DispId(4)> _
    Function CreateTask(ByRef p_arrValues As Object) As Integer
    ''' <summary>
    ''' SortTask takes three Strings, a parent id, a position and a direction, and reports through
    ''' its Boolean. The position arrives as text, so 2 crosses as "2".
    ''' </summary>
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

''' <summary>
''' _BATCH declares no UserName property, and its DsnFiType sits at 104 after DbSessionInstructions.
''' Its three methods all return a String.
''' </summary>
<Guid("4FB838BA-24B6-461b-A4A3-5070C2891989"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _BATCH
    ''' <summary>
    ''' p_strSQL is passed as a plain String, ahead of the page and page size, which are Strings
    ''' too.
    ''' </summary>
    <DispId(1)> _
    Function List(ByVal p_strTitle As String, ByVal p_strHelp As String, ByVal p_strSQL As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
    ''' <summary>
    ''' The two optional trailing Strings default to empty, so HstList("1", "20") is a complete
    ''' call. A caller that sets p_strWhere without p_strType must pass an empty third argument or
    ''' name the parameter.
    ''' </summary>
    <DispId(2)> _
    Function HstList(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strType As String = "", Optional ByVal p_strWhere As String = "") As String
    ''' <summary>
    ''' The batch id is a String here, while _CONSTITUTE and _ORDERPAY take batch ids as 64-bit Long
    ''' values.
    ''' </summary>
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

''' <summary>
''' The methods mix Functions that return a String with Subs that take a ByRef Object holder. The
''' five context properties use ids 100 to 104, with DsnFi at 101 and UserName at 102, the reverse
''' of _APPURGE.
''' </summary>
<Guid("66AEBD1E-332F-4893-A7E9-AE575706AF79"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _BENEFICIARY
    ''' <summary>
    ''' There are seven parameters. Entity, page and page size are required, then come four optional
    ''' Strings ending with p_strGrp. Passing the group by position needs all three optional values
    ''' before it.
    ''' </summary>
    <DispId(1)> _
    Function LstBenefAccess(ByVal p_strEntity As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "", Optional ByVal p_strGrp As String = "") As String
    <DispId(2)> _
    Sub SetBenefAccess(ByVal p_strEntity As String, ByRef p_objValues As Object)
    ''' <summary>
    ''' SetCreaBenefOption has the same shape as SetBenefAccess, an entity String by value and a
    ''' ByRef Object, and it also returns nothing.
    ''' </summary>
    <DispId(3)> _
    Sub SetCreaBenefOption(ByVal p_strEntity As String, ByRef p_objValues As Object)
    <DispId(4)> _
    Function LstUsrCreaBenef(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String
    <DispId(5)> _
    Sub SetBenefUsrAccess(ByRef p_objValues As Object)
    ''' <summary>
    ''' All four arguments are required Strings. The element name and its starting value come before
    ''' the paging pair.
    ''' </summary>
    <DispId(6)> _
    Function LstElmntBenef(ByVal p_strElmntName As String, ByVal p_strElmntValStartBy As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
    ''' <summary>
    ''' The where text is the third required argument and follows the paging pair, whereas
    ''' LstElmntBenef puts the paging pair last.
    ''' </summary>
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

''' <summary>
''' Counts come back through ByRef 64-bit Longs, and the eleven properties run from 101 to 111
''' without gaps, starting one higher than in most sibling interfaces.
''' </summary>
<Guid("D029952F-7396-46f7-842E-F81B265794B2"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface _CHANGE
    ''' <summary>
    ''' Long is 64-bit in VB.NET, so the count returned here is a 64-bit integer. p_blnGoAsyncMode
    ''' comes back ByRef while p_blnAsyncMode goes in ByVal; they are two separate flags.
    ''' </summary>
    <DispId(1)> _
    Function AnnulTrn(ByRef p_objValues As Object, ByVal p_strTypeTrans As String, ByRef p_blnGoAsyncMode As Boolean, ByRef p_lngNbTrnAnnu As Long, ByVal p_blnAsyncMode As Boolean) As String
    ''' <summary>
    ''' MdfMasse mirrors AnnulTrn argument for argument: the values holder, the transaction type,
    ''' the ByRef async flag, the ByRef count and the ByVal async flag.
    ''' </summary>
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
    ''' <summary>
    ''' ListPayToBeMdf, ListPayToBeVal and ListPayToBeAut share one form: a ByVal type String, then
    ''' a ByRef Object, with a String result.
    ''' </summary>
    <DispId(5)> _
    Function ListPayToBeMdf(ByVal p_strVirType As String, ByRef p_objValues As Object) As String
    <DispId(6)> _
    Function ListPayToBeVal(ByVal p_strVirType As String, ByRef p_objValues As Object) As String
    <DispId(7)> _
    Function ListPayToBeAut(ByVal p_strVirType As String, ByRef p_objValues As Object) As String
    ''' <summary>
    ''' ValTrn and AutTrn keep the five-argument order of AnnulTrn, so the 64-bit count is always
    ''' the fourth argument and the ByVal async flag the fifth.
    ''' </summary>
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
    ''' <summary>
    ''' A Boolean put crosses as a VARIANT_BOOL. A script that assigns 1 has it coerced to True, as
    ''' with any nonzero value.
    ''' </summary>
    <DispId(107)> _
     WriteOnly Property AdministratingPrivilege() As Boolean
    <DispId(108)> _
    WriteOnly Property DbTO() As Int32
    <DispId(109)> _
    WriteOnly Property Dsn() As String
    <DispId(110)> _
     WriteOnly Property DbSessionInstructions() As String
    ''' <summary>
    ''' GenRpt at 111 closes the list. A new property needs 112 or above so that the existing ids
    ''' stay fixed.
    ''' </summary>
    <DispId(111)> _
    WriteOnly Property GenRpt() As Boolean
End Interface

''' <summary>
''' Both members take the transfer type, a 64-bit batch id and a report file name, in that order.
''' CreateRemise returns a count through a ByRef Integer, while AvailableRmForGen hands data back
''' through a ByRef Object.
''' </summary>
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
    ''' <summary>
    ''' Dsn and GenRpt close this interface at 108 and 109, while _CHANGE holds them at 109 and 111.
    ''' Each interface keeps its own numbering.
    ''' </summary>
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
    ''' <summary>
    ''' CalculDateExecutionVir takes a single ByRef VARIANT, as CalculDateExecutionBatch does, and
    ''' likewise returns a Boolean.
    ''' </summary>
    <DispId(101)> _
     Function CalculDateExecutionVir(ByRef p_IDVIR As Object) As Boolean
    ''' <summary>
    ''' This variant takes the bank and currency calendars as two extra arguments that
    ''' CalculCutOffTime lacks.
    ''' </summary>
    <DispId(102)> _
     Function CalculCutOffTimeFull(ByRef p_VIR_TYPE As Object, ByRef p_IDCAT As Object, ByRef p_OP_DATE As Object, ByRef p_BANK As Object, ByRef p_BANK_CAL As Object, ByRef p_DEVISE As Object, ByRef p_DEVISE_CAL As Object) As Boolean
    ''' <summary>
    ''' The short form drops both calendar arguments, so p_DEVISE moves from sixth place in
    ''' CalculCutOffTimeFull to fifth here. A positional caller switching forms must reorder its
    ''' arguments.
    ''' </summary>
    <DispId(103)> _
     Function CalculCutOffTime(ByRef p_VIR_TYPE As Object, ByRef p_IDCAT As Object, ByRef p_OP_DATE As Object, ByRef p_BANK As Object, ByRef p_DEVISE As Object) As Boolean
    ''' <summary>
    ''' CalculDateExecutionVirByWhere and CalculDateExecutionVirTmpByWhere each take one ByRef
    ''' VARIANT, so the condition text travels wrapped in a VARIANT that the method may write back.
    ''' </summary>
    <DispId(104)> _
     Function CalculDateExecutionVirByWhere(ByRef p_SQLWHERE As Object) As Boolean
    <DispId(105)> _
    Function CalculDateExecutionVirTmpByWhere(ByRef p_SQLWHERE As Object) As Boolean
    ''' <summary>
    ''' CalculDateValeur takes three ByRef VARIANTs: p_VAL_DATE, p_IDCAT and p_BANK.
    ''' CalculDateValeurVir takes one.
    ''' </summary>
    <DispId(106)> _
     Function CalculDateValeur(ByRef p_VAL_DATE As Object, ByRef p_IDCAT As Object, ByRef p_BANK As Object) As Boolean
    <DispId(107)> _
     Function CalculDateValeurVir(ByRef p_IDVIR As Object) As Boolean

End Interface

''' <summary>
''' The 19 Functions at ids 1 to 19 each return a late-bound Object. The 17 properties at 100 to 116
''' declare both get and set, unlike the write-only context properties of most other interfaces
''' here, so a client can read values back.
''' </summary>
<Guid("BA25B88C-8D62-49CE-9EFB-5F5E5980C9E8"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _PAYMENT
    <DispId(1)> _
    Function EXPORTATION() As Object
    <DispId(2)> _
    Function CHANGE() As Object
    <DispId(3)> _
    Function CRM() As Object
    ''' <summary>
    ''' AP is one of the Object accessors. The contract does not fix which interface the returned
    ''' object exposes, so a client binds to it late, by name.
    ''' </summary>
    <DispId(4)> _
    Function AP() As Object
    <DispId(5)> _
    Function RP() As Object
    <DispId(6)> _
    Function IMPORTATION() As Object
    <DispId(7)> _
    Function BATCH() As Object
    <DispId(8)> _
    Function TOOLS() As Object
    <DispId(9)> _
    Function PROCEDURE() As Object
    <DispId(10)> _
    Function ORDERPAY() As Object
    <DispId(11)> _
    Function CUTOFFTIME() As Object
    <DispId(12)> _
    Function HST() As Object
    <DispId(13)> _
    Function REPORT() As Object
    <DispId(14)> _
    Function THIRDPARTY() As Object
    <DispId(15)> _
    Function MANDAT() As Object
    <DispId(16)> _
    Function RECURRENCE() As Object
    <DispId(17)> _
    Function RULES() As Object
    <DispId(18)> _
    Function RTRN() As Object
    <DispId(19)> _
    Function PARAMETERS() As Object
    ''' <summary>
    ''' A read-write property becomes a propget and a propput under the same id, so both directions
    ''' share the number 100.
    ''' </summary>
    <DispId(100)> _
    Property EntityName() As String
    <DispId(101)> _
    Property UserName() As String
    <DispId(102)> _
    Property FunctionName() As String
    <DispId(103)> _
    Property DsnFi() As String
    <DispId(104)> _
    Property DsnFiType() As Short
    <DispId(105)> _
    Property FullUserName() As String
    <DispId(106)> _
    Property FullEntityName() As String
    <DispId(107)> _
    Property ServiceName() As String
    <DispId(108)> _
    Property AdministratingPrivilege() As Boolean
    <DispId(109)> _
    Property ValidatingPrivilege() As Boolean
    <DispId(110)> _
    Property InstallPath() As String
    <DispId(111)> _
    Property Dsn() As String
    ''' <summary>
    ''' DbTO is Integer here, the same 32-bit type that the component interfaces declare as Int32.
    ''' </summary>
    <DispId(112)> _
    Property DbTO() As Integer
    <DispId(113)> _
    Property CPType() As Short
    <DispId(114)> _
    Property CPName() As String
    <DispId(115)> _
    Property DbSessionInstructions() As String
    ''' <summary>
    ''' EntityType is a 16-bit Short at the last id, 116. New properties continue above it.
    ''' </summary>
    <DispId(116)> _
    Property EntityType() As Short
End Interface

''' <summary>
''' _RP exposes two Object accessors and no properties, so it takes no context through this
''' contract.
''' </summary>
<Guid("D6596A6F-ED3B-4565-B868-7703001E1A16"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _RP
    <DispId(1)> _
    Function RPObjectif() As Object
    <DispId(2)> _
    Function RPSchema() As Object
End Interface

''' <summary>
''' Counts and report names come back through ByRef arguments, while the Functions return an Integer
''' or a Boolean. Sixteen write-only properties fill ids 100 to 115.
''' </summary>
<Guid("31D7AC60-8B75-4D96-BD7A-DF0C05F573F7"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _IMP
    ''' <summary>
    ''' Two values come back: the Integer return value and the ByRef p_iNbOfRecord count, both
    ''' 32-bit.
    ''' </summary>
    <DispId(1)> _
    Function RecordFromXmlFile(ByVal p_strVirType As String, ByVal p_strLevel As String, ByVal p_strXmlFile As String, ByRef p_iNbOfRecord As Integer) As Integer
    ''' <summary>
    ''' The batch id is a 64-bit Long. Five Strings follow it, and the last is ByRef, so the method
    ''' can hand back a p_strRptFileName value.
    ''' </summary>
    <DispId(2)> _
    Function Enrichment(ByVal p_strVirType As String, ByVal p_lngIdBatch As Long, ByVal p_strApplyModelForNocat As String, ByVal p_strModelForNocat As String, ByVal p_strForceModelValues As String, ByVal p_strApplyModel As String, ByRef p_strRptFileName As String) As Boolean
    <DispId(3)> _
    Function Check(ByVal p_strVirType As String, ByVal p_lngIdBatch As Long, ByVal p_strRptRejectFile As String, ByVal p_strRptSuccessFile As String, ByVal p_strLevel As String, ByVal p_strXmlRejectFile As String) As Boolean
    ''' <summary>
    ''' There are ten parameters: seven required, then p_strDeductBic and p_strReplace defaulting to
    ''' "N" and the 16-bit p_iIBANStrict defaulting to 0. The three ByRef Integers p_iNbOfSucc,
    ''' p_iNbOfMod and p_iNbOfRej can be written back to the caller.
    ''' </summary>
    <DispId(4)> _
    Function Benef(ByVal p_strRptRejectFile As String, ByVal p_strRptSuccessFile As String, ByVal p_iConvRIB As Integer, ByRef p_iNbOfSucc As Integer, ByRef p_iNbOfMod As Integer, ByRef p_iNbOfRej As Integer, ByVal p_strXmlFile As String, Optional ByVal p_strDeductBic As String = "N", Optional ByVal p_strReplace As String = "N", Optional ByVal p_iIBANStrict As Short = 0) As Boolean
    ''' <summary>
    ''' BenefFromRCD drops p_iConvRIB and p_iNbOfSucc from the parameter list of Benef and has no
    ''' optional arguments.
    ''' </summary>
    <DispId(5)> _
    Function BenefFromRCD(ByVal p_strRptRejectFile As String, ByVal p_strRptSuccessFile As String, ByRef p_iNbOfMod As Integer, ByRef p_iNbOfRej As Integer, ByVal p_strXmlFile As String) As Boolean
    <DispId(6)> _
    Function CheckErr(ByVal p_strXmlRejectFile As String) As Integer
    <DispId(100)> _
    WriteOnly Property EntityName() As String
    <DispId(101)> _
    WriteOnly Property UserName() As String
    <DispId(102)> _
    WriteOnly Property FullUserName() As String
    ''' <summary>
    ''' SetCtrlLevel is a write-only Integer property despite its verb-like name, so a client
    ''' assigns it rather than calls it.
    ''' </summary>
    <DispId(103)> _
    WriteOnly Property SetCtrlLevel() As Integer
    <DispId(104)> _
    WriteOnly Property DsnFi() As String
    <DispId(105)> _
    WriteOnly Property Dsn() As String
    <DispId(106)> _
    WriteOnly Property ServiceName() As String
    <DispId(107)> _
    WriteOnly Property TypeImp() As String
    <DispId(108)> _
    WriteOnly Property ImpConfigFile() As String
    <DispId(109)> _
    WriteOnly Property DbTO() As Integer
    <DispId(110)> _
    WriteOnly Property CPType() As Short
    <DispId(111)> _
    WriteOnly Property CPName() As String
    <DispId(112)> _
    WriteOnly Property DbSessionInstructions() As String
    <DispId(113)> _
    WriteOnly Property DsnFiType() As Short
    <DispId(114)> _
    WriteOnly Property GenRpt() As Boolean
    ''' <summary>
    ''' CtrlDateExec takes the last id, 115, and holds a Boolean.
    ''' </summary>
    <DispId(115)> _
    WriteOnly Property CtrlDateExec() As Boolean
End Interface

''' <summary>
''' Three of the four Subs hand data back through a ByRef Object. The two Functions return an
''' Integer and a Boolean. Fourteen write-only properties fill ids 100 to 113.
''' </summary>
<Guid("8A9425FE-2613-407D-A268-7664B1AC18E0"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _EXP
    <DispId(1)> _
    Sub GenIntermediateFile(ByVal p_strXmlFile As String, ByRef p_oValues As Object)
    ''' <summary>
    ''' Four required Strings come first, then an optional p_strDefaultModel String. The Integer
    ''' result is the method's one typed output.
    ''' </summary>
    <DispId(2)> _
    Function CreateModel(ByVal p_strModelName As String, ByVal p_strDataType As String, ByVal p_strTransType As String, ByVal p_strListSelected As String, Optional ByVal p_strDefaultModel As String = "") As Integer
    ''' <summary>
    ''' UpdateModel has no ByRef argument and returns nothing, so unlike the other Subs here it
    ''' gives no data back.
    ''' </summary>
    <DispId(3)> _
    Sub UpdateModel(ByVal p_strId As String, ByVal p_strListSelected As String, Optional ByVal p_strDefaultModel As String = "")
    <DispId(4)> _
    Sub GenXuPrevFile(ByVal p_strXuFile As String, ByRef p_oValues As Object)
    ''' <summary>
    ''' All three file names go in ByVal, and the Boolean is the sole result.
    ''' </summary>
    <DispId(5)> _
    Function XslTransformProcess(ByVal p_xsltFileName As String, ByVal p_xmlFileName As String, ByVal p_OutFileName As String) As Boolean
    <DispId(6)> _
    Sub GenMdteExternFile(ByVal p_strExternFile As String, ByRef p_oValues As Object)
    <DispId(100)> _
    WriteOnly Property EntityName() As String
    <DispId(101)> _
    WriteOnly Property UserName() As String
    <DispId(102)> _
    WriteOnly Property FullUserName() As String
    <DispId(103)> _
    WriteOnly Property DsnFi() As String
    <DispId(104)> _
    WriteOnly Property Dsn() As String
    <DispId(105)> _
    WriteOnly Property FunctionName() As String
    <DispId(106)> _
    WriteOnly Property ExpModExpField() As String
    <DispId(107)> _
    WriteOnly Property DsnFiType() As Short
    <DispId(108)> _
    WriteOnly Property DbTO() As Integer
    <DispId(109)> _
    WriteOnly Property CPType() As Short
    <DispId(110)> _
    WriteOnly Property CPName() As String
    <DispId(111)> _
    WriteOnly Property DbSessionInstructions() As String
    <DispId(112)> _
    WriteOnly Property ServiceName() As String
    <DispId(113)> _
    WriteOnly Property EntityType() As Short
End Interface

''' <summary>
''' Parameters without a passing modifier are ByVal by VB.NET's default, so the bare arguments here
''' are copied in. This interface has no properties, so every input comes through an argument.
''' </summary>
<Guid("608E023E-0DB3-47B6-B1A8-BA46ACEAA644"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _TOOLS
    <DispId(1)> _
    Function TextToBase64(p_strTxt As String) As String
    <DispId(2)> _
    Function Base64ToText(p_strTxt As String) As String
    <DispId(3)> _
    Function RSADecrypt(p_strDataToDecrypt As String, p_strCn As String) As String
    <DispId(4)> _
    Function PublicKeyInfos(p_strCn As String) As String
    <DispId(5)> _
    Function GetWhereClauseForOp(ByVal p_strVirType As String, ByVal p_strTab As String, ByVal p_iCpType As Short, ByVal p_strCPEntityName As String, ByVal p_strEntityName As String) As String
    ''' <summary>
    ''' The two ByRef outputs come first, a 16-bit type and a name, and the two inputs follow.
    ''' Passing a literal in either of the first two places leaves the caller nothing to read back.
    ''' </summary>
    <DispId(6)> _
    Sub GetCpTypeAndCpName(ByRef p_iCpType As Short, ByRef p_strCpName As String, p_strDsn As String, p_strEntityName As String)
    <DispId(7)> _
    Function DeductBic(p_strDsn As String, p_strCountryCode As String, p_strCpteIban As String) As String
    <DispId(8)> _
    Function ValidIbanIdBank(p_strDsn As String, p_strCountryCode As String, p_strCpteIban As String) As Boolean
    <DispId(9)> _
    Function ValidCombiBicIban(p_strDsn As String, p_strCountryCode As String, p_strCpteIban As String, p_strBicCode As String) As Boolean
    ''' <summary>
    ''' Three Strings go in and a Boolean comes out. p_strAcctRules travels as a single String.
    ''' </summary>
    <DispId(10)> _
    Function IsDomesticPay(ByVal p_strDbAcctCountry As String, ByVal p_strCrAcctCountry As String, ByVal p_strAcctRules As String) As Boolean
    <DispId(11)> _
    Function IBANKey(ByVal p_strAccount As String, ByVal p_strCountry As String, ByVal p_strBIC As String, ByVal p_strBIC1 As String) As String
    <DispId(12)> _
    Function GetTemporaryFileName(ByVal p_strDirectory As String, ByVal p_strPrefix As String, ByVal p_strExt As String) As String
    <DispId(13)> _
    Function GetFinalFileNameFromIntermediaryFileName(ByVal p_strIntermediaryFileName As String, ByVal p_strDSNFI As String) As String
    <DispId(14)> _
    Function GetLinkFileNameFromIntermediaryFileName(ByVal p_strIntermediaryFileName As String) As String
    ''' <summary>
    ''' p_dtDate crosses as a COM DATE and p_iLocale as a 32-bit Integer. p_blnTime defaults to
    ''' False when omitted.
    ''' </summary>
    <DispId(15)> _
    Function GetDateForReport(p_dtDate As Date, p_iLocale As Integer, Optional p_blnTime As Boolean = False) As String
    ''' <summary>
    ''' GetIdToString and GetStringToId each map one String to another, and neither has a ByRef
    ''' argument.
    ''' </summary>
    <DispId(16)> _
    Function GetIdToString(p_strId As String) As String
    <DispId(17)> _
    Function GetStringToId(p_strW As String) As String
    <DispId(18)> _
    Function IsBicCodeMandatory(p_iValBicCtrl As Integer, p_strInter As String) As Boolean
    <DispId(19)> _
    Sub SendNotification(p_strNotifFile As String, p_strAttchFile As String)
    ''' <summary>
    ''' The last two arguments are ByRef Booleans and are this Sub's sole outputs. The four Strings
    ''' before them go in by value.
    ''' </summary>
    <DispId(20)> _
    Sub OptionViewLst(p_strSvc As String, p_strLst As String, p_strVpName As String, p_strDSNFI As String, ByRef p_blnDirtyRead As Boolean, ByRef p_blnOnlySearch As Boolean)
    ''' <summary>
    ''' VerifySession takes four Strings and returns its answer as a String.
    ''' </summary>
    <DispId(21)> _
    Function VerifySession(p_strUrl As String, p_strSageAuth As String, p_strSageUsr As String, p_strSageWkGrp As String) As String
End Interface

''' <summary>
''' Three list Functions take a search type and a search text and return a String. Four Subs take an
''' id, or an id and a new status, as Strings and return nothing. Nine write-only properties fill
''' ids 100 to 108.
''' </summary>
<Guid("8D7BF4A2-4AD4-41AC-AB84-97079D19D45D"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _PROCEDURE
    <DispId(1)> _
    Function LstProcExcep(ByVal p_strTypeSearch As String, ByVal p_strTxtSearch As String) As String
    <DispId(2)> _
    Function LstProcExcepBatch(ByVal p_strTypeSearch As String, ByVal p_strTxtSearch As String) As String
    <DispId(3)> _
    Function LstProcExcepFile(ByVal p_strTypeSearch As String, ByVal p_strTxtSearch As String) As String
    <DispId(4)> _
    Sub AnnulBatch(ByVal p_strIdBatch As String)
    <DispId(5)> _
    Sub AnnulFile(ByVal p_strIdFile As String)
    <DispId(6)> _
    Sub ReplayBatch(ByVal p_strIdBatch As String)
    ''' <summary>
    ''' ModifyFile takes both the file id and the new status as Strings, so a numeric status such as
    ''' 5 crosses as "5".
    ''' </summary>
    <DispId(7)> _
    Sub ModifyFile(ByVal p_strIdFile As String, ByVal p_strNewStatus As String)
    <DispId(100)> _
    WriteOnly Property EntityName() As String
    <DispId(101)> _
    WriteOnly Property UserName() As String
    <DispId(102)> _
    WriteOnly Property AdministratingPrivilege() As Boolean
    <DispId(103)> _
    WriteOnly Property DsnFi() As String
    <DispId(104)> _
    WriteOnly Property DsnFiType() As Short
    <DispId(105)> _
    WriteOnly Property FullUserName() As String
    <DispId(106)> _
    WriteOnly Property ServiceName() As String
    <DispId(107)> _
    WriteOnly Property DbSessionInstructions() As String
    <DispId(108)> _
    WriteOnly Property DbTO() As Integer
End Interface

''' <summary>
''' Most properties are write-only, but CPEntityName and CPFullEntityName at 107 and 108 are
''' read-only and take an entity argument.
''' </summary>
<Guid("07BB3707-EE17-4566-AF42-BA70FF61FD78"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _ORDERPAY
    <DispId(1)> _
    Function LstApplicant(ByVal p_strCurPage As String, ByVal p_strPageSize As String) As String
    <DispId(2)> _
    Function LstCat() As String
    ''' <summary>
    ''' These Optional parameters omit ByVal but are still passed ByVal by default. The three
    ''' trailing Strings default to empty strings.
    ''' </summary>
    <DispId(3)> _
    Function LstDefCatRule(ByVal p_strCatName As String, ByVal p_strDefType As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional p_strNbRef As String = "", Optional p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String
    <DispId(4)> _
    Sub CreaDefRule(ByRef p_objValues As Object, ByVal p_strDefType As String)
    ''' <summary>
    ''' The definition id is a 64-bit Long passed by value after the ByRef values holder.
    ''' </summary>
    <DispId(5)> _
    Function MdfValDefRule(ByRef p_objValues As Object, ByVal p_lngIdDef As Long) As Boolean
    <DispId(6)> _
    Sub DelDefRule(ByRef p_objValues As Object)
    <DispId(7)> _
    Function LstCatAccess(ByVal p_strEntity As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional p_strNbRef As String = "", Optional p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String
    <DispId(8)> _
    Sub SetCatAccess(ByVal p_strEntity As String, ByRef p_objValues As Object)
    <DispId(9)> _
    Function GetSelectPage(ByRef p_objValues As Object) As String
    ''' <summary>
    ''' CreateOrderPay and MdfOrderPay take a ByRef Object and a file-data String and return a
    ''' String. DisplayOrderPay takes the id as a String in place of the holder.
    ''' </summary>
    <DispId(10)> _
    Function CreateOrderPay(ByRef p_objValues As Object, ByVal p_strFileData As String) As String
    <DispId(11)> _
    Function DisplayOrderPay(ByVal p_strIdVir As String, ByVal p_strFileData As String) As String
    <DispId(12)> _
    Function MdfOrderPay(ByRef p_objValues As Object, ByVal p_strFileData As String) As String
    ''' <summary>
    ''' The four Subs at ids 13 to 16 return nothing. Three of them take a 64-bit batch id and a
    ''' report file name, and AvailOpManuCp takes two Strings instead.
    ''' </summary>
    <DispId(13)> _
    Sub AvailableOpForCp(ByVal p_lngIdBatch As Long, ByVal p_strRptFileName As String)
    <DispId(14)> _
    Sub GetOpFromFiToCp(ByVal p_lngIdBatch As Long, ByVal p_strRptFileName As String)
    ''' <summary>
    ''' TranslatOpToVir adds a 16-bit p_iType after the batch id and the report name.
    ''' </summary>
    <DispId(15)> _
    Sub TranslatOpToVir(ByVal p_lngIdBatch As Long, ByVal p_strRptFileName As String, ByVal p_iType As Short)
    <DispId(16)> _
    Sub AvailOpManuCp(ByVal p_strCpEntityName As String, ByVal p_strCpVuname As String)
    <DispId(100)> _
    WriteOnly Property EntityName() As String
    <DispId(101)> _
    WriteOnly Property UserName() As String
    <DispId(102)> _
    WriteOnly Property DsnFi() As String
    <DispId(103)> _
    WriteOnly Property DsnFiType() As Short
    <DispId(104)> _
    WriteOnly Property FullUserName() As String
    <DispId(105)> _
    WriteOnly Property FullEntityName() As String
    <DispId(106)> _
    WriteOnly Property ServiceName() As String
    ''' <summary>
    ''' A read-only property with a parameter is a propget that takes one argument. A script reads
    ''' it as CPEntityName("x") and cannot assign it.
    ''' </summary>
    <DispId(107)> _
    ReadOnly Property CPEntityName(ByVal p_strEntity As String) As String
    <DispId(108)> _
    ReadOnly Property CPFullEntityName(ByVal p_strEntity As String) As String
    <DispId(109)> _
    WriteOnly Property FunctionName() As String
    <DispId(110)> _
    WriteOnly Property CPType() As Short
    <DispId(111)> _
    WriteOnly Property CPName() As String
    <DispId(112)> _
    WriteOnly Property DbSessionInstructions() As String
    <DispId(113)> _
    WriteOnly Property DbTO() As Integer
    <DispId(114)> _
    WriteOnly Property GenRpt() As Boolean
End Interface

''' <summary>
''' The list Functions return Strings and put the paging Strings last. ProcessStatusFile and
''' ProcessStatusEbics take a file name and return a Boolean, and HstUpdateStatus returns a 32-bit
''' Integer.
''' </summary>
<Guid("BCB99921-55D7-4B83-B13D-A41F08DBE4C7"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _HISTORY
    <DispId(1)> _
    Function LstHstRm(ByVal p_strType As String, ByVal p_strSqlWhere As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
    <DispId(2)> _
    Function HstRmStatusList(ByVal p_strType As String, ByVal p_strIdRemise As String) As String
    <DispId(3)> _
    Function LstHstTrs(ByVal p_strType As String, ByVal p_strSqlWhere As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
    <DispId(4)> _
    Function HstTrsStatusList(ByVal p_strType As String, ByVal p_strIdTrs As String) As String
    <DispId(5)> _
    Function ProcessStatusFile(ByVal p_strFileName As String) As Boolean
    <DispId(6)> _
    Function ProcessStatusEbics(ByVal p_strFileName As String) As Boolean
    <DispId(7)> _
    Function HstUpdateStatus(ByVal p_strType As String, ByVal p_strStatus As String, ByVal p_strIdTrs As String) As Integer
    ''' <summary>
    ''' LstHstFile takes two separate where Strings before the paging pair, five required arguments
    ''' in all.
    ''' </summary>
    <DispId(8)> _
    Function LstHstFile(ByVal p_strType As String, ByVal p_strWhereRight As String, ByVal p_strWhereFile As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
    ''' <summary>
    ''' ServiceName opens the property range at 100 here, which puts EntityName at 101, one higher
    ''' than in most sibling interfaces.
    ''' </summary>
    <DispId(100)> _
    WriteOnly Property ServiceName() As String
    <DispId(101)> _
    WriteOnly Property EntityName() As String
    <DispId(102)> _
    WriteOnly Property UserName() As String
    <DispId(103)> _
    WriteOnly Property DsnFi() As String
    <DispId(104)> _
    WriteOnly Property DsnFiType() As Short
    <DispId(105)> _
    WriteOnly Property DbTO() As Integer
    <DispId(106)> _
    WriteOnly Property CPType() As Short
    <DispId(107)> _
    WriteOnly Property FullUserName() As String
    <DispId(108)> _
    WriteOnly Property DbSessionInstructions() As String
End Interface

<Guid("B8E167A3-F7B0-4A3E-A372-1F7BE8F14D73"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _MANDATS
    ''' <summary>
    ''' There are six parameters, the last four optional with empty defaults. p_strWhere comes last,
    ''' so a positional caller that needs it must also supply the three optional Strings before it.
    ''' </summary>
    <DispId(1)> _
    Function LstMandats(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "", Optional ByVal p_strWhere As String = "") As String
    <DispId(2)> _
    Function HstMandats(ByVal p_strIdMandat As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String
    <DispId(3)> _
    Function ViewMandat(ByVal p_strCmd As String, ByVal p_strIdMandat As String, ByRef p_oValues As Object) As String
    ''' <summary>
    ''' CreateMandat is a Sub, so unlike CreatePurge it returns no Integer. Any result must come
    ''' back in the ByRef p_oValues.
    ''' </summary>
    <DispId(4)> _
    Sub CreateMandat(ByRef p_oValues As Object)
    <DispId(5)> _
    Function ModMandat(ByRef p_oValues As Object) As Boolean
    <DispId(6)> _
    Function DelMandat(ByRef p_oValues As Object) As Boolean
    <DispId(7)> _
    Function ChgStatusMandat(ByRef p_oValues As Object, ByVal p_iStatus As Integer) As Boolean
    <DispId(8)> _
    Function ImportMandate(ByVal p_strRptRejectFile As String, ByVal p_strRptSuccessFile As String, ByRef p_iNbOfSucc As Integer, ByRef p_iNbOfMod As Integer, ByRef p_iNbOfRej As Integer, ByVal p_strXmlFile As String) As Boolean
    ''' <summary>
    ''' This MdfMasse omits the transaction-type String that _CHANGE.MdfMasse takes. Its four
    ''' arguments are the values holder, the ByRef async flag, the ByRef 64-bit count and the ByVal
    ''' async flag.
    ''' </summary>
    <DispId(9)> _
    Function MdfMasse(ByRef p_objValues As Object, ByRef p_blnGoAsyncMode As Boolean, ByRef p_lngNbMandatMdf As Long, ByVal p_blnAsyncMode As Boolean) As String
    <DispId(10)> _
    Sub SuppMandat(ByVal p_strIdMandat As String)
    <DispId(11)> _
    Function ListTrn(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, ByVal p_strIdMdte As String) As String
    ''' <summary>
    ''' MigrateMandate has exactly the six-parameter signature of ImportMandate, so one positional
    ''' argument list fits both.
    ''' </summary>
    <DispId(12)> _
    Function MigrateMandate(ByVal p_strRptRejectFile As String, ByVal p_strRptSuccessFile As String, ByRef p_iNbOfSucc As Integer, ByRef p_iNbOfMod As Integer, ByRef p_iNbOfRej As Integer, ByVal p_strXmlFile As String) As Boolean
    <DispId(100)> _
    WriteOnly Property EntityName() As String
    <DispId(101)> _
    WriteOnly Property FullEntityName() As String
    <DispId(102)> _
    WriteOnly Property UserName() As String
    <DispId(103)> _
    WriteOnly Property DsnFi() As String
    <DispId(104)> _
    WriteOnly Property FullUserName() As String
    <DispId(105)> _
    WriteOnly Property DbTO() As Integer
    <DispId(106)> _
    WriteOnly Property DbSessionInstructions() As String
    <DispId(107)> _
    WriteOnly Property ValidatingPrivilege() As Boolean
    <DispId(108)> _
    WriteOnly Property DsnFiType() As Short
    <DispId(109)> _
    WriteOnly Property GenRpt() As Boolean
End Interface

''' <summary>
''' These properties omit the empty parentheses, which VB.NET treats the same as the form with them.
''' The seven properties run from 100 to 106.
''' </summary>
<Guid("2F58508A-D40D-4ED4-82E3-A93A2181C297"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _RECURRENCE
    <DispId(1)> _
    Function DisplayEcheancier(ByVal p_strIdRec As String, ByVal p_strVirType As String) As String
    <DispId(2)> _
    Sub MdfVirRec(ByVal p_strIdRec As String, ByVal p_strVirType As String, ByRef p_oValues As Object)
    ''' <summary>
    ''' The day count is passed as a String, so 5 crosses as "5".
    ''' </summary>
    <DispId(3)> _
    Sub CreateVirFromRec(ByVal p_strVirType As String, ByVal p_strDayBeforeEchean As String)
    <DispId(100)> _
    WriteOnly Property EntityName As String
    <DispId(101)> _
    WriteOnly Property FullEntityName As String
    <DispId(102)> _
    WriteOnly Property UserName As String
    <DispId(103)> _
    WriteOnly Property DsnFi As String
    <DispId(104)> _
    WriteOnly Property FullUserName As String
    <DispId(105)> _
    WriteOnly Property DbTO As Integer
    <DispId(106)> _
    WriteOnly Property DsnFiType As Short
End Interface

''' <summary>
''' Both checks take the transfer type as a String and answer with a Boolean. Six write-only
''' properties follow at ids 100 to 105.
''' </summary>
<Guid("E86DF4B7-3F4A-425F-BAFE-7E9B0C833A79"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _RULES
    <DispId(1)> _
    Function ExistSeries(ByVal p_strVirType As String) As Boolean
    <DispId(2)> _
    Function ExistRecur(ByVal p_strVirType As String) As Boolean
    <DispId(100)> _
    WriteOnly Property EntityName() As String
    <DispId(101)> _
    WriteOnly Property UserName() As String
    <DispId(102)> _
    WriteOnly Property DsnFi() As String
    <DispId(103)> _
    WriteOnly Property DsnFiType() As Short
    <DispId(104)> _
    WriteOnly Property DbTO() As Integer
    <DispId(105)> _
    WriteOnly Property DbSessionInstructions() As String
End Interface

''' <summary>
''' The list Functions take two required paging Strings, and LstIncTrs, LstIncFile and LstIncRm add
''' three optional Strings with empty defaults. Several members take the REQUESTDATA type instead of
''' Object, so a late-bound client must pass an object that converts to that type.
''' </summary>
<Guid("7CA42767-D134-4729-9F92-6B64FB7C494E"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _RTRANSACTIONS
    <DispId(1)> _
    Function ListTypeInc(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
    <DispId(2)> _
    Function ViewTypeInc(ByVal p_strCmd As String, ByRef p_oValues As Object) As String
    <DispId(3)> _
    Sub CreaTypeInc(ByRef p_oValues As Object)
    ''' <summary>
    ''' DelTypeIncUnit, ModTypeInc, DelRegRetraitUnit and DelRegleRepUnit take a REQUESTDATA ByRef,
    ''' while the matching Crea and View members take a ByRef Object.
    ''' </summary>
    <DispId(4)> _
    Sub DelTypeIncUnit(ByRef p_oValues As REQUESTDATA)
    <DispId(5)> _
    Function ModTypeInc(ByRef p_oValues As REQUESTDATA) As Boolean
    <DispId(6)> _
    Function ListRegRetrait(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
    <DispId(7)> _
    Function ViewRegRetrait(ByVal p_strCmd As String, ByRef p_oValues As Object) As String
    <DispId(8)> _
    Sub CreaRegRetrait(ByRef p_oValues As Object)
    <DispId(9)> _
    Sub DelRegRetraitUnit(ByRef p_oValues As REQUESTDATA)
    <DispId(10)> _
    Function ListRegleRep(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
    <DispId(11)> _
    Function ViewRegleRep(ByVal p_strCmd As String, ByRef p_oValues As Object) As String
    <DispId(12)> _
    Sub CreaRegleRep(ByRef p_oValues As Object)
    <DispId(13)> _
    Sub DelRegleRepUnit(ByRef p_oValues As REQUESTDATA)
    <DispId(14)> _
    Function LstIncTrs(ByVal p_strType As String, ByVal p_strWhere As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String
    <DispId(15)> _
    Sub SignalInc(ByRef p_oValues As Object)
    ''' <summary>
    ''' RunTypageInc and RunRetraiteAuto take no arguments and return a String, so nothing reaches
    ''' them per call except through the object's own state.
    ''' </summary>
    <DispId(16)> _
    Function RunTypageInc() As String
    <DispId(17)> _
    Sub RetraitInc(ByRef p_oValues As Object)
    <DispId(18)> _
    Sub AnnulInc(ByRef p_oValues As Object)
    <DispId(19)> _
    Function RunRetraiteAuto() As String
    ''' <summary>
    ''' LstIncFile has eight parameters: the type, two where Strings, page and page size, then three
    ''' optional Strings with empty defaults.
    ''' </summary>
    <DispId(20)> _
    Function LstIncFile(ByVal p_strType As String, ByVal p_strWhereRight As String, ByVal p_strWhereFile As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String
    <DispId(21)> _
    Function LstIncRm(ByVal p_strType As String, ByVal p_strWhere As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String
    <DispId(100)> _
    WriteOnly Property EntityName() As String
    <DispId(101)> _
    WriteOnly Property UserName() As String
    <DispId(102)> _
    WriteOnly Property DsnFi() As String
    <DispId(103)> _
    WriteOnly Property DsnFiType() As Short
    <DispId(104)> _
    WriteOnly Property DbTO() As Integer
    <DispId(105)> _
    WriteOnly Property FullUserName() As String
    <DispId(106)> _
    WriteOnly Property DbSessionInstructions() As String
    <DispId(107)> _
    WriteOnly Property Dsn() As String
    <DispId(108)> _
    WriteOnly Property ServiceName() As String
End Interface

''' <summary>
''' _PARAM carries eight write-only properties at ids 100 to 107. They include EntityType and
''' FullEntityName, which most sibling interfaces lack.
''' </summary>
<Guid("6A405DD2-9D0A-4CA3-A907-03A497C3BD55"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _PARAM
    <DispId(1)> _
    Function LstBaseUrl(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String) As String
    <DispId(2)> _
    Sub CreaBaseUrl(ByRef p_oValues As Object)
    <DispId(3)> _
    Function DelBaseUrl(ByRef p_oValues As Object) As Boolean
    <DispId(100)> _
    WriteOnly Property EntityName() As String
    <DispId(101)> _
    WriteOnly Property DsnFi() As String
    <DispId(102)> _
    WriteOnly Property UserName() As String
    <DispId(103)> _
    WriteOnly Property DbTO() As Integer
    <DispId(104)> _
    WriteOnly Property DbSessionInstructions() As String
    <DispId(105)> _
    WriteOnly Property EntityType() As Short
    <DispId(106)> _
    WriteOnly Property DsnFiType() As Short
    <DispId(107)> _
    WriteOnly Property FullEntityName() As String
End Interface

''' <summary>
''' GetChartData is the lone method; it takes two Strings and returns a String. Nine write-only
''' properties follow at ids 100 to 108.
''' </summary>
<Guid("506111B9-325E-4E58-A826-2832DF7EBF16"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _PAYRPT
    <DispId(1)> _
    Function GetChartData(ByVal p_strType As String, ByVal p_strDevRef As String) As String
    <DispId(100)> _
    WriteOnly Property ServiceName() As String
    <DispId(101)> _
    WriteOnly Property EntityName() As String
    <DispId(102)> _
    WriteOnly Property UserName() As String
    <DispId(103)> _
    WriteOnly Property DsnFi() As String
    <DispId(104)> _
    WriteOnly Property DsnFiType() As Short
    <DispId(105)> _
    WriteOnly Property DbTO() As Integer
    <DispId(106)> _
    WriteOnly Property CPType() As Short
    <DispId(107)> _
    WriteOnly Property FullUserName() As String
    <DispId(108)> _
    WriteOnly Property DbSessionInstructions() As String
End Interface

''' <summary>
''' The methods come in pairs: a per-id form that takes a ByRef VARIANT and an all form with no
''' arguments, such as RunPool and RunAllPools, or RunQuota and RunAllQuotas. Every method returns a
''' Boolean.
''' </summary>
<Guid("F8F46641-8E71-4953-B6E2-BE960007E148"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _RPObjectif
    <DispId(1)> _
    Function RunObjectifTask() As Boolean
    <DispId(2)> _
    Function RunFirstPool(ByRef p_iIDOBJ As Object) As Boolean
    <DispId(3)> _
    Function RunPool(ByRef p_iIDOBJ As Object) As Boolean
    <DispId(4)> _
    Function RunAllPools() As Boolean
    <DispId(5)> _
    Function RunFirstQuota(ByRef p_iIDOBJ As Object) As Boolean
    <DispId(6)> _
    Function RunQuota(ByRef p_iIDOBJ As Object) As Boolean
    <DispId(7)> _
    Function RunAllQuotas() As Boolean
    <DispId(100)> _
    WriteOnly Property EntityName() As String
    <DispId(101)> _
    WriteOnly Property UserName() As String
    <DispId(102)> _
    WriteOnly Property DsnFi() As String
    <DispId(103)> _
    WriteOnly Property DsnFiType() As Short
    <DispId(104)> _
    WriteOnly Property DbTO() As Integer
    <DispId(105)> _
    WriteOnly Property DbSessionInstructions() As String
End Interface

''' <summary>
''' Both methods take their ids as ByRef VARIANTs. They return text through the ByRef String
''' p_sXMLReturn, beside the Boolean result.
''' </summary>
<Guid("8D0D9773-8C05-4454-B2C0-BCCFDDC0B857"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _RPSchema
    <DispId(1)> _
    Function RunSimulations(ByRef p_arrIDSCH As Object, ByRef p_IDBATCH As Object, ByRef p_sXMLReturn As String) As Boolean
    <DispId(2)> _
    Function RunSchema(ByRef p_IDSCH As Object, ByRef p_IDBATCH As Object, ByRef p_sXMLReturn As String) As Boolean
    <DispId(100)> _
    WriteOnly Property EntityName() As String
    <DispId(101)> _
    WriteOnly Property UserName() As String
    <DispId(102)> _
    WriteOnly Property DsnFi() As String
    <DispId(103)> _
    WriteOnly Property DsnFiType() As Short
    <DispId(104)> _
    WriteOnly Property DbTO() As Integer
    <DispId(105)> _
    WriteOnly Property FullUserName() As String
    <DispId(106)> _
    WriteOnly Property DbSessionInstructions() As String
End Interface

''' <summary>
''' Add, ContainsKey and Item take Object keys, so any VARIANT may serve as a key. The interface
''' says nothing about how two keys compare.
''' </summary>
<Guid("8FCAE8D2-F392-447A-83D9-F2B0824AEE20"), _
InterfaceType (ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface _REQUESTDATA
    <DispId(1)> _
    Sub Add(ByVal p_Key As Object, ByVal p_Value As Object)
    <DispId(2)> _
    Function ContainsKey(ByVal p_Key As Object) As Boolean
    ''' <summary>
    ''' Item uses id 100 rather than 0, the dispatch id COM reserves for a default member. A script
    ''' must therefore write obj.Item(key) and cannot index the object directly. Item declares both
    ''' get and set.
    ''' </summary>
    <DispId(100)> _
    Property Item(ByVal p_Key As Object) As Object
End Interface
