Imports Microsoft.Win32

''' <summary>
''' String values under a key of a registry hive. Missing keys are created on write. Errors reach
''' the callers, which skip them (mCommonCodes).
''' </summary>
Public Module mRegistry

    Public Sub WriteToRegistry(ByVal hive As RegistryHive, ByVal strKey As String, ByVal strName As String, ByVal strValue As String)
        Dim objKey As RegistryKey

        objKey = RegistryKey.OpenBaseKey(hive, RegistryView.Default).CreateSubKey(strKey)
        objKey.SetValue(strName, strValue, RegistryValueKind.String)
        objKey.Close()
    End Sub

    ''' <summary>
    ''' Returns strDefault when the key or the value does not exist.
    ''' </summary>
    Public Function ReadFromRegistry(ByVal hive As RegistryHive, ByVal strKey As String, ByVal strName As String, ByVal strDefault As String) As String
        Dim objKey As RegistryKey

        ReadFromRegistry = strDefault
        objKey = RegistryKey.OpenBaseKey(hive, RegistryView.Default).OpenSubKey(strKey)
        If Not objKey Is Nothing Then
            ReadFromRegistry = CStr(objKey.GetValue(strName, strDefault))
            objKey.Close()
        End If
    End Function

    ''' <summary>
    ''' Deletes the key with all its subkeys. False when the key does not exist.
    ''' </summary>
    Public Function DeleteKey(ByVal hive As RegistryHive, ByVal strKey As String) As Boolean
        Dim objHive As RegistryKey = RegistryKey.OpenBaseKey(hive, RegistryView.Default)

        DeleteKey = False
        If Not objHive.OpenSubKey(strKey) Is Nothing Then
            objHive.DeleteSubKeyTree(strKey)
            DeleteKey = True
        End If
    End Function

End Module
