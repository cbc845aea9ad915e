Imports System.Drawing
Imports System.Globalization
Imports TorteFen

''' <summary>
''' The gear calculation's jobs, driven as the dialog drives clsGear: ValPut of an entered value,
''' ParaCal of its key, then ValGetStdStr. Reference values from the textbook involute formulas for
''' m 2, z 20, alpha 20 deg (d 40, db 37.5877, W over 3 teeth 15.3209).
''' </summary>
Public Class GearCalcTests

    ''' <summary>
    ''' Mirrors one entry in the dialog: store the value, then recalculate from that key; the result
    ''' of ParaCal tells whether the value was accepted.
    ''' </summary>
    Private Shared Function Put(g As clsGear, key As String, v As Double) As Boolean
        g.ValPut(key, v, True)
        Return g.ParaCal(key)
    End Function

    Private Shared Function Num(g As clsGear, key As String) As Double
        ' Values are read as invariant-culture text, so the tests pass whatever the thread's
        ' culture is.
        Return Double.Parse(g.ValGetStdStr(key), CultureInfo.InvariantCulture)
    End Function

    ''' <summary>m, z and alpha 20 entered in that order; gt 1 is an internal gear.</summary>
    Private Shared Function NewGear(m As Double, z As Double, Optional gt As Integer = 0, Optional x As Double = 0) As clsGear
        Dim g As New clsGear
        ' The gear type goes first so sizes are read for the right type; m and z alone are not yet
        ' a full set, so only the third entry, alpha, is asserted.
        Put(g, "gt", gt) : Put(g, "m", m) : Put(g, "z", z)
        Assert.True(Put(g, "a", 20))
        If x <> 0 Then Assert.True(Put(g, "x", x))
        Return g
    End Function

    Private Shared Sub Near(expected As Double, actual As Double, Optional tol As Double = 0.000001)
        ' Both bounds are inclusive; the default tolerance of 1e-6 suits values in millimetres.
        Assert.InRange(actual, expected - tol, expected + tol)
    End Sub

    Private Shared Sub AssertError(g As clsGear, var As String, des As String)
        ' errvar holds the key of the rejected value and errdes begins with its allowed range.
        Assert.Equal(var, g.ValGetStdStr("errvar"))
        Assert.StartsWith(des, g.ValGetStdStr("errdes"))
    End Sub

    <Fact>
    Public Sub BaseGeometry_FromAnyThree_ExternalAndInternal_RangeErrors()
        Dim g = NewGear(2, 20)
        ' d = 2 × 20 = 40 and db = 40 cos 20° = 37.5877048314363, checked to 1e-10.
        Near(40, Num(g, "d")) : Near(37.5877048314363, Num(g, "db"), 0.0000000001)

        Dim h As New clsGear
        ' Any three base values complete the set: from d 40, db and z 20 follow m = 40 / 20 = 2
        ' and alpha = acos(db / d) = 20°.
        Put(h, "d", 40) : Put(h, "db", Num(g, "db")) : Assert.True(Put(h, "z", 20))
        Near(2, Num(h, "m")) : Near(20, Num(h, "a"))

        Dim r As New clsGear
        ' With gstd 1 the "m" value is a diametral pitch: 0.5 per unit gives d = z / 0.5 = 40, and
        ' m reads back as the 0.5 entered.
        Put(r, "gstd", 1) : Put(r, "m", 0.5) : Put(r, "z", 20) : Assert.True(Put(r, "a", 20))
        Near(0.5, Num(r, "m")) : Near(40, Num(r, "d"))

        Dim i = NewGear(2, 50, gt:=1)
        ' Internal gear with z 50: d = 100 and db = 100 cos 20° = 93.9692620785908.
        Near(100, Num(i, "d")) : Near(93.9692620785908, Num(i, "db"))

        Assert.False(Put(g, "z", 2))
        AssertError(g, "z", "3 <= z <= 10000")
        ' An internal gear in module mode reports the range of m, not of 1/m.
        Dim big As New clsGear
        ' m 150 and z 50 are stored without complaint; the range check shows when alpha completes
        ' the set.
        Put(big, "gt", 1) : Put(big, "m", 150) : Put(big, "z", 50) : Assert.False(Put(big, "a", 20))
        AssertError(big, "m", "0 < m <= 100")
    End Sub

    <Fact>
    Public Sub ProfileShift_EveryInputLeadsBackToX()
        Dim g = NewGear(2, 20, x:=0.25)
        ' s = m (pi/2 + 2 x tan a), e = pi m - s
        Near(0.5, Num(g, "v")) : Near(3.50556288785599, Num(g, "s")) : Near(2.77762241932359, Num(g, "e"))
        ' Computes the standard span and pin values on g so that tzw, tw, trd, trdm and trma can
        ' feed the inputs below.
        g.ParaCal("tw_std") : g.ParaCal("tr_std")
        ' Maps each input key to the key under which g holds the value; the measurement inputs
        ' come from g's t-prefixed results.
        Dim source As New Dictionary(Of String, String) From {
            {"v", "v"}, {"s", "s"}, {"e", "e"}, {"sb", "sb"}, {"eb", "eb"},
            {"zw", "tzw"}, {"w", "tw"}, {"rd", "trd"}, {"rdm", "trdm"}, {"rma", "trma"}}
        For Each keys In {"v", "s", "e", "sb", "eb", "zw w", "rd rdm", "rd rma", "rdm rma"}
            Dim h = NewGear(2, 20)
            Dim ok As Boolean
            For Each k In keys.Split(" "c)
                ' Keys of one group are entered in order into a fresh gear with x = 0; ok keeps
                ' only the result of the last key, which completes the group.
                ok = Put(h, k, Num(g, source(k)))
            Next
            Assert.True(ok, keys & ": " & h.ValGetStdStr("errdes"))
            ' Every group must lead back to the x of 0.25 that g was built with, within 1e-7.
            Near(0.25, Num(h, "x"), 0.0000001)
        Next
    End Sub

    <Fact>
    Public Sub TipAndRootDiameters_StandardLimitsEntered()
        Dim g = NewGear(2, 20, x:=0.25)
        ' da = d + 2 m (1 + x); df = d - 2 (m (1 - x) + c) with c 0.2
        Near(45, Num(g, "da")) : Near(36.6, Num(g, "df"))
        Assert.True(g.ParaCal("dadf_lim"))
        Assert.Equal("(da)(df)", g.ValGetStdStr("gpd"))
        ' The limit values set da to 46.7356554 and df to the base diameter 37.5877048; gpd lists
        ' both as set.
        Near(46.7356554, Num(g, "da"), 0.00001) : Near(37.5877048, Num(g, "df"), 0.00001)
        Assert.True(g.ParaCal("dadf_std"))
        Assert.True(Put(g, "da", 44.5))
        ' Entering da after the standard values changes da only; df stays 36.6.
        Near(44.5, Num(g, "da")) : Near(36.6, Num(g, "df"))
        Assert.False(Put(g, "da", 50))
        ' The allowed tip diameter lies between the base diameter and the limit found above.
        AssertError(g, "da", "37.5877048314363 < da < 46.7356")

        Dim i = NewGear(2, 50, gt:=1)
        ' For the internal gear the signs swap: da = 100 − 4 = 96 and df = 100 + 2 (2 + 0.2) =
        ' 104.4.
        Near(96, Num(i, "da")) : Near(104.4, Num(i, "df"))
    End Sub

    <Fact>
    Public Sub RoundingAndChamfers_WithLimits()
        Dim g = NewGear(2, 20)
        Assert.True(Put(g, "dar", 0.3)) : Assert.True(Put(g, "dfr", 0.5))
        ' gpbc lists the entered roundings, here with dfr before dar, not in the order they were
        ' entered.
        Assert.Equal("(dfr)(dar)", g.ValGetStdStr("gpbc"))
        Assert.False(Put(g, "dar", 5))
        AssertError(g, "dar", "0 < dar < 1.140040529")
        Put(g, "dar", 0.3) : Assert.False(Put(g, "dfr", 5))
        AssertError(g, "dfr", "0 < dfr < 1.219075961")
        ' A tip chamfer takes the place of the tip rounding.
        Put(g, "dfr", 0.5) : Assert.True(Put(g, "dafd", 0.2))
        Assert.False(Put(g, "dafa", 10))
        ' The range of the chamfer angle is reported in degrees, between about 21 and 88.
        AssertError(g, "dafa", "20.9816591886495 < dafa < 88.4508182873121")
        Assert.True(Put(g, "dafa", 45))
        ' The chamfer keys replace dar in gpbc, leaving dfr.
        Assert.Equal("(dafa)(dafd)(dfr)", g.ValGetStdStr("gpbc"))
        Assert.True(Put(g, "dffd", 0.3)) : Assert.True(Put(g, "dffa", 45))

        ' Internal gear: tip and root keys map onto each other, yet each keeps its own value.
        Dim i = NewGear(2, 50, gt:=1)
        Put(i, "dar", 0.5) : Assert.True(Put(i, "dfr", 0.5))
        Near(0.5, Num(i, "dar")) : Near(0.5, Num(i, "dfr"))
    End Sub

    <Fact>
    Public Sub SpanMeasurement_StandardAndEntered()
        Dim g = NewGear(2, 20)
        ' W = m cos a (pi (zw - 0.5) + z inv a)
        Assert.True(g.ParaCal("tw_std"))
        ' For zw 3: 2 × 0.939693 × (2.5π + 20 × 0.014904) = 15.3209.
        Near(3, Num(g, "tzw")) : Near(15.3208787519676, Num(g, "tw"), 0.0000001)
        Assert.True(Put(g, "tzw", 4))
        ' For zw 4: 2 × 0.939693 × (3.5π + 0.29808) = 21.2251.
        Near(21.2251416201547, Num(g, "tw"), 0.0000001)
        Assert.False(Put(g, "tzw", 7))
        AssertError(g, "tzw", "1 <= zw <= 6")
    End Sub

    <Fact>
    Public Sub PinMeasurement_StandardAndEntered()
        Dim g = NewGear(2, 20)
        ' inv aM = inv a + D/db - pi/(2z); pin circle db/cos aM; M = pin circle + D (even z)
        Assert.True(g.ParaCal("tr_std"))
        ' M = pin circle + D: 41.3069 + 3.4489 = 44.7558.
        Near(3.44889824386777, Num(g, "trd")) : Near(41.306928145666, Num(g, "trdm")) : Near(44.7558263895338, Num(g, "trma"))
        Assert.True(Put(g, "trd", 3.5))
        ' A 3.5 pin moves the pin circle out to 41.4293, and M = 41.4293 + 3.5 = 44.9293.
        Near(41.4292900174431, Num(g, "trdm"), 0.0000001) : Near(44.9292900174431, Num(g, "trma"), 0.0000001)
        Assert.False(Put(g, "trd", 9))
        AssertError(g, "trd", "2.39514374526071 < DM < 7.03818979745428")

        ' Odd tooth count, internal: the gear's own standard pins give back x = 0.
        Dim k = NewGear(2, 7, gt:=1)
        Assert.True(k.ParaCal("tr_std"))
        Dim h = NewGear(2, 7, gt:=1)
        Put(h, "rdm", Num(k, "trdm"))
        ' Pin circle first, then pin diameter; the second entry completes the pair, so its result
        ' is asserted.
        Assert.True(Put(h, "rd", Num(k, "trd")), h.ValGetStdStr("errdes"))
        Near(0, Num(h, "x"), 0.0000001)
    End Sub

    Private Shared Function Ends(e As Object) As Point3d()
        ' e is Object, so these members are bound late; an involute has no start or end point of
        ' its own, so the first and last points of its list serve.
        If TypeOf e Is GearEvolute Then Return {e.PVList(0).P, e.PVList(e.PVList.Count - 1).P}
        Return {e.StartPoint, e.EndPoint}
    End Function

    ''' <summary>
    ''' Only x and y count; the outline lies in one plane.
    ''' </summary>
    Private Shared Function Dist(p As Point3d, q As Point3d) As Double
        Return Math.Sqrt((p.x - q.x) ^ 2 + (p.y - q.y) ^ 2)
    End Function

    <Fact>
    Public Sub GeometryBuild_ClosedOutline_InvoluteWithinTolerance()
        ' The internal gear (z 50) runs first, then the external one (z 20), both with x 0.25.
        For Each gt In {1, 0}
            Dim g = NewGear(2, 20 + 30 * gt, gt, x:=0.25)
            Put(g, "dar", 0.3) : Put(g, "dfr", 0.5)
            Dim o As New gears_obj
            Assert.True(g.GearGeoCal(o, 0))
            Assert.True(g.GearDrawEntities(o))
            Dim ents = o.DrawEntities
            ' Two flanks per tooth, so z 20 needs 40 involutes and z 50 needs 100.
            Assert.Equal(CInt(2 * o.P.d_z), ents.Where(Function(e) TypeOf e Is GearEvolute).Count())
            For n = 0 To ents.Count - 1
                ' The end of each entity must meet the start of the next within 1e-6; Mod joins
                ' the last one back to the first, closing the outline.
                Assert.True(Dist(Ends(ents(n))(1), Ends(ents((n + 1) Mod ents.Count))(0)) < 0.000001, "gt " & gt & ": gap after entity " & n)
            Next
            ' Each chord of the involute x = rb (cos t + t sin t), y = rb (sin t - t cos t) stays
            ' within the tolerance of the curve.
            Dim rb = Num(g, "db") / 2, tol = o.P.d_EvTol
            Dim pts = o.tco_EvoluteList
            Assert.True(pts.Count > 3)
            For n = 0 To pts.Count - 2
                Dim p = pts(n).P, q = pts(n + 1).P
                ' A point at radius r on the involute has parameter t = sqrt(r² / rb² − 1); tm is
                ' the mean of the two ends' parameters.
                Dim tm = (Math.Sqrt((p.x ^ 2 + p.y ^ 2) / rb ^ 2 - 1) + Math.Sqrt((q.x ^ 2 + q.y ^ 2) / rb ^ 2 - 1)) / 2
                Dim mx = rb * (Math.Cos(tm) + tm * Math.Sin(tm)), my = rb * (Math.Sin(tm) - tm * Math.Cos(tm))
                ' The cross product divided by the chord length gives the distance of the curve
                ' point at tm from the chord line.
                Dim dev = Math.Abs((q.x - p.x) * (my - p.y) - (q.y - p.y) * (mx - p.x)) / Dist(p, q)
                ' Allows 5 % above the tolerance, as tm only approximates the point of largest
                ' deviation.
                Assert.True(dev <= tol * 1.05, "chord " & n & " deviates " & dev)
            Next
        Next
    End Sub

    <Fact>
    Public Sub ParameterFiles_XmlRoundTrip_AndTextFormat()
        Dim dir = Path.Combine(Path.GetTempPath(), "TorteFenTests")
        Directory.CreateDirectory(dir)
        Dim keys = "gt m z d a db x s e da df dar dfr dafd dafa tzw tw trd trdm trma evtol".Split(" "c)
        Dim g = NewGear(2, 50, gt:=1, x:=0.2)
        Put(g, "dar", 0.5) : Put(g, "dfr", 0.3) : g.ParaCal("tw_std") : g.ParaCal("tr_std")
        Dim f = Path.Combine(dir, "gear.xml")
        Assert.True(g.XmlParameterSave(f))
        Dim h As New clsGear
        ' The new gear is reset before loading, and ParaCal with an empty key then recalculates
        ' every value from what was loaded.
        h.GearReset(0)
        h.XmlParameterLoad(f)
        Assert.True(h.ParaCal(""))
        For Each k In keys
            ' Each listed value must match the saved gear within 1e-9.
            Near(Num(g, k), Num(h, k), 0.000000001)
        Next

        ' Geometry file: entities written and read back, saved under a comma-decimal culture.
        Dim o As New gears_obj, o2 As New gears_obj
        Put(g, "xcentre", 1.5)
        g.GearGeoCal(o, 0) : g.GearDrawEntities(o)
        Dim gf = Path.Combine(dir, "geometry.xml")
        ' Saved under de-DE but read back under the test's culture, so the read-back values show
        ' whether the file depends on the culture it was written in.
        InGerman(Sub() g.XmlGeometrySave(o, gf))
        g.XmlGeometryLoad(o2, gf)
        Assert.Equal(o.DrawEntities.Count, o2.DrawEntities.Count)
        Assert.Equal(o.DrawEntitiesTMRoller.Count, o2.DrawEntitiesTMRoller.Count)
        Near(o.P.d_z, o2.P.d_z) : Near(1.5, o2.P.d_XCentre)

        ' Text format, internal gear: s 3.5 and a tip rounding dar 0.5 as given.
        Dim t = Path.Combine(dir, "gear.txt")
        ' The text format is read by the same XmlParameterLoad; here only s 3.5 and the tip
        ' rounding dkr 0.5 are given beyond the base data.
        File.WriteAllText(t, String.Join(vbCrLf,
            "[GearParameter]", "Unit=0", "GearType=1", "m=2", "1/m=0.5", "z=50", "d=0", "a=20", "db=0",
            "[ControlParameter]", "GearParameter1=m;z;", "GearParameter2=a;", "ProfileParameter1=s;",
            "ExtraParameterSub2=r;",
            "[ExtraParameter]", "y=1", "c/m=0.2", "k=0", "Standard=1", "da=0", "df=0",
            "[ProfileModification]", "x=0", "s=3.5", "e=0", "sb=0", "eb=0",
            "[ProfileModificationSub]", "zW=0", "W=0", "DM=0", "d'M=0", "Mi=0",
            "[ExtraParameterSub]", "dkr=0.5", "dkfd=0", "dkfa=0", "dfr=0", "dffd=0", "dffa=0",
            "[MeasureParameter]", "zW=0", "W=0", "DM=0", "d'M=0", "Mi=0", "DMC=0",
            "[OutputParameter]", "NumberOfTeeth=0", "Geometry=0", "Tolerance=0.002", "FigureName=gear",
            "XCentre=0", "YCentre=0", "Angle=90"))
        Dim tg As New clsGear
        tg.GearReset(0)
        tg.XmlParameterLoad(t)
        Assert.True(tg.ParaCal(""), tg.ValGetStdStr("errdes"))
        Near(3.5, Num(tg, "s")) : Near(0.5, Num(tg, "dar"))
        ' x follows from s: 3.5 = 2 (1.5708 + 2 x × 0.36397) gives x = 0.1792 / 0.72794 =
        ' 0.246179.
        Near(0.246179, Num(tg, "x"), 0.000001)
    End Sub

    ''' <summary>Runs the action and closes the message boxes it shows.</summary>
    Private Shared Sub ClosingMessages(action As Action)
        Dim t As New Windows.Forms.Timer With {.Interval = 200}
        ' The timer ticks on the UI thread; a modal box runs its own message loop, so the tick
        ' still comes and closes every open form whose Modal is True.
        AddHandler t.Tick, Sub() Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().Where(Function(m) m.Modal).ToList().ForEach(Sub(m) m.Close())
        ' Stopped after the action so no later modal form is closed by it.
        t.Start() : action() : t.Stop()
    End Sub

    <Fact>
    Public Sub Settings_SaveAndLoadRoundTrip()
        Dim f = Path.Combine(Path.GetTempPath(), "TorteFenSettings-" & Guid.NewGuid().ToString("N") & ".xml")
        Dim s As New LorvotroLibSettings(f)
        ' Values of several types are stored: text, number, point, size, list, dictionary and
        ' arrays.
        s("Name") = "gear" : s("Width") = 1.5 : s("Pos") = New Point(10, 20) : s("Size") = New Size(3, 4)
        s("List") = New List(Of Integer) From {1, 2}
        s("Map") = New Dictionary(Of String, Integer) From {{"a", 1}}
        s("Bytes") = New Byte() {7, 8} : s("Ints") = New Integer() {5, 6}
        s.Save()
        Dim t As LorvotroLibSettings = Nothing
        ClosingMessages(Sub() t = New LorvotroLibSettings(f))
        ' The key is read as "name" though it was stored as "Name", so lookups ignore letter case.
        Assert.Equal("gear", t("name"))
        Assert.Equal(1.5, t("Width"))
        Assert.Equal(New Point(10, 20), t("Pos"))
        Assert.Equal(New Size(3, 4), t("Size"))
        Assert.Equal({1, 2}, CType(t("List"), List(Of Integer)))
        Assert.Equal(1, CType(t("Map"), Dictionary(Of String, Integer))("a"))
        Assert.Equal(New Byte() {7, 8}, CType(t("Bytes"), Byte()))
        Assert.Equal({5, 6}, CType(t("Ints"), Integer()))

        ' A value that fails to save (a list holding Nothing) leaves the file as the last save wrote it.
        t("Bad") = New List(Of Object) From {Nothing}
        ' The failed save shows a message, which ClosingMessages closes.
        ClosingMessages(Sub() t.Save())
        ClosingMessages(Sub() t = New LorvotroLibSettings(f))
        ' Width still reads 1.5 from the file written by the earlier save.
        Assert.Equal(1.5, t("Width"))
        File.Delete(f)
    End Sub

End Class
