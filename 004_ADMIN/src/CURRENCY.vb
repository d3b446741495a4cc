Imports System.Runtime.InteropServices

''' <summary>
''' COM class of the currency administration: the host creates it by its ProgId, sets the BASE
''' settings (Entity_Name, Dsn_Fi, Dsn_FiType) and calls the ImplCURRENCY methods on it.
''' </summary>
<Guid("993D053B-00E1-42E5-B5AD-4E13518F661F"), _
ClassInterface(ClassInterfaceType.AutoDispatch), _
ProgId("ADMIN.CURRENCY")> _
Public Class CURRENCY
    Inherits ImplCURRENCY
End Class
