Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports TorteFen

''' <summary>
''' What the dialog tests share: the shared documents in a temporary folder (named in Mono's
''' registry, as start.sh does), a fresh command record of the PepsApiCSharp stand-in, and the
''' dialog made, shown and clicked as Gear.Main and a person would.
''' </summary>
Friend Module DialogHost

    ''' <summary>
    ''' One folder per test process, named from the process id (for example TorteFenTests4711 under
    ''' the temp path), so runs in separate processes never share documents, records or registry
    ''' files.
    ''' </summary>
    Friend ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "TorteFenTests" & Process.GetCurrentProcess().Id)

    ''' <summary>
    ''' A module's constructor runs once, before any of its members is first used, so every test
    ''' that touches DialogHost finds this registry and user folder already in place.
    ''' </summary>
    Sub New()
        ' Mono keeps each registry key as a folder under MONO_REGISTRY_PATH, with the hive and the
        ' lower-cased key path as subfolders and the key's values in values.xml; this builds the
        ' key that names the shared documents folder.
        Dim key As String = Path.Combine(Root, "registry/LocalMachine/software/microsoft/windows/currentversion/explorer/shell folders")
        Directory.CreateDirectory(key)
        File.WriteAllText(Path.Combine(key, "values.xml"), "<values><value name=""Common Documents"" type=""string"">" & Root & "/docs</value></values>")
        ' Must be set before the registry is first read in this process, because ComDocsAppDir
        ' below resolves the shared documents folder through it to Root/docs.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Root, "registry"))
        ' The program runs with MONO_IOMAP=all (start.sh), which makes the user folder "User\name"
        ' the folder User/name; this run has no MONO_IOMAP, so both spellings name one folder.
        Dim appDir As String = clsGlobal.ComDocsAppDir()
        Dim userDir As String = Path.Combine(appDir, "User", Environment.UserName)
        Directory.CreateDirectory(userDir)
        ' On Linux a backslash is an ordinary file name character, so this is a single entry in
        ' appDir literally named "User\name"; the symbolic link makes it the same folder as
        ' User/name.
        Dim link As String = Path.Combine(appDir, "User\" & Environment.UserName)
        ' WaitForExit makes sure the link exists before any test opens the dialog; the check keeps
        ' a second run in the same Root from failing on an existing link.
        If Not Directory.Exists(link) Then Process.Start("ln", "-s """ & userDir & """ """ & link & """").WaitForExit()
    End Sub

    ''' <summary>A new empty command record file, named to the stand-in.</summary>
    Function NewRecord() As String
        ' The "N" format gives 32 hex digits without dashes, so each call names a new file and
        ' commands from an earlier test never show up in this one.
        Dim f As String = Path.Combine(Root, Guid.NewGuid().ToString("N") & ".txt")
        ' Only the variable is set and no file is created, so a test whose code records nothing
        ' reads an empty record through Recorded.
        Environment.SetEnvironmentVariable("PEPS_RECORD", f)
        Return f
    End Function

    Function Recorded(f As String) As String()
        ' A missing record file means no command was recorded, so an empty array is returned
        ' rather than an exception.
        Return If(File.Exists(f), File.ReadAllLines(f), New String() {})
    End Function

    Function TempFile(name As String) As String
        ' The GUID goes in front of the given name, for example "<32 hex digits>layout.xml", so
        ' the path ends as the caller asked and never collides with another test's file.
        Dim f As String = Path.Combine(Root, Guid.NewGuid().ToString("N") & name)
        ' Only Root is made sure to exist; the file itself is not created, so ShowDialog with this
        ' path starts from a missing layout or parameter file.
        Directory.CreateDirectory(Root)
        Return f
    End Function

    ''' <summary>As Gear.Main: localized (English unless a country is given), then the dialog with its files, shown (Load and Shown run).</summary>
    Function ShowDialog(layout As String, Optional parameter As String = "", Optional country As String = "044") As dlgGear
        ' Localizing before the dialog is constructed makes its texts come out in that language;
        ' "044" yields English and "049" German, as Country049_DialogInGerman_044_InEnglish
        ' checks.
        Gear.DllLocalize(country)
        Dim d As New dlgGear With {.xmlLayout = layout, .xmlParameter = parameter}
        d.Show()
        ' Show is not modal and returns at once; the five passes of DoEvents let queued messages,
        ' such as the Shown event, be handled before the test reads the controls.
        For i As Integer = 1 To 5 : Application.DoEvents() : Next
        Return d
    End Function

    Function Ctl(Of T As Control)(f As Control, name As String) As T
        ' Find with True also searches nested containers; with no match the (0) throws, and a
        ' control of another type fails the cast, so a misspelt name fails the test at once.
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    Function GearCtl(d As dlgGear) As uctrlGear
        Return Ctl(Of uctrlGear)(d, "uctrlGear")
    End Function

    ''' <summary>A value typed into a box and the box left.</summary>
    Sub Enter(u As uctrlGear, box As String, value As String)
        Dim tb As TextBox = Ctl(Of TextBox)(u, box)
        tb.Text = value
        ' Setting Text from code does not mark the box as edited by a user, so Modified is set
        ' afterwards, making any handler that checks it treat the value as typed.
        tb.Modified = True
        Raise(tb, "OnLeave", EventArgs.Empty)
    End Sub

    ''' <summary>Raises a control's event as Windows Forms does, through its On... method.</summary>
    Sub Raise(c As Object, method As String, e As EventArgs)
        ' GetMethod with NonPublic and Instance finds the protected On... method of the runtime
        ' type; a wrong name yields Nothing and a NullReferenceException, and an exception inside
        ' the handler comes back wrapped by Invoke.
        c.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {e})
    End Sub

    Sub EnterGear(u As uctrlGear, m As String, z As String)
        ' Module, then teeth, then a pressure angle of 20, the same order and angle as NewGear in
        ' GearCalcTests, so m 2 and z 20 give d 40 as there.
        Enter(u, "tb_m", m) : Enter(u, "tb_z", z) : Enter(u, "tb_a", "20")
    End Sub

    ''' <summary>A click on a toolbar item: the strip raises ItemClicked for it.</summary>
    Sub Click(strip As ToolStrip, item As String)
        ' Items looks the item up by its Name; raising OnItemClicked on the strip reaches
        ' ItemClicked handlers, not the item's own Click event.
        Raise(strip, "OnItemClicked", New ToolStripItemClickedEventArgs(strip.Items(item)))
    End Sub

    Function Status(d As dlgGear) As ToolStripItem
        ' The status line is the first item of StatusStrip1; tests read its Text and ForeColor.
        Return Ctl(Of StatusStrip)(d, "StatusStrip1").Items(0)
    End Function

    ''' <summary>Runs the action under a comma-decimal culture (de-DE), then puts the old one back.</summary>
    Sub InGerman(action As Action)
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE writes 1.5 as "1,5", so code that formats numbers with the current culture shows
        ' it; only CurrentCulture changes, not the UI culture that picks resources.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            action()
        Finally
            ' Restored in Finally so a failing action does not leave later tests on this thread
            ' under German number formats.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>What the control shows, as PNG bytes.</summary>
    Function Shot(c As Control) As Byte()
        ' A control with zero width or height makes the Bitmap constructor throw, so the
        ' comparison after shrinking the panel relies on the panel getting its size back.
        Using b As New Bitmap(c.Width, c.Height)
            c.DrawToBitmap(b, New Rectangle(0, 0, c.Width, c.Height))
            Return CType(New ImageConverter().ConvertTo(b, GetType(Byte())), Byte())
        End Using
    End Function

End Module

''' <summary>The jobs run through dlgGear and uctrlGear as Gear.Main joins them.</summary>
Public Class DialogTests

    <Fact>
    Public Sub Layout_WrittenOnClose_ReadBack_SwitchesThroughTheLayoutFile()
        ' The layout file does not exist yet, so the first dialog starts from default layout
        ' values.
        Dim layout As String = TempFile("layout.xml")
        Dim d As dlgGear = ShowDialog(layout)
        Dim u As uctrlGear = GearCtl(d)
        ' Before any layout is read, the long label text is shown.
        Assert.Equal("Module (m)", u.lb_m.Text.Trim())
        u.gb_p.Expanded = True : u.gb_m.Expanded = False
        d.Bounds = New Rectangle(10, 20, 600, 400)
        Ctl(Of SplitContainer)(d, "SplitContainer1").SplitterDistance = 300
        u.p_GearDir = Root
        ' Closing writes the window bounds, splitter, expanded groups and gear folder to the
        ' layout file.
        d.Close()

        ' Gear.Main hands /FontSize 10 /GearTextMode 0 on through the existing layout file.
        Gear.XmlLayoutSave(layout, "10", "0")
        d = ShowDialog(layout)
        u = GearCtl(d)
        Assert.Equal(New Rectangle(10, 20, 600, 400), d.Bounds)
        Assert.Equal(300, Ctl(Of SplitContainer)(d, "SplitContainer1").SplitterDistance)
        Assert.True(u.gb_p.Expanded) : Assert.False(u.gb_m.Expanded)
        Assert.Equal(Root, u.p_GearDir)
        ' The font size 10 handed on in the layout file is applied to the input boxes.
        Assert.Equal(10.0F, u.tb_m.Font.SizeInPoints)
        ' Text mode 0 shows only the short symbol "m" instead of "Module (m)".
        Assert.Equal("m", u.lb_m.Text.Trim())
        d.Close()
        ' The second close rewrites the file and keeps TextMode 0.
        Assert.Contains("<Gear TextMode=""0""", File.ReadAllText(layout))
    End Sub

    <Fact>
    Public Sub ParameterEntered_DerivedValuesAndMarks_KeysFiltered_RadioButtons()
        Dim d As dlgGear = ShowDialog("")
        Dim u As uctrlGear = GearCtl(d)
        EnterGear(u, "2", "20")
        ' d = m z = 2 × 20 = 40; db = d cos 20° = 40 × 0.9396926 = 37.5877.
        Assert.Equal("40", u.tb_d.Text)
        Assert.Equal("37.5877048314363", u.tb_db.Text)
        ' "* " marks a value entered by hand, two spaces a value derived from others.
        Assert.StartsWith("* ", u.lb_m.Text) : Assert.StartsWith("  ", u.lb_d.Text)

        Dim eb As String = u.tb_eb.Text
        u.rb_gti.Checked = True
        ' Switching to the internal gear type shows the former eb value as sb.
        Assert.Equal(eb, u.tb_sb.Text)
        u.rb_evgeos.Checked = True
        ' The spline involute button sets the stored evgeo parameter to 1.
        Assert.Equal(1, u.p_Gear.ValGetInt("evgeo"))

        Enter(u, "tb_z", "2")
        ' A value outside its range gets the "! " mark, and the range text goes into the box's
        ' Tag.
        Assert.StartsWith("! ", u.lb_z.Text)
        Assert.Equal("3 <= z <= 10000", u.tb_z.Tag)
        u.rb_gstda.Checked = True
        ' The marks "* " or "! " are trimmed, so only the label text for diametral pitch is
        ' compared.
        Assert.Equal("Diametral pitch (1/m)", u.lb_m.Text.TrimStart("*"c, "!"c, " "c))

        u.tb_m.Text = ""
        For Each c As Char In "5-e,"
            Dim k As New KeyPressEventArgs(c)
            Raise(u.tb_m, "OnKeyPress", k)
            ' Digits and the minus sign pass; "e" and the comma are swallowed (Handled True), so
            ' neither an exponent nor a comma decimal can be typed.
            Assert.Equal("e,".Contains(c), k.Handled)
        Next
        d.Close()
    End Sub

    <Fact>
    Public Sub Preview_DrawsTheGear_FaultyParameterInTheRedStatusLine()
        Dim d As dlgGear = ShowDialog("")
        Dim u As uctrlGear = GearCtl(d)
        EnterGear(u, "2", "20")
        Click(u.ts_g, "draw")
        Dim view As uctrlImageView = Ctl(Of uctrlImageView)(d, "UctrlImageView1")
        ' A width above 24 shows that a gear image was drawn; an empty status line means no
        ' parameter is faulty.
        Assert.True(view.Image.Width > 24)
        Assert.Equal("", Status(d).Text)
        ' The panel shrunk to nothing, as when the form is minimized, and docked back to its size.
        Dim panel As Control = Ctl(Of Control)(view, "Panel1")
        Dim shown As Byte() = Shot(panel)
        panel.Size = Size.Empty
        ' The picture after shrinking must equal the one before byte for byte.
        Assert.Equal(shown, Shot(panel))

        Enter(u, "tb_z", "2")
        Click(u.ts_g, "draw")
        ' The faulty parameter's name and range appear in the status line, shown in Tomato.
        Assert.Equal("! z: 3 <= z <= 10000", Status(d).Text)
        Assert.Equal(Color.Tomato, Status(d).ForeColor)
        d.Close()
    End Sub

    <Fact>
    Public Sub GroupButtons_StandardLimitAndReset()
        Dim d As dlgGear = ShowDialog("")
        Dim u As uctrlGear = GearCtl(d)
        EnterGear(u, "2", "20")
        Enter(u, "tb_da", "43")
        Assert.Equal("43", u.tb_da.Text)
        Click(u.ts_d, "std")
        ' The standard tip diameter for x = 0 is d + 2 m = 40 + 4 = 44, replacing the entered 43.
        Assert.Equal("44", u.tb_da.Text)
        Click(u.ts_d, "lim")
        Assert.NotEqual("44", u.tb_da.Text)
        Click(u.ts_m, "reset")
        ' Reset on the module group clears z back to 0 and removes m from the stored parameters.
        Assert.Equal("0", u.tb_z.Text)
        Assert.False(u.p_Gear.ParaExists("m"))
        d.Close()
    End Sub

    <Fact>
    Public Sub ParameterFiles_SavedAndLoadedAtStart_SettingsSave_Cancel()
        Dim file As String = TempFile("gear.xml")
        Dim d As dlgGear = ShowDialog("")
        Dim u As uctrlGear = GearCtl(d)
        ' m 3 and z 17 give d = 3 × 17 = 51, which the second dialog shows after loading the file.
        EnterGear(u, "3", "17")
        u.p_Gear.XmlParameterSave(file)
        d.Close()

        Dim allUser As String = TempFile("all.xml")
        FileCopy(file, allUser)
        ' The second argument makes the dialog load its parameters from this file at start.
        d = ShowDialog("", allUser)
        u = GearCtl(d)
        Assert.Equal("17", u.tb_z.Text) : Assert.Equal("51", u.tb_d.Text)
        Enter(u, "tb_evtol", "0.01")
        Click(u.ts_g, "SettingsSave")
        ' SettingsSave writes into the parameter file the dialog was opened with.
        Assert.Contains("evtol=""0.01""", IO.File.ReadAllText(allUser))
        Click(u.ts_g, "Cancel")
        Assert.Equal("Cancel", d.S_Error)
        ' Cancel leaves the result False with the error text "Cancel".
        Assert.False(d.B_RetVal)
    End Sub

    <Fact>
    Public Sub Resources_CountryToLanguage_CultureFallback_DefaultsAndFormat()
        Assert.Equal("de-DE", LorvotroLibResourceManager.GetLanguageFromCountry("049", "en-US"))
        ' A leading plus sign is accepted in the country code.
        Assert.Equal("en-GB", LorvotroLibResourceManager.GetLanguageFromCountry("+44", "en-US"))
        ' An unknown country falls back to the default language given.
        Assert.Equal("en-US", LorvotroLibResourceManager.GetLanguageFromCountry("999", "en-US"))
        Gear.DllLocalize("049")
        Assert.Equal("de-DE", Threading.Thread.CurrentThread.CurrentUICulture.Name)
        Dim rm As LorvotroLibResourceManager = clsGlobal.Rm
        Assert.Equal("Grunddaten", rm.GetString("gb_m_Text", "m"))
        Assert.Equal("x", rm.GetString("no_such_key", "x"))
        ' A missing key uses the default text as the format string, so "? {0} {1}" with "*" and
        ' "2" gives "? * 2".
        Assert.Equal("? * 2", rm.GetString("no_such_key", "? {0} {1}", New Object() {"*", "2"}))
        ' The column marker /C[34] stays in the text here; mdlPeps.SetChrCountInStr turns such
        ' markers into spaces.
        Assert.Equal("* Modul m/C[34]2", rm.GetString("msg_5031", "", New Object() {"*", "2"}))
        Assert.NotNull(rm.GetImage("Icon_Ok"))
    End Sub

    <Fact>
    Public Sub Country049_DialogInGerman_044_InEnglish()
        Dim d As dlgGear = ShowDialog("", country:="049")
        Assert.Equal("Evolventenzahnrad nach DIN 3960", d.Text)
        Assert.Equal("Grunddaten", GearCtl(d).gb_m.Text)
        Assert.Equal("Zähnezahl (z)", GearCtl(d).lb_z.Text.Trim())
        d.Close()
        d = ShowDialog("", country:="044")
        Assert.Equal("Basic data", GearCtl(d).gb_m.Text)
        Assert.Equal("Number of teeth (z)", GearCtl(d).lb_z.Text.Trim())
        d.Close()
    End Sub

End Class
