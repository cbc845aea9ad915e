' Sets up and handles the input controls of the gear parameter panel. CreateControls calls
' GetControls to fill the name-keyed dictionaries (m_Label, m_ToolStrip,
' m_UltraExpandableGroupBox, m_RadioButton, m_TextBox). It then sets captions from resources and
' attaches the shared handlers. Text box and radio button edits follow a fixed sequence: the value
' goes into p_Gear through ValPut, then ParaCal recomputes with that property name, then
' UCtrlGearParaSet refreshes the panel. Tool strip clicks pick an action by strip name and item
' name. Tooltips are attached on MouseEnter and removed on MouseLeave, and the m_Action flag makes
' the radio and tool strip handlers return early.
Imports Infragistics.Win.UltraWinToolTip

Partial Class uctrlGear
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Every lookup below uses a fixed key such as "ts_g" or "tb_tw". If a key is missing, the
    ''' exception goes to the Catch, and any setup after that point is skipped.
    ''' </summary>
    Private Sub CreateControls()
        Dim KeyList As List(Of String)
        Dim ctrlName As String
        Try
            ctrlName = ""

            Me.Dock = DockStyle.Top

            ' GetControls must run first, because every dictionary read below is filled from the
            ' control tree here.
            GetControls(Me.Controls)

            '****************************************************************************************
            '* Labels
            '****************************************************************************************
            For Each KeyVal In m_Label
                ' Substring(3) removes a three-character prefix from the key before GetText looks
                ' it up, so a label keyed "lb_z" is looked up as "z".
                KeyVal.Value.Text = GetText(KeyVal.Key.Substring(3), 0)
                KeyVal.Value.AutoEllipsis = True
            Next

            '****************************************************************************************
            '* ToolStrips
            '****************************************************************************************
            ctrlName = "ts_g"
            ' The item Name values set here ("draw", "load", "save", "reset") are the strings
            ' ToolStrips_ItemClicked matches on. The visible text is replaced further down from
            ' resources.
            With m_ToolStrip(ctrlName)
                .Items.Add("Draw").Name = "draw"
                .Items.Add("Load").Name = "load"
                .Items.Add("Save").Name = "save"
                .Items.Add("Reset").Name = "reset"
            End With

            ctrlName = "ts_m"
            With m_ToolStrip(ctrlName)
                ' Section strips lay their items out right to left. The global strip ts_g keeps
                ' the default direction.
                .RightToLeft = Windows.Forms.RightToLeft.Yes
                .Items.Add("Reset").Name = "reset"
            End With

            ctrlName = "ts_p"
            With m_ToolStrip(ctrlName)
                .RightToLeft = Windows.Forms.RightToLeft.Yes
                .Items.Add("Reset").Name = "reset"
            End With

            ctrlName = "ts_pt"
            With m_ToolStrip(ctrlName)
                .RightToLeft = Windows.Forms.RightToLeft.Yes
                .Items.Add("Reset").Name = "reset"
            End With

            ctrlName = "ts_pr"
            With m_ToolStrip(ctrlName)
                .RightToLeft = Windows.Forms.RightToLeft.Yes
                .Items.Add("Reset").Name = "reset"
            End With

            ctrlName = "ts_d"
            With m_ToolStrip(ctrlName)
                .RightToLeft = Windows.Forms.RightToLeft.Yes
                .Items.Add("Reset").Name = "reset"
                ' On this strip, "lim" and "std" lead to ParaCal("dadf_lim") and
                ' ParaCal("dadf_std") in the click handler.
                .Items.Add("Limit").Name = "lim"
                .Items.Add("Norm").Name = "std"
            End With

            ctrlName = "ts_bc"
            With m_ToolStrip(ctrlName)
                .RightToLeft = Windows.Forms.RightToLeft.Yes
                .Items.Add("Reset").Name = "reset"
            End With

            ctrlName = "ts_tt"
            With m_ToolStrip(ctrlName)
                .RightToLeft = Windows.Forms.RightToLeft.Yes
                .Items.Add("Reset").Name = "reset"
                .Items.Add("Standard").Name = "std"
            End With

            ctrlName = "ts_tr"
            With m_ToolStrip(ctrlName)
                .RightToLeft = Windows.Forms.RightToLeft.Yes
                .Items.Add("Reset").Name = "reset"
                .Items.Add("Standard").Name = "std"
            End With

            ctrlName = "ts_o"
            With m_ToolStrip(ctrlName)
                .RightToLeft = Windows.Forms.RightToLeft.Yes
                .Items.Add("Reset").Name = "reset"
            End With

            ctrlName = "ts_b"
            With m_ToolStrip(ctrlName)
                .RightToLeft = Windows.Forms.RightToLeft.Yes
                .Items.Add("Reset").Name = "reset"
            End With

            ' The keys are copied into a list so the loop can index them while it reads each strip
            ' through the dictionary.
            KeyList = New List(Of String)(Me.m_ToolStrip.Keys)
            For k As Integer = 0 To KeyList.Count - 1
                With m_ToolStrip(KeyList(k))
                    .LayoutStyle = ToolStripLayoutStyle.Flow
                    .RenderMode = ToolStripRenderMode.System
                    ' Mono's system renderer paints a transparent strip black; take the parent's colour.
                    .BackColor = .Parent.BackColor
                    ' Sets 24×24 as the image size for strip items; only ts_g items get an image
                    ' below.
                    .ImageScalingSize = New Size(24, 24)
                    .TabStop = True

                    ' ts_g shows icons only. Its text is cleared, the resource string becomes the
                    ' tooltip, and the image key adds the item name, for example "Icon_tsg_draw".
                    ' Every other strip shows the same resource string as both text and tooltip,
                    ' keyed like "ts_d_lim_Text" with "d" as the second argument.
                    If .Name = "ts_g" Then
                        For i As Integer = 0 To .Items.Count - 1
                            .Items(i).Text = ""
                            .Items(i).ToolTipText = Rm.GetString(.Name + "_" + .Items(i).Name + "_Text", .Name.Substring(3))
                            .Items(i).Image = Rm.GetImage("Icon_tsg_" & .Items(i).Name)
                        Next
                    Else
                        For i As Integer = 0 To .Items.Count - 1
                            .Items(i).Text = Rm.GetString(.Name + "_" + .Items(i).Name + "_Text", .Name.Substring(3))
                            .Items(i).ToolTipText = Rm.GetString(.Name + "_" + .Items(i).Name + "_Text", .Name.Substring(3))
                        Next
                    End If
                End With
                ' All strips share one ItemClicked handler. It tells strips apart by their Name,
                ' so a strip name must stay unique.
                AddHandler m_ToolStrip(KeyList(k)).ItemClicked, AddressOf ToolStrips_ItemClicked
            Next

            '****************************************************************************************
            '* GroupBox
            '****************************************************************************************
            KeyList = New List(Of String)(Me.m_UltraExpandableGroupBox.Keys)
            For k As Integer = 0 To KeyList.Count - 1
                With m_UltraExpandableGroupBox(KeyList(k))
                    .Text = Rm.GetString(.Name + "_Text", .Name.Substring(3))
                    .BorderStyle = CType(4, Infragistics.Win.Misc.GroupBoxBorderStyle)
                    .ExpansionIndicator = CType(1, Infragistics.Win.Misc.GroupBoxExpansionIndicator)
                    .HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.RaisedSoft
                    ' Only the group box at index 0 of the dictionary's key enumeration starts
                    ' expanded; all later boxes start collapsed.
                    If k = 0 Then
                        .Expanded = True
                    Else
                        .Expanded = False
                    End If
                End With
            Next

            '****************************************************************************************
            '* RadioButton
            '****************************************************************************************
            KeyList = New List(Of String)(Me.m_RadioButton.Keys)
            For k As Integer = 0 To KeyList.Count - 1
                With m_RadioButton(KeyList(k))
                    ' Radio captions come from the "_TipText" resource key, for example
                    ' "rb_gte_TipText".
                    .Text = Rm.GetString(.Name + "_TipText", .Name.Substring(3))
                End With
                AddHandler m_RadioButton(KeyList(k)).CheckedChanged, AddressOf RadioButtons_CheckedChanged
                AddHandler m_RadioButton(KeyList(k)).MouseEnter, AddressOf RadioButtons_MouseEnter
                AddHandler m_RadioButton(KeyList(k)).MouseLeave, AddressOf RadioButtons_MouseLeave
            Next

            '****************************************************************************************
            '* TextBoxes
            '****************************************************************************************
            KeyList = New List(Of String)(Me.m_TextBox.Keys)
            For k As Integer = 0 To KeyList.Count - 1
                With m_TextBox(KeyList(k))
                End With
                ' KeyPress filters typed characters and Leave commits the value to p_Gear.
                ' MouseEnter and MouseLeave show and hide the tooltip.
                AddHandler m_TextBox(KeyList(k)).TextChanged, AddressOf TextBoxes_TextChanged
                AddHandler m_TextBox(KeyList(k)).KeyPress, AddressOf TextBoxes_KeyPress
                AddHandler m_TextBox(KeyList(k)).Leave, AddressOf TextBoxes_Leave
                AddHandler m_TextBox(KeyList(k)).MouseEnter, AddressOf TextBoxes_MouseEnter
                AddHandler m_TextBox(KeyList(k)).MouseLeave, AddressOf TextBoxes_MouseLeave
            Next
            '
            m_TextBox("tb_tw").Enabled = False
            m_TextBox("tb_trdm").Enabled = False
            m_TextBox("tb_trma").Enabled = False
            m_TextBox("tb_trdd").Enabled = False
            '
        Catch ex As Exception
            ' Every handler in this class reports errors the same way. It shows the message, the
            ' stack trace, and a title made of type, method and assembly path, then swallows the
            ' exception so the UI keeps running.
            Dim method As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod()
            Dim declType As Type = method.DeclaringType
            MsgBox(ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, declType.FullName & " / " & method.Name & " / " & declType.Assembly.Location)
        End Try
    End Sub

    Private Sub TextBoxes_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Enter acts as a move to the next field. Printable characters are accepted only if the
    ''' resulting text stays a valid number.
    ''' </summary>
    Private Sub TextBoxes_KeyPress(sender As Object, e As Windows.Forms.KeyPressEventArgs)
        Try
            If e.KeyChar = ControlChars.Cr Then
                ' Tab handling moves focus onward. That raises Leave on this box, which commits
                ' the value.
                Me.ProcessDialogKey(Keys.Tab)
            ElseIf Not [Char].IsControl(e.KeyChar) Then
                Dim TB As Windows.Forms.TextBox = DirectCast(sender, System.Windows.Forms.TextBox)
                ' The figure name is free text and is exempt from numeric filtering.
                If TB.Name = "tb_figurename" Then Exit Sub
                ' Builds the text as it would read with the typed character replacing the selection
                ' at the caret, and validates that candidate instead of the current text.
                Dim temp As String = TB.Text.Remove(TB.SelectionStart, TB.SelectionLength).Insert(TB.SelectionStart, e.KeyChar.ToString())
                Dim temp_value As Double = 0
                ' The culture's NumberFormat is read-only, so it is cloned before the separator is
                ' changed. Only "." is accepted as the decimal mark, whatever the locale, while
                ' the negative sign still comes from the culture.
                Dim nfi As Globalization.NumberFormatInfo = CType(System.Globalization.CultureInfo.InstalledUICulture.NumberFormat.Clone(), System.Globalization.NumberFormatInfo)
                nfi.NumberDecimalSeparator = "."

                ' Worked cases: "12" plus "." gives "12.", which parses and is kept. Typing ","
                ' gives "12,", which fails. A lone "-" is allowed as the start of a number even
                ' though it does not parse. A lone "." fails, so a decimal must start with a
                ' digit. Exponents and whitespace are also rejected, because only a leading sign
                ' and a decimal point are allowed.
                If temp <> nfi.NegativeSign And Not Double.TryParse(temp, _
                   Globalization.NumberStyles.AllowLeadingSign Or _
                   Globalization.NumberStyles.AllowDecimalPoint, _
                   nfi, temp_value) Then
                    ' Handled = True drops the keystroke, so the text never holds the invalid
                    ' candidate.
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            Dim method As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod()
            Dim declType As Type = method.DeclaringType
            MsgBox(ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, declType.FullName & " / " & method.Name & " / " & declType.Assembly.Location)
        End Try
    End Sub

    ''' <summary>
    ''' Commits a text box value when focus leaves it, but only if Modified shows the user changed
    ''' the text.
    ''' </summary>
    Private Sub TextBoxes_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim TB As TextBox = DirectCast(sender, TextBox)
            If Not TB.Modified Then Exit Sub
            ' Replace removes every "tb_" in the name, not only the prefix. "tb_tw" becomes
            ' property "tw".
            Dim PropName As String = TB.Name.Replace("tb_", "")

            If TB.Name = "tb_figurename" Then
                Dim sval As String = TB.Text.Trim
                p_Gear.ValPut(PropName, sval, True)
            Else
                ' Val reads the leading numeric part and always uses "." as the separator. "12.5"
                ' gives 12.5, "7x" gives 7, and empty text gives 0.
                Dim dval As Double = Val(TB.Text)
                p_Gear.ValPut(PropName, dval, True)
            End If
            ' ParaCal recomputes from the changed property before the panel is refreshed for that
            ' same property.
            p_Gear.ParaCal(PropName)
            UCtrlGearParaSet(PropName)
        Catch ex As Exception
            Dim method As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod()
            Dim declType As Type = method.DeclaringType
            MsgBox(ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, declType.FullName & " / " & method.Name & " / " & declType.Assembly.Location)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the tooltip from the control's name and its Tag text; an empty string is used when
    ''' Tag is Nothing. The late-bound access to sender.Tag and sender.name depends on the control
    ''' type at run time.
    ''' </summary>
    Private Sub TextBoxes_MouseEnter(sender As Object, e As System.EventArgs)
        Try
            Dim str As String = ""
            If sender.Tag IsNot Nothing Then
                str = sender.Tag.ToString
            End If
            If sender.Tag IsNot Nothing Then str = sender.Tag.ToString
            Dim TTI As UltraToolTipInfo = GetCtrlToolTipInfo(sender.name, str)
            Me.m_UltraToolTipManager.SetUltraToolTip(DirectCast(sender, System.Windows.Forms.Control), TTI)
        Catch ex As Exception
            Dim method As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod()
            Dim declType As Type = method.DeclaringType
            MsgBox(ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, declType.FullName & " / " & method.Name & " / " & declType.Assembly.Location)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the current tip and detaches it, so the next MouseEnter attaches a freshly built one.
    ''' </summary>
    Private Sub TextBoxes_MouseLeave(sender As Object, e As System.EventArgs)
        Try
            Me.m_UltraToolTipManager.HideToolTip()
            Me.m_UltraToolTipManager.SetUltraToolTip(DirectCast(sender, System.Windows.Forms.Control), Nothing)
        Catch ex As Exception
            Dim method As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod()
            Dim declType As Type = method.DeclaringType
            MsgBox(ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, declType.FullName & " / " & method.Name & " / " & declType.Assembly.Location)
        End Try
    End Sub

    ''' <summary>
    ''' While m_Action is True the handler returns at once, so check changes made during that time
    ''' are not written to p_Gear.
    ''' </summary>
    Private Sub RadioButtons_CheckedChanged(sender As Object, e As EventArgs)
        Try
            If Me.m_Action Then Exit Sub
            Dim RB As RadioButton = DirectCast(sender, System.Windows.Forms.RadioButton)
            Dim propName As String = ""
            Dim val As Integer = 0

            If RB.Name = "rb_gte" Then
                propName = "gt"
                ' Each pair of buttons maps to one 0/1 property. CInt(True) is -1 and Abs makes it
                ' 1, while CInt(False) is 0. When selection moves to rb_gti, rb_gte unchecks (Not
                ' False gives 1) and rb_gti checks (True gives 1). Both events write the same
                ' value.
                val = Math.Abs(CInt(Not RB.Checked))
            ElseIf RB.Name = "rb_gti" Then
                propName = "gt"
                val = Math.Abs(CInt(RB.Checked))
            ElseIf RB.Name = "rb_evgeol" Then
                propName = "evgeo"
                val = Math.Abs(CInt(Not RB.Checked))
            ElseIf RB.Name = "rb_evgeos" Then
                propName = "evgeo"
                val = Math.Abs(CInt(RB.Checked))
            ElseIf RB.Name = "rb_gstdd" Then
                propName = "gstd"
                val = Math.Abs(CInt(Not RB.Checked))
            ElseIf RB.Name = "rb_gstda" Then
                propName = "gstd"
                val = Math.Abs(CInt(RB.Checked))
            End If
            ' A radio button not named above reaches ValPut with an empty property name and value
            ' 0.
            p_Gear.ValPut(propName, val, True)
            p_Gear.ParaCal(propName)
            UCtrlGearParaSet(propName)
        Catch ex As Exception
            Dim method As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod()
            Dim declType As Type = method.DeclaringType
            MsgBox(ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, declType.FullName & " / " & method.Name & " / " & declType.Assembly.Location)
        End Try
    End Sub

    Private Sub RadioButtons_MouseEnter(sender As Object, e As System.EventArgs)
        Try
            Dim str As String = ""
            If sender.Tag IsNot Nothing Then
                str = sender.Tag.ToString
            End If
            Dim TTI As UltraToolTipInfo = GetCtrlToolTipInfo(sender.name, str)
            Me.m_UltraToolTipManager.SetUltraToolTip(DirectCast(sender, System.Windows.Forms.Control), TTI)
        Catch ex As Exception
            Dim method As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod()
            Dim declType As Type = method.DeclaringType
            MsgBox(ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, declType.FullName & " / " & method.Name & " / " & declType.Assembly.Location)
        End Try
    End Sub

    Private Sub RadioButtons_MouseLeave(sender As Object, e As System.EventArgs)
        Try
            Me.m_UltraToolTipManager.HideToolTip()
            Me.m_UltraToolTipManager.SetUltraToolTip(DirectCast(sender, System.Windows.Forms.Control), Nothing)
        Catch ex As Exception
            Dim method As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod()
            Dim declType As Type = method.DeclaringType
            MsgBox(ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, declType.FullName & " / " & method.Name & " / " & declType.Assembly.Location)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same m_Action guard as the radio handler. UpdateData runs on every click before the
    ''' strip and item names are checked.
    ''' </summary>
    Private Sub ToolStrips_ItemClicked(sender As System.Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Try
            If Me.m_Action Then Exit Sub
            UpdateData()
            Dim TS As ToolStrip = DirectCast(sender, System.Windows.Forms.ToolStrip)
            '
            If TS.Name = "ts_g" Then
                If e.ClickedItem.Name = "draw" Then
                    ' "draw" recomputes everything (empty property name) and refreshes "all"
                    ' before drawing.
                    p_Gear.ParaCal("")
                    UCtrlGearParaSet("all")
                    Draw()
                ElseIf e.ClickedItem.Name = "load" Then
                    ' FilePath stays "" when the dialog is cancelled, so nothing is loaded, but
                    ' Draw still runs.
                    Dim FilePath As String = ""
                    Dim ofd As New OpenFileDialog()
                    If System.IO.Directory.Exists(p_GearDir) Then
                        ofd.InitialDirectory = p_GearDir
                    End If
                    ofd.Filter = "XML (*.xml)|*.xml|INI (*.ini)|*.ini"
                    If ofd.ShowDialog() = DialogResult.OK Then
                        FilePath = ofd.FileName
                    End If
                    ofd = Nothing

                    If FilePath.Length > 0 Then
                        ' The chosen folder is kept in p_GearDir, and the next open or save dialog
                        ' starts there if it still exists.
                        p_GearDir = System.IO.Path.GetDirectoryName(FilePath)
                        ' GearReset(0) runs before XmlParameterLoad, so loading starts from the
                        ' reset state. The loaded values are then recomputed and shown.
                        p_Gear.GearReset(0)
                        p_Gear.XmlParameterLoad(FilePath)
                        p_Gear.ParaCal("")
                        UCtrlGearParaSet("all")
                    End If
                    Draw()
                ElseIf e.ClickedItem.Name = "save" Then
                    p_Gear.ParaCal("")
                    UCtrlGearParaSet("all")
                    ' The suggested file name is the figure name plus ".xml", so figure "A1" is
                    ' offered as "A1.xml".
                    Dim FilePath As String = p_Gear.ValGetStdStr("figurename") + ".xml"
                    Dim sfd As New SaveFileDialog()
                    If System.IO.Directory.Exists(p_GearDir) Then
                        sfd.InitialDirectory = p_GearDir
                    End If
                    sfd.Filter = "XML (*.xml)|*.xml"
                    sfd.FileName = FilePath
                    If sfd.ShowDialog() = DialogResult.OK Then
                        FilePath = sfd.FileName
                    Else
                        ' Cancel clears FilePath, which skips the save below.
                        FilePath = ""
                    End If
                    sfd = Nothing

                    If FilePath.Length > 0 Then
                        p_GearDir = System.IO.Path.GetDirectoryName(FilePath)
                        p_Gear.XmlParameterSave(FilePath)
                    End If
                    Draw()
                ElseIf e.ClickedItem.Name = "reset" Then
                    ' The global reset uses level 0 and refreshes "all". Section resets below use
                    ' level 1.
                    p_Gear.GearReset(0)
                    UCtrlGearParaSet("all")
                    Draw()
                End If
            ElseIf TS.Name = "ts_m" Then
                If e.ClickedItem.Name = "reset" Then
                    p_Gear.GearReset(1)
                    ' After a section reset the refresh is called with an empty name, unlike "all"
                    ' used by ts_g, ts_o and ts_b.
                    UCtrlGearParaSet("")
                End If
            ElseIf TS.Name = "ts_p" Then
                If e.ClickedItem.Name = "reset" Then
                    ' ts_p, ts_pt and ts_pr all perform the same GearVReset(1).
                    p_Gear.GearVReset(1)
                    UCtrlGearParaSet("")
                End If
            ElseIf TS.Name = "ts_pt" Then
                If e.ClickedItem.Name = "reset" Then
                    p_Gear.GearVReset(1)
                    UCtrlGearParaSet("")
                End If
            ElseIf TS.Name = "ts_pr" Then
                If e.ClickedItem.Name = "reset" Then
                    p_Gear.GearVReset(1)
                    UCtrlGearParaSet("")
                End If
            ElseIf TS.Name = "ts_d" Then
                If e.ClickedItem.Name = "reset" Then
                    p_Gear.GearDReset(1)
                    UCtrlGearParaSet("")
                ElseIf e.ClickedItem.Name = "lim" Then
                    ' "Limit" and "Norm" reset nothing; they recompute one named target and
                    ' refresh only that target.
                    Dim PropG As String = "dadf_lim"
                    p_Gear.ParaCal(PropG)
                    UCtrlGearParaSet(PropG)
                ElseIf e.ClickedItem.Name = "std" Then
                    Dim PropG As String = "dadf_std"
                    p_Gear.ParaCal(PropG)
                    UCtrlGearParaSet(PropG)
                End If
            ElseIf TS.Name = "ts_bc" Then
                If e.ClickedItem.Name = "reset" Then
                    p_Gear.GearBCReset(1)
                    UCtrlGearParaSet("")
                End If
            ElseIf TS.Name = "ts_tt" Then
                If e.ClickedItem.Name = "reset" Then
                    p_Gear.GearTWReset(1)
                    UCtrlGearParaSet("")
                ElseIf e.ClickedItem.Name = "std" Then
                    ' "Standard" on ts_tt and ts_tr works like ts_d's buttons, using targets
                    ' "tw_std" and "tr_std".
                    Dim PropG As String = "tw_std"
                    p_Gear.ParaCal(PropG)
                    UCtrlGearParaSet(PropG)
                End If
            ElseIf TS.Name = "ts_tr" Then
                If e.ClickedItem.Name = "reset" Then
                    p_Gear.GearTRReset(1)
                    UCtrlGearParaSet("")
                ElseIf e.ClickedItem.Name = "std" Then
                    Dim PropG As String = "tr_std"
                    p_Gear.ParaCal(PropG)
                    UCtrlGearParaSet(PropG)
                End If
            ElseIf TS.Name = "ts_o" Then
                If e.ClickedItem.Name = "reset" Then
                    ' The ts_o and ts_b resets refresh "all" instead of the empty name used by the
                    ' other section resets.
                    p_Gear.GearOReset(1)
                    UCtrlGearParaSet("all")
                End If
            ElseIf TS.Name = "ts_b" Then
                If e.ClickedItem.Name = "reset" Then
                    p_Gear.GearBReset(1)
                    UCtrlGearParaSet("all")
                End If
            End If
        Catch ex As Exception
            Dim method As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod()
            Dim declType As Type = method.DeclaringType
            MsgBox(ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, declType.FullName & " / " & method.Name & " / " & declType.Assembly.Location)
        End Try
    End Sub

End Class
