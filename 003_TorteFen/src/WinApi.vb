''' <summary>
''' Window helpers of the program.
''' </summary>
Public Class WinApi

    ''' <summary>
    ''' Brings the window with this handle, or the form that holds it, to the front. A handle that
    ''' belongs to no window of this process (or zero) is left alone.
    ''' </summary>
    Public Shared Sub ActivateWindow(ByVal hWnd As IntPtr)
        If hWnd = IntPtr.Zero Then Exit Sub
        Dim oCtrl As Control = Control.FromHandle(hWnd)
        If oCtrl Is Nothing Then Exit Sub
        Dim oForm As Form = If(TryCast(oCtrl, Form), oCtrl.FindForm())
        If oForm Is Nothing Then Exit Sub
        If oForm.WindowState = FormWindowState.Minimized Then oForm.WindowState = FormWindowState.Normal
        oForm.Activate()
    End Sub

End Class
