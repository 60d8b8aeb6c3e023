' A settings dialog that shows nine integer flags on the shared mVariables.objTeamSettings object
' as check boxes and writes them back. Load fills the boxes, OK writes them back and pushes them
' to SharePoint, and Cancel closes without writing. Two boxes are enabled only while their parent
' box is checked. Errors are passed to subGlobalErrorHandler with the routine's name.
Imports TeamPublisherHelper
Public Class frmSettings
    Private Sub GetSettings()
        On Error GoTo LocalError
        With mVariables.objTeamSettings

            ' Any nonzero flag shows as checked and 0 as unchecked.
            chkUploadAttachments.Checked = .intRetainAttachmentsInSharePoint
            chkUpdateExistingSharePointItem.Checked = .intAllowUpdateToExistingSharePointItem
            chkRemoveAttachmentsFromOutlookItem.Checked = .intRemoveAttachmentsFromOutlook
            chkUploadEmails.Checked = .intUploadOutlookItemAsMSG
            chkRetainEmbeddedImages.Checked = .intRetainImagesInSharePoint
            chkEmbedCaseURL.Checked = .intEmbedSharePointURLToOutlook
            chkDeleteSharePointCase.Checked = .intDeleteSharePointItemWhenOutlookItemIsDeleted
            chkDeleteOutlookItem.Checked = .intDeleteOutlookItem
            chkAutoSyncSettingsAtStartup.Checked = .intAutoSyncSettingsAtOutlookStartup
        End With

        ' Setting Checked raises CheckedChanged only when the value changes, so these calls set
        ' the dependent boxes' Enabled state even when a box stays unchecked.
        chkUploadAttachments_Action()
        chkDeleteSharePointCase_Action()

        Exit Sub

LocalError:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Settings.GetSettings")
    End Sub


    Private Sub SaveSettings()
        On Error GoTo LocalError
        With mVariables.objTeamSettings

            ' CInt turns True into -1 and False into 0, so these nine flags are stored as -1 or 0
            ' whatever value was loaded.
            .intRetainAttachmentsInSharePoint = CInt(chkUploadAttachments.Checked)
            .intAllowUpdateToExistingSharePointItem = CInt(chkUpdateExistingSharePointItem.Checked)
            .intRemoveAttachmentsFromOutlook = CInt(chkRemoveAttachmentsFromOutlookItem.Checked)
            .intUploadOutlookItemAsMSG = CInt(chkUploadEmails.Checked)
            .intRetainImagesInSharePoint = CInt(chkRetainEmbeddedImages.Checked)
            .intEmbedSharePointURLToOutlook = CInt(chkEmbedCaseURL.Checked)
            .intDeleteSharePointItemWhenOutlookItemIsDeleted = CInt(chkDeleteSharePointCase.Checked)
            .intDeleteOutlookItem = CInt(chkDeleteOutlookItem.Checked)
            .intAutoSyncSettingsAtOutlookStartup = CInt(chkAutoSyncSettingsAtStartup.Checked)

            ' Called only after all nine fields are set; the form hides only if this call returns
            ' without error.
            .SaveOtherSettingsToSharePointItem()
            Me.Hide()
        End With


        Exit Sub

LocalError:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Settings.SaveSettings")
    End Sub

    Private Sub frmSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call GetSettings()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' SaveSettings reports its own errors and returns, so the form closes whether or not the
        ' save worked.
        Call SaveSettings()
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Nothing is copied back, so the shared settings object keeps the values it had when the
        ' form loaded.
        Me.Close()
    End Sub

    Private Sub chkUploadAttachments_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUploadAttachments.CheckedChanged
        chkUploadAttachments_Action()

    End Sub

    Private Sub chkUploadAttachments_Action()
        ' Disabling leaves the dependent box's Checked value as it was, so it is still saved.
        If chkUploadAttachments.Checked = True Then

            chkRemoveAttachmentsFromOutlookItem.Enabled = True

        Else
            chkRemoveAttachmentsFromOutlookItem.Enabled = False

        End If
    End Sub

    Private Sub chkDeleteSharePointCase_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDeleteSharePointCase.CheckedChanged
        chkDeleteSharePointCase_Action()
    End Sub

    Private Sub chkDeleteSharePointCase_Action()
        If chkDeleteSharePointCase.Checked = True Then
            chkDeleteOutlookItem.Enabled = True
        Else
            chkDeleteOutlookItem.Enabled = False
        End If
    End Sub
End Class
