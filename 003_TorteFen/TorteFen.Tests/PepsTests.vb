Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports TorteFen

''' <summary>
''' The CAD buttons of the dialog, through mdlPeps into the
''' PepsApiCSharp stand-in, read back from its command record.
''' </summary>
Public Class PepsTests

    Private Shared Function Ids(lines As String(), pattern As String) As List(Of Integer)
        ' Collects the first capture group of each matching line as a number, in the order of the
        ' record.
        Return lines.Select(Function(l) Regex.Match(l, pattern)).Where(Function(m) m.Success).Select(Function(m) CInt(m.Groups(1).Value)).ToList()
    End Function

    <Fact>
    Public Sub Ok_DrawsOneCurvePerEntity_ThenTheFigure_AndSavesTheParameters()
        Dim rec As String = NewRecord()
        Dim par As String = TempFile("all.xml")
        Dim d As dlgGear = ShowDialog("", par)
        Dim u As uctrlGear = GearCtl(d)
        EnterGear(u, "2", "12")
        Dim o As New gears_obj
        Assert.True(u.p_Gear.GearGeoCal(o, 0) AndAlso u.p_Gear.GearDrawEntities(o))
        ' Only arcs, lines and involutes count, each drawn as one curve.
        Dim entities As Integer = o.DrawEntities.Where(Function(e) TypeOf e Is GearArc OrElse TypeOf e Is GearLine OrElse TypeOf e Is GearEvolute).Count()

        Click(u.ts_g, "Ok")
        Dim lines As String() = Recorded(rec)
        Dim curves As List(Of Integer) = Ids(lines, "^k(\d+) e X")
        Assert.Equal(entities, curves.Count)
        ' The curve ids must follow one another, starting at the first id.
        Assert.Equal(Enumerable.Range(curves(0), entities), curves)
        ' The joined element takes the next id after the last curve.
        Dim k As Integer = curves.Last() + 1
        Dim fig As String = u.tb_figurename.Text
        ' The line that joins the range from the first to the last curve into element k.
        Dim i As Integer = Array.IndexOf(lines, "K" & k & " K" & curves(0) & ">" & curves.Last() & "  EK")
        ' After joining, each single curve is deleted in the same order.
        Assert.Equal(curves.Select(Function(c) "del K" & c), lines.Skip(i + 1).Take(entities))
        ' Then the figure is defined, appended, inserted at m1000 turned by 90 inside an undo
        ' bracket, and the joined element is deleted.
        Assert.Equal(New String() {"figure start " & fig & " x0 y0 z0", "figure end", "window 1", "fig append " & fig & " K" & k,
                     "set m1000", "rot m1000 z 90", "dfm undo start", "fig insert " & fig & " m1000", "dfm undo end",
                     "window 0", "del k" & k, "window 1", "view e"}, lines.Skip(i + 1 + entities))
        Assert.Contains("figurename=""" & fig & """", File.ReadAllText(par))
        d.Close()
    End Sub

    <Fact>
    Public Sub Ok_SplineInvolutes_TranslationWithoutRotation()
        Dim rec As String = NewRecord()
        Dim d As dlgGear = ShowDialog("")
        Dim u As uctrlGear = GearCtl(d)
        EnterGear(u, "2", "12")
        u.rb_evgeos.Checked = True
        Enter(u, "tb_angle", "0") : Enter(u, "tb_xcentre", "5") : Enter(u, "tb_ycentre", "-3")
        Click(u.ts_g, "Ok")
        Dim lines As String() = Recorded(rec)
        Dim splines As List(Of Integer) = Ids(lines, "^spline k(\d+) b[ -][\d.]+ g\1 b[ -][\d.]+$")
        ' z 12 gives 24 splines, two flanks per tooth; \1 requires the same number after k and g
        ' in a line.
        Assert.Equal(24, splines.Count)
        Assert.Equal(splines, Ids(lines, "^g(\d+) X"))
        Assert.Equal(splines, Ids(lines, "^del g(\d+)$"))
        Assert.DoesNotContain(lines, Function(l) l.StartsWith("rot "))
        ' With angle 0 no rot line is written, only the move by x 5 and y −3.
        Assert.Contains("TRA m1000 x 5 y-3", lines)
        d.Close()
    End Sub

    <Fact>
    Public Sub DrawParameters_TableOnLayerGearInformation_FromTheMsgResources()
        Dim rec As String = NewRecord()
        Dim d As dlgGear = ShowDialog("")
        Dim u As uctrlGear = GearCtl(d)
        EnterGear(u, "2", "20")
        ' Under a comma-decimal culture the commands still carry decimal points.
        InGerman(Sub() Click(u.ts_g, "DrawGearParameter"))
        Dim lines As String() = Recorded(rec)
        ' The table is drawn on the layer GearInformation in colour r.
        Assert.Equal(New String() {"LAY CH GearInformation", "LAY COL r"}, lines.Take(2))
        Assert.StartsWith("tex h 0.75175409662872", lines(2))
        ' Entered values carry the "* " mark, and the column marker has turned into spaces before
        ' the value.
        Dim i As Integer = Array.IndexOf(lines, "wri $1 '* Module m                        2'")
        Assert.StartsWith("tex x-36.8359507348", lines(i + 1))
        Assert.Contains("wri $1 '  Reference diameter d            40'", lines)
        ' Afterwards the layer goes back to 0 with colour m.
        Assert.Equal(New String() {"LAY CH 0", "LAY COL m", "red", "window 1", "view e"}, lines.Skip(lines.Length - 5))
        d.Close()
    End Sub

    <Fact>
    Public Sub CadZoomAndUndo()
        Dim rec As String = NewRecord()
        Dim d As dlgGear = ShowDialog("")
        Click(GearCtl(d).ts_g, "CadZoom")
        Click(GearCtl(d).ts_g, "CadUndo")
        ' Zoom records "view e" then "red"; undo records "macro und" then "red".
        Assert.Equal(New String() {"view e", "red", "macro und", "red"}, Recorded(rec))
        d.Close()
    End Sub

    <Fact>
    Public Sub Rules_ColumnMarkers_FigureNameFromTheHost()
        ' "/C[10]" pads the text before it to 10 characters: "Module" has 6, so 4 spaces follow; a
        ' lower-case c works too.
        Assert.Equal("Module    2.5", mdlPeps.SetChrCountInStr("Module/C[10]2.5"))
        Assert.Equal("a b", mdlPeps.SetChrCountInStr("a/c[2]b"))
        NewRecord()
        ' With a fresh record, the name comes back with 001 in place of the given 007.
        Assert.Equal("wheel_001", mdlPeps.GetPepsFigureName("wheel_007"))
    End Sub

End Class
