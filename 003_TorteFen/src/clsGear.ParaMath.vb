' Gives the gear object its parameter interface and numeric helpers. Named parameters are read,
' checked for presence and recalculated through a fixed chain of calculation stages, and their
' names are mirrored first when mi_GT is 1. Parameter names are kept in strings of bracketed
' tokens such as "(m)(z)", which the bracket-counting helpers search and split by token position.
' ParaCal runs the stages in order and stops at the first whose status flag stays False, and
' ParaStatus checks the same flags. Converters write numbers with "." as the decimal separator
' whatever the culture, and the math helpers supply clamped trigonometry and a
' bracketing-plus-Newton root search in Cal_teta.
Option Strict Off
Option Explicit On

Imports PepsApiCSharp

Partial Friend Class clsGear

#Region "Parameter"
#End Region

#Region "GeaB"
#End Region

#Region "GSV"
#End Region

#Region "GSD"
#End Region

#Region "GSBC"
#End Region

#Region "GSTW"
#End Region

#Region "GSTR"
#End Region

#Region "Get"

#Region "Get Parameter value"
    ''' <summary>
    ''' The name passes through ParaGet first, so with mi_GT = 1 a request for "s" returns md_e.
    ''' Unknown names return 0, integer settings are widened to Double, status flags come back as 1
    ''' or 0, and angles stored in radians are returned in degrees, e.g. md_a = pi/9 gives 20.
    ''' </summary>
    Public Function ValGetDbl(ByVal s_Para As String) As Double
        s_Para = ParaGet(s_Para)
        ValGetDbl = 0.0#
        If s_Para = "gstd" Then
            ValGetDbl = mi_GStd
        ElseIf s_Para = "nrtol" Then
            ValGetDbl = md_NRTol
        ElseIf s_Para = "y" Then
            ValGetDbl = md_y
        ElseIf s_Para = "c" Then
            ValGetDbl = md_c
        ElseIf s_Para = "k" Then
            ValGetDbl = md_k
        ElseIf s_Para = "gt" Then
            ValGetDbl = mi_GT
        ElseIf s_Para = "m" Then
            ' With mi_GStd = 0 the stored module is returned; otherwise its reciprocal is cached
            ' in md_1m and returned, and a zero md_m yields 0 through Reciprocal.
            If mi_GStd = 0 Then
                ValGetDbl = md_m
            Else
                md_1m = Reciprocal(md_m)
                ValGetDbl = md_1m
            End If
        ElseIf s_Para = "z" Then
            ValGetDbl = md_z
        ElseIf s_Para = "d" Then
            ValGetDbl = md_d
        ElseIf s_Para = "a" Then
            md_aDeg = RadToDeg(md_a)
            ValGetDbl = md_aDeg
        ElseIf s_Para = "db" Then
            ValGetDbl = md_db
        ElseIf s_Para = "v" Then
            ' For any mi_GT other than 0 the sign is flipped, so a stored 0.5 reads -0.5; "x"
            ' below follows the same rule.
            If mi_GT = 0 Then
                ValGetDbl = md_v
            Else
                ValGetDbl = -1.0# * md_v
            End If
        ElseIf s_Para = "x" Then
            If mi_GT = 0 Then
                ValGetDbl = md_x
            Else
                ValGetDbl = -1.0# * md_x
            End If
        ElseIf s_Para = "s" Then
            ValGetDbl = md_s
        ElseIf s_Para = "e" Then
            ValGetDbl = md_e
        ElseIf s_Para = "sb" Then
            ValGetDbl = md_sb
        ElseIf s_Para = "eb" Then
            ValGetDbl = md_eb
        ElseIf s_Para = "zw" Then
            ValGetDbl = md_zw
        ElseIf s_Para = "w" Then
            ValGetDbl = md_w
        ElseIf s_Para = "rd" Then
            ValGetDbl = md_rd
        ElseIf s_Para = "rdm" Then
            ValGetDbl = md_rdm
        ElseIf s_Para = "rma" Then
            ValGetDbl = md_rma
        ElseIf s_Para = "da" Then
            ValGetDbl = md_da
        ElseIf s_Para = "df" Then
            ValGetDbl = md_df
        ElseIf s_Para = "dar" Then
            ValGetDbl = md_dar
        ElseIf s_Para = "dafd" Then
            ValGetDbl = md_dafd
        ElseIf s_Para = "dafa" Then
            md_dafaDeg = RadToDeg(md_dafa)
            ValGetDbl = md_dafaDeg
        ElseIf s_Para = "dfr" Then
            ValGetDbl = md_dfr
        ElseIf s_Para = "dffd" Then
            ValGetDbl = md_dffd
        ElseIf s_Para = "dffa" Then
            md_dffaDeg = RadToDeg(md_dffa)
            ValGetDbl = md_dffaDeg
        ElseIf s_Para = "tzw" Then
            ValGetDbl = md_tzw
        ElseIf s_Para = "tw" Then
            ValGetDbl = md_tw
        ElseIf s_Para = "trd" Then
            ValGetDbl = md_trd
        ElseIf s_Para = "trdm" Then
            ValGetDbl = md_trdm
        ElseIf s_Para = "trma" Then
            ValGetDbl = md_trma
        ElseIf s_Para = "trdd" Then
            ValGetDbl = md_trdd
        ElseIf s_Para = "not" Then
            ValGetDbl = mi_NoT
        ElseIf s_Para = "evgeo" Then
            ValGetDbl = mi_EvGeo
        ElseIf s_Para = "evtol" Then
            ValGetDbl = md_EvTol
        ElseIf s_Para = "xcentre" Then
            ValGetDbl = md_XCentre
        ElseIf s_Para = "ycentre" Then
            ValGetDbl = md_YCentre
        ElseIf s_Para = "angle" Then
            ValGetDbl = md_Angle
        ElseIf s_Para = "gs" Then
            ValGetDbl = IIf(mb_GS, 1.0#, 0.0#)
        ElseIf s_Para = "gsv" Then
            ValGetDbl = IIf(mb_GSV, 1.0#, 0.0#)
        ElseIf s_Para = "gsd" Then
            ValGetDbl = IIf(mb_GSD, 1.0#, 0.0#)
        ElseIf s_Para = "gsbc" Then
            ValGetDbl = IIf(mb_GSBC, 1.0#, 0.0#)
        ElseIf s_Para = "gstw" Then
            ValGetDbl = IIf(mb_GSTW, 1.0#, 0.0#)
        ElseIf s_Para = "gstr" Then
            ValGetDbl = IIf(mb_GSTR, 1.0#, 0.0#)
        End If
    End Function
#End Region

#Region "Check parameter existing"
    ''' <summary>
    ''' Wrapping the name in brackets makes only whole tokens match, so "(d)" cannot hit "(db)". A
    ''' name listed in any of the four token strings exists; otherwise the optional values below
    ''' count only when set, meaning nonzero or different from their md_*Std default.
    ''' </summary>
    Public Function ParaExists(ByVal s_Para As String) As Boolean
        Dim s_P As String
        s_Para = ParaGet(s_Para)
        ParaExists = False
        s_P = "(" & s_Para & ")"
        If StdStrPFind(ms_GP, s_P) <> -1 Then
            ParaExists = True
        ElseIf StdStrPFind(ms_GPV, s_P) <> -1 Then
            ParaExists = True
        ElseIf StdStrPFind(ms_GPD, s_P) <> -1 Then
            ParaExists = True
        ElseIf StdStrPFind(ms_GPBC, s_P) <> -1 Then
            ParaExists = True
        ElseIf s_Para = "tzw" And (Not (md_tzw = 0.0#)) Then
            ParaExists = True
        ElseIf s_Para = "trd" And (Not (md_trd = 0.0#)) Then
            ParaExists = True
        ElseIf s_Para = "nrtol" And (Not (md_NRTol = md_NRTolStd)) Then
            ParaExists = True
        ElseIf s_Para = "y" And (Not (md_y = md_yStd)) Then
            ParaExists = True
        ElseIf s_Para = "c" And (Not (md_c = md_cStd)) Then
            ParaExists = True
        ElseIf s_Para = "k" And (Not (md_k = md_kStd)) Then
            ParaExists = True
        ElseIf s_Para = "not" And (Not mi_NoT = 0) Then
            ParaExists = True
        ElseIf s_Para = "evtol" And (Not (md_EvTol = md_EvTolStd)) Then
            ParaExists = True
        ElseIf s_Para = "figurename" And (Not (ms_FigureName = ms_FigureNameStd)) Then
            ParaExists = True
        ElseIf s_Para = "xcentre" And (Not (md_XCentre = md_XCentreStd)) Then
            ParaExists = True
        ElseIf s_Para = "ycentre" And (Not (md_YCentre = md_YCentreStd)) Then
            ParaExists = True
        ElseIf s_Para = "angle" And (Not (md_Angle = md_AngleStd)) Then
            ParaExists = True
        End If
    End Function
#End Region

#End Region

#Region "Calculation"
    'Calculate Parameter value
    Public Function ParaCal(ByVal s_Para As String) As Boolean
        ' A stage runs when its status flag is False or when the named parameter belongs to it,
        ' and its flag is read right after the call, so a failed stage ends the chain with False
        ' before any later stage runs.
        s_Para = ParaGet(s_Para)
        ParaCal = False
        ' Failing base parameters stop the calculation before any stage is touched.
        If GearBCheckPara() = False Then Exit Function

        'Calculate Geometry step by step
        If mb_GS = False _
        OrElse s_Para = "gstd" OrElse s_Para = "nrtol" _
        OrElse s_Para = "gt" _
        OrElse s_Para = "m" _
        OrElse s_Para = "z" _
        OrElse s_Para = "d" _
        OrElse s_Para = "a" _
        OrElse s_Para = "db" Then
            ' A stage whose flag is already True is skipped unless the parameter is one of its
            ' own, so after "m" is recalculated here the later stages run again only if their own
            ' flags are False.
            GearCal()
            If mb_GS = False Then Exit Function
        End If

        'Calculate Value
        If mb_GSV = False _
        OrElse s_Para = "v" _
        OrElse s_Para = "x" _
        OrElse s_Para = "s" _
        OrElse s_Para = "e" _
        OrElse s_Para = "sb" _
        OrElse s_Para = "eb" _
        OrElse s_Para = "zw" _
        OrElse s_Para = "w" _
        OrElse s_Para = "rd" _
        OrElse s_Para = "rdm" _
        OrElse s_Para = "rma" Then
            GearVCal()
            If mb_GSV = False Then Exit Function
        End If

        If mb_GSD = False _
        OrElse s_Para = "y" _
        OrElse s_Para = "c" _
        OrElse s_Para = "k" _
        OrElse s_Para = "da" _
        OrElse s_Para = "df" _
        OrElse s_Para = "dadf_std" _
        OrElse s_Para = "dadf_lim" Then
            ' The special names choose the GearDCal mode: "dadf_std" passes 1, "dadf_lim" passes
            ' 2, and every other name passes 0.
            If s_Para = "dadf_std" Then
                GearDCal(1)
            ElseIf s_Para = "dadf_lim" Then
                GearDCal(2)
            Else
                GearDCal(0)
            End If
            If mb_GSD = False Then Exit Function
        End If

        'Calculate Backlash, Chordal thickness
        If mb_GSBC = False _
        OrElse s_Para = "dar" _
        OrElse s_Para = "dafd" _
        OrElse s_Para = "dafa" _
        OrElse s_Para = "dfr" _
        OrElse s_Para = "dffd" _
        OrElse s_Para = "dffa" Then
            GearBCCal()
            If mb_GSBC = False Then Exit Function
        End If

        'Calculate Clearance limit and Tipradius from diameter
        If mb_GSTW = False _
        OrElse s_Para = "tzw" _
        OrElse s_Para = "tw_std" Then
            If s_Para = "tw_std" Then
                GearTWCal(1)
            Else
                GearTWCal(0)
            End If
            ' Unlike the earlier stages, a failure here aborts only when md_tzw is positive; the
            ' tip radius stage below treats md_trd the same way.
            If (mb_GSTW = False And md_tzw > 0.0#) Then Exit Function
        End If

        'Calculate tip radius
        If mb_GSTR = False _
        OrElse s_Para = "trd" _
        OrElse s_Para = "tr_std" Then
            If s_Para = "tr_std" Then
                GearTRCal(1)
            Else
                GearTRCal(0)
            End If
            If (mb_GSTR = False And md_trd > 0.0#) Then Exit Function
        End If
        ParaCal = True
    End Function
#End Region

#Region "Reset parameter"
    Public Sub ParaReset()
        GearBReset(0)
    End Sub
#End Region

#Region "Status"
    ''' <summary>
    ''' Uses the flags ParaCal sets. Both tolerances must be positive and the first three stages
    ''' must have succeeded, while the last three may stay unset when ms_GPBC is empty or md_tzw or
    ''' md_trd is not positive. ParaCal gives no such exemption for an empty ms_GPBC.
    ''' </summary>
    Public Function ParaStatus() As Boolean
        ParaStatus = False
        ' Written as Not (0 < x), so a NaN tolerance fails as well.
        If Not (0.0# < md_NRTol) Then Exit Function
        If Not (0.0# < md_EvTol) Then Exit Function
        If mb_GS = False Then Exit Function
        If mb_GSV = False Then Exit Function
        If mb_GSD = False Then Exit Function
        If mb_GSBC = False And Not ms_GPBC.Length <= 0 Then Exit Function
        If mb_GSTW = False And md_tzw > 0.0# Then Exit Function
        If mb_GSTR = False And md_trd > 0.0# Then Exit Function
        ParaStatus = True
    End Function
#End Region

#Region "Converting"
    'Convert Double value to Standard format string 
    Public Shared Function DblToStdStr(ByVal d_Val As Double) As String
        ' Going through Decimal gives fixed-point text without exponent notation, e.g. 1E-05
        ' becomes "0.00001", and the Replace turns a comma decimal separator into ".". NaN,
        ' infinities and values outside the Decimal range throw OverflowException.
        DblToStdStr = Convert.ToDecimal(d_Val).ToString.Replace(",", ".")
    End Function

    'Convert Standard format String to double
    Public Shared Function DblFromStdStr(ByVal s_Val As String) As Double
        ' Parsing does not depend on the current culture, and "," is accepted as a thousands
        ' separator, so "1,234.5" gives 1234.5.
        Dim nfi As System.Globalization.NumberFormatInfo = New System.Globalization.NumberFormatInfo
        nfi.NumberDecimalSeparator = "."
        nfi.NumberGroupSeparator = ","

        ''convert to double
        DblFromStdStr = Convert.ToDouble(s_Val, nfi)
    End Function

    'Convert Integer to Standard format string
    Public Shared Function IntToStdStr(ByVal i_Val As Integer) As String
        IntToStdStr = i_Val.ToString
    End Function

    'Convert Standard format string to Integer
    Public Shared Function IntFromStdStr(ByVal s_Val As String) As Integer
        ' The text is parsed as Int16, so only -32768 to 32767 convert; larger values throw
        ' OverflowException.
        IntFromStdStr = Convert.ToInt16(s_Val)
    End Function

    'Convert Boolean to Standard format string
    Public Shared Function BoolToStdStr(ByVal b_Val As Boolean) As String
        BoolToStdStr = "0"
        If b_Val = True Then BoolToStdStr = "1"
    End Function

    'Convert Standard format string to Boolean
    Public Shared Function BoolFromStdStr(ByVal s_Val As String) As Boolean
        ' VB string conversion accepts "True"/"False" and numeric text, with nonzero meaning True,
        ' so the "1" and "0" written by BoolToStdStr read back correctly.
        BoolFromStdStr = CType(s_Val, Boolean)
    End Function

#Region "String manipulation"
    Private Function StdStrReplace(ByVal s_Str As String, ByVal s_Find As String, ByVal s_Replace As String) As String
        StdStrReplace = s_Str.Replace(s_Find, s_Replace)
    End Function

    ''' <summary>
    ''' Returns the zero-based token position, not a character index: it counts every "(" up to and
    ''' including the match's own bracket and adds that count to -1. For "(m)(z)(d)" and "(z)" the
    ''' match is at index 3, two brackets are counted, and the result is 1; no match gives -1.
    ''' </summary>
    Private Function StdStrPFind(ByRef ps_Ps As String, ByVal s_P As String) As Integer
        Dim i_i As Integer
        StdStrPFind = -1
        i_i = ps_Ps.IndexOf(s_P, 0)
        If i_i > -1 Then
            For i_j As Integer = 0 To i_i
                'check number of "(" 
                If Asc(ps_Ps.Chars(i_j)) = 40 Then
                    'increase by one
                    StdStrPFind += 1
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Does the same count for the last match: in "(e)(s)(e)", searching "(e)" gives 2.
    ''' </summary>
    Private Function StdStrPFindRev(ByRef ps_Ps As String, ByVal s_P As String) As Integer
        Dim i_i As Integer
        StdStrPFindRev = -1
        i_i = ps_Ps.LastIndexOf(s_P, ps_Ps.Length - 1)
        If i_i > -1 Then
            For i_j As Integer = 0 To i_i
                'check number of "("
                If Asc(ps_Ps.Chars(i_j)) = 40 Then
                    'increase by one
                    StdStrPFindRev += 1
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns the text in front of the token at zero-based position i_Count. For "(m)(z)(d)" with
    ''' i_Count = 1 the loop stops at index 3 and gives "(m)". With no "(" at all, or with fewer
    ''' tokens than requested (the For counter ends at the length), the whole string comes back.
    ''' </summary>
    Private Function StdStrPLeft(ByRef ps_Ps As String, i_Count As Integer) As String
        Dim i_Num, i_istr As Integer
        i_Num = -1
        i_istr = -1
        i_istr = ps_Ps.Length - 1
        If i_istr > -1 Then
            'check number of opening bracket "(" in left substring
            For i_istr = 0 To i_istr
                If Asc(ps_Ps.Chars(i_istr)) = 40 Then
                    i_Num += 1
                End If

                'check if left substring contains same number of "(" as "i_Count"
                If i_Num = i_Count Then Exit For
            Next
        End If

        'no opening bracket "(" in substring
        If i_Num = -1 Then
            StdStrPLeft = ps_Ps
        Else
            'substring before opening parentheses, excluding parentheses
            StdStrPLeft = ps_Ps.Substring(0, i_istr)
        End If 'no opening bracket "(" in substring
    End Function

    ''' <summary>
    ''' Counts "(" characters, which is the number of tokens: "(m)(z)" gives 2.
    ''' </summary>
    Private Function StdStrPCount(ByRef ps_Ps As String) As Integer
        Dim i_istr As Integer
        StdStrPCount = 0
        For i_istr = 0 To ps_Ps.Length - 1

            'check number of opening bracket "("
            If Asc(ps_Ps.Chars(i_istr)) = 40 Then
                StdStrPCount = StdStrPCount + 1
            End If
        Next
    End Function
#End Region

#Region "Get Gear Backlash, Chordal thickness parameter"
    ''' <summary>
    ''' When mi_GT is 1, each name is swapped with its partner (s with e, sb with eb, and dar, dafd,
    ''' dafa with dfr, dffd, dffa), so the getters and ParaCal work on the partner value; every
    ''' other name passes through unchanged.
    ''' </summary>
    Private Function ParaGet(ByVal s_Para As String) As String
        If mi_GT = 1 Then
            If s_Para = "s" Then
                s_Para = "e"
            ElseIf s_Para = "e" Then
                s_Para = "s"
            ElseIf s_Para = "sb" Then
                s_Para = "eb"
            ElseIf s_Para = "eb" Then
                s_Para = "sb"
            ElseIf s_Para = "dar" Then
                s_Para = "dfr"
            ElseIf s_Para = "dafd" Then
                s_Para = "dffd"
            ElseIf s_Para = "dafa" Then
                s_Para = "dffa"
            ElseIf s_Para = "dfr" Then
                s_Para = "dar"
            ElseIf s_Para = "dffd" Then
                s_Para = "dafd"
            ElseIf s_Para = "dffa" Then
                s_Para = "dafa"
            End If
        End If
        ParaGet = s_Para
    End Function

    ''' <summary>
    ''' Applies the same swap to a whole token string. The first branch rewrites only the first kind
    ''' found, in the order s, e, sb, eb, and replaces every occurrence of it.
    ''' </summary>
    Private Function InputParaGet(ByVal s_Para As String) As String

        'Exchange parameters
        If mi_GT = 1 Then

            'check if "s", "e", "sb", "eb" in string
            If StdStrPFind(s_Para, "(s)") > -1 OrElse _
                StdStrPFind(s_Para, "(e)") > -1 OrElse _
                StdStrPFind(s_Para, "(sb)") > -1 OrElse _
                StdStrPFind(s_Para, "(eb)") > -1 Then

                'replace parameters
                If StdStrPFind(s_Para, "(s)") > -1 Then
                    s_Para = StdStrReplace(s_Para, "(s)", "(e)")
                ElseIf StdStrPFind(s_Para, "(e)") > -1 Then
                    s_Para = StdStrReplace(s_Para, "(e)", "(s)")
                ElseIf StdStrPFind(s_Para, "(sb)") > -1 Then
                    s_Para = StdStrReplace(s_Para, "(sb)", "(eb)")
                ElseIf StdStrPFind(s_Para, "(eb)") > -1 Then
                    s_Para = StdStrReplace(s_Para, "(eb)", "(sb)")
                End If

            ElseIf StdStrPFind(s_Para, "(dar)") > -1 _
                OrElse StdStrPFind(s_Para, "(dafd)") > -1 _
                OrElse StdStrPFind(s_Para, "(dafa)") > -1 _
                OrElse StdStrPFind(s_Para, "(dfr)") > -1 _
                OrElse StdStrPFind(s_Para, "(dffd)") > -1 _
                OrElse StdStrPFind(s_Para, "(dffa)") > -1 Then
                ' The temporary prefixes "(tk" and "(tf" swap da and df in one pass: "(dar)(dffd)"
                ' becomes "(tkr)(dffd)", then "(tkr)(tffd)", then "(dfr)(tffd)", then
                ' "(dfr)(dafd)". Any token starting with da or df is swapped, and a token already
                ' starting with tk or tf is rewritten too.
                If StdStrPFind(s_Para, "(da") > -1 Then s_Para = StdStrReplace(s_Para, "(da", "(tk")
                If StdStrPFind(s_Para, "(df") > -1 Then s_Para = StdStrReplace(s_Para, "(df", "(tf")
                If StdStrPFind(s_Para, "(tk") > -1 Then s_Para = StdStrReplace(s_Para, "(tk", "(df")
                If StdStrPFind(s_Para, "(tf") > -1 Then s_Para = StdStrReplace(s_Para, "(tf", "(da")
            End If 'there is a "s", "e", "sb" or "eb" parameter in input string
        End If 'internal gear

        InputParaGet = s_Para
    End Function
#End Region

#End Region

#Region "Math"
    'Convert Double to Integer
    Private Function DblToInt(ByVal d_Val As Double) As Integer
        ' Rounds half away from zero by shifting 0.5 toward the value's sign and truncating: 2.5
        ' gives 3, -2.5 gives -3, and 2.4 gives 2.
        DblToInt = Fix(IIf(d_Val < 0.0#, d_Val - 0.5, d_Val + 0.5))
    End Function

    'Get sign of Value: -1, 0 or 1
    Private Function Sgn(ByRef pd_Val As Double) As Integer
        Sgn = Math.Sign(pd_Val)
    End Function

    'Nearest Integer Number
    Private Function NIN(ByVal d_Val As Double) As Integer
        ' Any fractional part adds one to the truncated value, so 2.3 gives 3 while 4.0 stays 4.
        If d_Val = Fix(d_Val) Then
            NIN = CInt(d_Val)
        Else
            NIN = CInt(Fix(d_Val) + 1.0#)
        End If
    End Function

    'Calculate hypotenuse c based on two adjacent sides a and b 
    Private Function Pythagoras(ByVal d_a As Double, ByVal d_b As Double) As Double
        Pythagoras = Math.Sqrt((d_a ^ 2) + (d_b ^ 2))
    End Function

    'Get order of magnitude of Value
    Private Function Power10(ByRef pd_Val As Double) As Integer
        ' Int rounds down, so the result is the floor of log10: 250 gives 2 and 0.05 gives -2. The
        ' value must be nonzero.
        Power10 = Int(Math.Log10(Math.Abs(pd_Val)))
    End Function

    'Calculate inverse linear interpolation 
    Private Function InverseInterpolation(ByRef d_x0 As Double, ByRef d_y0 As Double, _
                                          ByRef d_x1 As Double, ByRef d_y1 As Double, _
                                          ByRef d_yz As Double) As Double

        ' Finds where the line through the two points reaches yz: (1, -2), (2, 2) and yz = 0 give
        ' 1 + 2 / 4 * 1 = 1.5. y0 and y1 must differ.
        InverseInterpolation = d_x0 + (d_yz - d_y0) / (d_y1 - d_y0) * (d_x1 - d_x0)
    End Function

    'Percentage of value
    Private Function xPercent(ByVal d_v100 As Double, ByVal d_xp As Double) As Double
        xPercent = d_xp * d_v100 / 100.0#
    End Function

    'Convert radiant to degree
    Private Function RadToDeg(ByVal d_Val As Double) As Double
        RadToDeg = d_Val * 180.0# / md_pi
    End Function

    'Convert degree to radiant
    Private Function DegToRad(ByVal d_Val As Double) As Double
        DegToRad = d_Val * md_pi / 180.0#
    End Function

    'Calculate Angle in radiant
    Private Function AngleGet(ByRef pd_x As Double, ByRef pd_y As Double) As Double
        ' d_Quadrant stays 0, so only an offset set by the signs is returned: 0 for x >= 0 and y
        ' >= 0, pi when x < 0 with y >= 0 or x <= 0 with y < 0, and 2 * pi when x > 0 with y < 0.
        ' For example, (-1, 1) gives pi.
        Dim d_Quadrant As Double
        AngleGet = 0.0#
        d_Quadrant = 0.0# 'Init
        If 0.0# <= pd_x And 0.0# <= pd_y Then
            AngleGet = d_Quadrant * (2.0# * md_pi)
        ElseIf 0.0# > pd_x And 0.0# <= pd_y Then
            AngleGet = d_Quadrant * (2.0# * md_pi) + md_pi
        ElseIf 0.0# >= pd_x And 0.0# > pd_y Then
            AngleGet = d_Quadrant * (2.0# * md_pi) + md_pi
        ElseIf 0.0# < pd_x And 0.0# > pd_y Then
            AngleGet = d_Quadrant * (2.0# * md_pi) + 2.0# * md_pi
        End If
    End Function

    'Number even?
    Private Function IsEvenWholeNumber(ByRef pd_Number As Double) As Boolean
        ' 3 halves to 1.5, which differs from Int 1 and fails; fractions such as 4.5 fail as well,
        ' while zero and negative even numbers pass.
        If (pd_Number / 2.0#) = Int(pd_Number / 2.0#) Then
            IsEvenWholeNumber = True
        Else
            IsEvenWholeNumber = False
        End If
    End Function

    'Calculate the Reciprocal of Value
    Private Function Reciprocal(ByVal d_Val As Double) As Double
        ' Zero maps to 0 instead of infinity, so ValGetDbl reports 0 for a zero module.
        If d_Val = 0.0# Then
            Reciprocal = 0.0#
        Else
            Reciprocal = 1.0# / d_Val
        End If
    End Function

    'Calculate Inverse cosinus fucnction Arccos
    Private Function ArcCos(ByVal d_Val As Double) As Double
        ' Clamping keeps a rounding overshoot such as 1.0000000001 from producing NaN; it gives 0
        ' instead.
        If d_Val >= 1.0# Then
            ArcCos = 0.0#
        ElseIf d_Val <= -1.0# Then
            ArcCos = md_pi
        Else
            ArcCos = Math.Acos(d_Val)
        End If
    End Function

    'Calculate Inverse sinus fucnction Arcsin
    Private Function ArcSin(ByVal d_Val As Double) As Double
        ' Clamps the same way, giving -pi/2 below -1 and pi/2 above 1.
        If d_Val <= -1.0# Then
            ArcSin = -1.0# * md_pi / 2.0#
        ElseIf d_Val >= 1.0# Then
            ArcSin = 1.0# * md_pi / 2.0#
        Else
            ArcSin = Math.Asin(d_Val)
        End If
    End Function

    'Calculate Unit vector from vector
    Private Function UnitVector(ByVal o_V As Vector3d) As Vector3d
        ' A zero-length vector is returned unchanged rather than divided by zero.
        Dim d_Length As Double
        d_Length = o_V.magnitude()
        If d_Length = 0.0# Then
            UnitVector = o_V
        Else
            UnitVector = o_V / d_Length
        End If
    End Function

    'Calculate angle by Scalar product
    Private Function ScalarProduct(ByRef po_Va As Vector3d, ByRef po_Vb As Vector3d) As Double
        ' Gives the cosine of the angle between the vectors, not the angle; ArcCos converts it to
        ' radians and absorbs overshoot past ±1. Both vectors need nonzero length.
        ScalarProduct = (po_Va.x * po_Vb.x + po_Va.y * po_Vb.y + po_Va.z * po_Vb.z) _
            / (po_Va.magnitude * po_Vb.magnitude)
    End Function

    'Correct tolerance of Newton-Raphson iteration
    Private Function NRTolCorrection(ByVal d_Val As Double) As Double
        ' A Double carries about 15 to 16 significant digits, so a tolerance finer than 14 decades
        ' below the value cannot be met. For 250, Power10 gives 2 and the floor is 1E-12; the
        ' larger of this floor and md_NRTol is returned.
        Dim i_Exp As Integer
        Dim d_NRTol As Double
        i_Exp = Power10(d_Val)
        d_NRTol = 10 ^ (i_Exp - 14)
        If d_NRTol <= md_NRTol Then
            NRTolCorrection = md_NRTol
        Else
            NRTolCorrection = d_NRTol
        End If
    End Function
    ''' <summary>
    ''' Solves tan(angle) * (cos t + t sin t) - (sin t - t cos t) = 0 for t and stores it in
    ''' pd_Teta. Cal_teta_Start picks the start, the loop steps by a tenth of the start until the
    ''' sign changes, the bracket is interpolated linearly, and Newton-Raphson refines the result.
    ''' Every path returns True.
    ''' </summary>
    Private Function Cal_teta(ByRef pd_Teta As Double, ByRef pd_Angle As Double) As Boolean
        Dim f_Teta As Double
        Dim df_Teta As Double
        Dim d_Teta As Double
        Dim i_Sgn As Integer
        Dim d_x0 As Double
        Dim d_y0 As Double
        Dim d_x1 As Double
        Dim d_y1 As Double
        Dim d_yz As Double
        d_yz = 0.0#
        'Init with assumption
        Cal_teta_Start(pd_Teta, pd_Angle)
        'Step value
        d_Teta = pd_Teta / 10.0#
        'teta
        f_Teta = Math.Tan(pd_Angle) * (Math.Cos(pd_Teta) + pd_Teta * Math.Sin(pd_Teta)) - (Math.Sin(pd_Teta) - pd_Teta * Math.Cos(pd_Teta))

        'Value sign
        i_Sgn = Sgn(f_Teta)
        'Step until the sign of teta changes
        Do
            ' The point before each step is kept so that the pair straddling the sign change can
            ' be interpolated; landing exactly on zero also ends the loop, because Sgn then
            ' returns 0.
            d_x0 = pd_Teta
            d_y0 = f_Teta
            pd_Teta = pd_Teta + d_Teta
            'teta
            f_Teta = Math.Tan(pd_Angle) * (Math.Cos(pd_Teta) + pd_Teta * Math.Sin(pd_Teta)) - (Math.Sin(pd_Teta) - pd_Teta * Math.Cos(pd_Teta))
            d_x1 = pd_Teta
            d_y1 = f_Teta
        Loop While i_Sgn = Sgn(f_Teta)
        'Calculate angle by linear interpolation
        pd_Teta = InverseInterpolation(d_x0, d_y0, d_x1, d_y1, d_yz)

        If pd_Teta = 0.0# Then
            Cal_teta = True
        Else
            'Newton-Raphson iteration algorithm calculate angle  	
            f_Teta = 1.0#

            ' The test uses the f from the previous pass, so the returned value is one Newton step
            ' past the point found within md_NRTol. The derivative follows from d(cos t + t sin
            ' t)/dt = t cos t and d(sin t - t cos t)/dt = t sin t.
            Do While Math.Abs(f_Teta) > md_NRTol
                'teta
                f_Teta = Math.Tan(pd_Angle) * (Math.Cos(pd_Teta) + pd_Teta * Math.Sin(pd_Teta)) - (Math.Sin(pd_Teta) - pd_Teta * Math.Cos(pd_Teta))
                'teta derivative
                df_Teta = Math.Tan(pd_Angle) * pd_Teta * Math.Cos(pd_Teta) - pd_Teta * Math.Sin(pd_Teta)
                'new teta
                pd_Teta = pd_Teta - f_Teta / df_Teta
            Loop
            Cal_teta = True
        End If
    End Function

    ''' <summary>
    ''' Tries powers of ten from pd_Angle's order of magnitude up to 100 and returns the power one
    ''' decade below the first sign change. For pd_Angle = 0.35, Power10 gives -1, so 0.1, 1, 10 and
    ''' 100 are tried; if the sign first differs at 10, the start is 1. With no change, pd_Teta
    ''' becomes 0.
    ''' </summary>
    Private Function Cal_teta_Start(ByRef pd_Teta As Double, ByRef pd_Angle As Double) As Boolean
        Dim i_teta As Integer
        Dim i_teta_sgn As Integer
        Dim f_teta As Double

        'Order of magnitude
        i_teta = Power10(pd_Angle)

        'Start value
        pd_Teta = 10 ^ i_teta
        'teta
        f_teta = Math.Tan(pd_Angle) * (Math.Cos(pd_Teta) + pd_Teta * Math.Sin(pd_Teta)) - (Math.Sin(pd_Teta) - pd_Teta * Math.Cos(pd_Teta))

        'Sigh of f_teta
        i_teta_sgn = Sgn(f_teta)
        'Find first value with other sign of f_teta
        For i_teta = i_teta To 2
            ' The first pass repeats the initial point, so its sign cannot differ there.
            pd_Teta = 10 ^ i_teta
            'teta
            f_teta = Math.Tan(pd_Angle) * (Math.Cos(pd_Teta) + pd_Teta * Math.Sin(pd_Teta)) - (Math.Sin(pd_Teta) - pd_Teta * Math.Cos(pd_Teta))

            'sign of f_teta changed
            If Not i_teta_sgn = Sgn(f_teta) Then
                'start value
                i_teta = i_teta - 1
                pd_Teta = 10 ^ i_teta
                Cal_teta_Start = True
                Exit Function
            End If
        Next

        'no solution
        pd_Teta = 0.0#
        Cal_teta_Start = True
    End Function

#End Region

End Class
