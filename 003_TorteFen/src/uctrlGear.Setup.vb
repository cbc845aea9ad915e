' Builds the gear input control and fills it with starting values. The constructor first creates
' case-insensitive name-keyed dictionaries for the layout controls and then calls CreateControls.
' It then makes every control in those dictionaries reachable by Tab. On Load, the tooltip style
' is set, the gear parameters are reset, all of them are shown in the controls, and focus moves to
' the "tb_m" text box. Any exception is reported in a message box instead of being rethrown.
Option Explicit On

Imports System.Reflection
Imports Infragistics.Win
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinToolTip

Partial Friend Class uctrlGear
    Inherits System.Windows.Forms.UserControl

#Region " shi_gian_bao_xiang "
#End Region

#Region " gia_ban_tao "
#End Region

#Region " nha_cong "
#End Region

#Region " ban_kinh "
#End Region

    Private m_Action As Boolean = False
    Private m_GearTextMode As Integer = 0

    'define controls for layout item
    Private m_UltraExpandableGroupBox As New Dictionary(Of String, UltraExpandableGroupBox)
    Public p_GearDir As String = String.Empty

    Public Sub New()

        Try
            'this call is required by the windows form Designer.
            InitializeComponent()
            p_Gear = New clsGear
            ' These replace the dictionary from the field initializer with one that ignores case,
            ' so lookups such as "tb_m" also match "TB_M".
            m_UltraExpandableGroupBox = New Dictionary(Of String, UltraExpandableGroupBox)(StringComparer.OrdinalIgnoreCase)
            m_ToolStrip = New Dictionary(Of String, ToolStrip)(StringComparer.OrdinalIgnoreCase)
            m_RadioButton = New Dictionary(Of String, RadioButton)(StringComparer.OrdinalIgnoreCase)
            m_Label = New Dictionary(Of String, Label)(StringComparer.OrdinalIgnoreCase)
            m_TextBox = New Dictionary(Of String, TextBox)(StringComparer.OrdinalIgnoreCase)
            m_GearTextMode = 1
            ' The dictionaries must exist before this call, so that anything it adds to them gets
            ' the tab settings below.
            CreateControls()
            For Each uc As KeyValuePair(Of String, UltraExpandableGroupBox) In m_UltraExpandableGroupBox
                uc.Value.TabStop = True
            Next
            For Each uc As KeyValuePair(Of String, ToolStrip) In m_ToolStrip
                uc.Value.TabStop = True
            Next
            For Each uc As KeyValuePair(Of String, RadioButton) In m_RadioButton
                uc.Value.TabStop = True
            Next
            For Each uc As KeyValuePair(Of String, TextBox) In m_TextBox
                uc.Value.TabStop = True
                ' Tab and Enter go to form navigation instead of being typed into the box.
                uc.Value.AcceptsTab = False
                uc.Value.AcceptsReturn = False
            Next

        Catch ex As Exception
            ' The constructor does not rethrow, so after an error the control may be only partly
            ' built.
            Dim st = MethodBase.GetCurrentMethod
            Dim cls = st.DeclaringType
            MsgBox(ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, cls.FullName & " / " & st.Name & " / " & cls.Assembly.Location)
        End Try

    End Sub

    Private Sub uctrlGear_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            m_UltraToolTipManager.DisplayStyle = ToolTipDisplayStyle.Standard
            m_UltraToolTipManager.Appearance.BackColor = SystemColors.Control

            ' The reset must come before the "all" refresh, so the controls show the reset values.
            p_Gear.ParaReset()
            UCtrlGearParaSet("all")
            ' Item throws if no "tb_m" entry exists; the Catch below reports that.
            Me.ActiveControl = m_TextBox.Item("tb_m")

        Catch ex As Exception
            Dim st = MethodBase.GetCurrentMethod
            Dim cls = st.DeclaringType
            MsgBox(ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, cls.FullName & " / " & st.Name & " / " & cls.Assembly.Location)
        End Try

    End Sub

End Class
