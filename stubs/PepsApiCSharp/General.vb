' Stand-in for the CAD host's API PepsApiCSharp (the CAD system itself is not rebuilt). It draws
' nothing: every command it is sent is appended, one per line and in order, to the file named by
' the environment variable PEPS_RECORD (nothing is written when it is unset). Free ids count up
' per kind, figure names are unique against the figures started so far, the country
' ("$_country") comes from PEPS_COUNTRY (default "049"), and the host window is the one the host
' hands in through HostWindow. No member throws.
Imports System.IO

Namespace PepsApiCSharp

    Public Class General

        ''' <summary>The host's main window, handed in by the host program (zero when there is none).</summary>
        Public Shared HostWindow As IntPtr = IntPtr.Zero

        Private Shared ReadOnly s_Lock As New Object
        Private Shared ReadOnly s_FreeIds As New Dictionary(Of Integer, Integer)
        Private Shared ReadOnly s_Figures As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        Public Shared Sub PepsCommand(command As String)
            SyncLock s_Lock
                Try
                    Dim parts() As String = If(command, "").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    If parts.Length >= 3 AndAlso parts(0).ToLower() = "figure" AndAlso parts(1).ToLower() = "start" Then s_Figures.Add(parts(2))
                    Dim sFile As String = Environment.GetEnvironmentVariable("PEPS_RECORD")
                    If Not String.IsNullOrEmpty(sFile) Then File.AppendAllText(sFile, command & Environment.NewLine)
                Catch
                End Try
            End SyncLock
        End Sub

        ''' <summary>The host window for every kind of window asked for.</summary>
        Public Shared Function PepsGetWnd(kind As Integer) As Integer
            Try
                Return CInt(HostWindow.ToInt64())
            Catch
                Return 0
            End Try
        End Function

        ''' <summary>The next free id of this kind: 1, 2, 3, ...</summary>
        Public Shared Function PepsGetFreeID(kind As Integer) As Integer
            SyncLock s_Lock
                Dim id As Integer = 0
                s_FreeIds.TryGetValue(kind, id)
                s_FreeIds(kind) = id + 1
                Return id + 1
            End SyncLock
        End Function

        ''' <summary>Recorded as the line "macro NAME ARGS".</summary>
        Public Shared Sub PepsMacroExec(name As String, args As String)
            PepsCommand(("macro " & name & " " & args).TrimEnd())
        End Sub

        ''' <summary>NAME_nnn with the first number from start on that no figure started so far has.</summary>
        Public Shared Function PepsGetUniqueFigureName(name As String, start As Integer) As String
            SyncLock s_Lock
                Dim n As Integer = Math.Max(start, 1)
                While s_Figures.Contains(name & "_" & n.ToString("000"))
                    n += 1
                End While
                Return name & "_" & n.ToString("000")
            End SyncLock
        End Function

    End Class

    Public Class Macro

        ''' <summary>"$_country" from PEPS_COUNTRY ("049" when unset); any other name gives "".</summary>
        Public Shared Function GetGlobalString(name As String) As String
            If name = "$_country" Then
                Dim s As String = Environment.GetEnvironmentVariable("PEPS_COUNTRY")
                Return If(String.IsNullOrEmpty(s), "049", s)
            End If
            Return ""
        End Function

    End Class

End Namespace
