Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

#Disable Warning BC40004 ' Das Element "Class MANDATS" bewirkt eine Überlagerung von "Class MANDATS" in der Basisklasse "ImplMANDATS" und muss mit dem Schlüsselwort "Overloads" markiert werden.
''' <summary>
''' COM class registered under this GUID and ProgId. Registered clients look it up by these values,
''' so changing either breaks them. With ClassInterfaceType.None, COM clients see only the _MANDATS
''' members.
''' </summary>
<Guid("AF9E1A79-2B21-43a1-94AE-F3268DFEA2D9"), _
ClassInterfaceAttribute(ClassInterfaceType.None),
ProgId("PAYMENT.MANDATS")> _
Public Class MANDATS
    Inherits ImplMANDATS
    Implements _MANDATS
#Enable Warning BC40004 ' Das Element "Class MANDATS" bewirkt eine Überlagerung von "Class MANDATS" in der Basisklasse "ImplMANDATS" und muss mit dem Schlüsselwort "Overloads" markiert werden.

    ''' <summary>
    ''' Retourne la liste des mandats
    ''' </summary>
    ''' <param name="p_strCurrentPage">Page courante</param>
    ''' <param name="p_strPageSize">Taille pas page</param>
    ''' <returns>Liste des mandats ou chaine vide</returns>
    ''' <remarks>
    ''' - Renvoie chaine vide, si aucun enregistrement trouvé, ou exception dans les autres cas
    ''' </remarks>
    Public Function LstMandats(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "", Optional ByVal p_strWhere As String = "") As String Implements _MANDATS.LstMandats
        ' Thin wrapper, with the work in ImplMANDATS. The optional arguments default to "", so COM
        ' callers may leave them out.
        Return ImplLstMandats(p_strCurrentPage, p_strPageSize, p_strNbRef, p_strNbRefRmv, p_NbRefAll, p_strWhere)
    End Function
    ''' <summary>
    ''' Retourne l'historique de modification d'un mandat
    ''' </summary>
    ''' <param name="p_strIdMandat">identifiant du mandat à l'origine de l'historique</param>
    ''' <param name="p_strCurrentPage">Page courante</param>
    ''' <param name="p_strPageSize">Taille pas page</param>
    ''' <returns>Liste des modifications ou chaine vide</returns>
    ''' <remarks>
    ''' - Renvoie chaine vide, si aucun enregistrement trouvé, ou exception dans les autres cas
    ''' </remarks>
    Public Function HstMandats(ByVal p_strIdMandat As String, ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, Optional ByVal p_strNbRef As String = "", Optional ByVal p_strNbRefRmv As String = "", Optional ByVal p_NbRefAll As String = "") As String Implements _MANDATS.HstMandats
        Return ImplHstMandats(p_strIdMandat, p_strCurrentPage, p_strPageSize, p_strNbRef, p_strNbRefRmv, p_NbRefAll)
    End Function
    Public Function ViewMandat(ByVal p_strCmd As String, ByVal p_strIdMandat As String, ByRef p_oValues As Object) As String Implements _MANDATS.ViewMandat
        ' p_oValues arrives as a Variant. It must hold a REQUESTDATA instance, or CType throws
        ' InvalidCastException before anything runs.
        Return ImplViewMandat(p_strCmd, p_strIdMandat, CType(p_oValues, REQUESTDATA))

    End Function

    ''' <summary>
    ''' The same REQUESTDATA rule applies to CreateMandat, ModMandat, DelMandat, ChgStatusMandat and
    ''' MdfMasse.
    ''' </summary>
    Public Sub CreateMandat(ByRef p_oValues As Object) Implements _MANDATS.CreateMandat
        Call ImplCreateMandat(CType(p_oValues, REQUESTDATA))
    End Sub

    Public Function ModMandat(ByRef p_oValues As Object) As Boolean Implements _MANDATS.ModMandat
        Return ImplModMandat(CType(p_oValues, REQUESTDATA))
    End Function

    Public Function DelMandat(ByRef p_oValues As Object) As Boolean Implements _MANDATS.DelMandat
        Return ImplDelMandat(CType(p_oValues, REQUESTDATA))
    End Function
    Public Function ChgStatusMandat(ByRef p_oValues As Object, ByVal p_iStatus As Integer) As Boolean Implements _MANDATS.ChgStatusMandat
        Return ImplChgStatusMandat(CType(p_oValues, REQUESTDATA), p_iStatus)
    End Function

    Public Function ImportMandate(ByVal p_strRptRejectFile As String, ByVal p_strRptSuccessFile As String, ByRef p_iNbOfSucc As Integer, ByRef p_iNbOfMod As Integer, ByRef p_iNbOfRej As Integer, ByVal p_strXmlFile As String) As Boolean Implements _MANDATS.ImportMandate
        ' ImportMandate and MigrateMandate both call ImplImportMandate with the same arguments.
        ' The only difference is the last flag, False here and True for migration.
        Return ImplImportMandate(p_strRptRejectFile, p_strRptSuccessFile, p_iNbOfSucc, p_iNbOfMod, p_iNbOfRej, p_strXmlFile, False)
    End Function

    Public Function MdfMasse(ByRef p_objValues As Object, ByRef p_blnGoAsyncMode As Boolean, ByRef p_lngNbMandatMdf As Long, ByVal p_blnAsyncMode As Boolean) As String Implements _MANDATS.MdfMasse

        ' Only p_objValues is cast. The other arguments pass through unchanged, and the ByRef ones
        ' are handed on as variables.
        Return ImplMdfMasse(CType(p_objValues, REQUESTDATA), p_blnGoAsyncMode, p_lngNbMandatMdf, p_blnAsyncMode)

    End Function

    ''' <summary>
    ''' suppression mandat
    ''' </summary>
    ''' <param name="p_strIdMandat">
    ''' identifiant du mandat à supprimer
    ''' </param>
    ''' <remarks>
    ''' Lève une exception si suppression impossible
    ''' </remarks>
    Public Sub SuppMandat(ByVal p_strIdMandat As String) Implements _MANDATS.SuppMandat
        Call ImplSuppMandat(p_strIdMandat)
    End Sub

    ''' <summary>
    ''' Retourne la liste des opérations (Listview)
    ''' </summary>
    ''' <param name="p_strCurrentPage">Page courante</param>
    ''' <param name="p_strPageSize">Taille pas page</param>
    ''' <param name="p_strIdMdte">Id du mandat </param>
    ''' <returns>Liste des opérations ou chaine vide</returns>
    ''' <remarks>
    ''' - Renvoie chaine vide, si aucun enregistrement trouvé, ou exception dans les autres cas
    ''' </remarks>
    Public Function ListTrn(ByVal p_strCurrentPage As String, ByVal p_strPageSize As String, ByVal p_strIdMdte As String) As String Implements _MANDATS.ListTrn
        Return ImplListTrn(p_strCurrentPage, p_strPageSize, p_strIdMdte)
    End Function
    Public Function MigrateMandate(ByVal p_strRptRejectFile As String, ByVal p_strRptSuccessFile As String, ByRef p_iNbOfSucc As Integer, ByRef p_iNbOfMod As Integer, ByRef p_iNbOfRej As Integer, ByVal p_strXmlFile As String) As Boolean Implements _MANDATS.MigrateMandate
        ' Same import path as ImportMandate, with the flag set to True.
        Return ImplImportMandate(p_strRptRejectFile, p_strRptSuccessFile, p_iNbOfSucc, p_iNbOfMod, p_iNbOfRej, p_strXmlFile, True)
    End Function

    ''' <summary>
    ''' These setters only store the value, with no checks. Set them before calling the methods that
    ''' use them. The shown query code reads entity, user and connection values on every call.
    ''' </summary>
    Public WriteOnly Property EntityName() As String Implements _MANDATS.EntityName
        Set(ByVal Value As String)
            Entity_Name = Value
        End Set
    End Property

    Public WriteOnly Property FullEntityName() As String Implements _MANDATS.FullEntityName
        Set(ByVal Value As String)
            FullEntity_Name = Value
        End Set
    End Property

    Public WriteOnly Property UserName() As String Implements _MANDATS.UserName
        Set(ByVal Value As String)
            User_Name = Value
        End Set
    End Property

    'Chaine de connexion vers la FI
    Public WriteOnly Property DsnFi() As String Implements _MANDATS.DsnFi
        Set(ByVal Value As String)
            Dsn_Fi = Value
        End Set
    End Property

    'Nom complet de l'utilisateur
    Public WriteOnly Property FullUserName() As String Implements _MANDATS.FullUserName
        Set(ByVal Value As String)
            FullUser_Name = Value
        End Set
    End Property

    'Time Out sur la connexion vers la DB
    Public WriteOnly Property DbTO() As Integer Implements _MANDATS.DbTO
        Set(ByVal Value As Integer)
            Db_To = Value
        End Set
    End Property

    Public WriteOnly Property DbSessionInstructions() As String Implements _MANDATS.DbSessionInstructions
        Set(ByVal Value As String)
            DbSession_Instructions = Value
        End Set
    End Property

    Public WriteOnly Property ValidatingPrivilege() As Boolean Implements _MANDATS.ValidatingPrivilege
        Set(ByVal Value As Boolean)
            Validating_Privilege = Value
        End Set
    End Property

    Public WriteOnly Property DsnFiType() As Short Implements _MANDATS.DsnFiType
        Set(ByVal Value As Short)
            Dsn_FiType = Value
        End Set
    End Property

    Public WriteOnly Property GenRpt() As Boolean Implements _MANDATS.GenRpt
        Set(ByVal Value As Boolean)
            Gen_Rpt = Value
        End Set
    End Property

End Class
