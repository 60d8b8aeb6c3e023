''' <summary>
''' Keeps named settings in a dictionary, reads them back as a requested type, and converts the
''' whole set to and from one string. In that string, pairs are joined by ":" and each name and
''' value by ";", with both parts passed through mCommonCodes.EncodeValue on write and DecodeValue
''' on read. FromString replaces the dictionary, and ToStringText produces text in the form
''' FromString parses. GetValue gives a typed default for a missing name, so callers need not check
''' whether a setting exists first.
''' </summary>
Public Class cField
    Public sName As String
    Public sURL As String
    Public GUID As String
End Class

Public Class cGeneralSetting
    Public strPropName As String
    Public strPropValue As Object
End Class

Public Class cGeneralSettings
    Public dicList As New Dictionary(Of String, cGeneralSetting)
    ''' <summary>
    ''' Updates an existing setting in place or adds a new one. Names are matched by the
    ''' dictionary's default comparer, which is case-sensitive.
    ''' </summary>
    Public Sub SetValue(ByVal PropName As String, ByVal strValue As String)
        Dim objSetting As cGeneralSetting
        On Error GoTo ErrorHandler
        If (dicList.ContainsKey(PropName)) Then
            ' From here, errors in the update are ignored, and Err.Clear below discards any that
            ' occurred.
            On Error Resume Next
            objSetting = dicList.Item(PropName)
            objSetting.strPropValue = strValue
        Else
            objSetting = New cGeneralSetting()
            objSetting.strPropName = PropName
            objSetting.strPropValue = strValue
            dicList.Add(PropName, objSetting)
        End If
        Err.Clear()
        objSetting = Nothing
        Exit Sub
ErrorHandler:
        modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cGeneralSettings.SetValue")
    End Sub
    ''' <summary>
    ''' Converts the stored value according to intDataType. For a missing name it returns an
    ''' unassigned Date (its minimum value), "", False or 0. Any type not handled returns Nothing.
    ''' </summary>
    Public Function GetValue(ByVal PropName As String, Optional ByVal intDataType As Microsoft.VisualBasic.VariantType = VariantType.String) As Object
        ' Default Value for collection
        Dim DefaultDate As Date
        Dim objSetting As cGeneralSetting
        Dim tmpValue As Object
        On Error GoTo ErrorHandler
        If (dicList.ContainsKey(PropName)) Then
            ' Resume Next stays active for the rest of the function, so a failing CDate or an
            ' overflowing CInt or CLng leaves the result as Nothing instead of reaching the
            ' handler.
            On Error Resume Next
            objSetting = dicList.Item(PropName)
            Err.Clear()
            If Not (objSetting Is Nothing) Then
                Select Case intDataType
                    Case VariantType.String
                        GetValue = CStr(objSetting.strPropValue)
                    Case VariantType.Boolean
                        tmpValue = objSetting.strPropValue
                        On Error Resume Next 'Conversion errors are not important
                        ' False is assigned first so that a value CBool cannot convert, such as
                        ' "abc", still yields False.
                        GetValue = False
                        GetValue = CBool(tmpValue)
                        Err.Clear()
                    Case VariantType.Integer
                        tmpValue = objSetting.strPropValue
                        If IsNumeric(tmpValue) Then
                            ' A numeric text is rounded to a whole number, for example "12" gives
                            ' 12 and "2.5" gives 2, and a non-numeric text gives 0.
                            GetValue = CInt(tmpValue)
                        Else
                            GetValue = 0
                        End If
                    Case VariantType.Long
                        tmpValue = objSetting.strPropValue
                        If IsNumeric(tmpValue) Then
                            GetValue = CLng(tmpValue)
                        Else
                            GetValue = 0
                        End If
                    Case VariantType.Date
                        tmpValue = objSetting.strPropValue
                        GetValue = CDate(tmpValue)
                End Select
            End If
        Else
            Select Case intDataType
                Case VariantType.Date
                    GetValue = DefaultDate
                Case VariantType.String
                    GetValue = ""
                Case VariantType.Boolean
                    GetValue = False
                Case VariantType.Integer, VariantType.Long
                    GetValue = 0
            End Select
        End If
        objSetting = Nothing
        Exit Function
ErrorHandler:
        ' Errors with this one number are cleared and execution resumes at the next statement,
        ' while all others are passed to the global handler.
        If (Err.Number = -2147467259) Then
            Err.Clear()
            Resume Next
        Else
            modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cGeneralSettings.GetValue")
        End If
    End Function

    ''' <summary>
    ''' An empty string leaves the current settings untouched, and any other string discards them
    ''' all. A pair without ";" fails on arr(1) and ends parsing, keeping the pairs already read,
    ''' and a repeated name keeps its first value.
    ''' </summary>
    Public Sub FromString(ByVal StringToParse As String)
        Dim NewSetting As cGeneralSetting
        Dim aryPairs As Object
        Dim objSettingPair As Object
        On Error GoTo ErrorHandler
        If (StringToParse = "") Then Exit Sub
        aryPairs = Split(StringToParse, ":")
        dicList = New Dictionary(Of String, cGeneralSetting)
        For Each objSettingPair In aryPairs
            Dim arr As Object
            arr = Split(objSettingPair, ";")
            NewSetting = New cGeneralSetting()
            With NewSetting
                .strPropName = mCommonCodes.DecodeValue(arr(0))
                .strPropValue = mCommonCodes.DecodeValue(arr(1))
            End With
            If (dicList.ContainsKey(NewSetting.strPropName) = False) Then dicList.Add(NewSetting.strPropName, NewSetting)
        Next
        NewSetting = Nothing
        Exit Sub
ErrorHandler:
        modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cGeneralSettings.FromString")

    End Sub

    ''' <summary>
    ''' Pairs are written in dictionary enumeration order, and an empty dictionary gives "".
    ''' </summary>
    Public Function ToStringText() As String
        Dim objSetting As cGeneralSetting
        Dim strValue As String
        Dim strCombined As String = ""
        On Error GoTo ErrorHandler
        If (dicList.Count > 0) Then
            For Each objSetting In dicList.Values
                With objSetting
                    strValue = mCommonCodes.EncodeValue(.strPropName) & ";"
                    strValue = strValue & mCommonCodes.EncodeValue(.strPropValue)
                End With
                If (strCombined <> "") Then
                    strCombined = strCombined & ":" & strValue
                Else
                    strCombined = strValue
                End If
            Next
        End If
        ToStringText = strCombined
        objSetting = Nothing
        Exit Function
ErrorHandler:
        modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "OutlookSettings.ToString")
    End Function
End Class
