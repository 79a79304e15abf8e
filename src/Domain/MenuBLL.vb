Namespace Cylaza.Mediware.CAS.Domain
    Public Class MenuBLL

        ' The user's rights in the module; userName and the last argument are accepted, the user code names the user.
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String, ByVal menuModule As String, ByVal menuType As String, ByVal arg6 As String) As DataTable
            Return GetDataTable("SELECT CMENU_UNIQUEID FROM Usermenu WHERE HO_CODE = ? AND USER_CODE = ? AND CMENU_MODULE = ? AND CMENU_TYPE = ?",
                hoCode, userCode, menuModule, menuType)
        End Function
    End Class
End Namespace
