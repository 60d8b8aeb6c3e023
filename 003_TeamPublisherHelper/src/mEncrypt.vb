Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Reversible encryption of the stored credentials and licence text, so they are not kept as plain
''' text. The key is fixed in the code. "" stays "" both ways.
''' </summary>
Public Module mEncrypt
    Private Const ENCRYPT_PHRASE As String = "TeamPublisher stored settings"

    Private Function GetCrypto() As TripleDESCryptoServiceProvider
        Dim objCrypto As New TripleDESCryptoServiceProvider

        objCrypto.Key = New MD5CryptoServiceProvider().ComputeHash(Encoding.UTF8.GetBytes(ENCRYPT_PHRASE))
        objCrypto.IV = New Byte(7) {}
        GetCrypto = objCrypto
    End Function

    ''' <summary>
    ''' Returns the text encrypted, as Base64.
    ''' </summary>
    Public Function fncEncrypt(ByVal strText As String) As String
        On Error GoTo L0
        Dim bytText() As Byte

        fncEncrypt = ""
        If strText = "" Then Exit Function
        bytText = Encoding.UTF8.GetBytes(strText)
        fncEncrypt = Convert.ToBase64String(GetCrypto().CreateEncryptor().TransformFinalBlock(bytText, 0, bytText.Length))
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mEncrypt.fncEncrypt")
    End Function

    ''' <summary>
    ''' Returns the text that fncEncrypt encrypted.
    ''' </summary>
    Public Function fncDecrypt(ByVal strText As String) As String
        On Error GoTo L0
        Dim bytText() As Byte

        fncDecrypt = ""
        If strText = "" Then Exit Function
        bytText = Convert.FromBase64String(strText)
        fncDecrypt = Encoding.UTF8.GetString(GetCrypto().CreateDecryptor().TransformFinalBlock(bytText, 0, bytText.Length))
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mEncrypt.fncDecrypt")
    End Function

End Module
