Imports System.Xml
Imports System.Security.Cryptography

''' <summary>
''' The licence of a settings site, kept as &lt;License Mark="yyyyMMdd" String="" Email="" Key=""/&gt;
''' in strLicenseXML and saved encrypted under tpsLinfo in the general settings (strTPS0). Mark is
''' the day the 30-day trial started; a registered licence's key is an RSA signature of its string
''' and e-mail that must verify against the public key below.
''' </summary>
Public Module mLicense
    Public strLicenseXML As String = ""
    ' The registered licence read from strLicenseXML, or the one fLicense is storing.
    Public objLicense As cLicense

    Private Const TRIAL_DAYS As Integer = 30
    ' Public half only; the private half is not kept anywhere.
    Private Const PUBLIC_KEY As String = "<RSAKeyValue><Modulus>xCrnNNW4RkXd/Qj9ks7atLnmuaVdOfXpgckdRBZOrTFRSaSe2jyyzswfplN0Sg/Rrm9UUFmBUnc1e/VptmE0eE9WsI/vYO/bqAqb13/T1NKML0ihYRqQBgi5h5L6qOaj5/5eTLW/fEECAMrlRaOwqvpu/g/rPhLHBZwjXLdm8cO43uRuoeMMMgMbbucuIXfltqRLNR1Sw4Np7/4X1gMsqBtJgBnJqdgj5t3WxqVLHMJ8r+Jj2yZF61z6besqcn5bAdiG22IKhDxC2YR71prwvnNs2rK9GGTAc2mqsegYn8zdOBHR21MGWFxCMhOoucigvRZfk0Xfr0cGSn2igD/hWQ==</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"

    ''' <summary>
    ''' False marks the settings site with today as its trial start; True keeps the mark and adds
    ''' objLicense. The XML is saved to the settings item and returned.
    ''' </summary>
    Public Function subMarkItem(ByVal blnRegistered As Boolean) As String
        Dim xmlDoc As New XmlDocument
        Dim strMark As String
        On Error GoTo L0

        strMark = Format(Today, "yyyyMMdd")
        If blnRegistered Then
            xmlDoc.LoadXml(strLicenseXML)
            strMark = xmlDoc.DocumentElement.GetAttribute("Mark")
        End If
        xmlDoc.LoadXml("<License/>")
        xmlDoc.DocumentElement.SetAttribute("Mark", strMark)
        If blnRegistered Then
            xmlDoc.DocumentElement.SetAttribute("String", objLicense.LicenseString)
            xmlDoc.DocumentElement.SetAttribute("Email", objLicense.LicenseEmail)
            xmlDoc.DocumentElement.SetAttribute("Key", objLicense.LicenseKey)
        End If

        ' Saved with the other general settings, so the next read finds the mark.
        With objTeamSettings
            .objGeneralSettings.SetValue("tpsLinfo", mEncrypt.fncEncrypt(xmlDoc.OuterXml))
            .UpdateSettingsDataItem(mSharePoint.fncAddField("strTPS0", .objGeneralSettings.ToStringText))
        End With
        subMarkItem = xmlDoc.OuterXml
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mLicense.subMarkItem")
    End Function

    ''' <summary>
    ''' True while the registered licence verifies or the trial runs; otherwise tells the user the
    ''' trial has ended and returns False. A site not marked yet is marked now.
    ''' </summary>
    Public Function subGetLicense() As Boolean
        Dim xmlDoc As New XmlDocument
        Dim strMark As String
        On Error GoTo L0

        If strLicenseXML = "" Then strLicenseXML = subMarkItem(False)
        xmlDoc.LoadXml(strLicenseXML)
        objLicense = New cLicense
        With xmlDoc.DocumentElement
            objLicense.LicenseString = .GetAttribute("String")
            objLicense.LicenseEmail = .GetAttribute("Email")
            objLicense.LicenseKey = .GetAttribute("Key")
            strMark = .GetAttribute("Mark")
        End With

        If fncVerifyLicense(objLicense) Then
            subGetLicense = True
        ElseIf DateDiff(DateInterval.Day, DateSerial(CInt(Left(strMark, 4)), CInt(Mid(strMark, 5, 2)), CInt(Right(strMark, 2))), Today) < TRIAL_DAYS Then
            subGetLicense = True
        Else
            MsgBox("The " & TRIAL_DAYS & "-day trial period of Team Publisher has ended." & vbNewLine & "Please register a licence to continue.", vbExclamation, "Team Publisher")
        End If
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mLicense.subGetLicense")
    End Function

    ''' <summary>
    ''' True when the key is the RSA (SHA-256) signature of the licence string and e-mail. A key
    ''' that is empty or not Base64 does not verify.
    ''' </summary>
    Public Function fncVerifyLicense(ByVal objCheck As cLicense) As Boolean
        Dim objRSA As New RSACryptoServiceProvider
        On Error Resume Next
        objRSA.FromXmlString(PUBLIC_KEY)
        fncVerifyLicense = objRSA.VerifyData(System.Text.Encoding.UTF8.GetBytes(objCheck.LicenseString & objCheck.LicenseEmail), "SHA256", Convert.FromBase64String(objCheck.LicenseKey))
        Err.Clear()
    End Function
End Module
