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
            If dvUser(0).Row("password") = HashPassword(strPasswordIn, dvUser(0).Row("password")) Then
                CheckUser = True
            End If
        End If
        dsUser = Nothing

    End Function

    ' Hashes a password with PBKDF2 (HMAC-SHA512) as "PBKDF2$iterations$salt$hash", with a new salt, or with
    ' the iterations and salt of the stored value strStoredIn. A stored plain SHA1 hash (users.xml ships the
    ' admin's so) is matched as SHA1 until that password is changed.
    Public Function HashPassword(ByVal strPasswordIn As String, Optional ByVal strStoredIn As String = "") As String
        Dim arrstrStored() As String = Split(strStoredIn, "$")
        Dim arrbytSalt(15) As Byte
        Dim intIterations As Integer = 210000

        If strStoredIn = "" Then
            System.Security.Cryptography.RandomNumberGenerator.Create().GetBytes(arrbytSalt)
        ElseIf UBound(arrstrStored) = 3 Then
            intIterations = arrstrStored(1)
            arrbytSalt = Convert.FromBase64String(arrstrStored(2))
        Else
            Return System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(strPasswordIn, "SHA1")
        End If

        HashPassword = "PBKDF2$" & intIterations & "$" & Convert.ToBase64String(arrbytSalt) & "$" & Convert.ToBase64String( _
            New System.Security.Cryptography.Rfc2898DeriveBytes(strPasswordIn, arrbytSalt, intIterations, System.Security.Cryptography.HashAlgorithmName.SHA512).GetBytes(64))
    End Function
End Module
