' Stores license details and serializes them as three CRLF-separated lines; FromString reads them
' back in the same order: string, email, key.
Imports TeamPublisherHelper.mCommonCodes

Public Class cLicense
    Public LicenseString As String
    Public LicenseKey As String
    Public LicenseEmail As String

    Function ToStringText() As String
        ToStringText = EncodeValue(LicenseString) & vbCrLf & EncodeValue(LicenseEmail) & vbCrLf & EncodeValue(LicenseKey)
    End Function
    Sub FromString(ByVal strLicense As String)
        If Trim(strLicense) = "" Then Exit Sub
        Dim Fields As Object = Split(strLicense, vbCrLf)
        LicenseString = Fields(0)
        LicenseEmail = Fields(1)
        LicenseKey = Fields(2)
    End Sub
End Class
