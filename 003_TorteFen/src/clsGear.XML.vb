Imports System
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.IO.Ports
Imports System.Windows.Forms
Imports System.Xml

Partial Friend Class clsGear

    ''' <summary>
    ''' Reads the file as a forward-only stream. Attributes on the section elements go into
    ''' o_Gear.P, and geometry elements are appended to the entity list that was selected last. It
    ''' returns True whenever the whole file was read; a read or parse error leaves as an exception,
    ''' with every value applied before it kept.
    ''' </summary>
    Public Function XmlGeometryLoad(ByRef o_Gear As gears_obj, ByRef s_File As String) As Boolean

        ' s_tmp is scratch space for each GetAttribute result and is overwritten before every
        ' test, so its starting value is never read. The method never reassigns o_Gear itself; it
        ' changes only o_Gear.P and adds to the entity lists.
        Dim s_tmp As String = String.Empty
        ' Holds the list chosen by the most recent DrawEntities, DrawEntitiesAxes,
        ' DrawEntitiesTMAcrossTeeth or DrawEntitiesTMRoller element, and every GearArc,
        ' GearCircle, GearEvolute, GearLine and GearLines is added through this reference.
        Dim oEntries As List(Of Object) = Nothing
        ' Holds the point list of the most recent GearEvolute or GearLines, and only those two
        ' cases replace it with a new list.
        Dim oPoint3d_Vector3d As List(Of Point3d_Vector3d) = Nothing


        ' Only the members of the XmlReader base type are used: Read, NodeType, Name,
        ' AttributeCount, MoveToNextAttribute, GetAttribute, Value and Close.
        Dim xtr As XmlReader
        ' With no resolver, external DTDs and entities named in the file are not fetched.
        xtr = New XmlTextReader(s_File) With {.XmlResolver = Nothing}

        ' Read returns False once the end of the file is reached, and that ends the loop. Any
        ' XmlException it throws leaves the method at once.
        Do While xtr.Read()

            ' Only start elements are handled. End elements are skipped, so nesting is not
            ' checked, and ownership follows document order alone.
            Select Case xtr.NodeType

                ' Text, comment, whitespace and declaration nodes all fall through, so every value
                ' this loader reads is an attribute value.
                Case XmlNodeType.Element

                    ' Name is the qualified name, so an element written with a namespace prefix,
                    ' such as x:GearArc, matches none of these cases and is ignored along with its
                    ' attributes.
                    Select Case xtr.Name
                        ' All of these sections write into the same P, so an attribute name
                        ' repeated in a later section overwrites the earlier value. Names are
                        ' matched case-sensitively, and unknown attributes are skipped.
                        Case "base", "main", "profil", "diameter", "blend_chamfer", "testing_mass", "geometry"

                            ' The guard skips elements that carry no attributes.
                            ' MoveToNextAttribute would return False at once for them anyway.
                            If xtr.AttributeCount > 0 Then

                                ' This leaves the reader on the last attribute, and the next Read
                                ' continues from there to the following node.
                                Do While xtr.MoveToNextAttribute()

                                    ' Each attribute name maps to exactly one field of P, and the
                                    ' first matching branch wins. For example, <main m="2"
                                    ' z="20"/> sets d_m from "2" and d_z from "20". A later
                                    ' <diameter m="3"/> then overwrites d_m with the value from
                                    ' "3", because every section writes into the same P.
                                    If xtr.Name = "gstd" Then
                                        ' The attributes gstd, gt, not and evgeo go through
                                        ' IntFromStdStr. The attributes gp, gpv, gpd, gpbc and
                                        ' figurename are stored as raw text, and every other
                                        ' recognised attribute goes through DblFromStdStr.
                                        o_Gear.P.i_GStd = IntFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "nrtol" Then
                                        o_Gear.P.d_NRTol = DblFromStdStr(xtr.Value)

                                    ElseIf xtr.Name = "y" Then
                                        o_Gear.P.d_y = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "c" Then
                                        o_Gear.P.d_c = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "k" Then
                                        o_Gear.P.d_k = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "gp" Then
                                        ' The text is stored exactly as it appears in the file,
                                        ' with no conversion step.
                                        o_Gear.P.s_GP = xtr.Value
                                    ElseIf xtr.Name = "gt" Then
                                        o_Gear.P.i_GT = IntFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "m" Then
                                        o_Gear.P.d_m = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "z" Then
                                        o_Gear.P.d_z = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "d" Then
                                        o_Gear.P.d_d = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "a" Then
                                        o_Gear.P.d_a = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "db" Then
                                        o_Gear.P.d_db = DblFromStdStr(xtr.Value)

                                    ElseIf xtr.Name = "gpv" Then
                                        o_Gear.P.s_GPV = xtr.Value
                                    ElseIf xtr.Name = "v" Then
                                        o_Gear.P.d_v = DblFromStdStr(xtr.Value)

                                    ElseIf xtr.Name = "x" Then
                                        o_Gear.P.d_x = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "s" Then
                                        o_Gear.P.d_s = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "e" Then
                                        o_Gear.P.d_e = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "sb" Then
                                        o_Gear.P.d_sb = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "eb" Then
                                        o_Gear.P.d_eb = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "zw" Then
                                        o_Gear.P.d_zw = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "w" Then
                                        o_Gear.P.d_w = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "rd" Then
                                        o_Gear.P.d_rd = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "rdm" Then
                                        o_Gear.P.d_rdm = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "rma" Then
                                        o_Gear.P.d_rma = DblFromStdStr(xtr.Value)

                                    ElseIf xtr.Name = "gpd" Then
                                        o_Gear.P.s_GPD = xtr.Value
                                    ElseIf xtr.Name = "da" Then
                                        o_Gear.P.d_da = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "df" Then
                                        o_Gear.P.d_df = DblFromStdStr(xtr.Value)

                                    ElseIf xtr.Name = "gpbc" Then
                                        o_Gear.P.s_GPBC = xtr.Value
                                    ElseIf xtr.Name = "dar" Then
                                        o_Gear.P.d_dar = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "dafd" Then
                                        o_Gear.P.d_dafd = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "dafa" Then
                                        o_Gear.P.d_dafa = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "dfr" Then
                                        o_Gear.P.d_dfr = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "dffd" Then
                                        o_Gear.P.d_dffd = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "dffa" Then
                                        o_Gear.P.d_dffa = DblFromStdStr(xtr.Value)

                                    ElseIf xtr.Name = "tzw" Then
                                        o_Gear.P.d_tzw = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "tw" Then
                                        o_Gear.P.d_tw = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "trd" Then
                                        o_Gear.P.d_trd = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "trdm" Then
                                        o_Gear.P.d_trdm = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "trma" Then
                                        o_Gear.P.d_trma = DblFromStdStr(xtr.Value)

                                    ElseIf xtr.Name = "not" Then
                                        ' The attribute name "not" is lowercase here and goes to
                                        ' i_NoT.
                                        o_Gear.P.i_NoT = IntFromStdStr(xtr.Value)

                                    ElseIf xtr.Name = "evgeo" Then
                                        o_Gear.P.i_EvGeo = IntFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "evtol" Then
                                        o_Gear.P.d_EvTol = DblFromStdStr(xtr.Value)

                                    ElseIf xtr.Name = "figurename" Then
                                        ' The figure name is kept verbatim, like the other
                                        ' string-valued attributes.
                                        o_Gear.P.s_FigureName = xtr.Value
                                    ElseIf xtr.Name = "xcentre" Then
                                        o_Gear.P.d_XCentre = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "ycentre" Then
                                        o_Gear.P.d_YCentre = DblFromStdStr(xtr.Value)
                                    ElseIf xtr.Name = "angle" Then
                                        o_Gear.P.d_Angle = DblFromStdStr(xtr.Value)

                                    End If
                                Loop

                            End If

                        ' Selects the list that the following GearArc, GearCircle, GearEvolute,
                        ' GearLine and GearLines elements are added to, until another of these
                        ' elements appears. Entities are appended and the list is never cleared
                        ' here. A geometry element before any of these finds oEntries still
                        ' Nothing.
                        Case "DrawEntities"
                            ' Nesting plays no part in which list is chosen. For the sequence
                            ' DrawEntities, GearLine, DrawEntitiesAxes, GearCircle, the line goes
                            ' to DrawEntities and the circle goes to DrawEntitiesAxes, even if the
                            ' circle element sits inside the DrawEntities element.
                            oEntries = o_Gear.DrawEntities
                        Case "DrawEntitiesAxes"
                            oEntries = o_Gear.DrawEntitiesAxes
                        Case "DrawEntitiesTMAcrossTeeth"
                            oEntries = o_Gear.DrawEntitiesTMAcrossTeeth
                        Case "DrawEntitiesTMRoller"
                            oEntries = o_Gear.DrawEntitiesTMRoller

                        ' GetAttribute looks an attribute up by its full name, including the dot,
                        ' as in "CenterPoint.x". Unlike MoveToNextAttribute it does not move the
                        ' reader, so the order of the attributes in the file does not matter.
                        Case "GearArc"
                            '' Start Element
                            Dim loc As Point3d = New Point3d()
                            ' An attribute that is absent keeps these defaults of 0 and False,
                            ' because GetAttribute returns Nothing for a missing attribute.
                            Dim rad As Double = 0
                            ' The start and end angles are passed to GearArc as read, with no unit
                            ' conversion in this method.
                            Dim angA As Double = 0
                            Dim angE As Double = 0
                            ' Clockwise is the only attribute in this loader that goes through
                            ' BoolFromStdStr.
                            Dim cw As Boolean = False

                            ' Each coordinate is checked on its own, so <GearArc CenterPoint.y="4"
                            ' Radius="1"/> yields a centre with only y set from "4", while x and z
                            ' stay 0.
                            s_tmp = xtr.GetAttribute("CenterPoint.x")
                            If (s_tmp Is Nothing) = False Then
                                loc.x = DblFromStdStr(s_tmp)
                            End If
                            s_tmp = xtr.GetAttribute("CenterPoint.y")
                            If (s_tmp Is Nothing) = False Then
                                loc.y = DblFromStdStr(s_tmp)
                            End If
                            s_tmp = xtr.GetAttribute("CenterPoint.z")
                            If (s_tmp Is Nothing) = False Then
                                loc.z = DblFromStdStr(s_tmp)
                            End If

                            s_tmp = xtr.GetAttribute("Radius")
                            If (s_tmp Is Nothing) = False Then
                                rad = DblFromStdStr(s_tmp)
                            End If

                            s_tmp = xtr.GetAttribute("StartAngle")
                            If (s_tmp Is Nothing) = False Then
                                angA = DblFromStdStr(s_tmp)
                            End If

                            s_tmp = xtr.GetAttribute("EndAngle")
                            If (s_tmp Is Nothing) = False Then
                                angE = DblFromStdStr(s_tmp)
                            End If

                            s_tmp = xtr.GetAttribute("Clockwise")
                            If (s_tmp Is Nothing) = False Then
                                cw = BoolFromStdStr(s_tmp)
                            End If

                            ' The arc is built from the centre, radius, start angle, end angle and
                            ' direction flag in that order.
                            Dim el As GearArc = New GearArc(loc, rad, angA, angE, cw)
                            ' If oEntries is still Nothing, calling Add throws a
                            ' NullReferenceException. That exception leaves the method, and the
                            ' values already applied stay in place.
                            oEntries.Add(el)

                        ' A circle uses the same centre and radius attributes as an arc, but it
                        ' has no angles or direction.
                        Case "GearCircle"
                            '' Start Element
                            Dim loc As Point3d = New Point3d()
                            Dim rad As Double = 0

                            ' The same per-component reading applies here: a missing CenterPoint.z
                            ' leaves z at 0.
                            s_tmp = xtr.GetAttribute("CenterPoint.x")
                            If (s_tmp Is Nothing) = False Then
                                loc.x = DblFromStdStr(s_tmp)
                            End If
                            s_tmp = xtr.GetAttribute("CenterPoint.y")
                            If (s_tmp Is Nothing) = False Then
                                loc.y = DblFromStdStr(s_tmp)
                            End If
                            s_tmp = xtr.GetAttribute("CenterPoint.z")
                            If (s_tmp Is Nothing) = False Then
                                loc.z = DblFromStdStr(s_tmp)
                            End If
                            s_tmp = xtr.GetAttribute("Radius")
                            If (s_tmp Is Nothing) = False Then
                                rad = DblFromStdStr(s_tmp)
                            End If

                            ' For <GearCircle CenterPoint.x="5" Radius="10"/>, the circle gets its
                            ' x from "5" and its radius from "10", with y and z left at 0.
                            Dim el As GearCircle = New GearCircle(loc, rad)
                            oEntries.Add(el)

                        ' Only the two tangent values are read from the element itself. The
                        ' evolute's points come from the Point3d_Vector3d elements that follow it.
                        Case "GearEvolute"
                            '' Start Element
                            Dim tS As Double = 0
                            Dim tE As Double = 0

                            ' The attribute names are matched exactly as spelled here,
                            ' "StartTangente" and "EndTangente", and a missing one leaves its
                            ' value at 0.
                            s_tmp = xtr.GetAttribute("StartTangente")
                            If (s_tmp Is Nothing) = False Then
                                tS = DblFromStdStr(s_tmp)
                            End If
                            s_tmp = xtr.GetAttribute("EndTangente")
                            If (s_tmp Is Nothing) = False Then
                                tE = DblFromStdStr(s_tmp)
                            End If

                            ' A new list is created for each evolute. The Point3d_Vector3d
                            ' elements that follow are added to this list instance, the one passed
                            ' to the constructor.
                            oPoint3d_Vector3d = New List(Of Point3d_Vector3d)
                            ' The list is still empty at this point, because its points are read
                            ' only on later loop passes.
                            Dim el As GearEvolute = New GearEvolute(oPoint3d_Vector3d, tS, tE)
                            ' The evolute goes into the list that is current at this moment. A
                            ' Draw* element that appears later does not move it.
                            oEntries.Add(el)

                        ' The point is added to the list of the most recent GearEvolute or
                        ' GearLines, wherever this element sits in the tree. Before either has
                        ' appeared, oPoint3d_Vector3d is Nothing.
                        Case "Point3d_Vector3d"
                            '' Start Element
                            Dim p3 As Point3d = New Point3d()
                            ' Point and vector components that are missing stay 0.
                            Dim v3 As Vector3d = New Vector3d()

                            ' Each element contributes one point paired with one vector, and both
                            ' are read from six dotted attribute names.
                            s_tmp = xtr.GetAttribute("Point3d.x")
                            If (s_tmp Is Nothing) = False Then
                                p3.x = DblFromStdStr(s_tmp)
                            End If
                            s_tmp = xtr.GetAttribute("Point3d.y")
                            If (s_tmp Is Nothing) = False Then
                                p3.y = DblFromStdStr(s_tmp)
                            End If
                            s_tmp = xtr.GetAttribute("Point3d.z")
                            If (s_tmp Is Nothing) = False Then
                                p3.z = DblFromStdStr(s_tmp)
                            End If
                            s_tmp = xtr.GetAttribute("Vector3d.x")
                            If (s_tmp Is Nothing) = False Then
                                v3.x = DblFromStdStr(s_tmp)
                            End If
                            s_tmp = xtr.GetAttribute("Vector3d.y")
                            If (s_tmp Is Nothing) = False Then
                                v3.y = DblFromStdStr(s_tmp)
                            End If
                            s_tmp = xtr.GetAttribute("Vector3d.z")
                            If (s_tmp Is Nothing) = False Then
                                v3.z = DblFromStdStr(s_tmp)
                            End If

                            ' The point and vector are paired in a single element before being
                            ' appended.
                            Dim el As Point3d_Vector3d = New Point3d_Vector3d(p3, v3)
                            ' A GearArc, GearCircle or GearLine between two points does not reset
                            ' the list. In the sequence GearEvolute, P1, P2, GearLine, P3, all
                            ' three points go to the evolute's list, and the line receives none.
                            oPoint3d_Vector3d.Add(el)

                        ' A line needs no child elements, and both of its endpoints come from
                        ' attributes on this same element.
                        Case "GearLine"
                            '' Start Element
                            Dim sP As Point3d = New Point3d()

                            ' The start point's components are read independently, so any one of
                            ' them that is missing stays 0.
                            s_tmp = xtr.GetAttribute("StartPoint.x")
                            If (s_tmp Is Nothing) = False Then
                                sP.x = DblFromStdStr(s_tmp)
                            End If
                            s_tmp = xtr.GetAttribute("StartPoint.y")
                            If (s_tmp Is Nothing) = False Then
                                sP.y = DblFromStdStr(s_tmp)
                            End If
                            s_tmp = xtr.GetAttribute("StartPoint.z")
                            If (s_tmp Is Nothing) = False Then
                                sP.z = DblFromStdStr(s_tmp)
                            End If

                            ' A separate Point3d is created for the end point so that filling it
                            ' cannot touch the start point's components.
                            Dim eP As Point3d = New Point3d()

                            s_tmp = xtr.GetAttribute("EndPoint.x")
                            If (s_tmp Is Nothing) = False Then
                                eP.x = DblFromStdStr(s_tmp)
                            End If
                            s_tmp = xtr.GetAttribute("EndPoint.y")
                            If (s_tmp Is Nothing) = False Then
                                eP.y = DblFromStdStr(s_tmp)
                            End If
                            s_tmp = xtr.GetAttribute("EndPoint.z")
                            If (s_tmp Is Nothing) = False Then
                                eP.z = DblFromStdStr(s_tmp)
                            End If

                            ' If every attribute is missing, both points are the origin and the
                            ' line has zero length.
                            Dim el As GearLine = New GearLine(sP, eP)
                            ' The line is added to the list that is current, or it throws if no
                            ' Draw* element has appeared yet.
                            oEntries.Add(el)


                        ' Like GearEvolute, this starts a new list that the following
                        ' Point3d_Vector3d elements are added to.
                        Case "GearLines"
                            '' Start Element
                            oPoint3d_Vector3d = New List(Of Point3d_Vector3d)
                            ' A polyline is created with an empty list, and the Point3d_Vector3d
                            ' elements that follow supply its vertices in document order.
                            Dim el As GearLines = New GearLines(oPoint3d_Vector3d)
                            ' The GearLines entity is added at once, before any of its points have
                            ' been read.
                            oEntries.Add(el)

                    End Select
            End Select
        Loop

        ' Close releases the file, and it runs only when the loop has reached the end without an
        ' exception.
        xtr.Close()

        ' The only result is True; a failure never returns False.
        Return True

    End Function

End Class
