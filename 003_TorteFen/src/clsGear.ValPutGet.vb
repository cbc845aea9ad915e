' Stores and reads gear parameters by short text names, so callers can set or query any gear field
' through one entry point per data type. ValPut passes the name through ParaGet and writes the
' matching field only when the value has changed. It can also forward the value to one of four
' PSet routines, each given the wrapped name and a value. ValGetStdStr, ValGetBool and ValGetInt
' match the same names to read fields back as a formatted string, a Boolean or an Integer. mi_GStd
' decides which form of the module "m" holds, and mi_GT flips the sign of "v" and "x" on the way
' in and out, so those mode fields must be set before the values that depend on them.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Data.OleDb
Imports PepsApiCSharp
Partial Friend Class clsGear

    ''' <summary>
    ''' A name that matches no Case is ignored without error. The old value is read before ParaGet
    ''' rewrites s_Para, so the comparison uses whatever ValGetDbl makes of the caller's raw name.
    ''' </summary>
    Public Sub ValPut(s_Para As String, d_Val As Double, b_PSet As Boolean)

        Dim d_PValOld As Double = ValGetDbl(s_Para)
        s_Para = ParaGet(s_Para)
        ' The PSet routines receive the name after ParaGet, wrapped in parentheses; for example
        ' "z" is passed as "(z)".
        Dim s_Para_Out_final As String = "(" & s_Para & ")"

        ' If the new value equals the current one, nothing is stored and no PSet call is made, so
        ' writing the same value twice has no effect the second time.
        If d_Val <> d_PValOld Then
            Select Case s_Para
                Case "gstd" 'angegebener Modul bzw. Mittelbekreismodul
                    ' CInt rounds a fractional input. 0 means the value given for "m" is md_m; any
                    ' other value means it is md_1m.
                    mi_GStd = CInt(d_Val)

                Case "nrtol"
                    md_NRTol = d_Val

                Case "y"
                    md_y = d_Val

                Case "c"
                    md_c = d_Val

                Case "k"
                    md_k = d_Val

                Case "gt"
                    ' CInt rounds here as well. mi_GT is read later by the "v" and "x" cases, both
                    ' when storing and when reading back.
                    mi_GT = CInt(d_Val)
                    'Geradverzahnung(0) oder Schräge Verazhnung(1)

                Case "m"
                    ' mi_GStd is read at the time of this call, so "gstd" must be set before "m",
                    ' or the value is stored as the other kind of module. Both md_m and md_1m are
                    ' kept: one as given, the other derived by Reciprocal.
                    If mi_GStd = 0 Then
                        'Normalmodul
                        md_m = d_Val
                        md_1m = Reciprocal(md_m)
                    Else
                        'Mittelbekreismodul
                        md_1m = d_Val
                        md_m = Reciprocal(md_1m)
                    End If
            
                    ' The PSet call always receives md_m, whichever form the caller supplied.
                    If b_PSet = True Then GearPSet(s_Para_Out_final, md_m)

                Case "z"
                    md_z = d_Val
                    If b_PSet = True Then GearPSet(s_Para_Out_final, md_z)

                Case "d"
                    md_d = d_Val
                    If b_PSet = True Then GearPSet(s_Para_Out_final, md_d)

                Case "a"
                    md_aDeg = d_Val
                    ' The angle is kept as given in degrees and converted to radians, and the
                    ' radian value is the one passed on. ValGetStdStr later rebuilds md_aDeg from
                    ' md_a.
                    md_a = DegToRad(md_aDeg)
                    If b_PSet = True Then GearPSet(s_Para_Out_final, md_a)

                Case "db"
                    md_db = d_Val
                    If b_PSet = True Then GearPSet(s_Para_Out_final, md_db)

                Case "v"
                    ' For any mi_GT other than 0 the sign is inverted on storage. With mi_GT = 1,
                    ' an input of 0.3 is stored as -0.3, and ValGetStdStr negates it again to
                    ' return 0.3. Changing "gt" afterwards does not re-sign a value already
                    ' stored.
                    If mi_GT = 0 Then
                        md_v = d_Val
                    Else
                        md_v = (-1) * d_Val
                    End If

                    If b_PSet = True Then GearVPSet(s_Para_Out_final, md_v)

                Case "x"
                    If mi_GT = 0 Then
                        md_x = d_Val
                    Else
                        md_x = (-1) * d_Val
                    End If

                    If b_PSet = True Then GearVPSet(s_Para_Out_final, md_x)

                ' The names from "v" through "rma" go to GearVPSet, "da" and "df" go to GearDPSet,
                ' and "dar" through "dffa" go to GearBCPSet.
                Case "s"
                    md_s = d_Val
                    If b_PSet = True Then GearVPSet(s_Para_Out_final, md_s)

                Case "e"
                    md_e = d_Val
                    If b_PSet = True Then GearVPSet(s_Para_Out_final, md_e)

                Case "sb"
                    md_sb = d_Val
                    If b_PSet = True Then GearVPSet(s_Para_Out_final, md_sb)

                Case "eb"
                    md_eb = d_Val
                    If b_PSet = True Then GearVPSet(s_Para_Out_final, md_eb)

                Case "zw"
                    md_zw = d_Val
                    If b_PSet = True Then GearVPSet(s_Para_Out_final, md_zw)

                Case "w"
                    md_w = d_Val
                    If b_PSet = True Then GearVPSet(s_Para_Out_final, md_w)

                Case "rd"
                    md_rd = d_Val
                    If b_PSet = True Then GearVPSet(s_Para_Out_final, md_rd)

                Case "rdm"
                    md_rdm = d_Val
                    If b_PSet = True Then GearVPSet(s_Para_Out_final, md_rdm)

                Case "rma"
                    md_rma = d_Val
                    If b_PSet = True Then GearVPSet(s_Para_Out_final, md_rma)


                Case "da"
                    md_da = d_Val
                    If b_PSet = True Then GearDPSet(s_Para_Out_final, md_da)

                Case "df"
                    md_df = d_Val
                    If b_PSet = True Then GearDPSet(s_Para_Out_final, md_df)


                Case "dar"
                    md_dar = d_Val
                    If b_PSet = True Then GearBCPSet(s_Para_Out_final, md_dar)


                Case "dafd"
                    md_dafd = d_Val
                    If b_PSet = True Then GearBCPSet(s_Para_Out_final, md_dafd)


                Case "dafa"
                    md_dafaDeg = d_Val
                    ' As with "a", the degree value is kept and the radian value is derived and
                    ' passed on.
                    md_dafa = DegToRad(md_dafaDeg)
                    If b_PSet = True Then GearBCPSet(s_Para_Out_final, md_dafa)


                Case "dfr"
                    md_dfr = d_Val
                    If b_PSet = True Then GearBCPSet(s_Para_Out_final, md_dfr)


                Case "dffd"
                    md_dffd = d_Val
                    If b_PSet = True Then GearBCPSet(s_Para_Out_final, md_dffd)


                Case "dffa"
                    md_dffaDeg = d_Val
                    ' The same degree and radian pairing as "dafa" applies to this flank angle.
                    md_dffa = DegToRad(md_dffaDeg)
                    If b_PSet = True Then GearBCPSet(s_Para_Out_final, md_dffa)


                ' The names from "tzw" on are only stored. No PSet routine is called for them even
                ' when b_PSet is True.
                Case "tzw"
                    md_tzw = d_Val


                Case "tw"
                    md_tw = d_Val


                Case "trd"
                    md_trd = d_Val


                Case "trdm"
                    md_trdm = d_Val


                Case "trma"
                    md_trma = d_Val


                Case "trdd"
                    md_trdd = d_Val


                Case "not"
                    ' "not" and "evgeo" are stored as Integers through CInt, so fractional inputs
                    ' are rounded.
                    mi_NoT = CInt(d_Val)


                Case "evgeo"
                    mi_EvGeo = CInt(d_Val)


                Case "evtol"
                    md_EvTol = d_Val


                Case "xcentre"
                    md_XCentre = d_Val

                Case "ycentre"
                    md_YCentre = d_Val

                Case "angle"
                    md_Angle = d_Val

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Returns "" for any name without a Case. Besides the fields ValPut writes, it also returns
    ''' the error texts, the figure name, the gp strings and the gs flags, which ValPut cannot set.
    ''' </summary>
    Public Function ValGetStdStr(s_Para As String) As String
        s_Para = ParaGet(s_Para)
        ValGetStdStr = ""

        Select Case s_Para
            Case "errvar"
                ValGetStdStr = ms_ErrVar
            Case "errdes"
                ValGetStdStr = ms_ErrDes

            Case "gstd"
                ValGetStdStr = IntToStdStr(mi_GStd)
            Case "nrtol"
                ValGetStdStr = DblToStdStr(md_NRTol)

            Case "y"
                ValGetStdStr = DblToStdStr(md_y)
            Case "c"
                ValGetStdStr = DblToStdStr(md_c)
            Case "k"
                ValGetStdStr = DblToStdStr(md_k)
                'Geradverzahnung(0) oder Schräge Verazhnung(1)
            Case "gt"
                ValGetStdStr = IntToStdStr(mi_GT)
            Case "m"
                If mi_GStd = 0 Then
                    'angegebener Modul = Normalmodul
                    ValGetStdStr = DblToStdStr(md_m)
                Else
                    'angegebener Modul = Mittelbekreismodul
                    md_1m = Reciprocal(md_m)
                    ValGetStdStr = DblToStdStr(md_1m)
                End If
            Case "z"
                ValGetStdStr = DblToStdStr(md_z)
            Case "d"
                ValGetStdStr = DblToStdStr(md_d)
            Case "a"
                ' md_aDeg is rebuilt from the radian field on each read, so the returned degrees
                ' follow md_a rather than the last degree value given.
                md_aDeg = RadToDeg(md_a)
                ValGetStdStr = DblToStdStr(md_aDeg)
            Case "db"
                ValGetStdStr = DblToStdStr(md_db)

            Case "v"
                If mi_GT = 0 Then
                    ValGetStdStr = DblToStdStr(md_v)
                Else
                    ' The sign inversion from ValPut is undone here, so the caller gets back the
                    ' value in the same sign it supplied.
                    ValGetStdStr = DblToStdStr((-1) * md_v)
                End If
            Case "x"
                If mi_GT = 0 Then
                    ValGetStdStr = DblToStdStr(md_x)
                Else
                    ValGetStdStr = DblToStdStr((-1) * md_x)
                End If
            Case "s"
                ValGetStdStr = DblToStdStr(md_s)
            Case "e"
                ValGetStdStr = DblToStdStr(md_e)
            Case "sb"
                ValGetStdStr = DblToStdStr(md_sb)
            Case "eb"
                ValGetStdStr = DblToStdStr(md_eb)
            Case "zw"
                ValGetStdStr = DblToStdStr(md_zw)
            Case "w"
                ValGetStdStr = DblToStdStr(md_w)
            Case "rd"
                ValGetStdStr = DblToStdStr(md_rd)
            Case "rdm"
                ValGetStdStr = DblToStdStr(md_rdm)
            Case "rma"
                ValGetStdStr = DblToStdStr(md_rma)

            Case "da"
                ValGetStdStr = DblToStdStr(md_da)
            Case "df"
                ValGetStdStr = DblToStdStr(md_df)

            Case "dar"
                ValGetStdStr = DblToStdStr(md_dar)
            Case "dafd"
                ValGetStdStr = DblToStdStr(md_dafd)
            Case "dafa"
                ' Like "a", the degree field is overwritten from the radian field before
                ' formatting.
                md_dafaDeg = RadToDeg(md_dafa)
                ValGetStdStr = DblToStdStr(md_dafaDeg)
            Case "dfr"
                ValGetStdStr = DblToStdStr(md_dfr)
            Case "dffd"
                ValGetStdStr = DblToStdStr(md_dffd)
            Case "dffa"
                md_dffaDeg = RadToDeg(md_dffa)
                ValGetStdStr = DblToStdStr(md_dffaDeg)

            Case "tzw"
                ValGetStdStr = DblToStdStr(md_tzw)
            Case "tw"
                ValGetStdStr = DblToStdStr(md_tw)
            Case "trd"
                ValGetStdStr = DblToStdStr(md_trd)
            Case "trdm"
                ValGetStdStr = DblToStdStr(md_trdm)
            Case "trma"
                ValGetStdStr = DblToStdStr(md_trma)
            Case "trdd"
                ValGetStdStr = DblToStdStr(md_trdd)

            Case "not"
                ValGetStdStr = IntToStdStr(mi_NoT)
            Case "evgeo"
                ValGetStdStr = DblToStdStr(mi_EvGeo)
            Case "evtol"
                ValGetStdStr = DblToStdStr(md_EvTol)

            Case "figurename"
                ValGetStdStr = ms_FigureName

            Case "xcentre"
                ValGetStdStr = DblToStdStr(md_XCentre)

            Case "ycentre"
                ValGetStdStr = DblToStdStr(md_YCentre)

            Case "angle"
                ValGetStdStr = DblToStdStr(md_Angle)


            Case "gp"
                ValGetStdStr = ms_GP
            Case "gpv"
                ' "gpv" and "gpbc" pass through InputParaGet before being returned, while "gp" and
                ' "gpd" are returned as stored.
                ValGetStdStr = InputParaGet(ms_GPV)
            Case "gpd"
                ValGetStdStr = ms_GPD
            Case "gpbc"
                ValGetStdStr = InputParaGet(ms_GPBC)

            Case "gs"
                ' The flags come back as the text "1" or "0" rather than a Boolean string.
                ValGetStdStr = CStr(IIf(mb_GS, "1", "0"))

            Case "gsv"
                ValGetStdStr = CStr(IIf(mb_GSV, "1", "0"))

            Case "gsd"
                ValGetStdStr = CStr(IIf(mb_GSD, "1", "0"))

            Case "gsbc"
                ValGetStdStr = CStr(IIf(mb_GSBC, "1", "0"))

            Case "gstw"
                ValGetStdStr = CStr(IIf(mb_GSTW, "1", "0"))

            Case "gstr"
                ValGetStdStr = CStr(IIf(mb_GSTR, "1", "0"))

        End Select

    End Function


    ''' <summary>
    ''' Only the six gs flags are known here. Any other name returns False, which cannot be told
    ''' apart from a flag that is off.
    ''' </summary>
    Public Function ValGetBool(s_Para As String) As Boolean
        s_Para = ParaGet(s_Para)

        ValGetBool = False

        Select Case s_Para
            Case "gs"
                ValGetBool = mb_GS

            Case "gsv"
                ValGetBool = mb_GSV

            Case "gsd"
                ValGetBool = mb_GSD

            Case "gsbc"
                ValGetBool = mb_GSBC

            Case "gstw"
                ValGetBool = mb_GSTW

            Case "gstr"
                ValGetBool = mb_GSTR

        End Select
    End Function


    ''' <summary>
    ''' Returns the integer mode fields, and the gs flags as 1 or 0. Any other name, including the
    ''' Double parameters, yields 0, the same as a stored zero.
    ''' </summary>
    Public Function ValGetInt(s_Para As String) As Integer
        s_Para = ParaGet(s_Para)

        ValGetInt = 0

        Select Case s_Para
            Case "gstd"
                ValGetInt = mi_GStd
            Case "gt"
                ValGetInt = mi_GT
            Case "not"
                ValGetInt = mi_NoT
            Case "evgeo"
                ValGetInt = mi_EvGeo

            Case "gs"
                ValGetInt = CInt(IIf(mb_GS, 1, 0))

            Case "gsv"
                ValGetInt = CInt(IIf(mb_GSV, 1, 0))

            Case "gsd"
                ValGetInt = CInt(IIf(mb_GSD, 1, 0))

            Case "gsbc"
                ValGetInt = CInt(IIf(mb_GSBC, 1, 0))

            Case "gstw"
                ValGetInt = CInt(IIf(mb_GSTW, 1, 0))

            Case "gstr"
                ValGetInt = CInt(IIf(mb_GSTR, 1, 0))

        End Select

    End Function

End Class
