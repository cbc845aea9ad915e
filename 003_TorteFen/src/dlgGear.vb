''' <summary>
''' Dialog that edits an involute gear. A gear parameter control sits in Panel1 and an image view in
''' Panel2 of SplitContainer1. Load creates both controls, restores window and panel layout from the
''' xmlLayout file through LayoutLoad, adds the dialog's buttons to the control's toolstrip and then
''' applies the restored font, text mode, directory and expanded groups. Shown resets the gear and
''' fills it from the xmlParameter file when that file exists. The control's GearDraw event is
''' turned into a bitmap for the image view, and toolstrip clicks run calculation, output and
''' saving. FormClosing writes the layout back before FormClosed disposes the controls.
''' </summary>
Friend Class dlgGear
    ' ''' <summary>
    ' ''' Public Parameter.
    ' ''' </summary>
    Public xmlParameter As String = String.Empty
    ''' <summary>
    ''' Path of the layout file. LayoutLoad reads it during Load when the file exists, and
    ''' LayoutSave rewrites it on closing. An empty path skips the save, and a missing file leaves
    ''' every layout field at its default.
    ''' </summary>
    Public xmlLayout As String = String.Empty
    Public xmlGeometry As String = String.Empty
    ' ''' <summary>
    ' ''' Public Error.
    ' ''' </summary>
    Public S_Error As String = String.Empty
    ' ''' <summary>
    ' ''' Public Return Value.
    ' ''' </summary>
    Public B_RetVal As Boolean = False

    ''' <summary>
    ''' Created in Load and docked into Panel2. GearDraw assigns each rendered bitmap to it, and the
    ''' toolstrip handlers call its zoom methods.
    ''' </summary>
    Private WithEvents UctrlImageView1 As uctrlImageView

    ''' <summary>
    ''' Declared WithEvents so that its GearDraw event reaches m_uctrlGear_GearDraw. Its toolstrip
    ''' ts_g also hosts the dialog's own buttons, and LayoutSave reads its group boxes and
    ''' directory.
    ''' </summary>
    Private WithEvents m_uctrlGear As uctrlGear
    ''' <summary>
    ''' Points at m_uctrlGear.ts_g, so clicks on both the control's own items and the added buttons
    ''' arrive in UctrlGearToolStrip_ItemClicked.
    ''' </summary>
    Private WithEvents UctrlGearToolStrip As ToolStrip
    ''' <summary>
    ''' These buttons are created in Load. Their Name values ("Ok", "Cancel", "SettingsSave" and so
    ''' on) are the keys that the ItemClicked handler compares, so renaming one silently removes its
    ''' action.
    ''' </summary>
    Private tsb_Ok As ToolStripButton
    Private tsb_Cancel As ToolStripButton
    Private tsb_SettingsSave As ToolStripButton
    Private tsb_LayoutDelete As ToolStripButton
    Private tsb_DrawGearParameter As ToolStripButton
    Private tsb_CadZoom As ToolStripButton
    Private tsb_CadUndo As ToolStripButton

    ' ''' <summary>
    ' ''' Public _FontSize.
    ' ''' </summary>
    Public _FontSize As Double = 8.0
    ' ''' <summary>
    ' ''' Public _GearTextMode.
    ' ''' </summary>
    Public _GearTextMode As Integer = 1
    ' ''' <summary>
    ' ''' Private _GearDir
    ' ''' </summary>
    Private _GearDir As String = String.Empty
    ' ''' <summary>
    ' ''' Private _GearExpanded
    ' ''' </summary>
    Private _GearExpanded As New List(Of String)
    ' ''' <summary>
    ' ''' Private _Font
    ' ''' </summary>
    Private _Font As Font = Nothing

    ''' <summary>
    ''' The order matters here. The child controls must exist before LayoutLoad, because LayoutLoad
    ''' sets SplitterDistance and the form bounds directly. The values LayoutLoad collects (font
    ''' size, text mode, directory, expanded groups) are applied only after the toolstrip is built,
    ''' so the new buttons get the font and margins too.
    ''' </summary>
    Private Sub dlgGear_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' * ----------------------------------------------------------------
            ' *  ICON FESTLEGEN
            ' * ----------------------------------------------------------------
            Me.Icon = clsGlobal.Rm.GetIcon("Icon_gear")
            ' * ----------------------------------------------------------------
            ' *  TEXT FESTLEGEN
            ' * ----------------------------------------------------------------
            Me.Text = clsGlobal.Rm.GetString(Me.Name & "_Text", "Evolventenzahnrad nach DIN 3960")
            ' * ----------------------------------------------------------------
            ' *  GROUP
            ' * ----------------------------------------------------------------
            UctrlImageView1 = New uctrlImageView()
            ' The image view goes into the right panel of SplitContainer1, and the gear control
            ' fills Panel1.
            Me.SplitContainer1.Panel2.Controls.Add(Me.UctrlImageView1)
            ' 
            ' UctrlImageView1
            ' 
            With Me.UctrlImageView1
                .Name = "UctrlImageView1"
                .Dock = System.Windows.Forms.DockStyle.Fill
                .Visible = True
            End With

            m_uctrlGear = New uctrlGear()
            Me.Panel1.Controls.Add(m_uctrlGear)
            ' 
            ' m_uctrlGear
            ' 
            With m_uctrlGear
                .Dock = System.Windows.Forms.DockStyle.Fill
                .Visible = True
            End With

            ' * ----------------------------------------------------------------
            ' *  Layout laden
            ' * ----------------------------------------------------------------
            Me.LayoutLoad()


            ' If the layout file is missing or marks no group as expanded, gb_m is expanded by
            ' default so that at least one parameter group opens.
            If _GearExpanded.Count = 0 Then _GearExpanded.Add("gb_m")


            ' * ----------------------------------------------------------------
            ' *  ToolStrip
            ' * ----------------------------------------------------------------
            UctrlGearToolStrip = m_uctrlGear.ts_g

            ' Each Insert shifts later items. Cancel goes in at 0, then Ok at 0 pushes Cancel to
            ' 1, so Ok comes first and Cancel second, followed by the control's own items.
            tsb_Cancel = New ToolStripButton()
            With tsb_Cancel
                .Name = "Cancel"
                .Image = clsGlobal.Rm.GetImage("Icon_Cancel")
                .ToolTipText = clsGlobal.Rm.GetString("tsb_Cancel_ToolTipText", "Abbrechen")
            End With
            UctrlGearToolStrip.Items.Insert(0, tsb_Cancel)

            tsb_Ok = New ToolStripButton()
            With tsb_Ok
                .Name = "Ok"
                .Image = clsGlobal.Rm.GetImage("Icon_Ok")
                .ToolTipText = clsGlobal.Rm.GetString("tsb_Ok_ToolTipText", "OK")
            End With
            UctrlGearToolStrip.Items.Insert(0, tsb_Ok)

            tsb_CadZoom = New ToolStripButton()
            With tsb_CadZoom
                .Name = "CadZoom"
                .Image = clsGlobal.Rm.GetImage("Icon_CadZoom")
                .ToolTipText = clsGlobal.Rm.GetString("tsb_CadZoom_ToolTipText", "Bildschirm zentrieren")
            End With
            ' Indices 3, 4 and 5 count from the list that already holds Ok and Cancel. With
            ' original items A and B, the order becomes Ok, Cancel, A, CadZoom, CadUndo,
            ' DrawGearParameter, B. ts_g needs at least one original item, or inserting at 3 is
            ' out of range.
            UctrlGearToolStrip.Items.Insert(3, tsb_CadZoom)

            tsb_CadUndo = New ToolStripButton()
            With tsb_CadUndo
                .Name = "CadUndo"
                .Image = clsGlobal.Rm.GetImage("Icon_CadUndo")
                .ToolTipText = clsGlobal.Rm.GetString("tsb_CadUndo_ToolTipText", "Rückgängig")
            End With
            UctrlGearToolStrip.Items.Insert(4, tsb_CadUndo)

            tsb_DrawGearParameter = New ToolStripButton()
            With tsb_DrawGearParameter
                .Name = "DrawGearParameter"
                .Image = clsGlobal.Rm.GetImage("Icon_DrawGearParameter")
                .ToolTipText = clsGlobal.Rm.GetString("tsb_DrawGearParameter_ToolTipText", "Parameter ausgeben")
            End With
            UctrlGearToolStrip.Items.Insert(5, tsb_DrawGearParameter)

            tsb_SettingsSave = New ToolStripButton()
            With tsb_SettingsSave
                .Name = "SettingsSave"
                .Image = clsGlobal.Rm.GetImage("Icon_SettingsSave")
                .ToolTipText = clsGlobal.Rm.GetString("tsb_SettingsSave_ToolTipText", "Ausgabeparameter und Standardparameter speichern")
            End With
            ' SettingsSave and LayoutDelete are appended, so they always end the strip whatever
            ' ts_g held before.
            UctrlGearToolStrip.Items.Add(tsb_SettingsSave)

            tsb_LayoutDelete = New ToolStripButton()
            With tsb_LayoutDelete
                .Name = "LayoutDelete"
                .Image = clsGlobal.Rm.GetImage("Icon_LayoutDelete")
                .ToolTipText = clsGlobal.Rm.GetString("tsb_LayoutDelete_ToolTipText", "Layout löschen")
            End With
            UctrlGearToolStrip.Items.Add(tsb_LayoutDelete)

            ' * ----------------------------------------------------------------
            ' *  Schriftart und Größe Übergeben
            ' * ----------------------------------------------------------------
            Me.SetFont(_FontSize)

            ' Margins are set after all buttons are added, so the inserted items get the same
            ' 3-pixel padding as the existing ones.
            For Each oItem As ToolStripItem In UctrlGearToolStrip.Items
                oItem.Margin = New Padding(3, 3, 3, 3)
            Next
            ' Passes the text mode restored by LayoutLoad, which defaults to 1 when the layout
            ' file gives none.
            m_uctrlGear.LayoutRefresh(_GearTextMode)

            ' The control keeps the directory from now on. LayoutSave reads it back from p_GearDir
            ' rather than from _GearDir, so a directory changed in the control is what gets
            ' persisted.
            m_uctrlGear.p_GearDir = _GearDir

            ' Each group box opens only if its name was collected in _GearExpanded. These ten
            ' names must stay identical to the element names in LayoutLoad and LayoutSave.
            Dim bValue As Boolean = False
            bValue = _GearExpanded.Contains("gb_m")
            m_uctrlGear.gb_m.Expanded = bValue
            bValue = _GearExpanded.Contains("gb_p")
            m_uctrlGear.gb_p.Expanded = bValue
            bValue = _GearExpanded.Contains("gb_pt")
            m_uctrlGear.gb_pt.Expanded = bValue
            bValue = _GearExpanded.Contains("gb_pr")
            m_uctrlGear.gb_pr.Expanded = bValue
            bValue = _GearExpanded.Contains("gb_d")
            m_uctrlGear.gb_d.Expanded = bValue
            bValue = _GearExpanded.Contains("gb_bc")
            m_uctrlGear.gb_bc.Expanded = bValue
            bValue = _GearExpanded.Contains("gb_tt")
            m_uctrlGear.gb_tt.Expanded = bValue
            bValue = _GearExpanded.Contains("gb_tr")
            m_uctrlGear.gb_tr.Expanded = bValue
            bValue = _GearExpanded.Contains("gb_o")
            m_uctrlGear.gb_o.Expanded = bValue
            bValue = _GearExpanded.Contains("gb_b")
            m_uctrlGear.gb_b.Expanded = bValue

        Catch ex As Exception
            ' An exception skips the rest of Load, for example the group expansion, but the form
            ' still opens.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once the form is visible. GearReset(0) comes first, so the gear starts from defaults
    ''' whether or not a parameter file exists. With a file, the parameters are loaded,
    ''' recalculated, pushed to the control and drawn. Without one, only the standard figure name is
    ''' set and recalculated, and nothing is drawn.
    ''' </summary>
    Private Sub dlgGear_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try

            m_uctrlGear.p_Gear.GearReset(0)

            If (IO.File.Exists(Me.xmlParameter)) Then

                m_uctrlGear.p_Gear.XmlParameterLoad(xmlParameter)
                Dim sFigureName As String = m_uctrlGear.p_Gear.ms_FigureName
                ' A parameter file without a figure name falls back to the standard name before it
                ' goes through GetPepsFigureName.
                If sFigureName.Length = 0 Then sFigureName = m_uctrlGear.p_Gear.ms_FigureNameStd
                sFigureName = GetPepsFigureName(sFigureName)


                m_uctrlGear.p_Gear.ValPut("figurename", sFigureName, True)

                ' ParaCal must run before UCtrlGearParaSet("all"), so that the control shows the
                ' recalculated values rather than the raw loaded ones.
                m_uctrlGear.p_Gear.ParaCal("")
                m_uctrlGear.UCtrlGearParaSet("all")

                ' After drawing, ImageZoomAll fits the result into the image view.
                m_uctrlGear.Draw()
                Me.UctrlImageView1.ImageZoomAll()

            Else
                ' No parameter file: there is no Draw call in this branch, so the image view stays
                ' empty until a later draw.
                Dim sFigureName As String = GetPepsFigureName(m_uctrlGear.p_Gear.ms_FigureNameStd)

                m_uctrlGear.p_Gear.ValPut("figurename", sFigureName, True)

                m_uctrlGear.p_Gear.ParaCal("")
                m_uctrlGear.UCtrlGearParaSet("all")
            End If

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Saving happens here, not in FormClosed, because LayoutSave reads the state of m_uctrlGear.
    ''' FormClosed disposes that control and sets it to Nothing.
    ''' </summary>
    Private Sub dlgGear_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try

            ' * ----------------------------------------------------------------
            ' *  Layout speichern
            ' * ----------------------------------------------------------------
            LayoutSave()

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' After this runs, both control fields are Nothing, so any handler that still touches them
    ''' would fail.
    ''' </summary>
    Private Sub dlgGear_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            Me.SplitContainer1.Panel2.Controls.Remove(m_uctrlGear)
            UctrlImageView1.Dispose()
            UctrlImageView1 = Nothing

            Me.Panel1.Controls.Remove(m_uctrlGear)
            m_uctrlGear.Dispose()
            m_uctrlGear = Nothing

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Streams the layout file element by element without building a document. Each known element
    ''' name updates only the attributes it carries, so a missing attribute keeps the current value.
    ''' Nested elements arrive as a flat sequence, which is why the group box elements inside
    ''' UctrlGear are matched at the same level as Form.
    ''' </summary>
    Private Sub LayoutLoad()
        Try

            If (IO.File.Exists(xmlLayout)) Then

                Dim sValue As String = String.Empty
                ' A resolver of Nothing stops the reader from resolving external references found
                ' in the file.
                Dim oReader As Xml.XmlReader = New Xml.XmlTextReader(xmlLayout) With {.XmlResolver = Nothing}

                Do While oReader.Read()
                    Select Case oReader.NodeType
                        Case Xml.XmlNodeType.Element
                            Select Case oReader.Name
                                Case "Font"
                                    sValue = oReader.GetAttribute("Size")
                                    If (sValue IsNot Nothing) Then
                                        _FontSize = clsGear.IntFromStdStr(sValue)
                                    End If
                                Case "Form"
                                    sValue = oReader.GetAttribute("WindowState")
                                    ' The window state starts from the current state, while
                                    ' location and size start empty. Absent attributes therefore
                                    ' stay 0; for example, X="50" with no Y gives location (50,0).
                                    Dim iWindowState As FormWindowState = Me.WindowState
                                    Dim oLocation As Point = Point.Empty
                                    Dim oSize As Size = Size.Empty
                                    If (sValue IsNot Nothing) Then
                                        iWindowState = clsGear.IntFromStdStr(sValue)
                                    End If

                                    sValue = oReader.GetAttribute("X")
                                    If (sValue IsNot Nothing) Then
                                        oLocation.X = clsGear.IntFromStdStr(sValue)
                                    End If
                                    sValue = oReader.GetAttribute("Y")
                                    If (sValue IsNot Nothing) Then
                                        oLocation.Y = clsGear.IntFromStdStr(sValue)
                                    End If

                                    sValue = oReader.GetAttribute("Width")
                                    If (sValue IsNot Nothing) Then
                                        oSize.Width = clsGear.IntFromStdStr(sValue)
                                    End If
                                    sValue = oReader.GetAttribute("Height")
                                    If (sValue IsNot Nothing) Then
                                        oSize.Height = clsGear.IntFromStdStr(sValue)
                                    End If

                                    ' The bounds are applied as soon as the Form element is read,
                                    ' before later elements such as SplitContainer are processed.
                                    Me.FromLayoutLoad(iWindowState, oLocation, oSize)

                                Case "SplitContainer"
                                    sValue = oReader.GetAttribute("SplitterDistance")
                                    If (sValue IsNot Nothing) Then
                                        ' SplitterDistance rejects values outside the panel limits
                                        ' by throwing. The outer catch then ends the read, so the
                                        ' Gear and group box elements that follow are not applied.
                                        Me.SplitContainer1.SplitterDistance = clsGear.IntFromStdStr(sValue)
                                    End If

                                ' UctrlGear only wraps the following elements and carries no
                                ' attributes of its own, so it matches nothing and is passed over.
                                Case "UctrlGear"
                                Case "Gear"
                                    sValue = oReader.GetAttribute("TextMode")
                                    If (sValue IsNot Nothing) Then
                                        _GearTextMode = clsGear.IntFromStdStr(sValue)
                                    End If
                                    sValue = oReader.GetAttribute("Dir")
                                    If (sValue IsNot Nothing) Then
                                        _GearDir = sValue
                                    End If
                                Case "gb_m"
                                    sValue = oReader.GetAttribute("Expanded")
                                    ' Only groups with Expanded true are collected. The name comes
                                    ' from the reader, so it equals the case label that Load later
                                    ' searches for.
                                    If (sValue IsNot Nothing) AndAlso clsGear.BoolFromStdStr(sValue) Then _GearExpanded.Add(oReader.Name)
                                Case "gb_p"
                                    sValue = oReader.GetAttribute("Expanded")
                                    If (sValue IsNot Nothing) AndAlso clsGear.BoolFromStdStr(sValue) Then _GearExpanded.Add(oReader.Name)
                                Case "gb_pt"
                                    sValue = oReader.GetAttribute("Expanded")
                                    If (sValue IsNot Nothing) AndAlso clsGear.BoolFromStdStr(sValue) Then _GearExpanded.Add(oReader.Name)
                                Case "gb_pr"
                                    sValue = oReader.GetAttribute("Expanded")
                                    If (sValue IsNot Nothing) AndAlso clsGear.BoolFromStdStr(sValue) Then _GearExpanded.Add(oReader.Name)
                                Case "gb_d"
                                    sValue = oReader.GetAttribute("Expanded")
                                    If (sValue IsNot Nothing) AndAlso clsGear.BoolFromStdStr(sValue) Then _GearExpanded.Add(oReader.Name)
                                Case "gb_bc"
                                    sValue = oReader.GetAttribute("Expanded")
                                    If (sValue IsNot Nothing) AndAlso clsGear.BoolFromStdStr(sValue) Then _GearExpanded.Add(oReader.Name)
                                Case "gb_tt"
                                    sValue = oReader.GetAttribute("Expanded")
                                    If (sValue IsNot Nothing) AndAlso clsGear.BoolFromStdStr(sValue) Then _GearExpanded.Add(oReader.Name)
                                Case "gb_tr"
                                    sValue = oReader.GetAttribute("Expanded")
                                    If (sValue IsNot Nothing) AndAlso clsGear.BoolFromStdStr(sValue) Then _GearExpanded.Add(oReader.Name)
                                Case "gb_o"
                                    sValue = oReader.GetAttribute("Expanded")
                                    If (sValue IsNot Nothing) AndAlso clsGear.BoolFromStdStr(sValue) Then _GearExpanded.Add(oReader.Name)
                                Case "gb_b"
                                    sValue = oReader.GetAttribute("Expanded")
                                    If (sValue IsNot Nothing) AndAlso clsGear.BoolFromStdStr(sValue) Then _GearExpanded.Add(oReader.Name)
                            End Select

                    End Select
                Loop
                oReader.Close()

            End If

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Writes exactly the structure that LayoutLoad reads: Layout, then Font, Form, SplitContainer,
    ''' and a UctrlGear element holding Gear plus one element per group box. XmlTextWriter on a path
    ''' replaces any existing file.
    ''' </summary>
    Private Sub LayoutSave()
        Try
            If xmlLayout.Length = 0 Then Exit Sub

            Dim xmlWriter As New Xml.XmlTextWriter(xmlLayout, clsGlobal.xmlEncoding) With {
              .Formatting = Xml.Formatting.Indented,
              .Indentation = 3
            }
            xmlWriter.WriteStartDocument()

            xmlWriter.WriteStartElement("Layout")
            xmlWriter.WriteStartElement("Font")
            xmlWriter.WriteAttributeString("Size", clsGear.IntToStdStr(Me._FontSize))
            xmlWriter.WriteEndElement()

            xmlWriter.WriteStartElement("Form")
            ' Window states are written as integers. A minimized state is stored as is, and
            ' FromLayoutLoad converts it on the next load.
            xmlWriter.WriteAttributeString("WindowState", clsGear.IntToStdStr(Me.WindowState))
            xmlWriter.WriteAttributeString("X", clsGear.IntToStdStr(Me.Location.X))
            xmlWriter.WriteAttributeString("Y", clsGear.IntToStdStr(Me.Location.Y))
            xmlWriter.WriteAttributeString("Width", clsGear.IntToStdStr(Me.Size.Width))
            xmlWriter.WriteAttributeString("Height", clsGear.IntToStdStr(Me.Size.Height))
            xmlWriter.WriteEndElement()

            xmlWriter.WriteStartElement("SplitContainer")
            xmlWriter.WriteAttributeString("SplitterDistance", clsGear.IntToStdStr(Me.SplitContainer1.SplitterDistance))
            xmlWriter.WriteEndElement()

            xmlWriter.WriteStartElement("UctrlGear")
            xmlWriter.WriteStartElement("Gear")
            xmlWriter.WriteAttributeString("TextMode", clsGear.IntToStdStr(Me._GearTextMode))
            xmlWriter.WriteAttributeString("Dir", m_uctrlGear.p_GearDir)
            xmlWriter.WriteEndElement()

            ' All ten groups are written with true or false, although LayoutLoad acts only on the
            ' true ones.
            xmlWriter.WriteStartElement("gb_m")
            xmlWriter.WriteAttributeString("Expanded", clsGear.BoolToStdStr(m_uctrlGear.gb_m.Expanded))
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("gb_p")
            xmlWriter.WriteAttributeString("Expanded", clsGear.BoolToStdStr(m_uctrlGear.gb_p.Expanded))
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("gb_pt")
            xmlWriter.WriteAttributeString("Expanded", clsGear.BoolToStdStr(m_uctrlGear.gb_pt.Expanded))
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("gb_pr")
            xmlWriter.WriteAttributeString("Expanded", clsGear.BoolToStdStr(m_uctrlGear.gb_pr.Expanded))
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("gb_d")
            xmlWriter.WriteAttributeString("Expanded", clsGear.BoolToStdStr(m_uctrlGear.gb_d.Expanded))
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("gb_bc")
            xmlWriter.WriteAttributeString("Expanded", clsGear.BoolToStdStr(m_uctrlGear.gb_bc.Expanded))
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("gb_tt")
            xmlWriter.WriteAttributeString("Expanded", clsGear.BoolToStdStr(m_uctrlGear.gb_tt.Expanded))
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("gb_tr")
            xmlWriter.WriteAttributeString("Expanded", clsGear.BoolToStdStr(m_uctrlGear.gb_tr.Expanded))
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("gb_o")
            xmlWriter.WriteAttributeString("Expanded", clsGear.BoolToStdStr(m_uctrlGear.gb_o.Expanded))
            xmlWriter.WriteEndElement()
            xmlWriter.WriteStartElement("gb_b")
            xmlWriter.WriteAttributeString("Expanded", clsGear.BoolToStdStr(m_uctrlGear.gb_b.Expanded))
            xmlWriter.WriteEndElement()

            xmlWriter.WriteEndElement() ' UctrlGear
            xmlWriter.WriteEndElement() ' Layout

            ' Closing the writer flushes the indented XML and releases the file.
            xmlWriter.Close()

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Applies restored bounds under SuspendLayout. A stored Minimized becomes Maximized so the
    ''' dialog never reopens minimized. Without a MaximizeBox the state is forced to Normal, which
    ''' also overrides that conversion. Location and size are set before WindowState, so they are
    ''' the normal bounds the window returns to.
    ''' </summary>
    Public Sub FromLayoutLoad(iWindowState As FormWindowState, oLocation As Point, oSize As Size)
        Me.SuspendLayout()
        If (iWindowState = FormWindowState.Minimized) Then iWindowState = FormWindowState.Maximized
        If Not Me.MaximizeBox Then iWindowState = FormWindowState.Normal
        ' The location is used only if it is non-empty, differs and overlaps a screen. For
        ' example, X=-2000, Width=800 on a single screen starting at 0 spans -2000 to -1200,
        ' misses the screen, and leaves the current location.
        If Not oLocation.IsEmpty AndAlso Not Me.Location = oLocation AndAlso Me.IsOnScreen(New Rectangle(oLocation, oSize)) Then
            Me.Location = oLocation
        End If
        ' A fixed-border dialog keeps its designed size, and only sizable borders take the stored
        ' size.
        If Me.FormBorderStyle = FormBorderStyle.Sizable Or _
            Me.FormBorderStyle = FormBorderStyle.SizableToolWindow Then
            If Not oSize.IsEmpty AndAlso Not Me.Size = oSize Then Me.Size = oSize
        End If
        If Not Me.WindowState = iWindowState Then Me.WindowState = iWindowState

        Me.ResumeLayout()
        Me.Update()
    End Sub

    ''' <summary>
    ''' Returns true as soon as any screen's working area (which excludes taskbars) overlaps the
    ''' rectangle even partly, so a window that is mostly off-screen still counts.
    ''' </summary>
    Private Function IsOnScreen(windowRect As Rectangle) As Boolean
        Dim bOnScreen As Boolean = False

        For Each s As Screen In Screen.AllScreens
            If s.WorkingArea.IntersectsWith(windowRect) Then
                bOnScreen = True
                Exit For
            End If
        Next

        Return bOnScreen
    End Function

    ''' <summary>
    ''' Builds one Font in the form's family at the given size and assigns it to every control in
    ''' the tree. Each control's children are handled before the control itself. A control that
    ''' rejects the font is skipped without stopping the others.
    ''' </summary>
    Public Sub SetFont(emSize As Single)
        _Font = New Font(Me.Font.FontFamily, emSize)
        For Each ctrl As Control In Me.Controls
            If (ctrl.HasChildren) Then SetFont_Children(ctrl)
            Try
                ctrl.Font = _Font
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Recurses depth-first through nested containers, using the _Font that SetFont just created.
    ''' </summary>
    Private Sub SetFont_Children(parent As Control)
        For Each ctrl As Control In parent.Controls
            If (ctrl.HasChildren) Then SetFont_Children(ctrl)
            Try
                ctrl.Font = _Font
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Renders the gear entities into a square bitmap. A Nothing gear clears the view and shows the
    ''' error in the status bar. Otherwise the bitmap side is the smaller view dimension, and the
    ''' world extent is 1.1 times the tip diameter, or the root diameter when i_GT is not 0.
    ''' SetScale maps that extent onto the bitmap, optional rotation is applied, and four entity
    ''' lists are drawn in separate colours.
    ''' </summary>
    Private Sub m_uctrlGear_GearDraw(o_Gear As gears_obj, ParaStatus As Boolean, ErrVal As String, ErrDes As String) Handles m_uctrlGear.GearDraw
        Try
            Using New WaitCursor
                ToolStripStatusLabel1.Text = clsGlobal.Rm.GetString("tsl_GearDraw_Text", "Ansicht erstellen")

                If (o_Gear Is Nothing) Then
                    Me.UctrlImageView1.ImageClear()
                    ToolStripStatusLabel1.ForeColor = Color.Tomato
                    ' The status reads "! ErrVal: ErrDes" in Tomato. Exit Sub inside the Using
                    ' still disposes the wait cursor.
                    ToolStripStatusLabel1.Text = "! " + ErrVal + ": " + ErrDes
                    Exit Sub
                End If
                ToolStripStatusLabel1.ForeColor = SystemColors.WindowText

                Dim iImageWidth As Integer = 0
                Dim iImageHeight As Integer = 0
                ' A view of 800×600 gives a 600×600 bitmap, so the circular gear fits without
                ' distortion.
                If (Me.UctrlImageView1.Width <= Me.UctrlImageView1.Height) Then
                    iImageWidth = Me.UctrlImageView1.Width
                    iImageHeight = Me.UctrlImageView1.Width
                Else
                    iImageWidth = Me.UctrlImageView1.Height
                    iImageHeight = Me.UctrlImageView1.Height
                End If

                Dim fImageSizeX As Single = 0.0
                Dim fImageSizeY As Single = 0.0
                If (o_Gear.P.i_GT = 0) Then
                    ' * ----------------------------------------------------------------
                    ' *  Außenverzahnung
                    ' * ----------------------------------------------------------------
                    fImageSizeX = 1.1 * o_Gear.P.d_da
                    ' The factor 1.1 leaves a 5 percent margin per side. A tip diameter of 100
                    ' gives an extent of 110, covering -55 to 55 on both axes.
                    fImageSizeY = 1.1 * o_Gear.P.d_da
                Else
                    ' * ----------------------------------------------------------------
                    ' *  Innenverzahnung
                    ' * ----------------------------------------------------------------
                    fImageSizeX = 1.1 * o_Gear.P.d_df
                    fImageSizeY = 1.1 * o_Gear.P.d_df
                End If

                Dim bmp As Bitmap = Nothing
                bmp = New System.Drawing.Bitmap(iImageWidth, iImageHeight)
                Dim objGr As Graphics = Graphics.FromImage(bmp)
                ' Pen widths are in world units, because the scale transform set next also applies
                ' to pens.
                Dim PenBlack As New Pen(Color.Black, 0.001)
                ' Top is +extent/2 and bottom is -extent/2, which makes the y scale negative and
                ' puts positive world y upward on the image.
                SetScale(objGr, iImageWidth, iImageHeight, -fImageSizeX / 2.0F, fImageSizeX / 2.0F, fImageSizeY / 2.0F, -fImageSizeY / 2.0F)

                ' The angle is in degrees. Rotation replaces entities inside the gear's own lists,
                ' and the axes list is not rotated, so the axes stay fixed while the outline
                ' turns.
                Dim sValue As String = o_Gear.P.d_Angle
                If Not CDbl(sValue) = 0.0 Then
                    RotateGear(o_Gear.DrawEntities, CSng(sValue))
                    RotateGear(o_Gear.DrawEntitiesTMAcrossTeeth, CSng(sValue))
                    RotateGear(o_Gear.DrawEntitiesTMRoller, CSng(sValue))
                End If


                ' The lists are drawn in order black, yellow, red, green, so later lists paint
                ' over earlier ones where they overlap.
                GearDraw(objGr, PenBlack, o_Gear.DrawEntities)

                Dim PenYellow As New Pen(Color.Yellow, 0.001)
                GearDraw(objGr, PenYellow, o_Gear.DrawEntitiesAxes)
                Dim PenRed As New Pen(Color.Red, 0.001)
                GearDraw(objGr, PenRed, o_Gear.DrawEntitiesTMAcrossTeeth)
                Dim PenGreen As New Pen(Color.Green, 0.001)
                GearDraw(objGr, PenGreen, o_Gear.DrawEntitiesTMRoller)
                ' The graphics object and pens are released here. The bitmap is not, because the
                ' image view keeps it.
                objGr.Dispose() : PenBlack.Dispose() : PenYellow.Dispose() : PenRed.Dispose() : PenGreen.Dispose()

                Me.UctrlImageView1.Image = bmp

                Me.UctrlImageView1.ImageZoomNormal()
                Me.UctrlImageView1.ImageZoomAll()

                ToolStripStatusLabel1.Text = ""
            End Using
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Function RotateImage(b As Bitmap, angle As Single) As Bitmap
        'create a new empty bitmap to hold rotated image
        Dim returnBitmap As New Bitmap(b.Width, b.Height)
        'make a graphics object from the empty bitmap
        Using g As Graphics = Graphics.FromImage(returnBitmap)
            'move rotation point to center of image
            g.TranslateTransform(b.Width / 2, b.Height / 2)
            'rotate
            g.RotateTransform(angle)
            'move image back
            g.TranslateTransform(-b.Width / 2, -b.Height / 2)
            'draw passed in image onto graphics object
            g.DrawImage(b, New Point(0, 0))
        End Using
        Return returnBitmap
    End Function

    ''' <summary>
    ''' Degrees are converted to radians once. Each recognised entity is replaced by the result of
    ''' its Rotate2D, and other objects stay as they are. An indexed loop is used because For Each
    ''' cannot assign list elements.
    ''' </summary>
    Private Sub RotateGear(ByVal objList As List(Of Object), ByVal angle As Single)
        Try

            Dim d_Angle As Double = DegToRad(angle)
            For X As Integer = 0 To objList.Count - 1
                Dim oObj As Object = objList(X)
                If TypeOf (oObj) Is GearArc Then
                    Dim oArc As GearArc = CType(oObj, GearArc)
                    objList(X) = oArc.Rotate2D(d_Angle)
                ElseIf TypeOf (oObj) Is GearCircle Then
                    Dim oCircle As GearCircle = CType(oObj, GearCircle)
                    objList(X) = oCircle.Rotate2D(d_Angle)
                ElseIf TypeOf (oObj) Is GearEvolute Then
                    Dim oEvolute As GearEvolute = CType(oObj, GearEvolute)
                    objList(X) = oEvolute.Rotate2D(d_Angle)
                ElseIf TypeOf (oObj) Is GearLine Then
                    Dim oLine As GearLine = CType(oObj, GearLine)
                    objList(X) = oLine.Rotate2D(d_Angle)
                ElseIf TypeOf (oObj) Is GearLines Then
                    Dim oLines As GearLines = CType(oObj, GearLines)
                    objList(X) = oLines.Rotate2D(d_Angle)
                Else
                    Continue For
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly)
        End Try
    End Sub
    ''' <summary>
    ''' Dispatches each entity by runtime type to its drawing routine and skips unknown objects. An
    ''' exception in any routine is caught here and ends drawing for the rest of this list only.
    ''' </summary>
    Private Sub GearDraw(ByRef g As System.Drawing.Graphics, ByRef p As System.Drawing.Pen, ByVal objList As List(Of Object))
        Try
            For Each oObj As Object In objList
                If TypeOf (oObj) Is GearArc Then
                    Dim oArc As GearArc = CType(oObj, GearArc)
                    GearDrawArc(g, p, oArc)
                ElseIf TypeOf (oObj) Is GearCircle Then
                    Dim oCircle As GearCircle = CType(oObj, GearCircle)
                    GearDrawCircle(g, p, oCircle)
                ElseIf TypeOf (oObj) Is GearEvolute Then
                    Dim oEvolute As GearEvolute = CType(oObj, GearEvolute)
                    GearDrawSpline(g, p, oEvolute)
                ElseIf TypeOf (oObj) Is GearLine Then
                    Dim oLine As GearLine = CType(oObj, GearLine)
                    GearDrawLine(g, p, oLine)
                ElseIf TypeOf (oObj) Is GearLines Then
                    Dim oLines As GearLines = CType(oObj, GearLines)
                    GearDrawLines(g, p, oLines)
                Else
                    Continue For
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly)
        End Try
    End Sub
    Private Sub GearDrawLine(ByRef g As System.Drawing.Graphics, ByRef p As System.Drawing.Pen, ByVal objLine As GearLine)
        g.DrawLine(p, CSng(objLine.StartPoint.x), CSng(objLine.StartPoint.y), CSng(objLine.EndPoint.x), CSng(objLine.EndPoint.y))
    End Sub
    ''' <summary>
    ''' DrawArc takes the bounding square (center ± radius) and angles in degrees. Clockwise arcs
    ''' start at EndAngle and non-clockwise ones at StartAngle, with SweepAngle passed through
    ''' either way. Under the flipped y scale, positive angles appear counter-clockwise on the
    ''' image.
    ''' </summary>
    Private Sub GearDrawArc(ByRef g As System.Drawing.Graphics, ByRef p As System.Drawing.Pen, ByVal objArc As GearArc)
        If (objArc.Clockwise) Then
            g.DrawArc(p, CSng(objArc.CenterPoint.x - objArc.Radius), CSng(objArc.CenterPoint.y - objArc.Radius), CSng(2 * objArc.Radius), CSng(2 * objArc.Radius), CSng(RadToDeg(objArc.EndAngle)), CSng(RadToDeg(objArc.SweepAngle)))
        Else
            g.DrawArc(p, CSng(objArc.CenterPoint.x - objArc.Radius), CSng(objArc.CenterPoint.y - objArc.Radius), CSng(2 * objArc.Radius), CSng(2 * objArc.Radius), CSng(RadToDeg(objArc.StartAngle)), CSng(RadToDeg(objArc.SweepAngle)))
        End If
    End Sub
    ''' <summary>
    ''' Draws the whole circle as an arc over its bounding square, starting at angle 0.
    ''' </summary>
    Private Sub GearDrawCircle(ByRef g As System.Drawing.Graphics, ByRef p As System.Drawing.Pen, ByVal objCircle As GearCircle)
        g.DrawArc(p, CSng(objCircle.CenterPoint.x - objCircle.Radius), CSng(objCircle.CenterPoint.y - objCircle.Radius), CSng(2 * objCircle.Radius), CSng(2 * objCircle.Radius), CSng(RadToDeg(0)), CSng(RadToDeg(360)))
    End Sub
    ''' <summary>
    ''' Joins the evolute's points in list order as straight segments. DrawLines throws for fewer
    ''' than two points, and that exception lands in GearDraw's catch.
    ''' </summary>
    Private Sub GearDrawSpline(ByRef g As System.Drawing.Graphics, ByRef p As System.Drawing.Pen, ByVal objEvolute As GearEvolute)
        Dim myPointsF(objEvolute.PVList.Count - 1) As PointF
        For X As Integer = 0 To objEvolute.PVList.Count - 1
            myPointsF(X).X = CSng(objEvolute.PVList(X).P.x)
            myPointsF(X).Y = CSng(objEvolute.PVList(X).P.y)
        Next
        g.DrawLines(p, myPointsF)
    End Sub
    ''' <summary>
    ''' Same polyline drawing as for evolutes, applied to the point list of a GearLines entity.
    ''' </summary>
    Private Sub GearDrawLines(ByRef g As System.Drawing.Graphics, ByRef p As System.Drawing.Pen, ByVal objLines As GearLines)
        Dim myPointsF(objLines.PVList.Count - 1) As PointF
        For X As Integer = 0 To objLines.PVList.Count - 1
            myPointsF(X).X = CSng(objLines.PVList(X).P.x)
            myPointsF(X).Y = CSng(objLines.PVList(X).P.y)
        Next
        g.DrawLines(p, myPointsF)
    End Sub
    ''' <summary>
    ''' For example, π gives 180 and π/2 gives 90.
    ''' </summary>
    Private Function RadToDeg(ByVal d_Val As Double) As Double
        Return d_Val * 180.0 / Math.PI
    End Function
    Private Function DegToRad(ByVal d_Val As Double) As Double
        Return d_Val * Math.PI / 180.0
    End Function
    ''' <summary>
    ''' Maps world coordinates onto the bitmap. The translation is prepended, so it applies before
    ''' scaling. With a 600-pixel bitmap and left -55, right 55, top 55, bottom -55, the scale is
    ''' about 5.45 and -5.45 and the offset is (55,-55). World (-55,55) lands on pixel (0,0) and
    ''' world (55,-55) on (600,600).
    ''' </summary>
    Private Sub SetScale(ByVal gr As Graphics, ByVal gr_width As Integer, ByVal gr_height As Integer, ByVal left_x As Single, ByVal right_x As Single, ByVal top_y As Single, ByVal bottom_y As Single)
        ' Set up the graphics.
        gr.ResetTransform()
        Dim rect As RectangleF = gr.ClipBounds
        ' Scale the drawing to fit.
        gr.ScaleTransform(CSng(gr_width / (right_x - left_x)), CSng(gr_height / (bottom_y - top_y)))
        ' Translate so X >= left_x for left edge and Y <= top_y for top edge.
        gr.TranslateTransform(-left_x, -top_y)
    End Sub
    ''' <summary>
    ''' Dispatches on the clicked item's Name. Ok and DrawGearParameter both pull the control's
    ''' input, recalculate, refresh the control and redraw before building a fresh gears_obj. Clicks
    ''' on items not named here do nothing.
    ''' </summary>
    Private Sub UctrlGearToolStrip_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles UctrlGearToolStrip.ItemClicked
        Try


            If (e.ClickedItem.Name = "Ok") Then
                m_uctrlGear.UpdateData()
                m_uctrlGear.p_Gear.ParaCal("")
                m_uctrlGear.UCtrlGearParaSet("all")
                m_uctrlGear.Draw()
                Me.UctrlImageView1.ImageZoomAll()
                Dim oGear As New gears_obj
                ' AndAlso builds draw entities only after geometry calculation succeeds. If either
                ' step returns false, nothing is output or saved, and the dialog stays open.
                If (m_uctrlGear.p_Gear.GearGeoCal(oGear, 0) AndAlso _
                    m_uctrlGear.p_Gear.GearDrawEntities(oGear)) Then
                    Using New WaitCursor
                        ToolStripStatusLabel1.Text = clsGlobal.Rm.GetString("tsl_GearDraw_Text", "Ansicht erstellen")
                        DrawGearPeps(oGear)
                        ' The parameter file is rewritten only after a successful output. Ok does
                        ' not close the dialog or change B_RetVal.
                        Gear.XmlParameterSave(xmlParameter, m_uctrlGear.p_Gear)
                    End Using
                    ToolStripStatusLabel1.Text = ""

                    ' The window state is captured before ActivateWindow. Pending messages are
                    ' pumped only when the window was minimized before activation.
                    Dim oSate As FormWindowState = Me.WindowState
                    WinApi.ActivateWindow(Me.Handle)
                    If (oSate = System.Windows.Forms.FormWindowState.Minimized) Then Application.DoEvents()

                End If
            ElseIf (e.ClickedItem.Name = "DrawGearParameter") Then

                ' Same pipeline as Ok, but it outputs with DrawGearParameterPeps and does not save
                ' the parameter file.
                m_uctrlGear.UpdateData()
                m_uctrlGear.p_Gear.ParaCal("")
                m_uctrlGear.UCtrlGearParaSet("all")
                m_uctrlGear.Draw()
                Me.UctrlImageView1.ImageZoomAll()
                Dim oGear As New gears_obj
                If (m_uctrlGear.p_Gear.GearGeoCal(oGear, 0) AndAlso _
                    m_uctrlGear.p_Gear.GearDrawEntities(oGear)) Then
                    Using New WaitCursor
                        ToolStripStatusLabel1.Text = clsGlobal.Rm.GetString("tsb_DrawGearParameter_ToolTipText", "Parameter ausgeben")
                        DrawGearParameterPeps(oGear)
                    End Using
                    ToolStripStatusLabel1.Text = ""

                    Dim oSate As FormWindowState = Me.WindowState
                    WinApi.ActivateWindow(Me.Handle)
                    If (oSate = System.Windows.Forms.FormWindowState.Minimized) Then Application.DoEvents()
                End If

            ElseIf (e.ClickedItem.Name = "CadZoom") Then
                GearZoomExtentsPeps()
            ElseIf (e.ClickedItem.Name = "CadUndo") Then
                GearDeletePeps()

            ElseIf (e.ClickedItem.Name = "Cancel") Then
                ' Close raises FormClosing, so the layout is still saved on cancel.
                Me.B_RetVal = False
                Me.S_Error = "Cancel"

                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
            ElseIf e.ClickedItem.Name = "SettingsSave" Then
                Using New WaitCursor
                    ' Saves the gear's current parameters without UpdateData or recalculation.
                    ' Exit Sub inside the Using still restores the cursor.
                    Gear.XmlParameterSave(xmlParameter, m_uctrlGear.p_Gear)
                    Exit Sub
                End Using
            ElseIf e.ClickedItem.Name = "LayoutDelete" Then
                ' Closes exactly like Cancel. The only difference the caller can see is S_Error,
                ' which is "LayoutDelete" here.
                Me.B_RetVal = False
                Me.S_Error = "LayoutDelete"

                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub dlgGear_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Test for the TAB key.
        Try
            ' Acts only when the dialog is shown modelessly. Tab with Shift alone is excluded,
            ' while Tab with other modifiers is still forwarded. Exceptions are ignored so that a
            ' key press never raises an error box.
            If Not Modal AndAlso e.KeyCode = Keys.Tab AndAlso e.Modifiers <> Keys.Shift Then
                m_uctrlGear.MyProcessDialogKey(e.KeyCode)
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
