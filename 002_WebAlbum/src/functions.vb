Imports System.Web

Module functions
    Public g_strUsersFile As String

    Public Function CheckUser(ByVal strUsernameIn As String, ByVal strPasswordIn As String) As Boolean
        Dim dsUser As New DataSet
        Dim dvUser As DataView

        dsUser.ReadXml(g_strUsersFile)
        dvUser = dsUser.Tables("Users").DefaultView
        dvUser.RowFilter = "username='" & Replace(strUsernameIn, "'", "''") & "'"

        CheckUser = False
        If dvUser.Count <> 0 Then
            If dvUser(0).Row("password") = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(strPasswordIn, "SHA1") Then
                CheckUser = True
            End If
        End If
        dsUser = Nothing

    End Function
End Module
