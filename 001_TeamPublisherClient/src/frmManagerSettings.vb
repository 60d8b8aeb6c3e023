Imports TeamPublisherHelper
''' <summary>
''' The team settings data source dialog (no settings site yet, or TeamDataSource): the
''' ucSettingsData control with Save and Cancel. Save closes the dialog only when the control has
''' found the settings list and saved the site.
''' </summary>
Public Class frmManagerSettings

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        On Error GoTo LocalError
        If UcSettingsData1.SaveGlobalSettings() Then
            Me.Close()
        End If
        Exit Sub

LocalError:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmManagerSettings.cmdSave_Click")
    End Sub

    ''' <summary>
    ''' Runs after the control's own Browse handler. Mono re-enables the forms a modal dialog
    ''' disabled only when that dialog closes, and the list chooser ends with Hide.
    ''' </summary>
    Private Sub frmManagerSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AddHandler UcSettingsData1.cmdBrowse.Click, AddressOf cmdBrowse_Click
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Enabled = True
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
