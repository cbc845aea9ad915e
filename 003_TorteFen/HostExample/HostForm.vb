' Example only: a tiny window program that plays the CAD host for TorteFen. It hands its window
' to the PepsApiCSharp stand-in and calls TorteFen.Iface.Open("") from its button (the dialog is
' modal over this window); started with a number N it opens TorteFen at once and calls
' Iface.Close("") after N seconds.
Public Class HostForm
    Inherits Form

    Private WithEvents m_Open As New Button With {.Text = "Open TorteFen", .AutoSize = True, .Location = New Point(12, 12)}
    Private WithEvents m_CloseTimer As New Timer
    Private ReadOnly m_CloseAfter As Integer

    Public Sub New(closeAfterSeconds As Integer)
        Text = "CAD host (example)"
        ClientSize = New Size(320, 80)
        Controls.Add(m_Open)
        m_CloseAfter = closeAfterSeconds
        If m_CloseAfter > 0 Then AddHandler Shown, Sub() m_Open.PerformClick()
    End Sub

    Private Sub m_Open_Click(sender As Object, e As EventArgs) Handles m_Open.Click
        PepsApiCSharp.General.HostWindow = Handle
        If m_CloseAfter > 0 Then
            m_CloseTimer.Interval = m_CloseAfter * 1000
            m_CloseTimer.Start()
        End If
        Text = "Iface.Open returned " & TorteFen.Iface.Open("")
    End Sub

    Private Sub m_CloseTimer_Tick(sender As Object, e As EventArgs) Handles m_CloseTimer.Tick
        m_CloseTimer.Stop()
        TorteFen.Iface.Close("")
    End Sub

    Public Shared Sub Main(args() As String)
        Application.Run(New HostForm(If(args.Length > 0, CInt(Val(args(0))), 0)))
    End Sub

End Class
