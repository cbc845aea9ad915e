''' <summary>
''' A window handle given as a number, as an owner for ShowDialog.
''' </summary>
Public Class WindowWrapper
    Implements IWin32Window

    Private ReadOnly m_Handle As IntPtr

    Public Sub New(ByVal handle As Integer)
        m_Handle = New IntPtr(handle)
    End Sub

    Public ReadOnly Property Handle As IntPtr Implements IWin32Window.Handle
        Get
            Return m_Handle
        End Get
    End Property

End Class
