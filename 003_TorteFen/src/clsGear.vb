' Holds the parameter state of one gear object and routes named parameter values into it. The
' constructor sets pi and the range limits of the basic gear data, then calls ParaReset. The
' string ValPut normalizes the name through ParaGet, parses the text with a culture-independent
' format, stores it in the matching field and, when b_PSet is true, passes the stored value with
' its parenthesized name to GearPSet, GearVPSet, GearDPSet or GearBCPSet, depending on the group.
' Some stored values depend on earlier puts: gstd decides how m is read and gt decides the sign of
' v and x, so those must be put first. The integer ValPut handles the four integer parameters.
Imports System.Management
Imports System.Security.Cryptography
Imports PepsApiCSharp
Imports System.Globalization

Partial Class clsGear

#Region "Deklarationen"

    ' ErrorCenter
    Private ms_ErrVar As String = ""
    ''' <summary>
    ''' Both error fields are set by the errvar and errdes names in ValPut and stored as given,
    ''' without number parsing.
    ''' </summary>
    Private ms_ErrDes As String = ""

    'Konstanten
    Private md_pi As Double = 0
    Private md_CD As Double = 0
    ''' <summary>
    ''' Decides how the "m" value is read: 0 means the text is md_m, and any other value means the
    ''' text is md_1m.
    ''' </summary>
    Private mi_GStd As Integer = 0

    'Allgemein
    Private md_NRTol As Double = 0
    ''' <summary>
    ''' Paired with md_NRTol, which ValPut sets from "nrtol"; the companion holds 1e-8.
    ''' </summary>
    Private md_NRTolStd As Double = 0.00000001
    Private md_y As Double = 0
    Private md_c As Double = 0
    Private md_k As Double = 0
    Private md_yStd As Double = 1
    Private md_cStd As Double = 0.2
    Private md_kStd As Double = 0
    ''' <summary>
    ''' Set from "not" by both ValPut overloads.
    ''' </summary>
    Private mi_NoT As Integer = 0
    ''' <summary>
    ''' Set from "evgeo" by both ValPut overloads; the constructor resets it to 0.
    ''' </summary>
    Private mi_EvGeo As Integer = 0
    Private md_EvTol As Double = 0
    Private md_EvTolStd As Double = 0.002
    Public ms_FigureName As String = ""
    Public ms_FigureNameStd As String = "gear_001"
    Private md_XCentre As Double = 0
    Private md_XCentreStd As Double = 0
    Private md_YCentre As Double = 0
    Private md_YCentreStd As Double = 0
    ''' <summary>
    ''' Set from "angle" exactly as entered, with no DegToRad conversion, unlike a, dafa and dffa.
    ''' </summary>
    Private md_Angle As Double = 90
    Private md_AngleStd As Double = 90

    'SolidModel
    Private md_LmMin As Double = 0
    ''' <summary>
    ''' Bounds for m, z, d, a and db are filled in the constructor; the a bounds are in radians (0
    ''' to pi/2), matching md_a, which is stored in radians.
    ''' </summary>
    Private md_LmMax As Double = 0
    Private md_LzMin As Double = 0
    Private md_LzMax As Double = 0
    Private md_LdMin As Double = 0
    Private md_LdMax As Double = 0
    Private md_LaMin As Double = 0
    Private md_LaMax As Double = 0
    Private md_LdbMin As Double = 0
    Private md_LdbMax As Double = 0

    'GearData
    Private mb_GS As Boolean
    Private ms_GP As String = ""
    ''' <summary>
    ''' Any nonzero value makes the string ValPut negate v and x at the moment they are put.
    ''' </summary>
    Private mi_GT As Integer = 0
    Private md_m As Double = 0
    ''' <summary>
    ''' Recomputed together with md_m on every "m" put, through Reciprocal, from whichever of the
    ''' two the text supplies.
    ''' </summary>
    Private md_1m As Double = 0
    Private md_z As Double = 0
    Private md_d As Double = 0
    Private md_a As Double = 0
    ''' <summary>
    ''' Keeps the "a" value as entered in degrees, while md_a holds the DegToRad result; GearPSet
    ''' receives md_a.
    ''' </summary>
    Private md_aDeg As Double = 0
    Private md_db As Double = 0


    'DataProfil
    Private mb_GSV As Boolean
    Private ms_GPV As String = ""

    Private md_LvMin As Double = 0
    Private md_LvMax As Double = 0
    Private md_LxMin As Double = 0
    Private md_LxMax As Double = 0
    Private md_LsMin As Double = 0
    Private md_LsMax As Double = 0
    Private md_LeMin As Double = 0
    Private md_LeMax As Double = 0
    Private md_LsbMin As Double = 0
    Private md_LsbMax As Double = 0
    Private md_LebMin As Double = 0
    Private md_LebMax As Double = 0
    Private md_LzwMin As Double = 0
    Private md_LzwMax As Double = 0
    Private md_LwMin As Double = 0
    Private md_LwMax As Double = 0

    Private md_LrdMin As Double = 0
    Private md_LrdMax As Double = 0
    Private md_LrdmMin As Double = 0
    Private md_LrdmMax As Double = 0
    Private md_LrmaMin As Double = 0
    Private md_LrmaMax As Double = 0

    Private md_rdMin As Double = 0
    Private md_rdMax As Double = 0
    Private md_rdmMin As Double = 0
    Private md_rdmMax As Double = 0
    Private md_rmaMin As Double = 0
    Private md_rmaMax As Double = 0

    Private md_LrmMin As Double = 0


    ''' <summary>
    ''' md_v and md_x hold the value with the gt sign already applied, so changing gt later does not
    ''' re-sign them.
    ''' </summary>
    Private md_v As Double = 0
    Private md_x As Double = 0
    Private md_s As Double = 0
    Private md_e As Double = 0
    Private md_sb As Double = 0
    Private md_eb As Double = 0
    Private md_zw As Double = 0
    Private md_w As Double = 0
    Private md_rd As Double = 0
    Private md_rdm As Double = 0
    Private md_rma As Double = 0

    Private mb_GSD As Boolean
    Private ms_GPD As String = ""

    Private md_LdaMax As Double
    Private md_LdfMax As Double
    Private md_LdaMin As Double
    Private md_LdfMin As Double

    Private md_da As Double = 0
    Private md_das As Double = 0
    Private md_dal As Double = 0
    Private md_df As Double = 0
    Private md_dfs As Double = 0
    Private md_dfl As Double = 0

    'Data Breakings and Chamfering
    Private mb_GSBC As Boolean
    Private ms_GPBC As String = ""

    Private md_LdarMax As Double = 0
    Private md_LdfrMax As Double = 0
    Private md_LTda As Double = 0
    Private md_LTdf As Double = 0
    Private md_Tda As Double = 0
    Private md_Tdf As Double = 0

    Private md_LdafdMax As Double = 0
    Private md_LdffdMax As Double = 0
    Private md_LdafaMax As Double = 0
    Private md_LdffaMax As Double = 0

    Private md_LdafaMin As Double = 0
    Private md_LdffaMin As Double = 0

    Private md_xfk As Double = 0
    Private md_yfk As Double = 0
    Private md_xak As Double = 0
    Private md_yak As Double = 0
    Private md_xfm As Double = 0
    Private md_yfm As Double = 0
    Private md_xam As Double = 0
    Private md_yam As Double = 0
    Private md_xfe As Double = 0
    Private md_yfe As Double = 0
    Private md_xae As Double = 0
    Private md_yae As Double = 0

    Private md_dar As Double = 0
    Private md_dfr As Double = 0
    Private md_dafd As Double = 0
    Private md_dafa As Double = 0
    ''' <summary>
    ''' Same degree/radian pairing as md_aDeg and md_a: the Deg fields keep the entered dafa and
    ''' dffa, and GearBCPSet receives the radian fields.
    ''' </summary>
    Private md_dafaDeg As Double = 0
    Private md_dffd As Double = 0
    Private md_dffa As Double = 0
    Private md_dffaDeg As Double = 0

    ' Backlash check agains other Gear
    Private mb_GSTW As Boolean
    ''' <summary>
    ''' The GS flags become True when the text is exactly "1"; any other text makes them False.
    ''' </summary>
    Private mb_GSTR As Boolean
    ''' <summary>
    ''' The backlash values tzw through trdd are stored, but the string ValPut never passes them to
    ''' a PSet routine, whatever b_PSet is.
    ''' </summary>
    Private md_tzw As Double = 0
    Private md_tw As Double = 0
    Private md_trd As Double = 0
    Private md_trdm As Double = 0
    Private md_trma As Double = 0
    Private md_trdd As Double = 0
    Private md_LtrdMax As Double = 0
    Private md_LtrdMin As Double = 0


#End Region

#Region "Construktor"
    ''' <summary>
    ''' Sets the fixed values and the range limits, then calls ParaReset; any exception is rethrown
    ''' to the caller.
    ''' </summary>
    Public Sub New()

        Try
            ' Init ErrorCenter
            ms_ErrVar = ""
            ms_ErrDes = ""
            'Konstanten
            md_pi = 4 * Math.Atan(1)
            ' md_CD, mi_EvGeo, mi_GStd and mi_GT are given fixed starting values here; mi_GStd = 0
            ' means "m" is read as md_m until gstd is changed.
            md_CD = 4
            mi_EvGeo = 0
            mi_GStd = 0
            mi_GT = 0

            md_LmMin = 0 : md_LmMax = 100
            md_LzMin = 3 : md_LzMax = 10000
            md_LdMin = 0 : md_LdMax = 10000
            ' The upper bound is pi/2 in radians, which is 90 degrees.
            md_LaMin = 0 : md_LaMax = md_pi / 2
            md_LdbMin = 0 : md_LdbMax = 10000


            'ClsRahmen ----------------------------------
            ParaReset()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "Public Functions"

#Region "Public Function ValPut String"
    ''' <summary>
    ''' Stores one named parameter from text. Numbers are parsed with the fixed format below, and
    ''' degree inputs are converted to radians. When b_PSet is true, the value of a gear, profile,
    ''' tip/root or chamfer parameter is also forwarded to its group's PSet routine.
    ''' </summary>
    Public Sub ValPut(ByVal s_Para As String, ByVal s_Val As String, ByVal b_PSet As Boolean)

        ' The old value is looked up with the name as passed, before ParaGet normalizes it. If the
        ' text is identical, the method does nothing, including no PSet call. The test compares
        ' text, so "2" against "2.0" counts as a change.
        Dim s_PValOld As String = ValGetStdStr(s_Para)

        If s_Val <> s_PValOld Then

            ' All the branches below compare against lowercase literals, so they depend on the
            ' form ParaGet returns.
            s_Para = ParaGet(s_Para)
            ' For example "m" becomes "(m)"; this wrapped name is what the PSet routines receive.
            Dim s_Para_Out_final As String = "(" & s_Para & ")"

            ' The standard format, as in DblFromStdStr: "." as decimal and "," as group separator,
            ' so parsing does not depend on the machine culture. Because group separators are
            ' accepted, "1,5" parses as 15, not 1.5.
            Dim objStdFormat As New System.Globalization.NumberFormatInfo()
            objStdFormat.NumberDecimalSeparator = "."
            objStdFormat.NumberGroupSeparator = ","

            ' Errorcenter
            If s_Para = "errvar" Then
                ' The error fields are taken verbatim and exit before any numeric parsing.
                ms_ErrVar = s_Val : Exit Sub
            End If
            If s_Para = "errdes" Then
                ms_ErrDes = s_Val : Exit Sub
            End If

            ' Konstanten
            If s_Para = "gstd" Then : mi_GStd = Convert.ToInt32(s_Val) : Exit Sub : End If

            ' Allgemein
            If s_Para = "nrtol" Then : md_NRTol = Convert.ToDouble(s_Val, objStdFormat) : Exit Sub : End If
            If s_Para = "y" Then : md_y = Convert.ToDouble(s_Val, objStdFormat) : Exit Sub : End If
            If s_Para = "c" Then : md_c = Convert.ToDouble(s_Val, objStdFormat) : Exit Sub : End If
            If s_Para = "k" Then : md_k = Convert.ToDouble(s_Val, objStdFormat) : Exit Sub : End If

            ' GearData
            If s_Para = "gt" Then : mi_GT = Convert.ToInt32(s_Val) : Exit Sub : End If
            ' With gstd = 0 and text "2", md_m becomes 2 and md_1m is derived from it. With gstd
            ' <> 0 the same text sets md_1m to 2 and md_m is derived instead. GearPSet always
            ' receives md_m.
            If s_Para = "m" Then
                If mi_GStd = 0 Then
                    md_m = Convert.ToDouble(s_Val, objStdFormat)
                    md_1m = Me.Reciprocal(md_m)
                Else
                    ' In this branch the entered text is the reciprocal form, so md_m is derived
                    ' from it rather than read directly.
                    md_1m = Convert.ToDouble(s_Val, objStdFormat)
                    md_m = Me.Reciprocal(md_1m)
                End If
                ' The PSet call happens after the fields are updated, so the forwarded value
                ' already reflects gstd.
                If b_PSet = True Then
                    GearPSet(s_Para_Out_final, md_m)
                End If
                Exit Sub
            End If
            If s_Para = "z" Then
                md_z = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearPSet(s_Para_Out_final, md_z)
                End If
                Exit Sub
            End If
            If s_Para = "d" Then
                md_d = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearPSet(s_Para_Out_final, md_d)
                End If
                Exit Sub
            End If
            ' The entered angle is in degrees, but the radian value is forwarded, matching the
            ' pi/2 upper limit set in the constructor.
            If s_Para = "a" Then
                md_aDeg = Convert.ToDouble(s_Val, objStdFormat)
                md_a = DegToRad(md_aDeg)
                If b_PSet = True Then
                    GearPSet(s_Para_Out_final, md_a)
                End If
                Exit Sub
            End If
            If s_Para = "db" Then
                md_db = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearPSet(s_Para_Out_final, md_db)
                End If
                Exit Sub
            End If

            ' DataProfil
            If s_Para = "v" Then
                ' With gt = 0 the text "0.5" gives md_v = 0.5. With gt = 1 it gives -0.5, and the
                ' negated value is what GearVPSet receives. The same rule applies to x below.
                If mi_GT = 0 Then
                    md_v = Convert.ToDouble(s_Val, objStdFormat)
                Else
                    md_v = -1 * Convert.ToDouble(s_Val, objStdFormat)
                End If
                If b_PSet = True Then
                    GearVPSet(s_Para_Out_final, md_v)
                End If
                Exit Sub
            End If
            If s_Para = "x" Then
                If mi_GT = 0 Then
                    md_x = Convert.ToDouble(s_Val, objStdFormat)
                Else
                    md_x = -1 * Convert.ToDouble(s_Val, objStdFormat)
                End If

                If b_PSet = True Then
                    GearVPSet(s_Para_Out_final, md_x)
                End If
                Exit Sub
            End If
            If s_Para = "s" Then
                md_s = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearVPSet(s_Para_Out_final, md_s)
                End If
                Exit Sub
            End If
            If s_Para = "e" Then
                md_e = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearVPSet(s_Para_Out_final, md_e)
                End If
                Exit Sub
            End If
            If s_Para = "sb" Then
                md_sb = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearVPSet(s_Para_Out_final, md_sb)
                End If
                Exit Sub
            End If
            If s_Para = "eb" Then
                md_eb = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearVPSet(s_Para_Out_final, md_eb)
                End If
                Exit Sub
            End If
            If s_Para = "zw" Then
                md_zw = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearVPSet(s_Para_Out_final, md_zw)
                End If
                Exit Sub
            End If
            If s_Para = "w" Then
                md_w = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearVPSet(s_Para_Out_final, md_w)
                End If
                Exit Sub
            End If
            If s_Para = "rd" Then
                md_rd = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearVPSet(s_Para_Out_final, md_rd)
                End If
                Exit Sub
            End If
            If s_Para = "rdm" Then
                md_rdm = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearVPSet(s_Para_Out_final, md_rdm)
                End If
                Exit Sub
            End If
            If s_Para = "rma" Then
                md_rma = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearVPSet(s_Para_Out_final, md_rma)
                End If
                Exit Sub
            End If

            ' Datapide
            If s_Para = "da" Then
                ' da and df are forwarded to GearDPSet; the other tip/root fields declared with
                ' them are not set here.
                md_da = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearDPSet(s_Para_Out_final, md_da)
                End If
                Exit Sub
            End If
            If s_Para = "df" Then
                md_df = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearDPSet(s_Para_Out_final, md_df)
                End If
                Exit Sub
            End If

            ' Data Beaker and Chamfering
            If s_Para = "dar" Then
                ' The chamfer and rounding values go to GearBCPSet. dafa and dffa are converted
                ' from degrees first, while dar, dafd, dfr and dffd are forwarded as entered.
                md_dar = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearBCPSet(s_Para_Out_final, md_dar)
                End If
                Exit Sub
            End If
            If s_Para = "dafd" Then
                md_dafd = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearBCPSet(s_Para_Out_final, md_dafd)
                End If
                Exit Sub
            End If
            ' md_dafaDeg keeps the entered degrees and md_dafa the radians; GearBCPSet receives
            ' the radians.
            If s_Para = "dafa" Then
                md_dafaDeg = Convert.ToDouble(s_Val, objStdFormat)
                md_dafa = DegToRad(md_dafaDeg)
                If b_PSet = True Then
                    GearBCPSet(s_Para_Out_final, md_dafa)
                End If
                Exit Sub
            End If
            If s_Para = "dfr" Then
                md_dfr = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearBCPSet(s_Para_Out_final, md_dfr)
                End If
                Exit Sub
            End If
            If s_Para = "dffd" Then
                md_dffd = Convert.ToDouble(s_Val, objStdFormat)
                If b_PSet = True Then
                    GearBCPSet(s_Para_Out_final, md_dffd)
                End If
                Exit Sub
            End If
            If s_Para = "dffa" Then
                md_dffaDeg = Convert.ToDouble(s_Val, objStdFormat)
                md_dffa = DegToRad(md_dffaDeg)
                If b_PSet = True Then
                    GearBCPSet(s_Para_Out_final, md_dffa)
                End If
                Exit Sub
            End If

            ' Backlash
            If s_Para = "tzw" Then : md_tzw = Convert.ToDouble(s_Val, objStdFormat) : Exit Sub : End If
            ' None of the backlash names use b_PSet; they only update the field.
            If s_Para = "tw" Then : md_tw = Convert.ToDouble(s_Val, objStdFormat) : Exit Sub : End If
            If s_Para = "trd" Then : md_trd = Convert.ToDouble(s_Val, objStdFormat) : Exit Sub : End If
            If s_Para = "trdm" Then : md_trdm = Convert.ToDouble(s_Val, objStdFormat) : Exit Sub : End If
            If s_Para = "trma" Then : md_trma = Convert.ToDouble(s_Val, objStdFormat) : Exit Sub : End If
            If s_Para = "trdd" Then : md_trdd = Convert.ToDouble(s_Val, objStdFormat) : Exit Sub : End If


            ' restliche Parameter
            If s_Para = "not" Then : mi_NoT = Convert.ToInt32(s_Val) : Exit Sub : End If
            ' Convert.ToInt32 without a format provider parses with the current culture, unlike
            ' the doubles above.
            If s_Para = "evgeo" Then : mi_EvGeo = Convert.ToInt32(s_Val) : Exit Sub : End If
            If s_Para = "evtol" Then : md_EvTol = Convert.ToDouble(s_Val, objStdFormat) : Exit Sub : End If

            ' Stored verbatim; no parsing or PSet call.
            If s_Para = "figurename" Then : ms_FigureName = s_Val : Exit Sub : End If
            If s_Para = "xcentre" Then : md_XCentre = Convert.ToDouble(s_Val, objStdFormat) : Exit Sub : End If
            If s_Para = "ycentre" Then : md_YCentre = Convert.ToDouble(s_Val, objStdFormat) : Exit Sub : End If
            If s_Para = "angle" Then : md_Angle = Convert.ToDouble(s_Val, objStdFormat) : Exit Sub : End If

            ' DB GearPropety
            If s_Para = "gp" Then : ms_GP = s_Val : Exit Sub : End If
            ' gpv and gpbc pass through InputParaGet before being stored, while gp and gpd are
            ' stored as given.
            If s_Para = "gpv" Then : ms_GPV = InputParaGet(s_Val) : Exit Sub : End If
            If s_Para = "gpd" Then : ms_GPD = s_Val : Exit Sub : End If
            If s_Para = "gpbc" Then : ms_GPBC = InputParaGet(s_Val) : Exit Sub : End If

            ' DB GearSet
            If s_Para = "gs" Then : mb_GS = IIf(s_Val = "1", True, False) : Exit Sub : End If
            ' IIf compares against "1" exactly, so "true", "01" or "1.0" all give False.
            If s_Para = "gsv" Then : mb_GSV = IIf(s_Val = "1", True, False) : Exit Sub : End If
            If s_Para = "gsd" Then : mb_GSD = IIf(s_Val = "1", True, False) : Exit Sub : End If
            If s_Para = "gsbc" Then : mb_GSBC = IIf(s_Val = "1", True, False) : Exit Sub : End If
            If s_Para = "gstw" Then : mb_GSTW = IIf(s_Val = "1", True, False) : Exit Sub : End If
            ' Any name not matched above falls through every branch and leaves the state
            ' unchanged, without an error.
            If s_Para = "gstr" Then : mb_GSTR = IIf(s_Val = "1", True, False) : Exit Sub : End If

        End If

    End Sub

#End Region 'Public Function ValPut String

#Region "Public Function ValPut Integer"

    ''' <summary>
    ''' Integer overload: the name is normalized through ParaGet before the old value is read with
    ''' ValGetInt, the reverse order of the string overload. Only gstd, gt, not and evgeo are
    ''' handled; other names and b_PSet have no effect.
    ''' </summary>
    Public Sub ValPut(ByVal s_Para As String, ByVal i_Val As Integer, ByVal b_PSet As Boolean)

        s_Para = ParaGet(s_Para)
        Dim s_Para_Out_final As String = "(" & s_Para & ")"
        Dim i_PValOld As Integer = ValGetInt(s_Para)

        If i_Val <> i_PValOld Then


            ' Setting gstd or gt here affects how later "m", "v" and "x" puts are read, but does
            ' not re-read values that are already stored.
            If s_Para = "gstd" Then : mi_GStd = i_Val : Exit Sub : End If
            If s_Para = "gt" Then : mi_GT = i_Val : Exit Sub : End If
            If s_Para = "not" Then : mi_NoT = i_Val : Exit Sub : End If
            If s_Para = "evgeo" Then : mi_EvGeo = i_Val : Exit Sub : End If

        End If
    End Sub

#End Region

#End Region 'Public Functions

End Class
