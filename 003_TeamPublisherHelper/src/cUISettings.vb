''' <summary>
''' Keeps the width and height of two dialogs and moves them to and from the registry through
''' ReadSettingFromRegistry and WriteSettingToRegistry, under the sections "SPListDialogUI" and
''' "SPSiteDialogUI" with the keys "Width" and "Height". A read falls back to 530 by 500 when
''' nothing is stored. Because every method runs under On Error Resume Next, a failed read or
''' conversion leaves that field at its previous value (0 on a new instance), and a failed write is
''' silently skipped.
''' </summary>
Public Class cUISettings

    Public SPListDialog_Width As Integer
    Public SPListDialog_Height As Integer


    Public SPSiteDialog_Width As Integer
    Public SPSiteDialog_Height As Integer

    Public Sub ReadSPListDialogUIValues()
        On Error Resume Next
        SPListDialog_Width = ReadSettingFromRegistry("SPListDialogUI", "Width", "530")
        SPListDialog_Height = ReadSettingFromRegistry("SPListDialogUI", "Height", "500")
        Err.Clear()

    End Sub


    Public Sub SaveSPListDialogUIValues()
        On Error Resume Next
        WriteSettingToRegistry("SPListDialogUI", "Width", SPListDialog_Width)
        WriteSettingToRegistry("SPListDialogUI", "Height", SPListDialog_Height)
        Err.Clear()

    End Sub

    Public Sub ReadSPSiteDialogUIValues()
        On Error Resume Next
        SPSiteDialog_Width = ReadSettingFromRegistry("SPSiteDialogUI", "Width", "530")
        SPSiteDialog_Height = ReadSettingFromRegistry("SPSiteDialogUI", "Height", "500")
        Err.Clear()

    End Sub


    Public Sub SaveSPSiteDialogUIValues()
        On Error Resume Next
        WriteSettingToRegistry("SPSiteDialogUI", "Width", SPSiteDialog_Width)
        WriteSettingToRegistry("SPSiteDialogUI", "Height", SPSiteDialog_Height)
        Err.Clear()

    End Sub

End Class
