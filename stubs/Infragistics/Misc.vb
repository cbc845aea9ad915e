' Stand-in for the Infragistics WinForms expandable group box (Infragistics.Win.Misc), written
' over plain WinForms with only the members TorteFen uses: a header that expands and collapses
' the group on a click, and the panel that holds the group's controls.
Imports System.ComponentModel

Namespace Infragistics.Win.Misc

    Public Enum GroupBoxBorderStyle
        [Default]
    End Enum

    Public Enum GroupBoxExpansionIndicator
        [Default]
    End Enum

    ''' <summary>The panel inside an expandable group box; shown only while the group is expanded.</summary>
    Public Class UltraExpandableGroupBoxPanel
        Inherits Panel
    End Class

    ''' <summary>
    ''' A header line with the text and an expansion triangle; a click on the header toggles
    ''' Expanded. Expanded, the box takes the height of ExpandedSize and shows its panel below the
    ''' header; collapsed, only the header.
    ''' </summary>
    Public Class UltraExpandableGroupBox
        Inherits Control
        Implements ISupportInitialize

        Private m_Expanded As Boolean = True
        Private m_ExpandedSize As Size
        Private m_Init As Boolean

        Public Property BorderStyle As GroupBoxBorderStyle
        Public Property ExpansionIndicator As GroupBoxExpansionIndicator
        Public Property HeaderBorderStyle As UIElementBorderStyle

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
        End Sub

        Public ReadOnly Property Panel As UltraExpandableGroupBoxPanel
            Get
                For Each c As Control In Controls
                    If TypeOf c Is UltraExpandableGroupBoxPanel Then Return CType(c, UltraExpandableGroupBoxPanel)
                Next
                Return Nothing
            End Get
        End Property

        Public Property Expanded As Boolean
            Get
                Return m_Expanded
            End Get
            Set(value As Boolean)
                m_Expanded = value
                ApplyState()
            End Set
        End Property

        Public Property ExpandedSize As Size
            Get
                Return m_ExpandedSize
            End Get
            Set(value As Size)
                m_ExpandedSize = value
                ApplyState()
            End Set
        End Property

        Private ReadOnly Property HeaderHeight As Integer
            Get
                Return Font.Height + 8
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                Return New Rectangle(3, HeaderHeight, Math.Max(0, Width - 6), Math.Max(0, Height - HeaderHeight - 3))
            End Get
        End Property

        Private Sub ApplyState()
            If m_Init Then Exit Sub
            Height = If(m_Expanded, Math.Max(m_ExpandedSize.Height, HeaderHeight), HeaderHeight)
            Dim p As Panel = Panel
            If p IsNot Nothing Then
                p.Bounds = DisplayRectangle
                p.Visible = m_Expanded
            End If
            Invalidate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            m_Init = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            m_Init = False
            ApplyState()
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            Dim p As Panel = Panel
            If p IsNot Nothing AndAlso Not m_Init Then p.Bounds = DisplayRectangle
            MyBase.OnLayout(e)
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            ApplyState()
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Button = MouseButtons.Left AndAlso e.Y < HeaderHeight Then Expanded = Not Expanded
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            Dim h As Integer = HeaderHeight
            Dim rHeader As New Rectangle(0, 0, Width, h)
            g.FillRectangle(SystemBrushes.Control, rHeader)
            ControlPaint.DrawBorder3D(g, rHeader, Border3DStyle.RaisedInner)
            If m_Expanded Then ControlPaint.DrawBorder3D(g, New Rectangle(0, h - 1, Width, Height - h + 1), Border3DStyle.Etched)
            ' Triangle pointing down when expanded, right when collapsed.
            Dim cx As Integer = 6, cy As Integer = h \ 2
            Dim pts() As Point = If(m_Expanded,
                New Point() {New Point(cx, cy - 2), New Point(cx + 8, cy - 2), New Point(cx + 4, cy + 3)},
                New Point() {New Point(cx + 2, cy - 4), New Point(cx + 7, cy), New Point(cx + 2, cy + 4)})
            g.FillPolygon(SystemBrushes.ControlText, pts)
            TextRenderer.DrawText(g, Text, Font, New Rectangle(20, 0, Width - 22, h), ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        End Sub

    End Class

End Namespace
