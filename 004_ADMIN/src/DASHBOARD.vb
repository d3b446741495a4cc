Imports System.Runtime.InteropServices

''' <summary>
''' COM class of the dashboard access administration: the host creates it by its ProgId, sets the
''' BASE settings (Entity_Name, Dsn_Fi, Dsn_FiType) and calls the ImplDASHBOARD methods on it.
''' </summary>
<Guid("7F4EF2FC-0A31-413A-88F2-EBA13BEDD564"), _
ClassInterface(ClassInterfaceType.AutoDispatch), _
ProgId("ADMIN.DASHBOARD")> _
Public Class DASHBOARD
    Inherits ImplDASHBOARD
End Class
