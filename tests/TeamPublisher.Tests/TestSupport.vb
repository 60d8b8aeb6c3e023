Imports System.Linq

''' <summary>
''' Closes every modal dialog the code under test opens (the error report, message boxes) and keeps
''' its title and texts, so no test waits on a dialog. Create it in the test before the call: its
''' timer ticks in the dialog's own message loop on the test's thread.
''' </summary>
Public Class cDialogCloser
    Implements IDisposable

    Private WithEvents objTimer As New Timer With {.Interval = 100}
    ''' <summary>
    ''' One entry for each dialog closed: its title, then the texts of its controls.
    ''' </summary>
    Public Closed As New List(Of String)
    ''' <summary>
    ''' Asked first for each modal dialog; True when it answered the dialog itself, which is then not closed.
    ''' </summary>
    Public Answer As Func(Of Form, Boolean) = Function(objForm) False

    Public Sub New()
        objTimer.Start()
    End Sub

    Private Sub objTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles objTimer.Tick
        For Each objForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If objForm.Modal AndAlso Not Answer(objForm) Then
                Closed.Add(objForm.Text & ": " & fncTexts(objForm))
                objForm.Close()
            End If
        Next
    End Sub

    Private Function fncTexts(ByVal objParent As Control) As String
        fncTexts = ""
        For Each objControl As Control In objParent.Controls
            fncTexts &= objControl.Text & " " & fncTexts(objControl)
        Next
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        objTimer.Dispose()
    End Sub
End Class

Public Module mTestSupport
    ''' <summary>
    ''' Starts the SharePoint stand-in on a free port of 127.0.0.1, with no data file and no login,
    ''' clears the Helper's credentials, and returns the stand-in's URL.
    ''' </summary>
    Public Function fncStartServer(ByVal objServer As SharePointStandIn.cSharePointServer) As String
        Dim objProbe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        objProbe.Start()
        Dim intPort As Integer = CType(objProbe.LocalEndpoint, Net.IPEndPoint).Port
        objProbe.Stop()
        objServer.DataFile = ""
        objServer.UserName = ""
        objServer.Start(intPort)
        TeamPublisherHelper.mSharePoint.UserName = ""
        TeamPublisherHelper.mSharePoint.Password = ""
        Return "http://127.0.0.1:" & intPort
    End Function
End Module
