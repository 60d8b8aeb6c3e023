''' <summary>
''' The "please wait" window shown, modeless, while SharePoint is being read or written.
''' </summary>
Public Class frmProgressDialog

    ' The work that follows Show keeps the message loop busy, so the window is drawn at once.
    Protected Overrides Sub SetVisibleCore(ByVal value As Boolean)
        MyBase.SetVisibleCore(value)
        If value Then Application.DoEvents()
    End Sub

End Class
