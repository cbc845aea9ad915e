' Defines the designer-generated half of a gear-parameter user control: the fields for its child
' controls, its disposal logic, a GearDraw event, a public clsGear field and four string-keyed
' control dictionaries. The control fields come in repeated sets, each with an
' UltraExpandableGroupBox, its panel, a TableLayoutPanel, Label/TextBox pairs (some sets also have
' two RadioButtons) and a ToolStrip. A separate ToolStrip, ts_bc, and one shared tooltip manager
' complete the set. The dictionaries hold ToolStrips, RadioButtons, Labels and TextBoxes, so other
' code can reach a control by a string key rather than by its field.
Option Strict On
Option Explicit On
Imports System.Exception

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class uctrlGear
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base class still releases the window handle and child
        ' controls even if disposing the component container throws.
        Try
            ' When disposing is False the call comes from the finalizer, so managed objects are
            ' left alone. components stays Nothing unless a non-visual component was registered in
            ' it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs on both the explicit and the finalizer path, and must come last so the
            ' container's components are disposed before the control itself is torn down.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers bind to these fields through Handles clauses. Reassigning a
    ''' field moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents ts_bc As System.Windows.Forms.ToolStrip
    Friend WithEvents gb_tt As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents UltraExpandableGroupBoxPanel7 As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents tp_tt As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lb_tzw As System.Windows.Forms.Label
    Friend WithEvents tb_tzw As System.Windows.Forms.TextBox
    Friend WithEvents lb_tw As System.Windows.Forms.Label
    Friend WithEvents tb_tw As System.Windows.Forms.TextBox
    Friend WithEvents ts_tt As System.Windows.Forms.ToolStrip
    Friend WithEvents gb_tr As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents UltraExpandableGroupBoxPanel8 As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents tp_tr As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lb_trd As System.Windows.Forms.Label
    Friend WithEvents tb_trd As System.Windows.Forms.TextBox
    Friend WithEvents lb_trdm As System.Windows.Forms.Label
    Friend WithEvents tb_trdm As System.Windows.Forms.TextBox
    Friend WithEvents lb_trma As System.Windows.Forms.Label
    Friend WithEvents tb_trma As System.Windows.Forms.TextBox
    Friend WithEvents lb_trdd As System.Windows.Forms.Label
    Friend WithEvents tb_trdd As System.Windows.Forms.TextBox
    Friend WithEvents ts_tr As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' Unlike the two sets before it, this set and the next also declare a pair of RadioButtons.
    ''' They are exclusive only if they share the same parent container.
    ''' </summary>
    Friend WithEvents gb_o As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents UltraExpandableGroupBoxPanel9 As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents tp_o As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents rb_evgeol As System.Windows.Forms.RadioButton
    Friend WithEvents rb_evgeos As System.Windows.Forms.RadioButton
    Friend WithEvents lb_not As System.Windows.Forms.Label
    Friend WithEvents tb_not As System.Windows.Forms.TextBox
    Friend WithEvents lb_evtol As System.Windows.Forms.Label
    Friend WithEvents tb_evtol As System.Windows.Forms.TextBox
    Friend WithEvents lb_figurename As System.Windows.Forms.Label
    Friend WithEvents tb_figurename As System.Windows.Forms.TextBox
    Friend WithEvents lb_xcentre As System.Windows.Forms.Label
    Friend WithEvents tb_xcentre As System.Windows.Forms.TextBox
    Friend WithEvents lb_ycentre As System.Windows.Forms.Label
    Friend WithEvents tb_ycentre As System.Windows.Forms.TextBox
    Friend WithEvents lb_angle As System.Windows.Forms.Label
    Friend WithEvents tb_angle As System.Windows.Forms.TextBox
    Friend WithEvents ts_o As System.Windows.Forms.ToolStrip
    Friend WithEvents gb_b As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents UltraExpandableGroupBoxPanel10 As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents tp_b As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents rb_gstdd As System.Windows.Forms.RadioButton
    Friend WithEvents rb_gstda As System.Windows.Forms.RadioButton
    Friend WithEvents lb_nrtol As System.Windows.Forms.Label
    Friend WithEvents tb_nrtol As System.Windows.Forms.TextBox
    Friend WithEvents lb_y As System.Windows.Forms.Label
    Friend WithEvents tb_y As System.Windows.Forms.TextBox
    Friend WithEvents lb_c As System.Windows.Forms.Label
    Friend WithEvents tb_c As System.Windows.Forms.TextBox
    Friend WithEvents lb_k As System.Windows.Forms.Label
    Friend WithEvents tb_k As System.Windows.Forms.TextBox
    Friend WithEvents ts_b As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' A single tooltip manager serves the whole control, so tooltips for every set of controls are
    ''' registered on this one instance.
    ''' </summary>
    Friend WithEvents m_UltraToolTipManager As Infragistics.Win.UltraWinToolTip.UltraToolTipManager

    ''' <summary>
    ''' 基本图绘制事件, p_GearMode - gmTeeth 齿部参数
    ''' </summary>
    ''' <remarks></remarks>
    Public Event GearDraw As GearDrawEventHandler
    ''' <summary>
    ''' 齿部参数
    ''' </summary>
    ''' <remarks></remarks>
    Public p_Gear As clsGear
    ' 工具条
    ''' <summary>
    ''' Like the group box dictionary above, these fields hold Nothing until assigned, so a lookup
    ''' before then throws NullReferenceException. Keys use the default ordinal, case-sensitive
    ''' comparer, and reading an absent key through Item throws KeyNotFoundException.
    ''' </summary>
    Private m_ToolStrip As Dictionary(Of String, System.Windows.Forms.ToolStrip)
    ''' <summary>
    ''' The value types match the control field types above. Entries only point at controls and do
    ''' not own them, so removing a key neither disposes the control nor detaches its events.
    ''' </summary>
    Private m_RadioButton As Dictionary(Of String, System.Windows.Forms.RadioButton)
    Private m_Label As Dictionary(Of String, System.Windows.Forms.Label)
    Private m_TextBox As Dictionary(Of String, System.Windows.Forms.TextBox)
End Class
