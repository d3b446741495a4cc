Imports System.Runtime.InteropServices
''' <summary>
''' COM registration works as in the other classes here: a stable Guid, no generated class interface
''' so access goes through _APRUN, and a ProgId for creating the object by name.
''' </summary>
<Guid("7F6DC1A8-12EC-4bb3-AF6C-B426A3E4CC27"), _
  ClassInterface(ClassInterfaceType.None), _
  ProgId("PAYMENT.APRUN")> _
Public Class APRUN
    Inherits ImplAPRUN
    Implements _APRUN

    ''' <summary>
    ''' When a caller omits p_strOption, the base method receives "NNNN". When it omits
    ''' p_strVirType, the base method receives an empty string.
    ''' </summary>
    Public Function SplitXmlFile(ByVal p_strXmlFilePath As String, _
                                 ByVal p_strXmlFile As String, _
                                 Optional ByVal p_strOption As String = "NNNN", _
                                 Optional ByVal p_strVirType As String = "") As String _
                                 Implements _APRUN.SplitXmlFile

        Return Me.ImplSplitXmlFile(p_strXmlFilePath, _
                                   p_strXmlFile, _
                                   p_strOption, _
                                   p_strVirType)

    End Function

    ''' <summary>
    ''' The count argument is passed straight through to ImplAssoBatchWithAp, so any value written
    ''' back reaches the caller only if the base method takes it by reference.
    ''' </summary>
    Public Function AssoBatchWithAp(ByRef p_iNbOfBatchAsso As Integer) _
                                     As Boolean _
                                     Implements _APRUN.AssoBatchWithAp

        Return Me.ImplAssoBatchWithAp(p_iNbOfBatchAsso)

    End Function

    Public Function RunApSeries(ByVal p_strDomaineUrl As String, ByRef p_strWarning As String) As Boolean _
                                Implements _APRUN.RunApSeries
        ' The warning is cleared before the call, so a caller reusing a variable never sees text
        ' left over from an earlier run, even when the base method writes nothing.
        p_strWarning = ""
        Return Me.ImplRunApSeries(p_strDomaineUrl, p_strWarning)

    End Function

    Public Function RunApPurges(ByVal p_strLevel As String) As Boolean _
                                Implements _APRUN.RunApPurges

        Return Me.ImplRunApPurges(p_strLevel)

    End Function

    Public Sub GenIdBatch(ByVal p_strCpEntityName As String, _
                          ByVal p_strCpVuname As String, _
                          ByRef p_strIdBatch As String) _
                          Implements _APRUN.GenIdBatch
        ' The output id is emptied first for the same reason, which makes "" the result whenever
        ' ImplGenIdBatch leaves it unset.
        p_strIdBatch = ""
        Me.ImplGenIdBatch(p_strCpEntityName, _
                          p_strCpVuname, _
                          p_strIdBatch)

    End Sub

    Public Sub RunCloseMandat(ByVal p_iNumMonth As Integer, _
                              ByVal p_iDaysBefore As Integer, _
                              ByRef p_oNotif As Object) _
                              Implements _APRUN.RunCloseMandat

        ' CInt on values already typed Integer changes nothing. Only the notification object is
        ' converted, and it raises InvalidCastException if it is not a REQUESTDATA.
        Me.ImplRunCloseMandat(CInt(p_iNumMonth), _
                              CInt(p_iDaysBefore), _
                              CType(p_oNotif, REQUESTDATA))

    End Sub


    Public WriteOnly Property EntityName() As String Implements _APRUN.EntityName
        Set(ByVal Value As String)

            Me.Entity_Name = Value

        End Set
    End Property


    Public WriteOnly Property UserName() As String Implements _APRUN.UserName
        Set(ByVal Value As String)

            Me.User_Name = Value

        End Set
    End Property

    Public WriteOnly Property DsnFi() As String Implements _APRUN.DsnFi
        Set(ByVal Value As String)

            Me.Dsn_Fi = Value

        End Set
    End Property


    ''' <summary>
    ''' This is a Short, unlike the Integer DbTO. A COM caller passing a number outside the Short
    ''' range fails at the interop boundary.
    ''' </summary>
    Public WriteOnly Property DsnFiType() As Short Implements _APRUN.DsnFiType
        Set(ByVal Value As Short)

            Me.Dsn_FiType = Value

        End Set
    End Property

    Public WriteOnly Property DbTO() As Integer Implements _APRUN.DbTO
        Set(ByVal Value As Integer)

            Me.Db_To = Value

        End Set
    End Property

    Public WriteOnly Property DbSessionInstructions() As String Implements _APRUN.DbSessionInstructions
        Set(ByVal Value As String)

            Me.DbSession_Instructions = Value

        End Set
    End Property


    ''' <summary>
    ''' Dsn writes to Dsn_App, a member separate from the Dsn_Fi that DsnFi sets, so the two values
    ''' are held independently.
    ''' </summary>
    Public WriteOnly Property Dsn() As String Implements _APRUN.Dsn
        Set(ByVal Value As String)

            Me.Dsn_App = Value

        End Set
    End Property

    Public Sub RunSyncData(ByVal p_strProductName As String, _
                           ByVal p_strSysSchema As String, _
                           ByVal p_strUniSchema As String, _
                           ByVal p_strHolding As String, _
                           ByVal p_strFilePath As String) Implements _APRUN.RunSyncData
        ' Both schema names go through FormatSchema before the base method runs. A name without a
        ' dot throws there, so nothing is synchronised. The holding and file path are passed
        ' unchanged.
        Me.ImplRunSyncData(p_strProductName, Me.FormatSchema(p_strSysSchema), Me.FormatSchema(p_strUniSchema), p_strHolding, p_strFilePath)
    End Sub

    Public Sub RunMigrData(ByVal p_strProductName As String,
                           ByVal p_strSysSchema As String,
                           ByVal p_strSysGrantUser As String,
                           ByVal p_strUniSchema As String,
                           ByVal p_strUniGrantUser As String,
                           ByVal p_strHolding As String,
                           ByVal p_strFilePath As String) Implements _APRUN.RunMigrData
        ' Only the two schema names are reformatted. The grant users, holding and file path reach
        ' ImplRunMigrData exactly as received.
        Me.ImplRunMigrData(p_strProductName, Me.FormatSchema(p_strSysSchema), p_strSysGrantUser, Me.FormatSchema(p_strUniSchema), p_strUniGrantUser, p_strHolding, p_strFilePath)
    End Sub

    Public Sub RunCleanSync(ByVal p_strProductName As String,
                           ByVal p_strSysSchema As String,
                           ByVal p_strUniSchema As String) Implements _APRUN.RunCleanSync
        ' The clean operations take just the product name and the two formatted schemas.
        Me.ImplRunCleanSync(p_strProductName, Me.FormatSchema(p_strSysSchema), Me.FormatSchema(p_strUniSchema))
    End Sub

    Public Sub RunCleanMigr(ByVal p_strProductName As String, _
                            ByVal p_strSysSchema As String, _
                            ByVal p_strUniSchema As String) Implements _APRUN.RunCleanMigr
        Me.ImplRunCleanMigr(p_strProductName, Me.FormatSchema(p_strSysSchema), Me.FormatSchema(p_strUniSchema))
    End Sub

    Public Sub RunCleanUpgrade(ByVal p_strProductName As String, _
                           ByVal p_strSysSchema As String, _
                           ByVal p_strUniSchema As String) Implements _APRUN.RunCleanUpgrade
        Me.ImplRunCleanUpgrade(p_strProductName, Me.FormatSchema(p_strSysSchema), Me.FormatSchema(p_strUniSchema))
    End Sub


    Public Sub RunUpgradeData(ByVal p_strProductName As String, _
                           ByVal p_strSysSchema As String, _
                           ByVal p_strSysGrantUser As String, _
                           ByVal p_strUniSchema As String, _
                           ByVal p_strUniGrantUser As String, _
                           ByVal p_strHolding As String, _
                           ByVal p_strFilePath As String) Implements _APRUN.RunUpgradeData
        ' The upgrade uses the same argument layout and formatting as RunMigrData.
        Me.ImplRunUpgradeData(p_strProductName, Me.FormatSchema(p_strSysSchema), p_strSysGrantUser, Me.FormatSchema(p_strUniSchema), p_strUniGrantUser, p_strHolding, p_strFilePath)
    End Sub

    ''' <summary>
    ''' Wraps the text before the first dot in double quotes and keeps the rest unchanged. For
    ''' example, "abc.def": IndexOf gives 3, so the result is "\"abc\"" followed by ".def", which is
    ''' "abc" in quotes then .def. With "a.b.c", only "a" is quoted.
    ''' </summary>
    Private Function FormatSchema(ByVal p_strSchema As String) As String
        ' If the input has no dot, IndexOf returns -1 and Substring(0, -1) throws
        ' ArgumentOutOfRangeException. A Nothing input throws NullReferenceException.
        p_strSchema = """" + p_strSchema.Substring(0, p_strSchema.IndexOf(".")) + """" + p_strSchema.Substring(p_strSchema.IndexOf("."))
        Return p_strSchema
    End Function
End Class
