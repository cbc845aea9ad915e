' Works out the tooth-thickness profile of an involute gear. It derives limits for the
' profile-shift factor and for the thickness, span, roller and intermediate measures, checks the
' given values against those limits, and solves the remaining measures from the one or two values
' that are given. The string ms_GPV names the given parameters in parentheses, such as "(s)" or
' "(rd)(rma)", and every top-level routine branches on it. GearVCheckPara compares against limit
' fields that only GearVCalLimits fills, so it has to run after it; GearVCalPara then computes the
' values, and GearVReset clears them. All data moves through the class fields md_…, which the Cal_
' helpers here write through ByRef outputs, and the profile shift x is the hub from which v, s, e,
' sb and eb are recomputed.
Imports System.Math

Partial Friend Class clsGear

    '------------------------------------
    'Max/Min Limits errechnen und speichern

    ' SOLL Variables:

#Region "_ErrHandler_"
    ''' <summary>
    ''' Fills the limit fields from the gear base data md_a, md_m, md_d, md_db and md_z, and always
    ''' returns True. The order matters: the x limits come first because the v, s, e, sb and eb
    ''' limits are derived from them, and the sb/eb limits must exist before Cal_RollersBasisLimits
    ''' reads md_LebMin and md_LsbMax.
    ''' </summary>
    Private Function GearVCalLimits() As Boolean

        'Geschützte Calculations:
        'Falls Zahnradmodul gegeben:
        '- Limits für die Parameter Ls, Le, Lsb und Leb

        Dim ld_sb As Double

        ' Cal sb
        Call Cal_sbLimit(ld_sb, md_db)

        ' Grenzwert x
        Dim ld_x As Double = 0
        ' Cal_xLimit inverts the sb formula of Cal_s. The upper x limit is therefore the shift at
        ' which the base-circle thickness reaches the value from Cal_sbLimit, and the lower one
        ' below uses sb = 0, the shift at which that thickness vanishes.
        Call Cal_xLimit(md_LxMax, md_a, md_db, md_d, md_m, ld_sb)
        Call Cal_xLimit(md_LxMin, md_a, md_db, md_d, md_m, ld_x)
        Call Cal_v_x_m(md_LvMax, md_LxMax, md_m)
        ' The v limits are simply the x limits times the module, matching Cal_v_x_m in
        ' GearVCalPara.
        Call Cal_v_x_m(md_LvMin, md_LxMin, md_m)

        'Grenzwerte s und e
        Call Cal_s(md_LsMax, md_a, md_db, md_d, md_db, md_d, md_m, md_LxMax)
        Call Cal_s(md_LsMin, md_a, md_db, md_d, md_db, md_d, md_m, md_LxMin)
        ' Cal_e subtracts the thickness from pi*d/z, so the largest s yields the smallest e; the
        ' Max/Min pairs therefore cross here and again for sb/eb.
        Call Cal_e(md_LeMin, md_d, md_z, md_LsMax)
        Call Cal_e(md_LeMax, md_d, md_z, md_LsMin)
        'Grenzwerte sb und eb
        Call Cal_s(md_LsbMax, md_a, md_db, md_d, md_d, md_db, md_m, md_LxMax)
        Call Cal_s(md_LsbMin, md_a, md_db, md_d, md_d, md_db, md_m, md_LxMin)
        Call Cal_e(md_LebMin, md_db, md_z, md_LsbMax)
        Call Cal_e(md_LebMax, md_db, md_z, md_LsbMin)
        'Grenzwerte für die Anzahl der Zähne über Zwischenmaß zw
        md_LzwMax = Fix(md_z / 4) + 1
        ' zw may range from 1 up to z/4 truncated plus 1, set on the line above; for z = 30 that
        ' is 7 + 1 = 8, and GearVCheckPara tests zw inclusively against both ends.
        md_LzwMin = 1

        ' Rollenmaße
        Call Cal_RollersBasisLimits(md_LrdMin, md_LrdMax, md_LrdmMin, md_LrdmMax, md_LrmaMin, md_LrmaMax, md_LrmMin, mi_GT, md_a, md_m, md_db, md_LebMin, md_LsbMax, md_z)

        ' W limits are only computed when zw or w is given. External gears (mi_GT = 0) take them
        ' from the s limits and internal gears from the e limits, the same s/e swap that
        ' GearVCheckPara uses for its labels.
        If StdStrPFind(ms_GPV, "(zw)") > -1 OrElse StdStrPFind(ms_GPV, "(w)") > -1 Then
            ' Wenn die Anzahl zw gesucht ist
            If mi_GT = 0 Then
                ' Wenn ein Außenzahnrad berechnet werden soll
                Call Cal_WLimit(md_LwMax, md_a, md_m, md_LsMax, md_z, md_zw)
                Call Cal_WLimit(md_LwMin, md_a, md_m, md_LsMin, md_z, md_zw)
            Else
                ' Wenn ein Innenzahnrad berechnet werden soll
                Call Cal_WLimit(md_LwMax, md_a, md_m, md_LeMax, md_z, md_zw)
                Call Cal_WLimit(md_LwMin, md_a, md_m, md_LeMin, md_z, md_zw)
            End If
        End If

        ' Only the roller tag whose index from StdStrPFindRev equals the parameter count minus one
        ' gets its partner ranges computed, through one of the three RollerLimits_ routines, each
        ' fed with the base limits from Cal_RollersBasisLimits.
        If StdStrPFind(ms_GPV, "(rd)") > -1 OrElse _
                StdStrPFind(ms_GPV, "(rdm)") > -1 OrElse _
                StdStrPFind(ms_GPV, "(rma)") > -1 Then
            ' StdStrPCount gives the number of tags in ms_GPV; it is compared with the index of
            ' each roller tag below.
            Dim li_PCount As Int32 = StdStrPCount(ms_GPV)
            If StdStrPFindRev(ms_GPV, "(rd)") = li_PCount - 1 Then
                'Wenn der Roller (Rd) letzter Parameter ist
                Call RollerLimits_rd(md_rd, md_LsbMin, md_LsbMax, md_LebMin, md_LebMax, md_LrmMin, md_LrdMin, md_rdmMin, md_rdmMax, md_rmaMin, md_rmaMax, mi_GT, md_z, md_db)

            ElseIf StdStrPFindRev(ms_GPV, "(rdm)") = li_PCount - 1 Then
                'Wenn der Kleine Roller (Rdm) letzter Parameter ist
                Call RollerLimits_rdm(md_rdm, md_LebMin, md_LebMax, md_LrmMin, md_LrdMin, md_LrdMax, md_rdMin, md_rdMax, md_rmaMin, md_rmaMax, mi_GT, md_z, md_db)

            ElseIf StdStrPFindRev(ms_GPV, "(rma)") = li_PCount - 1 Then
                'Wenn der Roller (Rma) letzter Parameter ist
                Call RollerLimits_rMa(md_rma, md_LsbMin, md_LsbMax, md_LebMin, md_LebMax, md_LrmaMin, md_LrdMin, md_LrdMax, md_rdMin, md_rdMax, md_rdmMin, md_rdmMax, mi_GT, md_z, md_db)

            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks the given values against the limits from GearVCalLimits and stops at the first
    ''' failure, returning False with ms_ErrVar holding the parameter name and ms_ErrDes a range
    ''' text such as "0.1 &lt; x &lt; 0.8". Ranges are open, except for zw, which is inclusive. When
    ''' x is given and lies in range, the first condition is false and control goes on to the (v),
    ''' (s), … branches of the same chain.
    ''' </summary>
    Private Function GearVCheckPara() As Boolean
        'CheckSoll für: Prüft die gegebenen Istwerte ab

        If StdStrPFind(ms_GPV, "(x)") > -1 AndAlso
                Not (md_LxMin < md_x And md_x < md_LxMax) Then
            ms_ErrVar = "x"

            ' For internal gears the x range is shown negated and reversed, the same sign
            ' convention as xGet: limits −0.2 and 0.5 appear as -0.5 < x < 0.2.
            If mi_GT = 0 Then
                ms_ErrDes = DblToStdStr(md_LxMin) & " < " & ms_ErrVar & " < " & DblToStdStr(md_LxMax)
            Else
                ' Bei Innenzahnrädern
                ms_ErrDes = DblToStdStr(-1 * md_LxMax) & " < " & ms_ErrVar & " < " & DblToStdStr(-1 * md_LxMin)
            End If

            Return False

        ElseIf StdStrPFind(ms_GPV, "(v)") > -1 Then
            ' v is tested the same way as x, including the negated and reversed display for
            ' internal gears.
            If Not (md_LvMin < md_v And md_v < md_LvMax) Then
                ms_ErrVar = "v"
                If mi_GT = 0 Then
                    ms_ErrDes = DblToStdStr(md_LvMin) & " < " & ms_ErrVar & " < " & DblToStdStr(md_LvMax)
                Else
                    ' Bei Innenzahnrädern
                    ms_ErrDes = DblToStdStr(-1 * md_LvMax) & " < " & ms_ErrVar & " < " & DblToStdStr(-1 * md_LvMin)
                End If

                Return False
            End If
        ElseIf StdStrPFind(ms_GPV, "(s)") > -1 Then
            If Not (md_LsMin < md_s And md_s < md_LsMax) Then
                ' For internal gears s and e carry each other's labels, while the limits shown
                ' stay those of the s fields; the same swap applies to e, sb and eb below.
                If mi_GT = 0 Then
                    ms_ErrVar = "s"
                Else
                    ms_ErrVar = "e"
                End If

                ms_ErrDes = DblToStdStr(md_LsMin) & " < " & ms_ErrVar & " < " & DblToStdStr(md_LsMax)
                Return False
            End If

        ElseIf StdStrPFind(ms_GPV, "(e)") > -1 Then
            If Not (md_LeMin < md_e And md_e < md_LeMax) Then
                If mi_GT = 0 Then
                    ms_ErrVar = "e"
                Else
                    ms_ErrVar = "s"
                End If

                ms_ErrDes = DblToStdStr(md_LeMin) & " < " & ms_ErrVar & " < " & DblToStdStr(md_LeMax)
                Return False
            End If

        ElseIf StdStrPFind(ms_GPV, "(sb)") > -1 Then
            If Not (md_LsbMin < md_sb And md_sb < md_LsbMax) Then
                If mi_GT = 0 Then
                    ms_ErrVar = "sb"
                Else
                    ms_ErrVar = "eb"
                End If

                ms_ErrDes = DblToStdStr(md_LsbMin) & " < " & ms_ErrVar & " < " & DblToStdStr(md_LsbMax)
                Return False
            End If

        ElseIf StdStrPFind(ms_GPV, "(eb)") > -1 Then
            If Not (md_LebMin < md_eb And md_eb < md_LebMax) Then
                If mi_GT = 0 Then
                    ms_ErrVar = "eb"
                Else
                    ms_ErrVar = "sb"
                End If

                ms_ErrDes = DblToStdStr(md_LebMin) & " < " & ms_ErrVar & " < " & DblToStdStr(md_LebMax)
                Return False
            End If

        End If

        ' zw and w must be given together. A zw outside its inclusive range or a w outside its
        ' open range fails with a message, and if only one of the two tags is present the check
        ' returns False and leaves ms_ErrVar and ms_ErrDes unchanged.
        If StdStrPFind(ms_GPV, "(zw)") > -1 OrElse StdStrPFind(ms_GPV, "(w)") > -1 Then
            ' Wenn nur W gewünscht ist
            If Not (md_LzwMin <= md_zw And md_zw <= md_LzwMax) Then
                ms_ErrVar = "zw"
                ms_ErrDes = DblToStdStr(md_LzwMin) & " <= " & ms_ErrVar & " <= " & DblToStdStr(md_LzwMax)
                Return False

            ElseIf Not (md_LwMin < md_w And md_w < md_LwMax) Then
                ms_ErrVar = "w"
                ms_ErrDes = DblToStdStr(md_LwMin) & " < " & ms_ErrVar & " < " & DblToStdStr(md_LwMax)
                Return False

            ElseIf (StdStrPFind(ms_GPV, "(zw)") = -1 OrElse StdStrPFind(ms_GPV, "(w)") = -1) Then
                Return False
            End If

        End If

        ' Runs the same zw/w conditions as the block above, with the same outcomes.
        If StdStrPFind(ms_GPV, "(zw)") > -1 OrElse StdStrPFind(ms_GPV, "(w)") > -1 Then
            ' Wenn die Anzahl zw und w gewünscht sind
            If Not (md_LzwMin <= md_zw And md_zw <= md_LzwMax) Then
                ms_ErrVar = "zw"
                ms_ErrDes = DblToStdStr(md_LzwMin) & " <= " & ms_ErrVar & " <= " & DblToStdStr(md_LzwMax)
                Return False

            ElseIf Not (md_LwMin < md_w And md_w < md_LwMax) Then
                ms_ErrVar = "w"
                ms_ErrDes = DblToStdStr(md_LwMin) & " < " & ms_ErrVar & " < " & DblToStdStr(md_LwMax)
                Return False

            ElseIf (StdStrPFind(ms_GPV, "(zw)") = -1 OrElse StdStrPFind(ms_GPV, "(w)") = -1) Then
                Return False
            End If

        End If

        ' Roller values are checked in two stages. First, the roller tag standing last in ms_GPV
        ' is checked against the base limits md_Lrd…, md_Lrdm… or md_Lrma…. Then, when exactly two
        ' tags are given and a roller tag stands at index 0, that value is checked against the
        ' range passed to the RollerLimits_ routines in GearVCalLimits.
        If StdStrPFind(ms_GPV, "(rd)") > -1 OrElse StdStrPFind(ms_GPV, "(rdm)") > -1 OrElse StdStrPFind(ms_GPV, "(rma)") > -1 Then
            Dim li_ParaCount As Int32 = StdStrPCount(ms_GPV)
            Dim ls_Var As String = ""
            If StdStrPFindRev(ms_GPV, "(rd)") = li_ParaCount - 1 Then
                'Wenn der Roller (rd) letzter Parameter ist
                If Not (md_LrdMin < md_rd And md_rd < md_LrdMax) Then
                    ms_ErrVar = "rd"
                    ' Da bei RD und RDm auch das Vorzeichen noch beachtet werden muss!
                    ls_Var = "DM"
                    ' For roller errors ms_ErrVar keeps the internal name, while ms_ErrDes shows
                    ' the measurement symbol held in ls_Var.
                    ms_ErrDes = DblToStdStr(md_LrdMin) & " < " & ls_Var & " < " & DblToStdStr(md_LrdMax)
                    Return False
                End If

            ElseIf StdStrPFindRev(ms_GPV, "(rdm)") = li_ParaCount - 1 Then
                'Wenn der kleine Roller (rdm) letzter Parameter ist
                If Not (md_LrdmMin < md_rdm And md_rdm < md_LrdmMax) Then
                    ms_ErrVar = "rdm"
                    ' da Vorzeichen beachtet werden muss:
                    ls_Var = "d'M"
                    ms_ErrDes = DblToStdStr(md_LrdmMin) & " < " & ls_Var & " < " & DblToStdStr(md_LrdmMax)
                    Return False
                End If

            ElseIf StdStrPFindRev(ms_GPV, "(rma)") = li_ParaCount - 1 Then
                'Wenn der Roller (rma) letzter Parameter ist
                If Not (md_LrmaMin < md_rma And md_rma < md_LrmaMax) Then
                    ms_ErrVar = "rma"
                    ' The rma symbol depends on the gear type: Ma for external gears, Mi for
                    ' internal ones.
                    If mi_GT = 0 Then
                        ls_Var = "Ma"
                    Else
                        ls_Var = "Mi"
                    End If
                    ms_ErrDes = DblToStdStr(md_LrmaMin) & " < " & ls_Var & " < " & DblToStdStr(md_LrmaMax)
                    Return False
                End If
            End If

            ' Danach die anderen Kombinationen
            If li_ParaCount = 2 And _
               StdStrPFind(ms_GPV, "(rd)") = 0 Then
                ' md_rdMin..md_rdMax are the rd range handed to RollerLimits_rdm or
                ' RollerLimits_rMa when another roller tag stood last.
                If Not (md_rdMin < md_rd And md_rd < md_rdMax) Then
                    ms_ErrVar = "rd"
                    ls_Var = "DM"
                    ms_ErrDes = DblToStdStr(md_rdMin) & " < " & ls_Var & " < " & DblToStdStr(md_rdMax)
                    Return False
                End If

            ElseIf li_ParaCount = 2 And _
               StdStrPFind(ms_GPV, "(rdm)") = 0 Then
                If Not (md_rdmMin < md_rdm And md_rdm < md_rdmMax) Then
                    ms_ErrVar = "rdm"
                    ls_Var = "d'M"
                    ms_ErrDes = DblToStdStr(md_rdmMin) & " < " & ls_Var & " < " & DblToStdStr(md_rdmMax)
                    Return False
                End If

            ElseIf li_ParaCount = 2 And _
               StdStrPFind(ms_GPV, "(rma)") = 0 Then
                ' The first-standing rma is checked against md_rmaMin..md_rmaMax, with the same
                ' Ma/Mi symbol choice as above.
                If Not (md_rmaMin < md_rma And md_rma < md_rmaMax) Then
                    ms_ErrVar = "rma"
                    If mi_GT = 0 Then
                        ls_Var = "Ma"
                    Else
                        ls_Var = "Mi"
                    End If

                    ms_ErrDes = DblToStdStr(md_rmaMin) & " < " & ls_Var & " < " & DblToStdStr(md_rmaMax)
                    Return False
                End If

            End If
            ' Unless ms_GPV holds exactly two tags, the presence of a roller tag makes the check
            ' fail here without a new message.
            If StdStrPCount(ms_GPV) <> 2 Then
                Return False
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Solves every profile measure from the given ones. The known value is first turned into the
    ''' profile-shift factor x, either directly, through Cal_x_v_m or through Cal_x, and the other
    ''' measures are then recomputed from x; the given value itself is left as entered. Single tags
    ''' are matched by exact string equality, pairs by tag search, and an empty ms_GPV is treated
    ''' like a given x. Always returns True.
    ''' </summary>
    Private Function GearVCalPara() As Boolean


        ' Placeholder second value for the single-tag Cal_x calls; Cal_x reads pd_v2 only in its
        ' zw/w and roller branches.
        Dim ld_x As Double = 0.0

        If ms_GPV = "(x)" OrElse ms_GPV.Length = 0 Then
            'x bekannt und v,s,e,sb und eb werden gesucht:
            Call Cal_v_x_m(md_v, md_x, md_m)
            Call Cal_s(md_s, md_a, md_db, md_d, md_db, md_d, md_m, md_x)
            Call Cal_e(md_e, md_d, md_z, md_s)
            Call Cal_s(md_sb, md_a, md_db, md_d, md_d, md_db, md_m, md_x)
            Call Cal_e(md_eb, md_db, md_z, md_sb)

        ElseIf ms_GPV = "(v)" Then
            'v bekannt und x,s,e,sb und eb werden gesucht:
            Call Cal_x_v_m(md_x, md_v, md_m)
            ' After Cal_x_v_m has recovered x from v, the same chain as in the x case produces the
            ' four thicknesses.
            Call Cal_s(md_s, md_a, md_db, md_d, md_db, md_d, md_m, md_x)
            Call Cal_e(md_e, md_d, md_z, md_s)
            Call Cal_s(md_sb, md_a, md_db, md_d, md_d, md_db, md_m, md_x)
            Call Cal_e(md_eb, md_db, md_z, md_sb)

        ElseIf ms_GPV = "(s)" Then
            's bekannt und x,v,e,sb und eb werden gesucht:
            Call Cal_x(md_x, mi_GT, md_a, md_db, md_d, md_m, md_z, md_s, ld_x, ms_GPV)
            Call Cal_v_x_m(md_v, md_x, md_m)
            ' e is computed from the given md_s rather than from a recomputed s.
            Call Cal_e(md_e, md_d, md_z, md_s)
            Call Cal_s(md_sb, md_a, md_db, md_d, md_d, md_db, md_m, md_x)
            Call Cal_e(md_eb, md_db, md_z, md_sb)

        ElseIf ms_GPV = "(e)" Then
            'e bekannt und x,v,s,sb und eb werden gesucht:
            Call Cal_x(md_x, mi_GT, md_a, md_db, md_d, md_m, md_z, md_e, ld_x, ms_GPV)
            ' md_e stays as given, so only s, sb and eb are recomputed from the solved x.
            Call Cal_v_x_m(md_v, md_x, md_m)
            Call Cal_s(md_s, md_a, md_db, md_d, md_db, md_d, md_m, md_x)
            Call Cal_s(md_sb, md_a, md_db, md_d, md_d, md_db, md_m, md_x)
            Call Cal_e(md_eb, md_db, md_z, md_sb)

        ElseIf ms_GPV = "(sb)" Then
            'sb bekannt und x,v,s,e und eb werden gesucht:
            Call Cal_x(md_x, mi_GT, md_a, md_db, md_d, md_m, md_z, md_sb, ld_x, ms_GPV)
            Call Cal_v_x_m(md_v, md_x, md_m)
            Call Cal_s(md_s, md_a, md_db, md_d, md_db, md_d, md_m, md_x)
            Call Cal_e(md_e, md_d, md_z, md_s)
            ' md_sb stays as given; eb follows from it directly, and s and e follow from x.
            Call Cal_e(md_eb, md_db, md_z, md_sb)

        ElseIf ms_GPV = "(eb)" Then
            'eb bekannt und x,v,s,e und sb werden gesucht:
            Call Cal_x(md_x, mi_GT, md_a, md_db, md_d, md_m, md_z, md_eb, ld_x, ms_GPV)
            Call Cal_v_x_m(md_v, md_x, md_m)
            ' md_eb is the given value and is not overwritten by this branch.
            Call Cal_s(md_s, md_a, md_db, md_d, md_db, md_d, md_m, md_x)
            Call Cal_e(md_e, md_d, md_z, md_s)
            Call Cal_s(md_sb, md_a, md_db, md_d, md_d, md_db, md_m, md_x)
        End If

        ' Mit Zwischenmaß zw und w
        If StdStrPFind(ms_GPV, "(zw)") > -1 And
            StdStrPFind(ms_GPV, "(w)") > -1 Then
            ' Wenn die Anzahl zw und w gegeben sind:
            Call Cal_x(md_x, mi_GT, md_a, md_db, md_d, md_m, md_z, md_zw, md_w, ms_GPV)
            ' x has just been solved from zw (first value) and w (second value). "(zw)(w)" never
            ' equals a single tag, so this block and the single-tag chain above never both compute
            ' x.
            Call Cal_v_x_m(md_v, md_x, md_m)
            Call Cal_s(md_s, md_a, md_db, md_d, md_db, md_d, md_m, md_x)
            Call Cal_e(md_e, md_d, md_z, md_s)
            Call Cal_s(md_sb, md_a, md_db, md_d, md_d, md_db, md_m, md_x)
            Call Cal_e(md_eb, md_db, md_z, md_sb)
        End If

        'Fall1:
        If StdStrPFind(ms_GPV, "(rd)") > -1 And
            StdStrPFind(ms_GPV, "(rdm)") > -1 Then
            'Wenn rdm und rd gegeben sind:
            Call Cal_rMa(md_rma, md_rd, md_rdm, mi_GT)
            ' Case 1: rma is first completed from rd and rdm, then Cal_x receives rd as its first
            ' value and rdm as its second. The other two roller cases likewise fill the missing
            ' roller value first, so Cal_x always gets the rd/rdm pair.
            Call Cal_x(md_x, mi_GT, md_a, md_db, md_d, md_m, md_z, md_rd, md_rdm, ms_GPV)
            Call Cal_v_x_m(md_v, md_x, md_m)
            Call Cal_s(md_s, md_a, md_db, md_d, md_db, md_d, md_m, md_x)
            Call Cal_e(md_e, md_d, md_z, md_s)
            Call Cal_s(md_sb, md_a, md_db, md_d, md_d, md_db, md_m, md_x)
            Call Cal_e(md_eb, md_db, md_z, md_sb)

        ElseIf StdStrPFind(ms_GPV, "(rd)") > -1 And
                    StdStrPFind(ms_GPV, "(rma)") > -1 Then
            'Wenn rd und rma gegeben sind:
            Call Cal_rdM(md_rdm, md_rd, md_rma, mi_GT)
            ' Cal_rdM has filled md_rdm from rd and rma, so this Cal_x call matches case 1.
            Call Cal_x(md_x, mi_GT, md_a, md_db, md_d, md_m, md_z, md_rd, md_rdm, ms_GPV)
            Call Cal_v_x_m(md_v, md_x, md_m)
            Call Cal_s(md_s, md_a, md_db, md_d, md_db, md_d, md_m, md_x)
            Call Cal_e(md_e, md_d, md_z, md_s)
            Call Cal_s(md_sb, md_a, md_db, md_d, md_d, md_db, md_m, md_x)
            Call Cal_e(md_eb, md_db, md_z, md_sb)

            'Fall3
        ElseIf StdStrPFind(ms_GPV, "(rdm)") > -1 And
            StdStrPFind(ms_GPV, "(rma)") > -1 Then
            'Wenn rdm und rma gegeben sind:
            Call Cal_rd(md_rd, md_rdm, md_rma, mi_GT)
            ' Here Cal_rd fills md_rd from rdm and rma before x is solved.
            Call Cal_x(md_x, mi_GT, md_a, md_db, md_d, md_m, md_z, md_rd, md_rdm, ms_GPV)
            Call Cal_v_x_m(md_v, md_x, md_m)
            Call Cal_s(md_s, md_a, md_db, md_d, md_db, md_d, md_m, md_x)
            Call Cal_e(md_e, md_d, md_z, md_s)
            Call Cal_s(md_sb, md_a, md_db, md_d, md_d, md_db, md_m, md_x)
            Call Cal_e(md_eb, md_db, md_z, md_sb)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Zeroes all limit fields. With i_Flag 0 or 1 it also clears ms_GPV, the errors of every
    ''' parameter and all profile values. With any other flag it zeroes only the values whose tag is
    ''' absent from ms_GPV, so given inputs survive. Flag 1 reaches GearDReset as 2; i_Flag is
    ''' ByVal, so the caller's variable keeps its value.
    ''' </summary>
    Public Sub GearVReset(ByVal i_Flag As Int32)

        mb_GSV = False 'Mit dem Prüfen mb_GSV = true sollte nie ein mb_GSV = False dazwischen gesezt werden.

        md_LxMin = 0
        md_LxMax = 0
        md_LsMin = 0 'Spannmaß
        md_LsMax = 0
        md_LeMin = 0 'Zahndicke
        md_LeMax = 0
        md_LsbMin = 0 'Grundspannmaß
        md_LsbMax = 0
        md_LebMin = 0 'Grundzahndicke
        md_LebMax = 0
        md_LzwMin = 0 'Anzahl der Zähne über Zwischenmaß
        md_LzwMax = 0
        md_LwMin = 0 'Zwischenmaß
        md_LwMax = 0
        md_LrdMin = 0 'Rollenmaß
        md_LrdMax = 0
        md_LrdmMin = 0 'Kleines Rollenmaß
        md_LrdmMax = 0
        md_LrmaMin = 0 'Mikromaß
        md_LrmaMax = 0
        md_rdMin = 0 'Rollendurchmesser
        md_rdMax = 0
        md_rdmMin = 0 'Kleiner Rollendurchmesser
        md_rdmMax = 0
        md_rmaMin = 0 'Mikro-Durchmesser
        md_rmaMax = 0

        ' md_LrmMin is written by Cal_RollersBasisLimits and handed on to the RollerLimits_
        ' routines.
        md_LrmMin = 0

        If i_Flag = 0 OrElse i_Flag = 1 Then
            ms_GPV = ""

            ' The names passed here, separated by semicolons, are the same ones GearVCheckPara
            ' writes into ms_ErrVar.
            Call GearErrReset("x;v;s;e;sb;eb;zw;w;rd;rdm;rma")

            md_x = 0 'Profilverschiebungsfaktor
            md_v = 0 'Sehnenmaß in PD_M
            md_s = 0 'Spannmaß
            md_e = 0 'Zahndicke
            md_sb = 0 'Grundspannmaß
            md_eb = 0 'Grundzahndicke
            md_zw = 0 'Anzahl der Zähne über Zwischenmaß
            md_w = 0 'Zwischenmaß
            md_rd = 0 'Rollenmaß
            md_rdm = 0 'Kleines Rollenmaß
            md_rma = 0 'Mikromaß

        Else
            ' i_Flag = 2
            If StdStrPFind(ms_GPV, "(x)") = -1 Then
                md_x = 0
            End If
            If StdStrPFind(ms_GPV, "(v)") = -1 Then
                md_v = 0
            End If
            If StdStrPFind(ms_GPV, "(s)") = -1 Then
                md_s = 0
            End If
            If StdStrPFind(ms_GPV, "(e)") = -1 Then
                md_e = 0
            End If
            If StdStrPFind(ms_GPV, "(sb)") = -1 Then
                md_sb = 0
            End If
            If StdStrPFind(ms_GPV, "(eb)") = -1 Then
                md_eb = 0
            End If
            If StdStrPFind(ms_GPV, "(zw)") = -1 Then
                md_zw = 0
            End If
            If StdStrPFind(ms_GPV, "(w)") = -1 Then
                md_w = 0
            End If
            If StdStrPFind(ms_GPV, "(rd)") = -1 Then
                md_rd = 0
            End If
            If StdStrPFind(ms_GPV, "(rdm)") = -1 Then
                md_rdm = 0
            End If
            If StdStrPFind(ms_GPV, "(rma)") = -1 Then
                md_rma = 0
            End If

        End If

        ' Flag 1 clears this part like flag 0 but lets GearDReset run in its flag-2 mode.
        If i_Flag = 1 Then
            i_Flag = 2
        End If

        Call GearDReset(i_Flag)
    End Sub

    ''' <summary>
    ''' Applies the gear-type sign convention: x is negated for internal gears (pi_GearType ≠ 0) and
    ''' returned unchanged for external ones, so 0.3 becomes −0.3 for an internal gear.
    ''' </summary>
    Private Function xGet(ByRef pd_x As Double, ByRef pi_GearType As Int32) As Double

        If pi_GearType <> 0 Then ' IZ
            Return (-1 * pd_x)
        Else ' AZ
            Return pd_x
        End If

    End Function

    Private Function Cal_sbLimit(ByRef pd_sb As Double, ByRef pd_db As Double) As Boolean
        ' GearVCalLimits passes this sb to Cal_xLimit to obtain the upper x limit.
        pd_sb = (md_pi / md_CD) * pd_db
        Return True
    End Function

#End Region

#Region "_xVarsFunctions_"
    ''' <summary>
    ''' Inverts the base-circle formula that Cal_s uses for sb. Solving sb = m(pi/2 + 2x·tan a)·db/d
    ''' + Teta·db for x gives the shift at which the base thickness equals pd_sb. With pd_sb = 0
    ''' this reduces to x = (−Teta·d − m·pi/2)/(2m·tan a). pd_a is in radians because it goes
    ''' straight into Math.Tan.
    ''' </summary>
    Private Function Cal_xLimit(ByRef pd_x As Double,
                                 ByRef pd_a As Double,
                                 ByRef pd_db As Double,
                                 ByRef pd_d As Double,
                                 ByRef pd_m As Double,
                                 ByRef pd_sb As Double) As Boolean

        'Limit für x:
        ' Teta = ArcTan( Sqr(( d / Db)^2 -1)) - ArcTan(Sqr((Da / Db)^2 -1)) : Formel 13 + 14 hier zusammengezogen
        Dim ld_Teta As Double = AngleCircleEvolvente(pd_db, pd_d)

        pd_x = ((pd_sb * pd_d / pd_db) - ld_Teta * pd_d - (md_pi / 2 * pd_m)) / (2 * pd_m * Tan(pd_a))
        Return True
    End Function

#End Region

#Region "_sVarsFunctions_"
    ''' <summary>
    ''' Returns a thickness on the diameter pd_dv: the pitch thickness m(pi/2 + 2x·tan a) is scaled
    ''' by dv/d, and the involute angle between db and pd_ds, times dv, is added. The caller chooses
    ''' the measure through the last two diameters: (db, d) gives s on the pitch circle, and (d, db)
    ''' gives sb on the base circle.
    ''' </summary>
    Private Function Cal_s(ByRef pd_sv As Double,
                            ByRef pd_a As Double,
                            ByRef pd_db As Double,
                            ByRef pd_d As Double,
                            ByRef pd_ds As Double,
                            ByRef pd_dv As Double,
                            ByRef pd_m As Double,
                            ByRef pd_x As Double) As Boolean
        Dim ld_Teta As Double
        ' When pd_ds equals pd_db, AngleCircleEvolvente gets a ratio of 1 and evaluates its
        ' involute at roll angle 0.
        ld_Teta = AngleCircleEvolvente(pd_db, pd_ds)
        ' Formel  16:
        pd_sv = pd_m * (md_pi / 2 + 2 * pd_x * Tan(pd_a)) * pd_dv / pd_d + ld_Teta * pd_dv
        Return True
    End Function

#End Region

#Region "_eVarsFunctions_"
    Private Function Cal_e(ByRef pd_e As Double,
                            ByRef pd_d As Double,
                            ByRef pd_z As Double,
                            ByRef pd_s As Double) As Boolean
        ' The circular pitch on pd_d minus the thickness; for d = 40, z = 20 and s = 3.4 that
        ' gives 6.283 − 3.4 = 2.883.
        pd_e = (md_pi * pd_d / pd_z) - pd_s 'According to [HG88], S.574; Page.574 Tab.1     Zahnraddickenmaße
        Return True
    End Function
#End Region

#Region "_xFunctions_"
    ''' <summary>
    ''' Turns one or two given measures into the profile-shift factor. The branch chosen by ps_Ps
    ''' first produces the pitch-circle thickness ld_s, and the shared last line maps ld_s to x. (s)
    ''' uses the value directly, (e) subtracts it from m·pi, (sb) and (eb) go back from the base
    ''' circle through the involute angle, and zw/w and the roller tags use both values.
    ''' </summary>
    Private Function Cal_x(ByRef pd_x As Double,
                            ByRef pi_GearType As Int32,
                            ByRef pd_a As Double,
                            ByRef pd_db As Double,
                            ByRef pd_d As Double,
                            ByRef pd_m As Double,
                            ByRef pd_z As Double,
                            ByRef pd_v1 As Double,
                            ByRef pd_v2 As Double,
                            ByRef ps_Ps As String) As Boolean

        ' Teta = ArcTan( Sqr(( d / Db)^2 -1)) - ArcTan(Sqr((Da / Db)^2 -1)) : Formel 13 + 14 hier zusammengezogen
        Dim ld_Teta As Double = AngleCircleEvolvente(pd_db, pd_d)

        Dim ld_s As Double
        Dim ld_e As Double
        Dim ld_delta As Double

        ' delta is used only by the roller branch, where it turns a chord measure back into a
        ' radius.
        Call Cal_delta(ld_delta, pd_z)

        If ps_Ps = "(s)" Then
            ld_s = pd_v1

        ElseIf ps_Ps = "(e)" Then
            ld_e = pd_v1
            ' This branch takes the pitch as m·pi, so e + s = m·pi, whereas Cal_e uses pi·d/z.
            ld_s = pd_m * md_pi - ld_e

        ElseIf ps_Ps = "(sb)" Then
            'Formel 11 + 12 hier zusammengezogen
            ld_s = (pd_v1 / pd_db - ld_Teta) * pd_d

        ElseIf ps_Ps = "(eb)" Then
            ld_e = pd_v1
            ' The base pitch pi·db/z minus eb gives sb, which is then carried back to the pitch
            ' circle as in the (sb) branch.
            ld_s = (((md_pi * pd_db / pd_z) - ld_e) / pd_db - ld_Teta) * pd_d

        ElseIf StdStrPFind(ps_Ps, "(zw)") > -1 OrElse
            StdStrPFind(ps_Ps, "(w)") > -1 Then

            Dim ld_zw As Double = pd_v1

            ' pd_v1 carries zw and pd_v2 carries w, in the order GearVCalPara passes them. w/cos a
            ' minus (zw − 1) pitches m·pi and minus the involute term d·(tan a − a) leaves one
            ' tooth thickness.
            ld_s = (pd_v2 / Cos(pd_a)) - ((ld_zw - 1) * pd_m * md_pi) - pd_d * (Tan(pd_a) - pd_a)

        ElseIf StdStrPFind(ps_Ps, "(rd)") > -1 OrElse
            StdStrPFind(ps_Ps, "(rdm)") > -1 OrElse
            StdStrPFind(ps_Ps, "(rma)") > -1 Then

            Dim ld_v1 As Double = pd_v1
            Dim ld_rd As Double = pd_v2

            Dim ld_e_neu As Double
            ' ldp is the radius on which a chord of length pd_v2 spans the angle delta, from chord
            ' = 2R·sin(delta/2) solved for R; ldmp is half of pd_v1. GearVCalPara passes rd as
            ' pd_v1 and rdm as pd_v2.
            Dim ldp As Double = ld_rd / (2 * Sin(ld_delta / 2))                     'stellvertretender radius bez. p
            Dim ldmp As Double = ld_v1 / 2                                          'meßradius stellvertret. bez. p
            Dim ld_alp_e_neu As Double = 0

            If pi_GearType = 0 Then 'Wenn Außenradverzahnung
                ' If ldp is below db/2, the Sqrt argument is negative, Math.Sqrt yields NaN, and
                ' that NaN runs through to x.
                ld_e_neu = (Sqrt(ldp ^ 2 - (pd_db / 2) ^ 2) - ldmp) * 2 / pd_db            'Formel 11
                ld_alp_e_neu = ArcCos(pd_db / (2 * ldp)) - ld_e_neu

                ' The external result is a tooth thickness: m·pi minus the arc d·(angle + Teta).
                ld_s = pd_m * md_pi - pd_d * (ld_alp_e_neu + ld_Teta) ' Formel 12
            Else
                ' For internal gears the half measure is added instead of subtracted and the
                ' ArcCos term changes sign.
                ld_e_neu = (Sqrt(ldp ^ 2 - (pd_db / 2) ^ 2) + ldmp) * 2 / pd_db            'Formel 11
                ld_alp_e_neu = -ArcCos(pd_db / (2 * ldp)) + ld_e_neu

                'Innenverzahnung: HG88_Page. 540
                ld_e = pd_m * md_pi - pd_d * (ld_alp_e_neu - ld_Teta) ' Formel 12
                ' The internal branch first yields a gap width ld_e and converts it with s = m·pi
                ' − e.
                ld_s = pd_m * md_pi - ld_e
            End If
        End If

        ' x = (s − m·pi/2)/(2m·tan a); for m = 2, a = 0.349 rad (tan ≈ 0.364) and s = 3.4 this
        ' gives (3.4 − 3.1416)/1.456 ≈ 0.177. If ps_Ps matches no branch, ld_s keeps its default 0
        ' and x becomes −pi/(4·tan a), about −2.16 for a = 0.349.
        pd_x = (ld_s - (pd_m * md_pi / 2)) / (2 * pd_m * Tan(pd_a))

        Return True
    End Function

#End Region

#Region "_vxmFunctions_"
    ''' <summary>
    ''' v = x·m; for example x = 0.5 and m = 2 give v = 1.
    ''' </summary>
    Private Function Cal_v_x_m(ByRef pd_v As Double,
                                ByRef pd_x As Double,
                                ByRef pd_m As Double) As Boolean
        pd_v = (pd_x * pd_m)
        Return True
    End Function
    Private Function Cal_x_v_m(ByRef pd_x As Double,
                                ByRef pd_v As Double,
                                ByRef pd_m As Double) As Boolean

        ' With m = 0 the result is set to 0, because Double division would otherwise give Infinity
        ' or NaN rather than raise an exception.
        If pd_m = 0 Then
            pd_x = 0
        Else
            pd_x = pd_v / pd_m
        End If

        Return True
    End Function

#End Region

    ''' <summary>
    ''' x coordinate of the involute of a circle with radius r = db/2 at roll angle t: r(cos t +
    ''' t·sin t).
    ''' </summary>
    Private Function X_Coordinate_Evolvente(ByRef pd_db As Double, ByRef pd_teta As Double) As Double
        Return pd_db / 2 * (Cos(pd_teta) + pd_teta * Sin(pd_teta))
    End Function

    Private Function Y_Coordinate_Evolvente(ByRef pd_db As Double, ByRef pd_teta As Double) As Double
        ' The matching y coordinate: r(sin t − t·cos t).
        Return pd_db / 2 * (Sin(pd_teta) - pd_teta * Cos(pd_teta))
    End Function

    ''' <summary>
    ''' Takes the roll angle at which the involute reaches diameter pd_d, sqrt((d/db)² − 1), builds
    ''' the involute point there, and returns AngleGet of that point plus the point's polar angle
    ''' Atan(y/x). A pd_d below pd_db makes the Sqrt argument negative and the result NaN.
    ''' </summary>
    Private Function AngleCircleEvolvente(ByRef pd_db As Double, ByRef pd_d As Double) As Double
        'Formel 13:
        '   Teta = ArcTan( Sqr(( d / Db)^2 -1)) - ArcTan(Sqr((Da / Db)^2 -1))

        Dim ld_NeuTeta As Double = Sqrt((pd_d / pd_db) ^ 2 - 1)

        Dim x As Double = X_Coordinate_Evolvente(pd_db, ld_NeuTeta)
        Dim y As Double = Y_Coordinate_Evolvente(pd_db, ld_NeuTeta)

        Return AngleGet(x, y) + Atan(y / x)

    End Function

#Region "_Rollers_LIMITS_"
    ''' <summary>
    ''' Derives base ranges for the roller measures from the base-circle widths pd_sb and pd_eb;
    ''' GearVCalLimits passes md_LsbMax and md_LebMin. The outputs are a roller-diameter range
    ''' (pd_LrdMin..pd_LrdMax), a range for the chord across delta (pd_LrdmMin..pd_LrdmMax) and a
    ''' range built from the sum or difference of the two (pd_LrmaMin..pd_LrmaMax). pd_LrmMin
    ''' receives the smallest radius used for the chord. External and internal gears take separate
    ''' branches.
    ''' </summary>
    Private Function Cal_RollersBasisLimits(ByRef pd_LrdMin As Double,
                                            ByRef pd_LrdMax As Double,
                                            ByRef pd_LrdmMin As Double,
                                            ByRef pd_LrdmMax As Double,
                                            ByRef pd_LrmaMin As Double,
                                            ByRef pd_LrmaMax As Double,
                                            ByRef pd_LrmMin As Double,
                                            ByRef gi_GT As Int32,
                                            ByRef pd_a As Double,
                                            ByRef pd_m As Double,
                                            ByRef pd_db As Double,
                                            ByRef pd_eb As Double,
                                            ByRef pd_sb As Double,
                                            ByRef pd_z As Double) As Boolean

        ' Formel (30) limits
        Dim ld_eb As Double
        Dim ld_teta As Double
        Dim ld_delta As Double

        Dim ld_ThetaZahnNeu As Double
        Dim ld_x As Double

        Dim ld_LDxMin As Double
        Dim ld_LrmfMin As Double 'Kleinster Radius
        Dim ld_Lrf As Double
        Dim ld_LDxfMax As Double
        Dim ld_Ld As Double

        Dim ld_LrM As Double 'Kleinster Radius
        Dim ld_Lm As Double
        Dim ld_Lzw2 As Double

        Call Cal_delta(ld_delta, pd_z)

        ' Formel (30) limits
        If gi_GT = 0 Then ' AZ

            ' ld_x is the base-circle tooth angle sb/db, which Cal_teta turns into teta.
            ld_x = pd_sb / pd_db

            Call Cal_teta(ld_teta, ld_x) 'According to HG88_S.583 F.32
            ld_eb = md_pi / 2 - pd_eb / pd_db

            'ist Winkel größer als md_PI/2 oder kleiner ?
            If ld_eb < ld_teta Then
                ' ld_eb holds pi/2 − eb/db; when that angle is smaller than teta, teta is replaced
                ' by xPercent(ld_eb, 90) before the largest roller is sized.
                ld_teta = xPercent(ld_eb, 90)
            End If

            ld_ThetaZahnNeu = pd_eb / pd_db

            ' The largest roller diameter is db·tan(eb/db + teta) minus the arc db·teta.
            ld_LDxfMax = pd_db * Tan(ld_ThetaZahnNeu + ld_teta) - pd_db * ld_teta 'siehe [HG88], S.577, Formel 31
            ld_LrmfMin = Pythagoras(pd_db / 2, pd_db / 2 * ld_teta + ld_LDxfMax / 2) 'Formel 36 nach [HG88], S.578
            ' Chord of the angle delta on a circle of radius ld_LrmfMin: 2R·sin(delta/2).
            ld_Lrf = 2 * Sin(ld_delta / 2) * ld_LrmfMin
            ld_Ld = ld_Lrf + ld_LDxfMax

            ' The smallest roller is sized with teta = 0, so the subtraction below removes nothing
            ' and LDxMin = db·tan(eb/db); a non-positive eb/db gives 0.
            ld_teta = 0

            If ld_ThetaZahnNeu > 0 Then
                ld_LDxMin = pd_db * Tan(ld_ThetaZahnNeu + ld_teta) - ld_teta
            Else
                ld_LDxMin = 0
            End If

            ' With teta = 0 the second Pythagoras argument is just half the smallest roller
            ' diameter.
            ld_LrM = Pythagoras(pd_db / 2, pd_db / 2 * ld_teta + ld_LDxMin / 2)           'Formel 36 nach [HG88], S.578 
            pd_LrmMin = ld_LrM

            ld_Lm = 2 * Sin(ld_delta / 2) * ld_LrM
            ld_Lzw2 = ld_Lm + ld_LDxMin

        Else 'Gt <> 0 (IZ)

            ld_x = pd_sb / pd_db

            Call Cal_teta(ld_teta, ld_x) 'According to HG88_S.583 F.32

            ' For internal gears the roll angle is sb/db itself, and the involute point is built
            ' there.
            Dim ld_ThetaZahnNeuInput As Double = ld_x

            Dim ld_XEvo As Double = X_Coordinate_Evolvente(pd_db, ld_ThetaZahnNeuInput)
            Dim ld_TetaEvo As Double = Atan(Y_Coordinate_Evolvente(pd_db, ld_ThetaZahnNeuInput) / ld_XEvo)

            ' The largest internal roller uses that roll angle minus the polar angle of the
            ' involute point.
            ld_LDxfMax = pd_db * Tan(ld_ThetaZahnNeuInput - ld_TetaEvo)
            'Rollenmittenkreisradius [HG88], S.578, Formel 38
            ld_LrM = pd_db / 2
            ' Internal gears use db/2 as the radius for the chord and as pd_LrmMin, where the
            ' external branch derives it from the smallest roller.
            pd_LrmMin = ld_LrM

            ld_Lm = 2 * Sin(ld_delta / 2) * ld_LrM
            ' The lower rma limit is the chord minus the largest roller here, while the external
            ' branch adds the smallest roller.
            ld_Lzw2 = ld_Lm - ld_LDxfMax

            ' The smallest internal roller diameter is fixed at 0, so ld_Ld equals ld_Lrf.
            ld_LDxMin = 0

            ld_LrmfMin = Pythagoras(pd_db / 2, pd_db / 2 * ld_teta - ld_LDxMin / 2)
            ld_Lrf = 2 * Sin(ld_delta / 2) * ld_LrmfMin
            ld_Ld = ld_Lrf - ld_LDxMin

        End If

        ' The six range outputs are assigned after the branch, so both gear types fill them the
        ' same way; the function always returns True.
        pd_LrdMin = ld_LDxMin
        pd_LrdmMin = ld_Lm
        pd_LrmaMin = ld_Lzw2

        pd_LrdMax = ld_LDxfMax
        pd_LrdmMax = ld_Lrf
        pd_LrmaMax = ld_Ld

        Return True

    End Function

#End Region

    Private Function Cal_delta(ByRef pd_delta As Double, ByRef pd_z As Double) As Boolean
        ' Gives the angle delta for the roller geometry: 360 minus the tooth angle 360/z times
        ' NIN(z/2), converted from degrees by DegToRad. Cal_x and Cal_RollersBasisLimits use it
        ' only as sin(delta/2).
        pd_delta = 360 - (360 / pd_z) * NIN(pd_z / 2)
        'Soll also maximales delta angenommen werden, dann muss die verwendete Anzahl an Zähnen durch 2 teilbar sein. Dann ist delta maximal!
        pd_delta = DegToRad(pd_delta)
        Return True
    End Function

End Class
