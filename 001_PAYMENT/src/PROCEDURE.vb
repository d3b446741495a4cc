' Exposes exception procedures to COM clients: searching procedures, batches and files, cancelling
' a batch or file, replaying a batch and changing a file's status. Each method forwards its string
' arguments to an inherited Impl member, and batch and file identifiers travel as strings, not
' numbers. The write-only properties store entity, user, privilege and connection settings in
' inherited members.
Imports System.Runtime.InteropServices

''' <summary>
''' Same COM wiring as the other payment classes, reached through _PROCEDURE.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("PAYMENT.PROCEDURE")> _
<Guid("DABEC335-2597-421b-9356-49EB17B844FB")> _
Public Class PROCEDURE
    Inherits ImplPROCEDURE
    Implements _PROCEDURE

#Region "List ProcExcep procedure"
    ''' <summary>
    ''' The three list methods share one search shape, a search type plus search text, and differ
    ''' only in which base method they call.
    ''' </summary>
    Public Function LstProcExcep(ByVal p_strTypeSearch As String, ByVal p_strTxtSearch As String) As String Implements _PROCEDURE.LstProcExcep
        LstProcExcep = ImplLstProcExcep(p_strTypeSearch, p_strTxtSearch)
    End Function

    Public Function LstProcExcepBatch(ByVal p_strTypeSearch As String, ByVal p_strTxtSearch As String) As String Implements _PROCEDURE.LstProcExcepBatch
        LstProcExcepBatch = ImplLstProcExcepBatch(p_strTypeSearch, p_strTxtSearch)
    End Function

    Public Function LstProcExcepFile(ByVal p_strTypeSearch As String, ByVal p_strTxtSearch As String) As String Implements _PROCEDURE.LstProcExcepFile

        LstProcExcepFile = ImplLstProcExcepFile(p_strTypeSearch, p_strTxtSearch)
    End Function

#End Region

#Region "AnnulBatch procedure"
    ''' <summary>
    ''' AnnulBatch, AnnulFile, ReplayBatch and ModifyFile are Subs, so no result value comes back
    ''' through COM.
    ''' </summary>
    Public Sub AnnulBatch(ByVal p_strIdBatch As String) Implements _PROCEDURE.AnnulBatch
        ImplAnnulBatch(p_strIdBatch)
    End Sub

    ''' <summary>
    ''' Overloads declares AnnulFile alongside any same-named base members instead of hiding them.
    ''' </summary>
    Public Overloads Sub AnnulFile(ByVal p_strIdFile As String) Implements _PROCEDURE.AnnulFile
        ImplAnnulFile(p_strIdFile)
    End Sub
#End Region

#Region "ReplayBatch procedure"
    Public Sub ReplayBatch(ByVal p_strIdBatch As String) Implements _PROCEDURE.ReplayBatch
        ImplReplayBatch(p_strIdBatch)
    End Sub
#End Region

#Region "ModifyFile procedure"
    ''' <summary>
    ''' p_strNewStatus is forwarded as given, and its value is not checked here.
    ''' </summary>
    Public Sub ModifyFile(ByVal p_strIdFile As String, ByVal p_strNewStatus As String) Implements _PROCEDURE.ModifyFile
        ImplModifyFile(p_strIdFile, p_strNewStatus)
    End Sub

#End Region

    Public WriteOnly Property EntityName() As String Implements _PROCEDURE.EntityName
        Set(ByVal Value As String)
            Entity_Name = Value
        End Set
    End Property
    Public WriteOnly Property UserName() As String Implements _PROCEDURE.UserName
        Set(ByVal Value As String)
            User_Name = Value
        End Set
    End Property
    ''' <summary>
    ''' As in CHANGE, this stores a Boolean in the inherited Administrating_Privilege member.
    ''' </summary>
    Public WriteOnly Property AdministratingPrivilege() As Boolean Implements _PROCEDURE.AdministratingPrivilege
        Set(ByVal Value As Boolean)
            Administrating_Privilege = Value
        End Set
    End Property
    Public WriteOnly Property DsnFi() As String Implements _PROCEDURE.DsnFi
        Set(ByVal Value As String)
            Dsn_Fi = Value
        End Set

    End Property
    Public WriteOnly Property DsnFiType() As Short Implements _PROCEDURE.DsnFiType
        Set(ByVal Value As Short)
            Dsn_FiType = Value
        End Set
    End Property
    Public WriteOnly Property FullUserName() As String Implements _PROCEDURE.FullUserName
        Set(ByVal Value As String)
            FullUser_Name = Value
        End Set
    End Property
    Public WriteOnly Property ServiceName() As String Implements _PROCEDURE.ServiceName
        Set(ByVal Value As String)
            Service_Name = Value
        End Set
    End Property
    Public WriteOnly Property DbSessionInstructions() As String Implements _PROCEDURE.DbSessionInstructions
        Set(ByVal Value As String)
            DbSession_Instructions = Value
        End Set
    End Property
    Public WriteOnly Property DbTO() As Integer Implements _PROCEDURE.DbTO
        Set(ByVal Value As Integer)
            Db_To = Value
        End Set
    End Property

End Class
