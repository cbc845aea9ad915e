' Loads gear parameters from a file into clsGear, saves them back as XML, and works out the basic
' gear values that were not entered. XmlParameterLoad reads one of two formats. An XML file has
' the attributes of seven known elements passed straight to ValPut. Any other file is read as
' sectioned "key=value" text, and its entries are mapped onto the same parameter names; its
' ";"-separated control lists are rebuilt into "(p)(q)" strings. XmlParameterSave writes those
' parameter names back under gear/parameter. ms_GP records which of m, z, d, a and db were
' entered, newest first; GearPSet keeps that list and GearCal derives the rest, so GearCal must
' run before GearVCal, which needs mb_GS set. The resets chain GearBReset → GearOReset → GearReset
' → GearVReset, and each step turns flag 1 into 2.
Imports System.Xml

Partial Friend Class clsGear

#Region "Gear basic geometry"

#End Region

#Region "Gear general geometry"

#End Region

#Region "Gear parameter"

#End Region

#Region "XML read"
    ''' <summary>
    ''' Every value goes to ValPut with False as the third argument. No exception is caught here, so
    ''' an open or parse error reaches the caller; any path that finishes returns True.
    ''' </summary>
    Public Function XmlParameterLoad(ByRef s_File As String) As Boolean
        ' The extension is compared ignoring case, so a ".XML" file is read as XML too.
        If s_File.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then
            Dim objXmlReader As XmlReader
            ' With XmlResolver set to Nothing, external resources referenced by the document, such
            ' as a DTD, are not fetched while reading.
            objXmlReader = New XmlTextReader(s_File) With {.XmlResolver = Nothing}


            ' Read visits nodes in document order and nesting is not checked, so a listed element
            ' name is picked up at any depth.
            Do While (objXmlReader.Read())
                Select Case objXmlReader.NodeType
                    Case XmlNodeType.Element 'Display beginning of element.
                        ' Names are lowercased before matching, so an element "Main" or "MAIN" is
                        ' read like "main"; attributes of any other element are ignored.
                        Select Case objXmlReader.Name.ToLower
                            Case "geometry", "base", "main", "profil", "diameter", "blend_chamfer", "testing_mass"
                                If objXmlReader.AttributeCount > 0 Then
                                    ' Each attribute name is used unchanged as the parameter name
                                    ' given to ValPut; the following Read continues from the
                                    ' element after these attributes.
                                    Do While (objXmlReader.MoveToNextAttribute())
                                        ValPut(objXmlReader.Name, objXmlReader.Value, False)
                                    Loop
                                End If
                        End Select
                End Select
            Loop
            objXmlReader.Close()
        Else
            'geometry_gear_xml_file_ver_31 .gxml
            Dim dic As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
            ' Lines are trimmed, ";" lines are comments, "[Name]" opens a section and "key=value"
            ' adds to the current one; both section and key lookups ignore case through the
            ' comparers given to the dictionaries.
            Dim sr As New System.IO.StreamReader(s_File)
            Dim section As String = String.Empty
            Dim line As String = sr.ReadLine
            Dim ch As Char() = "="
            Dim s_Key As String = String.Empty
            Dim s_Value As String = String.Empty

            Do

                line = line.Trim

                ' A blank line passes through without effect, since it neither starts with "[" nor
                ' contains "=".
                If line.StartsWith(";") Then
                Else
                    If line.StartsWith("[") And line.EndsWith("]") Then ' Is Section
                        ' All leading "[" and trailing "]" are removed, so "[[A]]" gives "A"; a
                        ' section seen twice keeps adding to the same inner dictionary.
                        section = line.TrimStart("[").TrimEnd("]")
                        If Not dic.ContainsKey(section) Then
                            dic.Add(section, New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase))
                        End If
                    Else
                        ' A key line before any section header is skipped.
                        If line.IndexOf("=") > -1 And dic.ContainsKey(section) Then
                            Dim vals As String()
                            ' Splitting with a count of 2 cuts only at the first "=", so "c/m =
                            ' 0=1" gives key "c/m" and value "0=1".
                            vals = line.Split(ch, 2)
                            s_Key = vals(0).Trim
                            s_Value = vals(1).Trim
                            ' For duplicate keys the last one wins.
                            If dic.Item(section).ContainsKey(s_Key) Then
                                dic.Item(section)(s_Key) = s_Value
                            Else
                                dic.Item(section).Add(s_Key, s_Value)
                            End If
                        End If
                    End If
                End If

                line = sr.ReadLine

            Loop While Not line Is Nothing

            sr.Close()

            'Gear Base
            ValPut("gstd", GetDicStrVal(dic, "GearParameter", "Unit"), False)
            ' nrtol is not taken from the file; the standard value md_NRTolStd is passed instead.
            ' gstd is passed first, before mi_GStd is tested further down.
            ValPut("nrtol", md_NRTolStd, False)
            ValPut("y", GetDicStrVal(dic, "ExtraParameter", "y"), False)
            ValPut("c", GetDicStrVal(dic, "ExtraParameter", "c/m"), False)
            ValPut("k", GetDicStrVal(dic, "ExtraParameter", "k"), False)


            'Gear Main
            Dim s_GP As String = GetDicStrVal(dic, "ControlParameter", "GearParameter1") + GetDicStrVal(dic, "ControlParameter", "GearParameter2")
            ' Example: GearParameter1 "m;z;" and an empty GearParameter2 give "m;z;", then "m;z"
            ' after trimming, "z;m" after reversing, "z)(m" after the replace, and "(z)(m)" after
            ' the next line, so the file lists entries oldest first.
            s_GP = StrReverse(s_GP.TrimStart(";").TrimEnd(";")).Replace(";", ")(")
            ' An empty list stays empty instead of becoming "()".
            If s_GP.Length > 0 Then s_GP = "(" & s_GP & ")"
            ValPut("gp", s_GP, False)
            ValPut("gt", GetDicStrVal(dic, "GearParameter", "GearType"), False)
            ' Both keys fill parameter "m": mi_GStd 0 reads the "m" key and any other value reads
            ' "1/m".
            If mi_GStd = 0 Then
                ValPut("m", GetDicStrVal(dic, "GearParameter", "m"), False)
            Else
                ValPut("m", GetDicStrVal(dic, "GearParameter", "1/m"), False)
            End If
            ValPut("z", GetDicStrVal(dic, "GearParameter", "z"), False)
            ValPut("d", GetDicStrVal(dic, "GearParameter", "d"), False)
            ValPut("a", GetDicStrVal(dic, "GearParameter", "a"), False)
            ValPut("db", GetDicStrVal(dic, "GearParameter", "db"), False)


            'Profil Main
            Dim s_GPV As String = GetDicStrVal(dic, "ControlParameter", "ProfileParameter1") + GetDicStrVal(dic, "ControlParameter", "ProfileParameter2") + GetDicStrVal(dic, "ControlParameter", "ProfileParameter3")
            s_GPV = StrReverse(s_GPV.TrimStart(";").TrimEnd(";")).Replace(";", ")(")
            If s_GPV.Length > 0 Then s_GPV = "(" & s_GPV & ")"
            ValPut("gpv", s_GPV, False)
            ValPut("x", GetDicStrVal(dic, "ProfileModification", "x"), False)
            ValPut("s", GetDicStrVal(dic, "ProfileModification", "s"), False)
            ValPut("e", GetDicStrVal(dic, "ProfileModification", "e"), False)
            ValPut("sb", GetDicStrVal(dic, "ProfileModification", "sb"), False)
            ValPut("eb", GetDicStrVal(dic, "ProfileModification", "eb"), False)
            ValPut("zw", GetDicStrVal(dic, "ProfileModificationSub", "zW"), False)
            ValPut("w", GetDicStrVal(dic, "ProfileModificationSub", "W"), False)
            ValPut("rd", GetDicStrVal(dic, "ProfileModificationSub", "DM"), False)
            ValPut("rdm", GetDicStrVal(dic, "ProfileModificationSub", "d'M"), False)
            ' mi_GT, tested after "gt" has been passed on, picks the "Ma" key when 0 and "Mi"
            ' otherwise; the measure block below makes the same choice for trma.
            If mi_GT = 0 Then
                ValPut("rma", GetDicStrVal(dic, "ProfileModificationSub", "Ma"), False)
            Else
                ValPut("rma", GetDicStrVal(dic, "ProfileModificationSub", "Mi"), False)
            End If

            'Diameter

            Dim s_GPD As String = GetDicStrVal(dic, "ExtraParameter", "Standard")
            ' Only the text "0" gives the diameter list "(da)(df)"; any other value, including a
            ' missing key read as empty, leaves the list empty.
            If s_GPD = "0" Then
                s_GPD = "(da)(df)"
            Else
                s_GPD = ""
            End If
            ValPut("gpd", s_GPD, False)
            ValPut("da", GetDicStrVal(dic, "ExtraParameter", "da"), False)
            ValPut("df", GetDicStrVal(dic, "ExtraParameter", "df"), False)


            'Blend und Chamfer

            Dim s_Dar As String = String.Empty
            Dim s_Daf As String = String.Empty
            ' Example: "f;r" from the outer source becomes "dafd;dafa;dar". For an internal gear
            ' ValPut "gpbc" exchanges the sides, as ParaGet does for the values.
            s_Dar = GetDicStrVal(dic, "ControlParameter", "ExtraParameterSub2").Replace("f", "dafd;dafa").Replace("r", "dar")
            s_Daf = GetDicStrVal(dic, "ControlParameter", "ExtraParameterSub3").Replace("f", "dffd;dffa").Replace("r", "dfr")

            Dim s_GPC As String = s_Dar & s_Daf
            ' The same trim, reverse and bracket steps as for gp apply; for example "dar;dfr"
            ' becomes "(dfr)(dar)".
            s_GPC = StrReverse(s_GPC.TrimStart(";").TrimEnd(";")).Replace(";", ")(")
            If s_GPC.Length > 0 Then s_GPC = "(" & s_GPC & ")"
            ValPut("gpbc", s_GPC, False)
            ' The file keys dkr, dkfd and dkfa fill dar, dafd and dafa, while the df keys keep
            ' their names.
            ValPut("dar", GetDicStrVal(dic, "ExtraParameterSub", "dkr"), False)
            ValPut("dafd", GetDicStrVal(dic, "ExtraParameterSub", "dkfd"), False)
            ValPut("dafa", GetDicStrVal(dic, "ExtraParameterSub", "dkfa"), False)
            ValPut("dfr", GetDicStrVal(dic, "ExtraParameterSub", "dfr"), False)
            ValPut("dffd", GetDicStrVal(dic, "ExtraParameterSub", "dffd"), False)
            ValPut("dffa", GetDicStrVal(dic, "ExtraParameterSub", "dffa"), False)


            'Measure
            ValPut("tzw", GetDicStrVal(dic, "MeasureParameter", "zW"), False)
            ValPut("tw", GetDicStrVal(dic, "MeasureParameter", "W"), False)
            ValPut("trd", GetDicStrVal(dic, "MeasureParameter", "DM"), False)
            ValPut("trdm", GetDicStrVal(dic, "MeasureParameter", "d'M"), False)
            If mi_GT = 0 Then
                ValPut("trma", GetDicStrVal(dic, "MeasureParameter", "Ma"), False)
            Else
                ValPut("trma", GetDicStrVal(dic, "MeasureParameter", "Mi"), False)
            End If
            ' trdd is read from the file key "DMC".
            ValPut("trdd", GetDicStrVal(dic, "MeasureParameter", "DMC"), False)


            'Output
            ValPut("not", GetDicStrVal(dic, "OutputParameter", "NumberOfTeeth"), False)
            ValPut("evgeo", GetDicStrVal(dic, "OutputParameter", "Geometry"), False)
            ValPut("evtol", GetDicStrVal(dic, "OutputParameter", "Tolerance"), False)
            ValPut("figurename", GetDicStrVal(dic, "OutputParameter", "FigureName"), False)
            ValPut("xcentre", GetDicStrVal(dic, "OutputParameter", "XCentre"), False)
            ValPut("ycentre", GetDicStrVal(dic, "OutputParameter", "YCentre"), False)
            ValPut("angle", GetDicStrVal(dic, "OutputParameter", "Angle"), False)


        End If
        ' Both branches reach this return, so a load that raises no exception always reports True.
        Return True
    End Function
    ''' <summary>
    ''' Returns String.Empty when the section or the key is missing, so an absent entry reaches
    ''' ValPut as an empty string rather than failing the load.
    ''' </summary>
    Private Function GetDicStrVal(ByRef d As Dictionary(Of String, Dictionary(Of String, String)), ByVal section As String, ByVal key As String) As String
        Dim str_val As String = String.Empty
        If d.ContainsKey(section) AndAlso d(section).ContainsKey(key) Then str_val = d(section)(key)
        Return str_val
    End Function

    ''' <summary>
    ''' Reverses the order of the ";"-separated items, not the characters: "a;b;c" gives "c;b;a".
    ''' Inside the class, the unqualified calls above bind to this member rather than to the
    ''' library's character-reversing function of the same name.
    ''' </summary>
    Private Function StrReverse(ByVal s As String) As String
        Dim l() As String = s.Split(";")
        Return String.Join(";", l.Reverse)
    End Function
#End Region

#Region "XML Save"
    ''' <summary>
    ''' Writes gear/parameter with base, main, profil, diameter, blend_chamfer, testing_mass and
    ''' geometry in that order, each value taken from ValGetStdStr. These element names are the ones
    ''' the XML path of XmlParameterLoad reads back. The writer creates or overwrites the file using
    ''' clsGlobal.xmlEncoding; exceptions are not caught.
    ''' </summary>
    Public Function XmlParameterSave(ByRef s_File As String) As Boolean
        Dim writer As New XmlTextWriter(s_File, clsGlobal.xmlEncoding)
        writer.Formatting = Formatting.Indented
        writer.Indentation = 3

        writer.WriteStartDocument()

        'Gear
        writer.WriteStartElement("gear")

        'Para Set Head 
        writer.WriteStartElement("parameter")

        'Gear Base
        writer.WriteStartElement("base")
        writer.WriteAttributeString("gstd", ValGetStdStr("gstd"))
        writer.WriteAttributeString("nrtol", ValGetStdStr("nrtol"))
        writer.WriteAttributeString("y", ValGetStdStr("y"))
        writer.WriteAttributeString("c", ValGetStdStr("c"))
        writer.WriteAttributeString("k", ValGetStdStr("k"))
        writer.WriteEndElement()

        'Gear Main
        writer.WriteStartElement("main")
        writer.WriteAttributeString("gp", ValGetStdStr("gp"))
        writer.WriteAttributeString("gt", ValGetStdStr("gt"))
        writer.WriteAttributeString("m", ValGetStdStr("m"))
        writer.WriteAttributeString("z", ValGetStdStr("z"))
        writer.WriteAttributeString("d", ValGetStdStr("d"))
        writer.WriteAttributeString("a", ValGetStdStr("a"))
        writer.WriteAttributeString("db", ValGetStdStr("db"))
        writer.WriteEndElement()

        'Profil Main
        writer.WriteStartElement("profil")
        writer.WriteAttributeString("gpv", ValGetStdStr("gpv"))
        writer.WriteAttributeString("v", ValGetStdStr("v"))
        writer.WriteAttributeString("x", ValGetStdStr("x"))
        writer.WriteAttributeString("s", ValGetStdStr("s"))
        writer.WriteAttributeString("e", ValGetStdStr("e"))
        writer.WriteAttributeString("sb", ValGetStdStr("sb"))
        writer.WriteAttributeString("eb", ValGetStdStr("eb"))
        writer.WriteAttributeString("zw", ValGetStdStr("zw"))
        writer.WriteAttributeString("w", ValGetStdStr("w"))
        writer.WriteAttributeString("rd", ValGetStdStr("rd"))
        writer.WriteAttributeString("rdm", ValGetStdStr("rdm"))
        writer.WriteAttributeString("rma", ValGetStdStr("rma"))
        writer.WriteEndElement()

        'Diameter
        writer.WriteStartElement("diameter")
        writer.WriteAttributeString("gpd", ValGetStdStr("gpd"))
        writer.WriteAttributeString("da", ValGetStdStr("da"))
        writer.WriteAttributeString("df", ValGetStdStr("df"))
        writer.WriteEndElement()

        'Blend und Chamfer
        writer.WriteStartElement("blend_chamfer")
        writer.WriteAttributeString("gpbc", ValGetStdStr("gpbc"))
        writer.WriteAttributeString("dar", ValGetStdStr("dar"))
        writer.WriteAttributeString("dafd", ValGetStdStr("dafd"))
        writer.WriteAttributeString("dafa", ValGetStdStr("dafa"))
        writer.WriteAttributeString("dfr", ValGetStdStr("dfr"))
        writer.WriteAttributeString("dffd", ValGetStdStr("dffd"))
        writer.WriteAttributeString("dffa", ValGetStdStr("dffa"))
        writer.WriteEndElement()

        'Measure
        writer.WriteStartElement("testing_mass")
        writer.WriteAttributeString("tzw", ValGetStdStr("tzw"))
        writer.WriteAttributeString("tw", ValGetStdStr("tw"))
        writer.WriteAttributeString("trd", ValGetStdStr("trd"))
        writer.WriteAttributeString("trdm", ValGetStdStr("trdm"))
        writer.WriteAttributeString("trma", ValGetStdStr("trma"))
        writer.WriteAttributeString("trdd", ValGetStdStr("trdd"))
        writer.WriteEndElement()

        'Output
        writer.WriteStartElement("geometry")
        writer.WriteAttributeString("not", ValGetStdStr("not"))
        writer.WriteAttributeString("evgeo", ValGetStdStr("evgeo"))
        writer.WriteAttributeString("evtol", ValGetStdStr("evtol"))
        writer.WriteAttributeString("figurename", ValGetStdStr("figurename"))
        writer.WriteAttributeString("xcentre", ValGetStdStr("xcentre"))
        writer.WriteAttributeString("ycentre", ValGetStdStr("ycentre"))
        writer.WriteAttributeString("angle", ValGetStdStr("angle"))
        writer.WriteEndElement()

        ' Closes "parameter" and then "gear", in reverse of the order they were opened.
        writer.WriteEndElement()
        writer.WriteEndElement()

        ' Close flushes the buffered output and releases the file before True is returned.
        writer.Close()
        Return True
    End Function
#End Region


    ''' <summary>
    ''' For any flag, the tolerance and y, c and k are put back to their standard values before
    ''' passing on. Example: flag 0 runs GearOReset(0), GearReset(0) and GearVReset(0); flag 1
    ''' becomes 2, so GearOReset keeps the output values and GearReset keeps the entered basic
    ''' values.
    ''' </summary>
    Public Sub GearBReset(ByVal i_Flag As Integer)

        If i_Flag = 0 Then
            md_NRTol = md_NRTolStd
            md_y = md_yStd
            md_c = md_cStd
            md_k = md_kStd
        Else
            md_NRTol = md_NRTolStd
            md_y = md_yStd
            md_c = md_cStd
            md_k = md_kStd
        End If

        If i_Flag = 1 Then i_Flag = 2

        GearOReset(i_Flag)

    End Sub

    ''' <summary>
    ''' Only flags 0 and 1 reset the tooth count to 0 and the output values to their standard
    ''' values; flag 1 then becomes 2 so GearReset keeps the entered basic values.
    ''' </summary>
    Public Sub GearOReset(ByVal i_Flag As Integer)

        If i_Flag = 0 Or i_Flag = 1 Then
            mi_NoT = 0
            md_EvTol = md_EvTolStd
            ms_FigureName = ms_FigureNameStd
            md_XCentre = md_XCentreStd
            md_YCentre = md_YCentreStd
            md_Angle = md_AngleStd
        End If

        If i_Flag = 1 Then i_Flag = 2
        GearReset(i_Flag)

    End Sub


#Region "Gear parameter Calculation"

#Region "Gear BCheckPara"

    ''' <summary>
    ''' Checks run in order and stop at the first failure, so only one problem is reported at a
    ''' time, as a name in ms_ErrVar and a readable condition in ms_ErrDes; a figure name made only
    ''' of spaces also fails.
    ''' </summary>
    Private Function GearBCheckPara() As Boolean

        If Not (0 < md_NRTol) Then
            ms_ErrVar = "nrtol"
            ms_ErrDes = DblToStdStr(0) + " < NRTol"
            Return False
        ElseIf Not (0 < md_EvTol) Then
            ms_ErrVar = "evtol"
            ms_ErrDes = DblToStdStr(0) + " < EvTol"
            Return False
        ElseIf ms_FigureName.Trim.Length = 0 Then
            ms_ErrVar = "figurename"
            ms_ErrDes = " ? FigureName"
            Return False
        End If

        Return True

    End Function

#End Region

#Region "Gear Reset"
    ''' <summary>
    ''' Keeps ms_GP, the list of entered basic parameters with the newest first. A zero value
    ''' removes s_P from the list. The triples m·z = d and d·cos a = db each allow any two members
    ''' to fix the third, so the GearSetPSub calls drop a conflicting older entry; d appears in both
    ''' triples.
    ''' </summary>
    Private Sub GearPSet(ByVal s_P As String, ByVal d_V As Double)

        If d_V = 0 Then
            ms_GP = StdStrReplace(ms_GP, s_P, "")
        Else

            ' A parameter that already leads the list leaves the list unchanged.
            If ms_GP.Length > 0 And StdStrPFind(ms_GP, s_P) = 0 Then
            Else
                If StdStrPFind(ms_GP, s_P) > -1 Then
                    ms_GP = StdStrReplace(ms_GP, s_P, "")
                End If

                ' Example: ms_GP "(z)(m)" and s_P "(d)"; the third call finds (m) at position 1
                ' and (z) at 0, so (m) is removed and the list ends as "(d)(z)".
                GearSetPSub(s_P, "(m)", "(z)", "(d)")
                GearSetPSub(s_P, "(z)", "(d)", "(m)")
                GearSetPSub(s_P, "(d)", "(m)", "(z)")

                GearSetPSub(s_P, "(d)", "(a)", "(db)")
                GearSetPSub(s_P, "(a)", "(db)", "(d)")
                GearSetPSub(s_P, "(db)", "(d)", "(a)")

                ' The list is cut with StdStrPLeft(…, 2) before s_P is put in front, so the newest
                ' entry always leads; GearCal succeeds only when three entries remain.
                ms_GP = StdStrPLeft(ms_GP, 2)
                ms_GP = ms_GP.Insert(0, s_P)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Acts only when p_P equals s_P1 and both partners are listed; it then removes whichever
    ''' partner sits at the later position, that is, the older entry.
    ''' </summary>
    Private Sub GearSetPSub(ByRef p_P As String, ByVal s_P1 As String, ByVal s_P2 As String, ByVal s_P3 As String)
        If p_P = s_P1 And StdStrPFind(ms_GP, s_P2) > -1 And StdStrPFind(ms_GP, s_P3) > -1 Then
            If StdStrPFind(ms_GP, s_P2) < StdStrPFind(ms_GP, s_P3) Then
                ms_GP = StdStrReplace(ms_GP, s_P3, "")
            Else
                ms_GP = StdStrReplace(ms_GP, s_P2, "")
            End If
        End If
    End Sub


    ''' <summary>
    ''' First the error and the success flag are cleared, and GearReset(2) zeroes every value not
    ''' listed in ms_GP. The entered values are then converted, checked, used to derive the rest,
    ''' and checked again. mb_GS is set only when every step passes and exactly three parameters are
    ''' listed.
    ''' </summary>
    Private Function GearCal() As Boolean

        ms_ErrVar = "" : ms_ErrDes = "" : mb_GS = False
        GearReset(2)

        ' With mi_GStd = 0, m is the entered value and 1/m is derived; otherwise 1/m is entered and
        ' m is derived.
        If StdStrPFind(ms_GP, "(m)") > -1 Then
            If mi_GStd = 0 Then
                md_1m = Reciprocal(md_m)
            Else
                md_m = Reciprocal(md_1m)
            End If
        End If
        ' The angle is entered in degrees in md_aDeg, while the limits and the formulas use md_a
        ' in radians.
        If StdStrPFind(ms_GP, "(a)") > -1 Then md_a = DegToRad(md_aDeg)

        If Not GearCalLimits() Then Return False
        ' With nothing entered, the method returns False and ms_ErrVar stays empty.
        If ms_GP.Length < 1 Then Return False
        If Not GearCheckPara() Then Return False
        If Not GearCalPara() Then Return False
        ' The second check runs on the derived values too, so the db < d test also catches a pair
        ' where one value was calculated.
        If Not GearCheckPara() Then Return False
        ' A count other than three returns False without setting an error text.
        If StdStrPCount(ms_GP) <> 3 Then Return False

        mb_GS = True
        Return True

    End Function

    Private Function GearCalLimits() As Boolean
        Return True
    End Function

    Private Function GearCheckPara() As Boolean
        Dim s_P, s_V As String
        'Test m
        s_P = "(m)" : s_V = "m"
        If StdStrPFind(ms_GP, s_P) > -1 Then
            ' Bounds: m has an exclusive lower and inclusive upper bound; z is inclusive at both
            ' ends; a is exclusive at both ends; d and db have exclusive lower bounds. For mi_GStd
            ' other than 0 the message shows the m bounds as reciprocals.
            If Not (md_LmMin < md_m And md_m <= md_LmMax) Then
                ms_ErrVar = s_V
                If mi_GStd = 0 Then
                    ms_ErrDes = DblToStdStr(md_LmMin) + " < " + s_V + " <= " + DblToStdStr(md_LmMax)
                Else
                    ms_ErrDes = DblToStdStr(Reciprocal(md_LmMin)) + " < 1/" + s_V + " <= " + DblToStdStr(Reciprocal(md_LmMax))
                End If
                Return False
            End If
        End If
        'Test z
        s_P = "(z)" : s_V = "z"
        If StdStrPFind(ms_GP, s_P) > -1 Then
            If Not (md_LzMin <= md_z And md_z <= md_LzMax) Then
                ms_ErrVar = s_V : ms_ErrDes = DblToStdStr(md_LzMin) + " <= " + s_V + " <= " + DblToStdStr(md_LzMax)
                Return False
            End If
        End If
        'Test a
        s_P = "(a)" : s_V = "a"
        If StdStrPFind(ms_GP, s_P) > -1 Then
            If Not (md_LaMin < md_a And md_a < md_LaMax) Then
                ' The limits are stored in radians and converted to degrees for the message.
                ms_ErrVar = s_V : ms_ErrDes = DblToStdStr(RadToDeg(md_LaMin)) + " < " + s_V + " < " + DblToStdStr(RadToDeg(md_LaMax))
                Return False
            End If
        End If
        'Test d
        s_P = "(d)" : s_V = "d"
        If StdStrPFind(ms_GP, s_P) > -1 Then
            If Not (md_LdMin < md_d And md_d <= md_LdMax) Then
                ms_ErrVar = s_V : ms_ErrDes = DblToStdStr(md_LdMin) + " < " + s_V + " <= " + DblToStdStr(md_LdMax)
                Return False
            End If
        End If
        'Test db
        s_P = "(db)" : s_V = "db"
        If StdStrPFind(ms_GP, s_P) > -1 Then
            If Not (md_LdbMin < md_db And md_db <= md_LdbMax) Then
                ms_ErrVar = s_V : ms_ErrDes = DblToStdStr(md_LdbMin) + " < " + s_V + " <= " + DblToStdStr(md_LdbMax)
                Return False
            End If
        End If

        'Test d and db
        If StdStrPFind(ms_GP, "(d)") > -1 And md_db > 0 Or StdStrPFind(ms_GP, "(db)") > -1 And md_d > 0 Then
            If Not (md_db < md_d) Then
                ms_ErrVar = s_V : ms_ErrDes = "db < d"
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Each Cal_ call writes its first argument from the other two. The d from db/cos a is computed
    ''' before the later branches that divide it by m or z. Example: entered m 2, a 20° and db 93.97
    ''' give d = 93.97/0.9397 = 100, then z = 100/2 = 50.
    ''' </summary>
    Private Function GearCalPara() As Boolean

        If StdStrPFind(ms_GP, "(m)") > -1 And StdStrPFind(ms_GP, "(z)") > -1 Then
            Cal_d_m_z(md_d, md_m, md_z)
        ElseIf StdStrPFind(ms_GP, "(m)") > -1 And StdStrPFind(ms_GP, "(d)") > -1 Then
            Cal_z_d_m(md_z, md_d, md_m)
        ElseIf StdStrPFind(ms_GP, "(z)") > -1 And StdStrPFind(ms_GP, "(d)") > -1 Then
            Cal_m_d_z(md_m, md_d, md_z)
        End If

        If StdStrPFind(ms_GP, "(a)") > -1 And StdStrPFind(ms_GP, "(db)") > -1 Then
            Cal_d_a_db(md_d, md_a, md_db)
        End If

        If StdStrPFind(ms_GP, "(d)") > -1 And StdStrPFind(ms_GP, "(a)") > -1 Then
            Cal_db_a_d(md_db, md_a, md_d)
        ElseIf StdStrPFind(ms_GP, "(d)") > -1 And StdStrPFind(ms_GP, "(db)") > -1 Then
            Cal_a_db_d(md_a, md_db, md_d)
        ElseIf StdStrPFind(ms_GP, "(a)") > -1 And StdStrPFind(ms_GP, "(db)") = -1 Then
            Cal_db_a_d(md_db, md_a, md_d)
        ElseIf StdStrPFind(ms_GP, "(a)") = -1 And StdStrPFind(ms_GP, "(db)") > -1 Then
            Cal_a_db_d(md_a, md_db, md_d)
        ElseIf StdStrPFind(ms_GP, "(m)") > -1 And StdStrPFind(ms_GP, "(a)") > -1 And StdStrPFind(ms_GP, "(db)") > -1 Then
            Cal_z_d_m(md_z, md_d, md_m)
        ElseIf StdStrPFind(ms_GP, "(z)") > -1 And StdStrPFind(ms_GP, "(a)") > -1 And StdStrPFind(ms_GP, "(db)") > -1 Then
            Cal_m_d_z(md_m, md_d, md_z)
        End If

        ' Only derived values get their second form here; entered ones were already converted at
        ' the start of GearCal.
        If StdStrPFind(ms_GP, "(m)") = -1 Then md_1m = Reciprocal(md_m)
        If StdStrPFind(ms_GP, "(a)") = -1 Then md_aDeg = RadToDeg(md_a)

        Return True
    End Function


    ''' <summary>
    ''' Flags 0 and 1 clear the error, the list and every basic value. Other flags keep the listed
    ''' values and zero the others, so GearCalPara derives them again from zero.
    ''' </summary>
    Public Sub GearReset(ByVal i_Flag As Integer)
        '--------------------------------------------------
        ' gear reset
        '--------------------------------------------------
        '  (m)(z)(d) :  reset  (m,z,d)
        '       (a)  :  reset  (a)
        '      (db)  :  reset  (db)
        '--------------------------------------------------

        mb_GS = False
        If i_Flag = 0 Or i_Flag = 1 Then
            ms_ErrVar = "" : ms_ErrDes = ""
            ms_GP = ""
            md_m = 0 : md_1m = 0 : md_z = 0 : md_d = 0 : md_a = 0 : md_aDeg = 0 : md_db = 0
        Else
            If StdStrPFind(ms_GP, "(m)") = -1 Then md_m = 0
            If StdStrPFind(ms_GP, "(z)") = -1 Then md_z = 0
            If StdStrPFind(ms_GP, "(d)") = -1 Then md_d = 0
            ' In this single-line If, both statements after Then belong to the condition, so
            ' md_aDeg is cleared only together with md_a.
            If StdStrPFind(ms_GP, "(a)") = -1 Then md_a = 0 : md_aDeg = 0
            If StdStrPFind(ms_GP, "(db)") = -1 Then md_db = 0
        End If

        If i_Flag = 1 Then i_Flag = 2

        GearVReset(i_Flag)

    End Sub


    ''' <summary>
    ''' Clears the current error only when its name equals one of the ";"-separated names, with a
    ''' case-sensitive match. Example: ms_ErrVar "z" and s_ErrVars "m;z" clear the error; an empty
    ''' error or an empty list changes nothing.
    ''' </summary>
    Public Sub GearErrReset(ByVal s_ErrVars As String)

        If ms_ErrVar.Length = 0 Then Exit Sub
        If s_ErrVars.Length = 0 Then Exit Sub

        Dim s_ErrVar() As String = s_ErrVars.Split(";")
        For i As Integer = 0 To s_ErrVar.Length - 1
            If s_ErrVar(i) = ms_ErrVar Then
                ms_ErrVar = "" : ms_ErrDes = ""
                Exit For
            End If
        Next

    End Sub

#End Region

#Region "Gear Reset single parameter calculation"

    ''' <summary>
    ''' With Double operands, 1 / 0 gives infinity rather than an exception.
    ''' </summary>
    Private Function Cal_m_1m(ByRef pd_m As Double, ByRef pd_1m As Double) As Boolean
        pd_m = 1 / pd_1m
        Return True
    End Function
    Private Function Cal_1m_m(ByRef pd_1m As Double, ByRef pd_m As Double) As Boolean
        pd_1m = 1 / pd_m
        Return True
    End Function

#End Region

#Region "Gear Reset parameter calculation"

    ''' <summary>
    ''' Like every Cal_ function here, it writes the first ByRef argument, which is the field the
    ''' caller passes, and always returns True.
    ''' </summary>
    Private Function Cal_d_m_z(ByRef pd_d As Double, ByRef pd_m As Double, ByRef pd_z As Double) As Boolean
        pd_d = pd_m * pd_z
        Return True
    End Function
    Private Function Cal_d_a_db(ByRef pd_d As Double, ByRef pd_a As Double, ByRef pd_db As Double) As Boolean
        ' An angle of exactly 0 gives d = 0, not db.
        If pd_a = 0 Then pd_d = 0 Else pd_d = pd_db / Math.Cos(pd_a)
        Return True
    End Function
    Private Function Cal_z_d_m(ByRef pd_z As Double, ByRef pd_d As Double, ByRef pd_m As Double) As Boolean
        ' A zero m gives z = 0 instead of a division by zero; the next function treats a zero z
        ' the same way.
        If pd_m = 0 Then pd_z = 0 Else pd_z = pd_d / pd_m
        Return True
    End Function
    Private Function Cal_m_d_z(ByRef pd_m As Double, ByRef pd_d As Double, ByRef pd_z As Double) As Boolean
        If pd_z = 0 Then pd_m = 0 Else pd_m = pd_d / pd_z
        Return True
    End Function
    Private Function Cal_db_a_d(ByRef pd_db As Double, ByRef pd_a As Double, ByRef pd_d As Double) As Boolean
        pd_db = pd_d * Math.Cos(pd_a)
        Return True
    End Function
    ''' <summary>
    ''' The arccos is taken only when |db/d| &lt; 1; a zero d, or db not below d, gives 0. Example:
    ''' db 93.97 and d 100 give a ratio of 0.9397 and an angle of about 20° (0.349 rad).
    ''' </summary>
    Private Function Cal_a_db_d(ByRef pd_a As Double, ByRef pd_db As Double, ByRef pd_d As Double) As Boolean
        If pd_d = 0 Then
            pd_a = 0
        ElseIf Math.Abs(pd_db / pd_d) < 1 Then
            pd_a = ArcCos(pd_db / pd_d)
        Else
            pd_a = 0
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds tetaS from pi/md_CD − pi/(2z) and passes it to Cal_teta. The result is
    ''' arccos(1/√(teta²+1)), which equals arctan(|teta|).
    ''' </summary>
    Private Function Cal_aLimit(ByRef pd_a As Double, ByRef pd_z As Double) As Boolean
        Dim pd_teta As Double
        Dim pd_tetaS As Double = md_pi / md_CD - md_pi / (2 * pd_z)
        Cal_teta(pd_teta, pd_tetaS)
        pd_a = ArcCos(1 / Math.Sqrt(pd_teta * pd_teta + 1))
        Return True
    End Function

#End Region

#End Region

#Region "Gear profile parameter Calculation"

#Region "Gear profile Reset"
    ''' <summary>
    ''' Keeps ms_GPV for the profile values. A zero value removes s_P, and a leading entry stays as
    ''' it is. v, x, s, e, sb and eb each replace the whole list. zw and w form a pair, and rd, rdm
    ''' and rma form a group: the new entry goes in front and the list is cut to two.
    ''' </summary>
    Private Sub GearVPSet(ByVal s_P As String, ByVal d_V As Double)

        If d_V = 0 Then
            ms_GPV = StdStrReplace(ms_GPV, s_P, "")
        Else

            If ms_GPV.Length > 0 And StdStrPFind(ms_GPV, s_P) = 0 Then
            Else
                If StdStrPFind(ms_GPV, s_P) > -1 Then
                    ms_GPV = StdStrReplace(ms_GPV, s_P, "")
                End If

                If s_P = "(v)" Or s_P = "(x)" Or s_P = "(s)" Or s_P = "(e)" Or s_P = "(sb)" Or s_P = "(eb)" Then
                    ms_GPV = s_P
                Else

                    If s_P = "(zw)" Or s_P = "(w)" Then
                        ms_GPV = ms_GPV.Insert(0, s_P)
                        ms_GPV = StdStrPLeft(ms_GPV, 2)
                        ' If the second entry is not from the same group, only the new entry is
                        ' kept. Example: "(x)" plus (w) gives "(w)"; adding (zw) then gives
                        ' "(zw)(w)", because (w) sits at position 1.
                        If StdStrPFind(ms_GPV, "(zw)") <> 1 And StdStrPFind(ms_GPV, "(w)") <> 1 Then ms_GPV = s_P

                    ElseIf s_P = "(rd)" Or s_P = "(rdm)" Or s_P = "(rma)" Then
                        ms_GPV = ms_GPV.Insert(0, s_P)
                        ms_GPV = StdStrPLeft(ms_GPV, 2)
                        If StdStrPFind(ms_GPV, "(rd)") <> 1 And StdStrPFind(ms_GPV, "(rdm)") <> 1 And StdStrPFind(ms_GPV, "(rma)") <> 1 Then ms_GPV = s_P
                    End If
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Clears the profile error and flag and runs GearVReset(2), then needs mb_GS from a successful
    ''' GearCal. mb_GSV is set only after the limits, the check and the calculation all pass.
    ''' </summary>
    Private Function GearVCal() As Boolean

        ms_ErrVar = "" : ms_ErrDes = "" : mb_GSV = False
        GearVReset(2)

        If Not mb_GS Then Return False
        If Not ms_GPV.Length > 0 Then
        End If

        If Not GearVCalLimits() Then Return False
        If Not GearVCheckPara() Then Return False
        If Not GearVCalPara() Then Return False

        mb_GSV = True

        Return True
    End Function

#End Region


#End Region

End Class
