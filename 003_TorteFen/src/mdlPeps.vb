' Drives a PEPS session through text commands to draw a gear's tooth contour as a positioned
' figure and to print its parameter list as text. DrawGearPeps creates the module-level ID list,
' lets GearDrawContour emit one PEPS curve per arc, evolute or line and record its ID, then builds
' one curve from the first-to-last ID range. It deletes the parts, puts the result into a named
' figure under rotation and translation, and drops the list again. DrawGearParameterPeps fills a
' DataTable of message IDs, marker flags and values, writes each row as text on its own layer,
' then switches to a temporary layer. The remaining helpers format numbers with a decimal point,
' pad text at column markers, derive unique figure names and send redraw or zoom commands.
Option Strict Off
Option Explicit On

Imports PepsApiCSharp
Imports System.Data


Module mdlPeps

    '*******************************************************************************************************
    ' Inhalt: Programm Invokation
    '
    '
    '*******************************************************************************************************

    Private m_ListPepsCurve As List(Of Integer)                                                             ' enthält die ID der Pepskurven

#Region "Peps 3"

    ''' <summary>
    ''' Steps must run in this order. The contour curves must exist before the combined curve is
    ''' built from their ID range. The parts can only be deleted after that, and the combined curve
    ''' must sit in the figure before its construction copy is removed. o_Gear is only read, never
    ''' reassigned.
    ''' </summary>
    Sub DrawGearPeps(ByRef o_Gear As gears_obj)

        Dim I_WindowHandel As Integer
        Dim I_PepsCurve As Integer

        ' The handle from PepsGetWnd is converted to Integer and wrapped in an IntPtr so
        ' WinApi.ActivateWindow can bring that window forward before any command is sent.
        I_WindowHandel = CInt(General.PepsGetWnd(2))                                                ' Windowhandel ermitteln
        WinApi.ActivateWindow(New IntPtr(I_WindowHandel))                                                       ' Windowhandel aktivieren

        ' The list is created fresh for each call because GearDrawContour appends to it and would
        ' throw on Nothing. If the drawing list holds no arc, evolute or line, it stays empty and
        ' reading its first element below throws ArgumentOutOfRangeException.
        m_ListPepsCurve = New List(Of Integer)

        ' i_EvGeo 0 sends evolutes as polygon curves through their points, and any other value
        ' sends them as splines. This matches the polygon/spline rows 146/147 in the parameter
        ' table.
        If o_Gear.P.i_EvGeo = 0 Then
            GearDrawContour(o_Gear.DrawEntities, False)
        Else
            GearDrawContour(o_Gear.DrawEntities, True)
        End If

        ' PEPS-Kurve bilden
        I_PepsCurve = General.PepsGetFreeID(28)
        ' PEPS-Kurve nur übergeben - muß im Hintergrund bleiben (K) 
        General.PepsCommand("K" + I_PepsCurve.ToString + " K" + m_ListPepsCurve(0).ToString + ">" + _
                    m_ListPepsCurve(m_ListPepsCurve.Count - 1).ToString + "  EK")
        ' Every recorded part is removed, including the curves rebuilt from splines, once the
        ' combined curve referencing their range has been built.
        For Each intEle As Integer In m_ListPepsCurve
            General.PepsCommand("del K" + intEle.ToString)                                          ' einzelne Kurven löschen (die Kurven K 1,2,3 haben keine DatenID)
        Next

        Dim S_FigureName As String
        S_FigureName = o_Gear.P.s_FigureName

        ' The figure is opened and closed empty at the origin; its content is added afterwards by
        ' the append and insert commands.
        General.PepsCommand("figure start " + S_FigureName + " x0 y0 z0")                           ' Figur beginnen
        General.PepsCommand("figure end")

        General.PepsCommand("window 1")                                                             ' Hack bei der Generierung der Figur
        General.PepsCommand("fig append " + S_FigureName + " K" + I_PepsCurve.ToString)

        ' m1000 is the target of the following rot and TRA commands and is then inserted into the
        ' figure, so the transformations apply to what is inserted.
        General.PepsCommand("set m1000")

        ' Rotation
        If o_Gear.P.d_Angle Then
            ' Reached for any nonzero d_Angle, because with Option Strict Off the Double condition
            ' converts to True when nonzero. Str puts a leading space before positive numbers, so
            ' 30 yields "rot m1000 z 30".
            General.PepsCommand("rot m1000 z" + Str(o_Gear.P.d_Angle))
        End If
        ' Translation
        If o_Gear.P.d_XCentre <> 0 OrElse o_Gear.P.d_YCentre <> 0 Then
            ' Sent only when at least one centre coordinate is nonzero. For example, centre (10,
            ' 0) gives "TRA m1000 x 10 y 0".
            General.PepsCommand("TRA m1000 x" + Str(o_Gear.P.d_XCentre) + " y" + Str(o_Gear.P.d_YCentre))
        End If

        ' The insert is bracketed by undo start and end, so it is recorded as one undoable step.
        General.PepsCommand("dfm undo start")                                                       ' Truck für das undo start (setzen von m1000 in figure zu muß alles weg)
        General.PepsCommand("fig insert " + S_FigureName + " m1000")
        General.PepsCommand("dfm undo end")

        ' With window 0 active, the standalone combined curve is deleted now that the figure holds
        ' it.
        General.PepsCommand("window 0")                                                             ' Konstruktionshilflinien löschen
        General.PepsCommand("del k" + I_PepsCurve.ToString)


        ' Switches back to window 1 and zooms to extents so the new figure is visible.
        General.PepsCommand("window 1")
        General.PepsCommand("view e")
        ' The list is released, so GearDrawContour works only while a DrawGearPeps call is in
        ' progress.
        m_ListPepsCurve = Nothing

    End Sub

    ''' <summary>
    ''' Zeichnen des Zahnkontur in PEPS
    ''' </summary>
    Private Function GearDrawContour(ByVal objList As List(Of Object), ByVal bolEvSpline As Boolean) As Boolean

        Dim I_Count As Integer
        Dim I_PepsCurve As Integer

        ' Walks the entities in list order. Each arc, evolute or line gets a new ID from
        ' PepsGetFreeID(28), appended to m_ListPepsCurve in that same order. Objects of any other
        ' type are skipped without a curve, and the function returns True in every completed case.
        For I_Count = 0 To objList.Count - 1
            Dim obj As Object = objList(I_Count)
            If TypeOf obj Is GearArc Then
                Dim gArc As GearArc = obj

                I_PepsCurve = General.PepsGetFreeID(28)
                m_ListPepsCurve.Add(I_PepsCurve)
                ' Both arc branches open curve k<id> at the start point. They differ only in the
                ' segment command, "T" for clockwise and "A" otherwise, each followed by the end
                ' point and then the centre point.
                If gArc.Clockwise Then
                    General.PepsCommand("k" + m_ListPepsCurve(m_ListPepsCurve.Count - 1).ToString + " e X" + Str(gArc.KKStartPoint.x) + " Y" + Str(gArc.KKStartPoint.y))   ' KK-Anfangspunkt
                    General.PepsCommand("T X" + Str(gArc.KKEndPoint.x) + " Y" + Str(gArc.KKEndPoint.y) + " X" + Str(gArc.CenterPoint.x) + " Y" + Str(gArc.CenterPoint.y))  ' Mittelpunktsbogen
                Else
                    General.PepsCommand("k" + m_ListPepsCurve(m_ListPepsCurve.Count - 1).ToString + " e X" + Str(gArc.KKStartPoint.x) + " Y" + Str(gArc.KKStartPoint.y))   ' KK-Anfangspunkt
                    General.PepsCommand("A X" + Str(gArc.KKEndPoint.x) + " Y" + Str(gArc.KKEndPoint.y) + " X" + Str(gArc.CenterPoint.x) + " Y" + Str(gArc.CenterPoint.y))  ' Mittelpunktsbogen
                End If
                ' "ek" closes the curve opened by "k<id> e" before the next entity starts its own.
                General.PepsCommand("ek")
            ElseIf TypeOf obj Is GearEvolute Then
                Dim ev As GearEvolute = obj
                ' In spline mode the points go first into a point chain g<id>. A spline curve
                ' k<id> with the same number is then built from it, using start and end tangent
                ' angles converted from radians to degrees. For example, a tangent of π/2 is sent
                ' as " 90".
                If bolEvSpline Then
                    Dim I_PepsSpline As Integer

                    I_PepsSpline = General.PepsGetFreeID(28)

                    m_ListPepsCurve.Add(I_PepsSpline)
                    ' PVList must hold at least one point, since its first element is read
                    ' unguarded. With exactly one point the loop below sends nothing more.
                    General.PepsCommand("g" + m_ListPepsCurve(m_ListPepsCurve.Count - 1).ToString + _
                        " X" + Str(ev.PVList(0).P.x) + " Y" + Str(ev.PVList(0).P.y))
                    For I_Index As Integer = 1 To ev.PVList.Count - 1
                        General.PepsCommand("X" + Str(ev.PVList(I_Index).P.x) + " Y" + Str(ev.PVList(I_Index).P.y))
                    Next
                    General.PepsCommand("eg")

                    General.PepsCommand("spline k" + m_ListPepsCurve(m_ListPepsCurve.Count - 1).ToString + " b" + _
                        Str(ev.StartTangente * 180 / Math.PI) + _
                        " g" + m_ListPepsCurve(m_ListPepsCurve.Count - 1).ToString + _
                        " b" + Str(ev.EndTangente * 180 / Math.PI) + "")
                    ' Only the helper point chain is deleted. The spline curve k with the same
                    ' number stays and is what the recorded ID refers to.
                    General.PepsCommand("del g" + m_ListPepsCurve(m_ListPepsCurve.Count - 1).ToString)
                Else
                    ' In polygon mode the same evolute points become vertices of a plain curve
                    ' k<id>, joined by straight segments.
                    I_PepsCurve = General.PepsGetFreeID(28)
                    m_ListPepsCurve.Add(I_PepsCurve)
                    General.PepsCommand("k" + m_ListPepsCurve(m_ListPepsCurve.Count - 1).ToString + " e X" + Str(ev.PVList(0).P.x) + " Y" + Str(ev.PVList(0).P.y))
                    For I_Index As Integer = 1 To ev.PVList.Count - 1
                        General.PepsCommand("X" + Str(ev.PVList(I_Index).P.x) + " Y" + Str(ev.PVList(I_Index).P.y))
                    Next
                    General.PepsCommand("ek")
                End If
            ElseIf TypeOf obj Is GearLine Then
                Dim gLine As GearLine = obj
                I_PepsCurve = General.PepsGetFreeID(28)
                m_ListPepsCurve.Add(I_PepsCurve)
                ' A straight line is opened, given both end points and closed in a single command.
                General.PepsCommand("k" + m_ListPepsCurve(m_ListPepsCurve.Count - 1).ToString + " e X" + Str(gLine.StartPoint.x) + " Y" + Str(gLine.StartPoint.y) + _
                        " X" + Str(gLine.EndPoint.x) + " Y" + Str(gLine.EndPoint.y) + " ek")
            End If
        Next I_Count
        Return True
    End Function


    ''' <summary>
    ''' Ausgabe der Verzahnungsparameter als Text für Peps (Figuraldruck-Bug)
    ''' </summary>
    Sub DrawGearParameterPeps(ByRef o_Gear As gears_obj)

        ' Parameter text goes onto layer "GearInformation" in colour "r". Afterwards layer "0" in
        ' colour "m" is activated for the contour drawn later.
        Dim S_LayerName As String = "GearInformation"
        Dim S_LayerColor As String = "r"
        Dim S_LayerTempName As String = "0"
        Dim S_LayerTempColor As String = "m"

        SetPepsLayer(S_LayerName, S_LayerColor)

        ' Tabelle mit Verzahnungsparameterdatensatz erzeugen
        Dim oDataTable As New DataTable
        ' I_Id selects the resource message, S_Status holds "*" or " " as the message's first
        ' argument, and S_Value holds the formatted number as its second.
        With oDataTable
            .Columns.Add("I_Id", GetType(Integer))
            .Columns.Add("S_Status", GetType(String))
            .Columns.Add("S_Value", GetType(String))
        End With

        Dim I_index As Long = 0
        ' A row with I_Id 0 is a separator: the output loop prints nothing for it but still moves
        ' down one text line.
        Dim S_Status As String = String.Empty                                           ' I_Id < 10 Titel  " " nur Text! * Gear relevant 
        Dim S_Value As String = String.Empty

        ' Basis Stamm
        If o_Gear.P.i_GStd = 0 Then
            ' The base standard only chooses which message text appears (10 or 11); both rows are
            ' marked "*".
            I_index = 10
            S_Status = "*"
            S_Value = ""
        Else
            I_index = 11
            S_Status = "*"
            S_Value = ""
        End If
        oDataTable.Rows.Add(I_index, S_Status, S_Value)
        ' Verzahnungsart GT oder GS
        If o_Gear.P.i_GT = 0 Then
            I_index = 20
            S_Status = "*"
            S_Value = ""
        Else
            I_index = 21
            S_Status = "*"
            S_Value = ""
        End If
        ' Gear Parameter
        oDataTable.Rows.Add(I_index, S_Status, S_Value)
        ' Each group begins with a separator row followed by a heading row (here 30), both without
        ' a value.
        I_index = 0
        S_Status = " "
        S_Value = ""
        oDataTable.Rows.Add(I_index, S_Status, S_Value)
        I_index = 30
        S_Status = " "
        S_Value = ""
        oDataTable.Rows.Add(I_index, S_Status, S_Value)
        ' The "*" marker shows whether the tag "(m)" occurs in s_GP. The same pattern marks the
        ' following values against s_GP, s_GPV and s_GPD.
        If o_Gear.P.s_GP.IndexOf("(m)") = -1 Then
            S_Status = " "
        Else
            S_Status = "*"
        End If
        ' The same modulus value is printed under message 31 or 32, depending on i_GStd.
        If o_Gear.P.i_GStd = 0 Then
            I_index = 31
            S_Value = RealToString(o_Gear.P.d_m)
        Else
            I_index = 32
            S_Value = RealToString(o_Gear.P.d_m)
        End If
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        If o_Gear.P.s_GP.IndexOf("(z)") = -1 Then
            S_Status = " "
        Else
            S_Status = "*"
        End If
        I_index = 33
        S_Value = RealToString(o_Gear.P.d_z)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        If o_Gear.P.s_GP.IndexOf("(d)") = -1 Then
            S_Status = " "
        Else
            S_Status = "*"
        End If
        I_index = 34
        S_Value = RealToString(o_Gear.P.d_d)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        If o_Gear.P.s_GP.IndexOf("(a)") = -1 Then
            S_Status = " "
        Else
            S_Status = "*"
        End If
        I_index = 35
        S_Value = RealToString(o_Gear.P.d_a)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        If o_Gear.P.s_GP.IndexOf("(db)") = -1 Then
            S_Status = " "
        Else
            S_Status = "*"
        End If
        I_index = 36
        S_Value = RealToString(o_Gear.P.d_db)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)


        ' Zahnweiten
        I_index = 0
        S_Status = " "
        S_Value = ""
        oDataTable.Rows.Add(I_index, S_Status, S_Value)
        I_index = 40
        S_Status = " "
        S_Value = ""
        oDataTable.Rows.Add(I_index, S_Status, S_Value)
        If o_Gear.P.s_GPV.IndexOf("(x)") = -1 Then
            S_Status = " "
        Else
            S_Status = "*"
        End If
        I_index = 41
        S_Value = RealToString(o_Gear.P.d_x)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        If o_Gear.P.s_GPV.IndexOf("(s)") = -1 Then
            S_Status = " "
        Else
            S_Status = "*"
        End If
        I_index = 42
        S_Value = RealToString(o_Gear.P.d_s)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        If o_Gear.P.s_GPV.IndexOf("(e)") = -1 Then
            S_Status = " "
        Else
            S_Status = "*"
        End If
        I_index = 43
        S_Value = RealToString(o_Gear.P.d_e)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        If o_Gear.P.s_GPV.IndexOf("(sb)") = -1 Then
            S_Status = " "
        Else
            S_Status = "*"
        End If
        I_index = 44
        S_Value = RealToString(o_Gear.P.d_sb)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        If o_Gear.P.s_GPV.IndexOf("(eb)") = -1 Then
            S_Status = " "
        Else
            S_Status = "*"
        End If
        I_index = 45
        S_Value = RealToString(o_Gear.P.d_eb)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)
        ' Verzahnung Zahnweite obere Grenze
        If (o_Gear.P.s_GPV.IndexOf("(zw)") > -1) Or (o_Gear.P.s_GPV.IndexOf("(w)") > -1) Then
            I_index = 50
            S_Status = " "
            S_Value = ""
            oDataTable.Rows.Add(I_index, S_Status, S_Value)

            ' Referenzdurchmesser
            I_index = 51
            S_Status = "*"
            S_Value = RealToString(o_Gear.P.d_zw)
            oDataTable.Rows.Add(I_index, S_Status, S_Value)

            ' Referenzzahnweite
            I_index = 52
            S_Status = "*"
            S_Value = RealToString(o_Gear.P.d_w)
            oDataTable.Rows.Add(I_index, S_Status, S_Value)
        End If
        ' Verzahnung Zahnweiten untere Grenze
        If (o_Gear.P.s_GPV.IndexOf("(rd)") > -1 Or o_Gear.P.s_GPV.IndexOf("(rdm)") > -1 Or o_Gear.P.s_GPV.IndexOf("(rma)") > -1) Then
            ' The group 60 appears if any one of the three tags is present, and each row is then
            ' marked by its own tag. Messages 62 and 64 are never used, and the i_GT flag picks 65
            ' or 66 for the same d_rma value.
            I_index = 60
            S_Status = " "
            S_Value = ""
            oDataTable.Rows.Add(I_index, S_Status, S_Value)

            If o_Gear.P.s_GPV.IndexOf("(rd)") = -1 Then
                S_Status = " "
            Else
                S_Status = "*"
            End If
            I_index = 61
            S_Value = RealToString(o_Gear.P.d_rd)
            oDataTable.Rows.Add(I_index, S_Status, S_Value)

            If o_Gear.P.s_GPV.IndexOf("(rdm)") = -1 Then
                S_Status = " "
            Else
                S_Status = "*"
            End If
            I_index = 63
            S_Value = RealToString(o_Gear.P.d_rdm)
            oDataTable.Rows.Add(I_index, S_Status, S_Value)

            If o_Gear.P.s_GPV.IndexOf("(rma)") = -1 Then
                S_Status = " "
            Else
                S_Status = "*"
            End If
            If o_Gear.P.i_GT = 0 Then
                I_index = 65
                S_Value = RealToString(o_Gear.P.d_rma)
            Else
                I_index = 66
                S_Value = RealToString(o_Gear.P.d_rma)
            End If
            oDataTable.Rows.Add(I_index, S_Status, S_Value)
        End If
        ' Zahnspiel
        I_index = 0
        ' The heading for group 70 is printed with no value rows beneath it.
        S_Status = " "
        S_Value = ""
        oDataTable.Rows.Add(I_index, S_Status, S_Value)
        I_index = 70
        S_Status = " "
        S_Value = ""
        oDataTable.Rows.Add(I_index, S_Status, S_Value)


        ' Bezugsprofil 
        ' Die Parameter kommen noch aus den MasterGear Parametern

        Dim d_vp As Double = 1
        ' Reference profile values are 1, 0.2 and 0, compared by exact Double equality. A row is
        ' marked "*" only when the gear value differs: d_c 0.25 gives "*", while d_c 0.2 gives "
        ' ".
        Dim d_cp As Double = 0.2
        Dim d_kp As Double = 0

        I_index = 80
        S_Status = " "
        S_Value = ""
        oDataTable.Rows.Add(I_index, S_Status, S_Value)
        If d_vp = o_Gear.P.d_y Then
            S_Status = " "
        Else
            S_Status = "*"
        End If
        I_index = 81
        S_Value = RealToString(o_Gear.P.d_y)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        If d_cp = o_Gear.P.d_c Then
            S_Status = " "
        Else
            S_Status = "*"
        End If
        I_index = 82
        S_Value = RealToString(o_Gear.P.d_c)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        If d_kp = o_Gear.P.d_k Then
            S_Status = " "
        Else
            S_Status = "*"
        End If
        I_index = 83
        S_Value = RealToString(o_Gear.P.d_k)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        ' Bezugskreise
        I_index = 90
        S_Status = " "
        S_Value = ""
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        If o_Gear.P.s_GPD.IndexOf("(da)") = -1 Then
            S_Status = " "
        Else
            S_Status = "*"
        End If
        I_index = 91
        S_Value = RealToString(o_Gear.P.d_da)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        If o_Gear.P.s_GPD.IndexOf("(df)") = -1 Then
            S_Status = " "
        Else
            S_Status = "*"
        End If
        I_index = 92
        S_Value = RealToString(o_Gear.P.d_df)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        ' Kopfkreisradien
        If o_Gear.P.s_GPBC.IndexOf("(dar)") > -1 Then
            ' The single radius (101) is printed only when its tag is present and the value is
            ' positive. Otherwise both the "(dafd)" and "(dafa)" tags are needed, plus a positive
            ' d_dafd and a nonzero d_dafa, which may be negative.
            If o_Gear.P.d_dar > 0 Then
                I_index = 100
                S_Status = " "
                S_Value = ""
                oDataTable.Rows.Add(I_index, S_Status, S_Value)

                I_index = 101
                S_Status = "*"
                S_Value = RealToString(o_Gear.P.d_dar)
                oDataTable.Rows.Add(I_index, S_Status, S_Value)
            End If
        Else
            If (o_Gear.P.s_GPBC.IndexOf("(dafd)") > -1 And o_Gear.P.s_GPBC.IndexOf("(dafa)") > -1) Then
                If o_Gear.P.d_dafd > 0 And Not (0 = o_Gear.P.d_dafa) Then
                    I_index = 110
                    S_Status = " "
                    S_Value = ""
                    oDataTable.Rows.Add(I_index, S_Status, S_Value)

                    I_index = 111
                    S_Status = "*"
                    S_Value = RealToString(o_Gear.P.d_dafd)
                    oDataTable.Rows.Add(I_index, S_Status, S_Value)

                    I_index = 112
                    S_Status = "*"
                    S_Value = RealToString(o_Gear.P.d_dafa)
                    oDataTable.Rows.Add(I_index, S_Status, S_Value)
                End If
            End If
        End If
        ' Fußkreisradien
        If o_Gear.P.s_GPBC.IndexOf("(dfr)") > -1 Then
            ' Same rule as the tip radii, applied to the foot values: 102/103 for the single
            ' radius, else 113-115 for the pair.
            If o_Gear.P.d_dfr > 0 Then
                I_index = 102
                S_Status = " "
                S_Value = ""
                oDataTable.Rows.Add(I_index, S_Status, S_Value)

                I_index = 103
                S_Status = "*"
                S_Value = RealToString(o_Gear.P.d_dfr)
                oDataTable.Rows.Add(I_index, S_Status, S_Value)
            End If
        Else
            If o_Gear.P.s_GPBC.IndexOf("(dffd)") > -1 And o_Gear.P.s_GPBC.IndexOf("(dffa)") > -1 Then
                If o_Gear.P.d_dffd > 0 And Not (0 = o_Gear.P.d_dffa) Then
                    I_index = 113
                    S_Status = " "
                    S_Value = ""
                    oDataTable.Rows.Add(I_index, S_Status, S_Value)

                    I_index = 114
                    S_Status = "*"
                    S_Value = RealToString(o_Gear.P.d_dffd)
                    oDataTable.Rows.Add(I_index, S_Status, S_Value)

                    I_index = 115
                    S_Status = "*"
                    S_Value = RealToString(o_Gear.P.d_dffa)
                    oDataTable.Rows.Add(I_index, S_Status, S_Value)
                End If
            End If
        End If

        ' TeilkreisZahnweite obere Grenze
        If o_Gear.P.d_tzw > 0 Then
            ' The group 120-122 is written only for a positive d_tzw. Its companion value d_tw in
            ' row 122 is never marked "*".
            I_index = 0
            S_Status = " "
            S_Value = ""
            oDataTable.Rows.Add(I_index, S_Status, S_Value)

            I_index = 120
            S_Status = " "
            S_Value = ""
            oDataTable.Rows.Add(I_index, S_Status, S_Value)

            ' TK-Durchmesser
            I_index = 121
            S_Status = "*"
            S_Value = RealToString(o_Gear.P.d_tzw)
            oDataTable.Rows.Add(I_index, S_Status, S_Value)

            I_index = 122
            S_Status = " "
            S_Value = RealToString(o_Gear.P.d_tw)
            oDataTable.Rows.Add(I_index, S_Status, S_Value)
        End If

        ' TeilkreisZahnweite untere Grenze
        If o_Gear.P.d_trd > 0 Then
            ' The group 130-136 is written only for a positive d_trd. The angle row 135/136 is
            ' added only when d_trdd is negative.
            I_index = 0
            S_Status = " "
            S_Value = ""
            oDataTable.Rows.Add(I_index, S_Status, S_Value)

            I_index = 130
            S_Status = " "
            S_Value = ""
            oDataTable.Rows.Add(I_index, S_Status, S_Value)

            ' TK-Durchmesser
            I_index = 131
            S_Status = "*"
            S_Value = RealToString(o_Gear.P.d_trd)
            oDataTable.Rows.Add(I_index, S_Status, S_Value)

            I_index = 132
            S_Status = " "
            S_Value = RealToString(o_Gear.P.d_trdm)
            oDataTable.Rows.Add(I_index, S_Status, S_Value)

            If o_Gear.P.i_GT = 0 Then
                I_index = 133
                S_Status = " "
                S_Value = RealToString(o_Gear.P.d_trma)
                oDataTable.Rows.Add(I_index, S_Status, S_Value)
            Else
                I_index = 134
                S_Status = " "
                S_Value = RealToString(o_Gear.P.d_trma)
                oDataTable.Rows.Add(I_index, S_Status, S_Value)

            End If

            ' schrägungswinkel
            If o_Gear.P.d_trdd < 0 Then
                If o_Gear.P.i_GStd = 0 Then
                    I_index = 135
                    S_Status = " "
                    S_Value = RealToString(o_Gear.P.d_trdd)
                Else
                    I_index = 136
                    S_Status = " "
                    S_Value = RealToString(o_Gear.P.d_trdd)
                End If
                oDataTable.Rows.Add(I_index, S_Status, S_Value)
            End If
        End If

        ' Evolutte
        I_index = 0
        S_Status = " "
        S_Value = ""
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        I_index = 140
        S_Status = " "
        S_Value = ""
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        ' i_NoT 0 writes only message 141. Any other value writes 142, then the count itself in
        ' 143, and "0" in 144.
        If o_Gear.P.i_NoT = 0 Then
            ' geteilt
            I_index = 141

            S_Status = " "
            S_Value = ""
            oDataTable.Rows.Add(I_index, S_Status, S_Value)
        Else
            ' exakt
            I_index = 142
            S_Status = " "
            S_Value = ""
            oDataTable.Rows.Add(I_index, S_Status, S_Value)

            I_index = 143
            S_Status = " "
            S_Value = o_Gear.P.i_NoT.ToString
            oDataTable.Rows.Add(I_index, S_Status, S_Value)

            I_index = 144
            S_Status = " "
            S_Value = RealToString(0.0)
            oDataTable.Rows.Add(I_index, S_Status, S_Value)
        End If
        ' evolutte tol.
        I_index = 145
        S_Status = " "
        S_Value = RealToString(o_Gear.P.d_EvTol)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        ' This and the next test use the same i_EvGeo condition. The polygon case gets 146 and
        ' 148, the spline case 147 and 149, and the figure name in row 150 follows in both.
        If o_Gear.P.i_EvGeo = 0 Then
            ' polygon
            I_index = 146

            S_Status = " "
            S_Value = ""
            oDataTable.Rows.Add(I_index, S_Status, S_Value)
        Else
            ' spline 
            I_index = 147

            S_Status = " "
            S_Value = ""
            oDataTable.Rows.Add(I_index, S_Status, S_Value)
        End If

        If o_Gear.P.i_EvGeo = 0 Then
            I_index = 148

            S_Status = " "
            S_Value = ""
            oDataTable.Rows.Add(I_index, S_Status, S_Value)


            I_index = 150

            S_Status = " "
            S_Value = o_Gear.P.s_FigureName
            oDataTable.Rows.Add(I_index, S_Status, S_Value)
        Else
            I_index = 149
            S_Status = " "
            S_Value = ""
            oDataTable.Rows.Add(I_index, S_Status, S_Value)

            I_index = 150
            S_Status = " "
            S_Value = o_Gear.P.s_FigureName
            oDataTable.Rows.Add(I_index, S_Status, S_Value)
        End If

        ' Figuralposition
        I_index = 151
        S_Status = " "
        S_Value = ""
        oDataTable.Rows.Add(I_index, S_Status, S_Value)
        ' Figuralposition
        I_index = 153
        S_Status = " "
        S_Value = ""
        oDataTable.Rows.Add(I_index, S_Status, S_Value)
        ' Mittelpunkt X
        I_index = 154
        S_Status = " "
        S_Value = RealToString(o_Gear.P.d_XCentre)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)
        ' Mittelpunkt Y
        I_index = 155
        S_Status = " "
        S_Value = RealToString(o_Gear.P.d_YCentre)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)
        ' Winkel
        I_index = 156
        S_Status = " "
        S_Value = RealToString(o_Gear.P.d_Angle)
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        ' Block Ende
        I_index = 0
        S_Status = " "
        S_Value = ""
        oDataTable.Rows.Add(I_index, S_Status, S_Value)

        ' Marks all added rows Unchanged; the output loop below reads the rows no matter what
        ' their state is.
        oDataTable.AcceptChanges()                                                          ' Add-Methode führt zur Änderung

        ' Text height and the second text size setting are both 2 % of d_db. For d_db = 50 both
        ' are sent as "1".
        General.PepsCommand("tex h " + RealToString(o_Gear.P.d_db * 0.02))
        General.PepsCommand("tex l " + RealToString(o_Gear.P.d_db * 0.02))

        Dim d_Xc, d_Yc, d_line As Double
        d_Xc = o_Gear.P.d_db * -0.98
        d_Yc = o_Gear.P.d_db * 0.9
        d_line = o_Gear.P.d_db * 0.032

        ' Versatz wegen Fallversatz

        If Not (o_Gear.P.d_XCentre = 0) Then
            ' The start point is moved by the gear centre so the text follows the translated
            ' figure.
            d_Xc = d_Xc + o_Gear.P.d_XCentre
        End If
        If Not (o_Gear.P.d_YCentre = 0) Then
            d_Yc = d_Yc + o_Gear.P.d_YCentre
        End If

        Dim S_Text As String

        ' Only rows with a positive I_Id print. The resource key is "msg_5" followed by the ID
        ' padded to three digits, so ID 31 gives "msg_5031". A default pattern "? {0} {1}" is
        ' passed with the status and value as arguments. The text is stored in PEPS variable $1
        ' and placed at the current point, and d_Yc drops one line for every row, separators
        ' included.
        For Each row As DataRow In oDataTable.Rows
            If row.Item(0).ToString.Length > 0 AndAlso row.Item(0) > 0 Then
                ' Status and value are passed as the {0} and {1} arguments.
                S_Text = clsGlobal.Rm.GetString("msg_5" + row.Item(0).ToString.PadLeft(3, "0"c), "? {0} {1}", New Object() _
                              {row.Item(1).ToString, row.Item(2).ToString})
                S_Text = SetChrCountInStr(S_Text)
                General.PepsCommand("wri $1 '" + S_Text + "'")
                General.PepsCommand("tex x" + RealToString(d_Xc) + " y" + RealToString(d_Yc) + " $1")
            End If
            d_Yc = d_Yc - d_line
        Next


        ' Leaves layer "0" active in colour "m" for the contour drawn later, then redraws.
        SetPepsLayer(S_LayerTempName, S_LayerTempColor)                                         ' erzeugen des temporären Layers für die Verzahnungskontur
        General.PepsCommand("red")

        General.PepsCommand("window 1")
        General.PepsCommand("view e")

    End Sub


    ''' <summary>
    ''' Sends the layer change first and then the colour command, so a new layer is activated before
    ''' its colour is set.
    ''' </summary>
    Sub SetPepsLayer(S_Layername As String, S_LayerColor As String)
        General.PepsCommand("LAY CH " + S_Layername)
        General.PepsCommand("LAY COL " + S_LayerColor)

    End Sub

    ''' <summary>
    ''' Converts with the current culture and then swaps every comma for a point, so a
    ''' German-culture "1,5" is sent to PEPS as "1.5". If the conversion throws, a message box is
    ''' shown and an empty string is returned.
    ''' </summary>
    Function RealToString(W_Real As Double) As String
        Try
            ' Kommawerte werden auf Punkt umgeändert
            Return W_Real.ToString.Replace(",", ".")
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Converts radians to degrees; for example, π gives 180.
    ''' </summary>
    Function RadToDeg(W_Value As Double) As Double

        Return W_Value * 180 / Math.PI
    End Function

    ''' <summary>
    ''' Replaces each "/C[n]" marker by padding the text built so far with spaces and cutting it to
    ''' exactly n characters, so the following text starts at column n+1. Matching is
    ''' case-insensitive through CompareMethod.Text, so "/c[" counts too.
    ''' </summary>
    Function SetChrCountInStr(S_EditStr As String) As String
        Try
            Dim I_lenKampo As Long = 0
            Dim I_Index As Integer = 0
            Dim I_Len_Suche As Long = 0
            Dim S_Suche As String = "/C["
            Dim S_Suche_Ende As String = "]"

            Dim S_Result As String = ""
            Dim I_SuchSpalte As Long


            ' /C wurde gefunden
            I_Len_Suche = Len(S_Suche)
            S_Result = ""

            ' Example: "Modul/C[10]2.5" finds the marker at position 6. "Modul" moves to the
            ' result, the rest becomes "10]2.5", n = 10, and the result becomes "Modul" plus five
            ' spaces, followed by "2.5".
            I_SuchSpalte = InStr(1, S_EditStr, S_Suche, CompareMethod.Text)
            While I_SuchSpalte > 0
                S_Result = S_Result & Mid(S_EditStr, 1, I_SuchSpalte - 1)
                S_EditStr = Mid(S_EditStr, I_SuchSpalte + I_Len_Suche)

                I_lenKampo = InStr(1, S_EditStr, S_Suche_Ende, CompareMethod.Text)
                ' The number is read only if at least one character precedes "]". For "/C[]" or a
                ' marker with no "]", only "/C[" is removed and the rest stays as text.
                If I_lenKampo > 1 Then
                    ' Val turns non-numeric text into 0, and Left(…, 0) then clears everything
                    ' collected so far.
                    I_Index = Val(Mid(S_EditStr, 1, I_lenKampo - 1))     ' Zahl erhalten
                    S_EditStr = Mid(S_EditStr, I_lenKampo + 1)                              ' Text abspeichern

                    S_Result = S_Result & Space(I_Index)
                    ' Left also truncates: text already longer than n is cut to n characters.
                    S_Result = Left(S_Result, I_Index)

                End If
                I_SuchSpalte = InStr(1, S_EditStr, S_Suche, CompareMethod.Text)
            End While

            ' Whatever follows the last marker is appended unchanged; a string without markers
            ' comes back as it was.
            S_EditStr = S_Result & S_EditStr
            Return S_EditStr
        Catch ex As Exception
            Return S_EditStr
        End Try
    End Function
    ''' <summary>
    ''' Keeps only the part before the first underscore, so "gear_003" becomes "gear". That base
    ''' goes to PepsGetUniqueFigureName with 1 as the second argument. Any exception, including a
    ''' Nothing input, yields "gear_001".
    ''' </summary>
    Function GetPepsFigureName(S_FigureName As String) As String

        Try

            Dim I_Index As Long
            Dim S_TempFigure As String

            I_Index = S_FigureName.IndexOf("_")
            If -1 < I_Index Then
                S_TempFigure = S_FigureName.Substring(0, I_Index)
            Else
                S_TempFigure = S_FigureName
            End If

            S_FigureName = General.PepsGetUniqueFigureName(S_TempFigure, 1)

            Return S_FigureName

        Catch ex As Exception
            Return "gear_001"
        End Try

    End Function

    ''' <summary>
    ''' Runs the PEPS macro "und" with an empty argument and redraws. Errors appear in a
    ''' system-modal message box and are not raised to the caller.
    ''' </summary>
    Sub GearDeletePeps()


        Try
            General.PepsMacroExec("und", "")
            General.PepsCommand("red")

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)
        End Try


    End Sub

    ''' <summary>
    ''' Zooms to extents and redraws, which is the same view command DrawGearPeps ends with. Errors
    ''' only produce a system-modal message box.
    ''' </summary>
    Sub GearZoomExtentsPeps()


        Try
            General.PepsCommand("view e")
            General.PepsCommand("red")

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)
        End Try


    End Sub

#End Region

End Module
