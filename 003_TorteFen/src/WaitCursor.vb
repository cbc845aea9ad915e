''' <summary>
''' Shows the wait cursor until it is disposed (Using New WaitCursor), then the cursor before it.
''' </summary>
Public Class WaitCursor
    Implements IDisposable

    Private ReadOnly m_Cursor As Cursor

    Public Sub New()
        m_Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Cursor.Current = m_Cursor
    End Sub

End Class
