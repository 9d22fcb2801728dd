Imports System.Security.Cryptography
Imports System.Text



Public Class clsMain

    Dim computerid As System.Net.Dns

    Public Sub CheckSettings()

        ' The section is keyed by host name, so a renamed computer gets a new GUID.
        If GetSetting(HashSHA1("WebAlbum"), HashSHA1(System.Net.Dns.GetHostName()), "GUID", "") = "" Then
            SetGUID()
        End If

    End Sub

    Public Sub SetGUID()

        Dim myID As System.Guid

        myID = System.Guid.NewGuid()
        SaveSetting(HashSHA1("WebAlbum"), HashSHA1(System.Net.Dns.GetHostName()), "GUID", HashSHA1(myID.ToString()))

    End Sub

    Public Function GetSettings(ByVal strWhatIn As String) As String

        ' The stored GUID is already hashed, so this returns a hash of that hash. A missing key
        ' hashes the empty default, so the result is never empty.
        GetSettings = HashSHA1(GetSetting(HashSHA1("WebAlbum"), HashSHA1(System.Net.Dns.GetHostName()), strWhatIn, ""))

    End Function

    ''' <summary>
    ''' Input goes through ASCII encoding, so every non-ASCII character becomes the same byte before
    ''' hashing.
    ''' </summary>
    Private Function HashSHA1(ByVal strIn As String) As String
        Dim arrbytHashValue, arrbytIn As Byte()
        Dim result As Object
        Dim arrbyt As Byte
        'Will hold hash value once hashed.


        arrbytIn = Encoding.ASCII.GetBytes(strIn)

        '#################################################################################
        '#################################################################################
        ' FOR HASHED WORDS WITHOUT SALT
        '#################################################################################
        '#################################################################################

        Dim mySHA1 As SHA1Managed = New SHA1Managed()
        'SHA1Managed instance that will compute our hash value

        arrbytHashValue = mySHA1.ComputeHash(arrbytIn)
        'Hash the input text into a byte array

        '#################################################################################
        ' CONvERT BYTES INTO HEXICIMAL DATA
        '#################################################################################
        result = ""
        'Iterate through hash byte array and convert to result
        For Each arrbyt In arrbytHashValue
            ' Hex does not pad, so a byte below 16 adds one digit instead of two. The result is
            ' uppercase and can be shorter than 40 characters.
            result = result + Hex(arrbyt)
        Next arrbyt

        HashSHA1 = result
    End Function
End Class
