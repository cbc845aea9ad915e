' Keeps the gear form's controls in step with the gear parameter object p_Gear. GetControls walks
' the control tree to fill name-keyed collections of labels, text boxes, radio buttons, tool
' strips and expandable group boxes. The other methods find controls through those collections by
' name, pairing "tb_x" with "lb_x" and parameter key x. UCtrlGearParaSet pushes values and status
' markers into the controls, and LayoutRefresh relabels and resizes them for a text mode. Draw
' commits the focused edit, computes geometry and raises GearDraw with the result, or with Nothing
' on failure.
Imports System.IO
Imports TorteFen.clsGlobal
Imports TorteFen.clsGlobal.GearCls
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolTip
Imports Infragistics.Win.Misc

Partial Friend Class uctrlGear
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Handlers receive the computed gear (Nothing when calculation fails), p_Gear.ParaStatus, and
    ''' the name and description of the parameter in error.
    ''' </summary>
    Public Delegate Sub GearDrawEventHandler(o_Gear As gears_obj, ParaStatus As Boolean, ErrVal As String, ErrDes As String)

#Region "All includes Ctrl variables"
#End Region

    ''' <summary>UserControl specific changes refreshed to control: radiobutton and label</summary>
    Public Sub UCtrlGearParaSet(s_Para As String)
        Try
            ' Raised before any control is written and cleared at the end of the Try.
            m_Action = True

            ' Each flag selects the first radio button of its pair when 0, so any nonzero value
            ' selects the second.
            If s_Para = "all" Then
                '-----------refresh gt value to the control if every parameter need to be refreshed-----------
                If p_Gear.ValGetInt("gt") = 0 Then '0 is gte, 1 is gti
                    m_RadioButton("rb_gte").Checked = True
                Else
                    m_RadioButton("rb_gti").Checked = True
                End If

                '-----------refresh evgeo value to the control if every parameter need to be refreshed-----------
                If p_Gear.ValGetInt("evgeo") = 0 Then '0 is evgeol, 1 is evgeos
                    m_RadioButton("rb_evgeol").Checked = True
                Else
                    m_RadioButton("rb_evgeos").Checked = True
                End If

                '-----------refresh gstd value to the control if every parameter need to be refreshed-----------
                If p_Gear.ValGetInt("gstd") = 0 Then '0 is gstdd, 1 is gstda
                    m_RadioButton("rb_gstdd").Checked = True
                Else
                    m_RadioButton("rb_gstda").Checked = True
                End If
            End If

            ' Changing gt or gstd is widened to "all" so the loop below rewrites every text box,
            ' not just the dependent ones.
            If s_Para = "gt" Then
                s_Para = "all"
            ElseIf s_Para = "gstd" Then
                s_Para = "all"
                '-----------refresh gstd units value to the control-----------
                If p_Gear.ValGetInt("gstd") = 0 Then '0 means pressure angle in degree
                    ' GetText itself chooses the "m1" resource when gstd is nonzero, so the same
                    ' call serves both branches.
                    m_Label("lb_m").Text = GetText("m", 0)
                Else
                    m_Label("lb_m").Text = GetText("m", 0)
                End If
            End If

            '-------'common tasks no matter s_Para is empty \r "all" or any other values, need to separate below for speed purpose
            Dim s_errvar As String = p_Gear.ValGetStdStr("errvar")
            ' errvar names the parameter currently in error and errdes describes it; together they
            ' drive the "!" marker and the text box Tag below.
            Dim s_errdes As String = p_Gear.ValGetStdStr("errdes")
            '----------set label text and textbox text to each control-----------

            Dim l_temptbkeys As List(Of String) = New List(Of String)(m_TextBox.Keys)
            For i As Integer = 0 To l_temptbkeys.Count - 1
                Dim t_box As TextBox = m_TextBox(l_temptbkeys(i))
                ' The text box name without "tb_" is both the parameter key and, prefixed with
                ' "lb_", its label's name, so every text box needs a matching label or the lookup
                ' throws into the Catch.
                Dim s_ctrlname = t_box.Name.Replace("tb_", "")
                t_box.Tag = Nothing
                ' Strips a previous marker before a new one is added, e.g. "! da" becomes "  da"
                ' and then "da"; the last Replace also removes any double space inside the label
                ' text.
                Dim w_para = m_Label("lb_" & s_ctrlname).Text.Replace("! ", "  ").Replace("* ", "  ").Replace("  ", "")
                Dim i_forecolor As Integer = 0
                If s_ctrlname = s_errvar Then
                    w_para = "! " & w_para
                    t_box.Tag = s_errdes
                    i_forecolor = -1
                ElseIf p_Gear.ParaExists(s_ctrlname) Then
                    w_para = "* " & w_para
                    i_forecolor = 1
                Else
                    ' Unset parameters get two spaces so their text lines up with marked labels.
                    w_para = "  " & w_para
                    i_forecolor = 0
                End If
                With m_Label("lb_" & s_ctrlname)
                    .Text = w_para
                    ' Status -1, 1 and 0 map to Tomato, WindowText and GrayText.
                    If i_forecolor = -1 Then
                        If .ForeColor <> Color.Tomato Then .ForeColor = Color.Tomato
                    ElseIf i_forecolor = 1 Then
                        If .ForeColor <> SystemColors.WindowText Then .ForeColor = SystemColors.WindowText
                    Else
                        If .ForeColor <> SystemColors.GrayText Then .ForeColor = SystemColors.GrayText
                    End If
                End With

                ' "all" rewrites every box. Otherwise, boxes whose parameter is not set in p_Gear
                ' are always refreshed, and set ones only when s_Para names their group:
                ' dadf_std/dadf_lim for da and df, tw_std for tzw, tr_std for trd. Other typed
                ' values are left untouched.
                If s_Para = "all" Then
                    t_box.Text = p_Gear.ValGetStdStr(s_ctrlname)
                ElseIf Not p_Gear.ParaExists(s_ctrlname) Then
                    t_box.Text = p_Gear.ValGetStdStr(s_ctrlname)
                ElseIf (s_Para = "dadf_std" Or s_Para = "dadf_lim") And (s_ctrlname = "da" Or s_ctrlname = "df") Then
                    t_box.Text = p_Gear.ValGetStdStr(s_ctrlname)
                ElseIf s_Para = "tw_std" And s_ctrlname = "tzw" Then
                    t_box.Text = p_Gear.ValGetStdStr(s_ctrlname)
                ElseIf s_Para = "tr_std" And s_ctrlname = "trd" Then
                    t_box.Text = p_Gear.ValGetStdStr(s_ctrlname)
                End If
            Next

            m_Action = False
        Catch ex As Exception
            ' The message box title shows class, method and assembly path so the failing routine
            ' can be located.
            Dim o_Mth As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod
            Dim o_MthType = o_Mth.DeclaringType
            MsgBox(ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, o_MthType.FullName & " / " & o_Mth.Name & " / " & o_MthType.Assembly.Location)
        End Try
    End Sub

    ''' <summary>Generate ToolTipInfo assosiate to each control</summary>
    Private Function GetCtrlToolTipInfo(strName As String, strErrDes As String) As UltraToolTipInfo
        Dim s_ImagePath As String = GetImageDir()
        Dim s_PrefixgtImage As String = String.Empty
        If p_Gear.ValGetInt("gt") = 0 Then
            s_PrefixgtImage = "e_"
        Else
            s_PrefixgtImage = "i_"
        End If
        Dim ImageName As String = Path.Combine(s_ImagePath, s_PrefixgtImage & strName.Substring(3) & ".bmp")
        ImageName = "file://" & ImageName.Replace("\", "/")
        Dim o_tooltip As New UltraToolTipInfo
        With o_tooltip
            .ToolTipTitleAppearance.FontData.SizeInPoints = Me.Font.Size
            .ToolTipTextStyle = ToolTipTextStyle.Formatted
            .ToolTipTitle = GetText(strName.Substring(3), 1)
            ' Title comes from GetText flag 1 and body from flag 2, at the control's font size,
            ' followed by the picture.
            .ToolTipTextFormatted = ("<p><font size=""" & Me.Font.Size & "pt"">" & GetText(strName.Substring(3), 2) & "</font> </p><p><img src=""" & ImageName & """/></p>")

            ' No error gives an Info icon; an error adds a Warning icon and an error section, with
            ' angle brackets escaped because the text is parsed as formatted markup.
            If strErrDes.Length = 0 Then
                .ToolTipImage = ToolTipImage.Info
            Else
                'ErrDes from values in oParaInt(chk) may include "<" or ">" symbol,
                strErrDes = strErrDes.Replace("<", "&lt;")
                strErrDes = strErrDes.Replace(">", "&gt;")
                .ToolTipImage = ToolTipImage.Warning
                .ToolTipTextFormatted &= ("<p><b>" + clsGlobal.Rm.GetString("msg_err", "Error") + "</b></p><p>" + strErrDes + "</p>")
            End If
        End With
        Return o_tooltip
    End Function

    Private Sub GetControls(ByVal objControls As Control.ControlCollection)
        ' Depth-first: each control is registered by type, then its children are searched, so text
        ' boxes inside group box panels and table layouts are found.
        For Each o_Ctrl As Control In objControls
            If TypeOf o_Ctrl Is UltraExpandableGroupBox Then
                Call m_UltraExpandableGroupBox.Add(o_Ctrl.Name, CType(o_Ctrl, UltraExpandableGroupBox))
            ElseIf TypeOf o_Ctrl Is ToolStrip Then
                Call m_ToolStrip.Add(o_Ctrl.Name, CType(o_Ctrl, ToolStrip))
            ElseIf TypeOf o_Ctrl Is RadioButton Then
                Call m_RadioButton.Add(o_Ctrl.Name, CType(o_Ctrl, RadioButton))
            ElseIf TypeOf o_Ctrl Is Label Then
                Call m_Label.Add(o_Ctrl.Name, CType(o_Ctrl, Label))
            ElseIf TypeOf o_Ctrl Is TextBox Then
                Call m_TextBox.Add(o_Ctrl.Name, CType(o_Ctrl, TextBox))
            End If
            GetControls(o_Ctrl.Controls)

        Next
    End Sub

    ''' <summary>Get RM text.</summary>
    ''' <param name="key">string key</param>
    ''' <param name="flag">Control Index</param>
    Private Function GetText(key As String, flag As Integer) As String
        GetText = String.Empty
        Dim all As String
        ' The integer flag is used as a Boolean, so any nonzero gstd selects the "tb_m1_tiptext"
        ' resource.
        If key = "m" AndAlso p_Gear.ValGetInt("gstd") Then
            all = clsGlobal.Rm.GetString("tb_" & key & "1_tiptext", "1/" & GetText)
        Else
            all = clsGlobal.Rm.GetString("tb_" & key & "_tiptext", GetText)
        End If
        ' Empty text is returned without splitting.
        If all.Length = 0 Then
            Return all
        End If
        ' The resource holds semicolon-separated parts.
        Dim s As String() = all.Split(";"c)
        ' Flag 0 (label): in a nonzero mode with two parts, "a;b" gives "b (a)", or plain "b" if b
        ' already holds "("; otherwise "a". Flag 1 (title): the second part in a nonzero mode.
        ' Other flags (body): "a" in mode 1 or with one part, else "b".
        If flag = 0 Then
            If m_GearTextMode Then
                If s.Length > 1 Then
                    If s(1).IndexOf("(") = -1 Then
                        Return String.Format("{1} ({0})", s(0), s(1))
                    Else
                        Return s(1)
                    End If
                End If
            End If
            Return s(0)
        ElseIf flag = 1 Then
            If m_GearTextMode AndAlso s.Length > 1 Then
                Return s(1)
            Else
                Return s(0)
            End If
        Else
            If m_GearTextMode = 1 OrElse s.Length = 1 Then
                Return s(0)
            Else
                Return s(1)
            End If
        End If
    End Function

    ''' <summary>Layout mode changed.</summary>
    ''' <param name="iGearTextMode">1: Metric only; 0: Integer only; 2: Hybrid</param>
    Public Sub LayoutRefresh(iGearTextMode As Integer)
        Try
            ' Stored first because GetText reads it.
            m_GearTextMode = iGearTextMode
            For Each KeyVal In m_Label
                ' Labels get plain text from their key minus "lb_", which drops any "!"/"*"
                ' markers until UCtrlGearParaSet runs again.
                KeyVal.Value.Text = GetText(KeyVal.Key.Substring(3), 0)
            Next
            '--------update expandable gbx unfold panel layout---------------
            If iGearTextMode <> 0 Then
                For Each pair In m_UltraExpandableGroupBox
                    ' Expects each group box panel's first control to be a TableLayoutPanel with
                    ' at least three column styles; anything else throws into the Catch.
                    Dim o_tlp = CType(pair.Value.Panel.Controls(0), TableLayoutPanel)
                    ' Text modes 1 and 2 widen the first column (50 of 100) for longer captions;
                    ' mode 0 narrows it to 20.
                    o_tlp.ColumnStyles(0).Width = 50
                    o_tlp.ColumnStyles(1).Width = 25
                    o_tlp.ColumnStyles(2).Width = 25
                Next
            Else
                For Each pair In m_UltraExpandableGroupBox
                    Dim o_tlp = CType(pair.Value.Panel.Controls(0), TableLayoutPanel)
                    o_tlp.ColumnStyles(0).Width = 20
                    o_tlp.ColumnStyles(1).Width = 40
                    o_tlp.ColumnStyles(2).Width = 40
                Next
            End If
            For Each pair In m_UltraExpandableGroupBox
                ' Expanded height becomes the table's preferred height plus the box's content
                ' offset, so the box fits its table after the column change while keeping its
                ' width.
                pair.Value.ExpandedSize = New Size(
                    pair.Value.Size.Width,
                    pair.Value.Panel.Controls(0).PreferredSize.Height + pair.Value.DisplayRectangle.Top)
            Next
        Catch ex As Exception
            Dim o_Mth As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod
            Dim o_MthType = o_Mth.DeclaringType
            MsgBox(ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, o_MthType.FullName & " / " & o_Mth.Name & " / " & o_MthType.Assembly.Location)
        End Try
    End Sub

    ''' <summary>If some control has input focus, update its text to gear.</summary>
    Public Sub UpdateData()
        ' Runs the focused text box's Leave handler directly, so a value typed but not yet left
        ' reaches p_Gear before it is used.
        If ActiveControl IsNot Nothing Then
            Dim ac As Control = ActiveControl
            If TypeOf (ac) Is TextBox Then
                TextBoxes_Leave(ac, New EventArgs())
            End If
        End If
    End Sub

    ''' <summary>Draw gear, update some parameters, fire event to uctrlGearDraw or its host FFormGEARDrawing.</summary>
    Public Function Draw() As Object
        UpdateData()
        Dim o_Gear As New gears_obj
        Dim success As Boolean
        ' Entities are drawn only after geometry succeeds; GearDraw is raised either way so
        ' listeners can show errvar/errdes even when nothing is drawn.
        success = p_Gear.GearGeoCal(o_Gear, 0)
        If success Then
            success = p_Gear.GearDrawEntities(o_Gear)
        End If
        If success Then
            RaiseEvent GearDraw(o_Gear, p_Gear.ParaStatus, p_Gear.ValGetStdStr("errvar"), p_Gear.ValGetStdStr("errdes"))
        Else
            RaiseEvent GearDraw(Nothing, p_Gear.ParaStatus, p_Gear.ValGetStdStr("errvar"), p_Gear.ValGetStdStr("errdes"))
        End If
        ' The Boolean result is returned boxed as Object.
        Return success
    End Function

    Public Function MyProcessDialogKey(ByVal keyData As Keys) As Boolean
        Try
            ' Exposes the protected ProcessDialogKey to outside callers; if it throws, the
            ' exception is swallowed and the function returns its default, False.
            Return Me.ProcessDialogKey(keyData)
        Catch
        End Try
    End Function

End Class
