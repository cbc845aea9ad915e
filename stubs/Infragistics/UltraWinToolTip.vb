' Stand-in for the Infragistics WinForms tooltip manager (Infragistics.Win.UltraWinToolTip),
' over a plain WinForms ToolTip: the title, an info or warning icon, and the formatted text
' shown as plain text (its markup and pictures left out).
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Namespace Infragistics.Win.UltraWinToolTip

    Public Enum ToolTipDisplayStyle
        [Default]
        Standard
    End Enum

    Public Enum ToolTipTextStyle
        [Default]
        Formatted
    End Enum

    Public Class UltraToolTipInfo
        Public Property ToolTipTitle As String = ""
        Public Property ToolTipTextFormatted As String = ""
        Public Property ToolTipTextStyle As ToolTipTextStyle
        Public Property ToolTipImage As ToolTipImage
        Public ReadOnly Property ToolTipTitleAppearance As New Appearance
    End Class

    ''' <summary>Shows the tooltip of a control below it as soon as it is set; HideToolTip hides it.</summary>
    Public Class UltraToolTipManager
        Inherits Component

        Private ReadOnly m_Tip As New ToolTip
        Private m_Shown As Control

        Public Property ContainingControl As ContainerControl
        Public Property DisplayStyle As ToolTipDisplayStyle
        Public ReadOnly Property Appearance As New Appearance

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Sub SetUltraToolTip(control As Control, info As UltraToolTipInfo)
            If info Is Nothing Then
                m_Tip.SetToolTip(control, Nothing)
                Exit Sub
            End If
            m_Tip.ToolTipTitle = info.ToolTipTitle
            m_Tip.ToolTipIcon = If(info.ToolTipImage = ToolTipImage.Warning, ToolTipIcon.Warning, ToolTipIcon.Info)
            If Not Appearance.BackColor.IsEmpty Then m_Tip.BackColor = Appearance.BackColor
            m_Tip.Show(PlainText(info.ToolTipTextFormatted), control, 0, control.Height)
            m_Shown = control
        End Sub

        Public Sub HideToolTip()
            If m_Shown IsNot Nothing Then m_Tip.Hide(m_Shown)
            m_Shown = Nothing
        End Sub

        ''' <summary>Paragraph ends become line breaks; tags are dropped, entities decoded.</summary>
        Private Shared Function PlainText(formatted As String) As String
            Dim s As String = Regex.Replace(If(formatted, ""), "</p>", vbLf, RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "<[^>]*>", "")
            s = s.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&amp;", "&")
            Return Regex.Replace(s.Trim(), "[ ]*\n[ \n]*", vbLf)
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then m_Tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
