' Derives limits for the roller quantities rd, rdm and rma, and chooses the diameters da and df,
' for the gear held in clsGear's md_ fields. pi_GT (or mi_GT) = 0 selects the relation rma = rdm +
' rd, and any other value selects rma = rdm − rd; every branch mirrors that sign. Given one roller
' quantity, a RollerLimits_ function fills phi through Cal_delta. It then reaches the others
' either by a step-then-Newton search (Cal_rm, Cal_rd_Limits) or by the closed form Cal_rd_rdm.
' GearDCal resets state, builds limits before the values derived from them, then picks da/df and
' validates them, recording given parameters as tokens in ms_GPD.
Option Strict Off
Option Explicit On

Imports System
Imports TorteFen.modGeneral
Imports TorteFen.modCalculus

Partial Friend Class clsGear
	
	''' <summary>
	''' Given roller size pd_rd, fills the rdm and rma ranges. The start radius comes from a
	''' Pythagoras seed, Cal_rm then solves for the radius rm, and rdm is the chord 2·sin(phi/2)·rm.
	''' For example, with phi = 60° and rm = 20, rdm = 20. With pd_rd = 3, rma is 23 when pi_GT = 0
	''' and 17 otherwise. The angles come from the Leb limits when pi_GT = 0 and from the Lsb limits
	''' otherwise.
	''' </summary>
	Private Function RollerLimits_rd(ByRef pd_rd As Double, ByRef pd_LsbMin As Double, ByRef pd_LsbMax As Double, ByRef pd_LebMin As Double, ByRef pd_LebMax As Double, ByRef pd_LrmMin As Double, ByRef pd_LrdMin As Double, ByRef pd_rdmMin As Double, ByRef pd_rdmMax As Double, ByRef pd_rmaMin As Double, ByRef pd_rmaMax As Double, ByRef pi_GT As Integer, ByRef pd_z As Double, ByRef pd_db As Double) As Boolean
		Dim ld_phi As Double
		
		Dim ld_alphaeb_max As Double
		Dim ld_alphaeb_min As Double
		
		Dim ld_rm As Double
		Dim ld_pi As Double
		
		Cal_delta(ld_phi, pd_z)
		
		' A zero roller size leaves every output argument untouched and still reports success.
		If pd_rd = 0 Then
			RollerLimits_rd = True
			Exit Function
		End If
		
		If pi_GT = 0 Then
			
			' Each limit length divided by db gives an angle that Cal_rm receives as pd_phi. The
			' larger angle yields rdmMin here.
			ld_alphaeb_max = pd_LebMax / pd_db
			ld_alphaeb_min = pd_LebMin / pd_db
			
			'Roller = Sb
			ld_pi = md_pi
			ld_rm = Pythagoras(pd_db / 2, pd_db / 2 * ld_pi + pd_rd / 2)
			' ld_rm is passed as both the result and the start value. This works because Cal_rm
			' reads pd_rmStart only once, before its first write to pd_rm. The step sign −1 makes
			' the search move toward smaller radii.
			Call Cal_rm(ld_rm, pd_db, pd_rd, ld_alphaeb_max, ld_rm, -1, pi_GT, pd_LrmMin)
			pd_rdmMin = 2 * System.Math.Sin(ld_phi / 2) * ld_rm
			pd_rmaMin = pd_rdmMin + pd_rd
			
			'Roller = Eb
			ld_rm = Pythagoras(pd_db / 2, pd_db / 2 * ld_pi + pd_rd / 2)
			Call Cal_rm(ld_rm, pd_db, pd_rd, ld_alphaeb_min, ld_rm, -1, pi_GT, pd_LrmMin)
			pd_rdmMax = 2 * System.Math.Sin(ld_phi / 2) * ld_rm
			pd_rmaMax = pd_rdmMax + pd_rd
		Else
			
			ld_alphaeb_max = pd_LsbMax / pd_db
			ld_alphaeb_min = pd_LsbMin / pd_db
			
			'-Roller = Eb
			ld_pi = md_pi
			' Here the seed offset subtracts LrdMin/2 instead of adding the roller half-size. The
			' min/max angle pairing is also reversed, so the Eb angle produces rdmMin.
			ld_rm = Pythagoras(pd_db / 2, pd_db / 2 * ld_pi - pd_LrdMin / 2)
			Call Cal_rm(ld_rm, pd_db, pd_rd, ld_alphaeb_min, ld_rm, -1, pi_GT, pd_LrmMin)
			pd_rdmMin = 2 * System.Math.Sin(ld_phi / 2) * ld_rm
			' With pi_GT ≠ 0, rma is the chord minus the roller size.
			pd_rmaMin = pd_rdmMin - pd_rd
			
			'-Roller = Sb
			ld_rm = Pythagoras(pd_db / 2, pd_db / 2 * ld_pi - pd_LrdMin / 2)
			Call Cal_rm(ld_rm, pd_db, pd_rd, ld_alphaeb_max, ld_rm, -1, pi_GT, pd_LrmMin)
			pd_rdmMax = 2 * System.Math.Sin(ld_phi / 2) * ld_rm
			pd_rmaMax = pd_rdmMax - pd_rd
		End If
		
		RollerLimits_rd = True
	End Function
	
	''' <summary>
	''' Finds the rm at which f(rm) = cos(2(√(rm² − (db/2)²) ∓ rd/2)/db ± phi) − db/(2rm) is zero.
	''' It marches from just above pd_rmStart in steps of 0.1% of rm until f changes sign. It then
	''' shrinks the step to 1% of the last step and backs up, repeating until Power10 of the step no
	''' longer exceeds Re_mini. The final bracket seeds InverseInterpolation, and Newton-Raphson
	''' refines rm until |f| ≤ NR_Tol. rm must stay above db/2, or the square root has no real
	''' value.
	''' </summary>
	Private Function Cal_rm(ByRef pd_rm As Double, ByRef pd_db As Double, ByRef pd_rd As Double, ByRef pd_phi As Double, ByRef pd_rmStart As Double, ByVal d_SignStep As Double, ByRef pi_GT As Integer, ByRef pd_LrmMin As Double) As Boolean
		Dim f_phi As Double
		Dim f_phiLinha As Double
		Dim Steq As Integer
		Dim Re_mini As Integer
		Dim NR_Tol As Double
		Dim ld_rmOld As Double
		Dim ld_rmStep As Double
		Dim f_phiOld As Double
		Dim rm_velho As Double
		Dim OldStep_mini As Integer
		Dim Sig As Boolean
		Dim ld_auxRm As Double
		Dim f_phiAux As Double
		Dim ld_Zero As Double
		Dim ld_rm_Td As Double
		
		' NR_Tol serves both as the Newton stopping bound and, through its Power10 value Re_mini,
		' as the finest step allowed during the march.
		NR_Tol = NRTolCorrection((pd_db / 2) ^ 2)
		
		Re_mini = Power10(NR_Tol)
		'tolerance setting for newton raphson iteration
		
		Sig = False
		ld_Zero = 0
		
		' Starting at 100.001% of the seed moves slightly off it. For example, a start of 50 gives
		' rm = 50.0005 and, with d_SignStep = −1, a first step of −0.0500005.
		pd_rm = xPercent(pd_rmStart, 100.001)
		ld_rmStep = d_SignStep * xPercent(pd_rm, 0.1)
		
		If pi_GT = 0 Then
			
			rm_velho = System.Math.Sqrt(pd_rm ^ 2 - (pd_db / 2) ^ 2)
			
			f_phi = System.Math.Cos(((rm_velho - pd_rd / 2) * 2) / pd_db + pd_phi) - pd_db / (2 * pd_rm)
			' Steq records the sign of f at the start. The march ends at the first point where the
			' sign differs.
			Steq = Sgn(f_phi)
			
			Do 
				
				ld_rmOld = pd_rm
				f_phiOld = f_phi
				pd_rm = pd_rm + ld_rmStep
				
				' The first crossing of LrmMin places rm just past the bound, back against the
				' step direction, and arms Sig. A second crossing without any sign change in
				' between gives up and returns a fallback radius. That fallback is
				' Pythagoras(db/2, rd/2), since ld_rm_Td is 0.
				If pd_rm <= pd_LrmMin Then
					If Sig Then
						ld_rm_Td = 0
						pd_rm = Pythagoras(pd_db / 2, pd_db / 2 * ld_rm_Td + pd_rd / 2)
						Cal_rm = True
						Exit Function
					End If
					Sig = True
					pd_rm = pd_LrmMin + xPercent(pd_LrmMin, NR_Tol) * d_SignStep * -1
				End If
				
				rm_velho = System.Math.Sqrt(pd_rm ^ 2 - (pd_db / 2) ^ 2)
				f_phi = System.Math.Cos(((rm_velho - pd_rd / 2) * 2) / pd_db + pd_phi) - pd_db / (2 * pd_rm)
				
				ld_auxRm = pd_rm
				f_phiAux = f_phi
				
				OldStep_mini = Power10(ld_rmStep)
				' A sign change disarms the bound guard, so a later crossing gets another clamped
				' attempt before the early return.
				If Steq <> Sgn(f_phi) And Sig Then Sig = False
				' While the step is still coarser than the tolerance's power of ten, a sign change
				' does not end the search. The step becomes 1% of the last step size, with the
				' search sign kept; a step of −0.05 becomes −0.0005. rm and f go back to the
				' previous point, and because the restored f keeps the Steq sign the loop
				' continues.
				If Re_mini < OldStep_mini And Steq <> Sgn(f_phi) Then
					ld_rmStep = d_SignStep * System.Math.Abs(xPercent(ld_auxRm - ld_rmOld, 1))
					pd_rm = ld_rmOld
					f_phi = f_phiOld
				End If
				
			Loop While Steq = Sgn(f_phi)
			
			'Inverse Interpolation
			pd_rm = InverseInterpolation(ld_rmOld, f_phiOld, ld_auxRm, f_phiAux, ld_Zero)
			
			' Seeding f with 1 forces at least one Newton pass.
			f_phi = 1
			While System.Math.Abs(f_phi) > NR_Tol
				
				rm_velho = System.Math.Sqrt(pd_rm ^ 2 - (pd_db / 2) ^ 2)
				f_phi = System.Math.Cos(((rm_velho - pd_rd / 2) * 2) / pd_db + pd_phi) - pd_db / (2 * pd_rm)
				' f_phiLinha is the analytic derivative of f. The cosine term contributes
				' −sin(u)·2rm/(db·√(rm² − (db/2)²)), and −db/(2rm) contributes +db/(2rm²).
				f_phiLinha = -System.Math.Sin(((rm_velho - pd_rd / 2) * 2) / pd_db + pd_phi) * 2 * pd_rm / (pd_db * rm_velho) + pd_db / (2 * pd_rm ^ 2)
				pd_rm = pd_rm - f_phi / f_phiLinha
				
			End While
			
		Else
			
			rm_velho = System.Math.Sqrt(pd_rm ^ 2 - (pd_db / 2) ^ 2)
			
			' This is the mirrored relation for pi_GT ≠ 0: the roller half-size is added inside
			' the cosine and the angle is subtracted.
			f_phi = System.Math.Cos(((rm_velho + pd_rd / 2) * 2) / pd_db - pd_phi) - pd_db / (2 * pd_rm)
			Steq = Sgn(f_phi)
			
			Do 
				
				ld_rmOld = pd_rm
				f_phiOld = f_phi
				pd_rm = pd_rm + ld_rmStep
				
				If pd_rm <= pd_LrmMin Then
					If Sig Then
						ld_rm_Td = 0
						' In this branch, two crossings of LrmMin return LrmMin itself instead of
						' a computed fallback.
						pd_rm = pd_LrmMin
						Cal_rm = True
						Exit Function
					End If
					Sig = True
					pd_rm = pd_LrmMin + xPercent(pd_LrmMin, NR_Tol) * d_SignStep * -1
				End If
				
				rm_velho = System.Math.Sqrt(pd_rm ^ 2 - (pd_db / 2) ^ 2)
				f_phi = System.Math.Cos(((rm_velho + pd_rd / 2) * 2) / pd_db - pd_phi) - pd_db / (2 * pd_rm)
				
				ld_auxRm = pd_rm
				f_phiAux = f_phi
				
				OldStep_mini = Power10(ld_rmStep)
				If Steq <> Sgn(f_phi) And Sig Then Sig = False
				If Re_mini < OldStep_mini And Steq <> Sgn(f_phi) Then
					ld_rmStep = d_SignStep * System.Math.Abs(xPercent(ld_auxRm - ld_rmOld, 1))
					pd_rm = ld_rmOld
					f_phi = f_phiOld
				End If
				
			Loop While Steq = Sgn(f_phi)
			
			'Inverse Interpolation
			pd_rm = InverseInterpolation(ld_rmOld, f_phiOld, ld_auxRm, f_phiAux, ld_Zero)
			
			f_phi = 1
			While System.Math.Abs(f_phi) > NR_Tol
				
				rm_velho = System.Math.Sqrt(pd_rm ^ 2 - (pd_db / 2) ^ 2)
				f_phi = System.Math.Cos(((rm_velho + pd_rd / 2) * 2) / pd_db - pd_phi) - pd_db / (2 * pd_rm)
				f_phiLinha = -System.Math.Sin(((rm_velho + pd_rd / 2) * 2) / pd_db - pd_phi) * 2 * pd_rm / (pd_db * rm_velho) + pd_db / (2 * pd_rm ^ 2)
				pd_rm = pd_rm - f_phi / f_phiLinha
				
			End While
			
		End If
		
		Cal_rm = True
	End Function
	
	''' <summary>
	''' Given the chord pd_rdm, recovers rm = rdm/(2·sin(phi/2)) and obtains the two roller sizes in
	''' closed form from Cal_rd_rdm. It clamps them to LrdMax and LrdMin, then derives the rma
	''' range. Both branches take their angles from the Leb limits. For pi_GT ≠ 0, rmaMax pairs with
	''' rdMin because rma = rdm − rd.
	''' </summary>
	Private Function RollerLimits_rdm(ByRef pd_rdm As Double, ByRef pd_LebMin As Double, ByRef pd_LebMax As Double, ByRef pd_LrmMin As Double, ByRef pd_LrdMin As Double, ByRef pd_LrdMax As Double, ByRef pd_rdMin As Double, ByRef pd_rdMax As Double, ByRef pd_rmaMin As Double, ByRef pd_rmaMax As Double, ByRef pi_GT As Integer, ByRef pd_z As Double, ByRef pd_db As Double) As Boolean
		Dim ld_phi As Double
		Dim ld_rm As Double
		
		Dim ld_alphaeb_max As Double
		Dim ld_alphaeb_min As Double
		
		Dim ld_rd As Double
		
		Cal_delta(ld_phi, pd_z)
		
		ld_alphaeb_max = pd_LebMax / pd_db
		ld_alphaeb_min = pd_LebMin / pd_db
		
		ld_rm = pd_rdm / (2 * System.Math.Sin(ld_phi / 2))
		
		' A radius inside db/2 would make the square root in Cal_rd_rdm meaningless, so the
		' function returns success with the outputs unchanged.
		If ld_rm < pd_db / 2 Then
			RollerLimits_rdm = True
			Exit Function
		End If
		
		If pi_GT = 0 Then
			
			'Roller = Eb
			Call Cal_rd_rdm(ld_rd, pd_db, ld_rm, ld_alphaeb_max, pi_GT)
			If pd_LrdMax < ld_rd Then ld_rd = pd_LrdMax
			pd_rdMax = ld_rd
			
			'Roller = Sb
			Call Cal_rd_rdm(ld_rd, pd_db, ld_rm, ld_alphaeb_min, pi_GT)
			If ld_rd < pd_LrdMin Then ld_rd = pd_LrdMin
			pd_rdMin = ld_rd
			
			pd_rmaMax = pd_rdm + pd_rdMax
			pd_rmaMin = pd_rdm + pd_rdMin
		Else
			
			'Roller = Eb
			Call Cal_rd_rdm(ld_rd, pd_db, ld_rm, ld_alphaeb_max, pi_GT)
			If pd_LrdMax < ld_rd Then ld_rd = pd_LrdMax
			pd_rdMax = ld_rd
			
			'Roller = Sb
			Call Cal_rd_rdm(ld_rd, pd_db, ld_rm, ld_alphaeb_min, pi_GT)
			If ld_rd < pd_LrdMin Then ld_rd = pd_LrdMin
			pd_rdMin = ld_rd
			
			pd_rmaMax = pd_rdm - pd_rdMin
			pd_rmaMin = pd_rdm - pd_rdMax
		End If
		
		RollerLimits_rdm = True
	End Function
	
	''' <summary>
	''' Closed-form inverse of the equation that Cal_rm solves iteratively: it solves for rd given
	''' rm. Setting f = 0 with pi_GT = 0 gives rd = db·(phi − acos(db/(2rm))) + 2√(rm² − (db/2)²).
	''' The other branch flips the signs of the angle and square-root terms. It requires rm ≥ db/2.
	''' </summary>
	Private Function Cal_rd_rdm(ByRef pd_rd As Double, ByRef pd_db As Double, ByRef pd_rm As Double, ByRef pd_phi As Double, ByRef pi_GT As Integer) As Boolean
		
		If pi_GT = 0 Then
			pd_rd = pd_db * (-ArcCos(pd_db / (2 * pd_rm)) + pd_phi) + 2 * System.Math.Sqrt((pd_rm) ^ 2 - (pd_db / 2) ^ 2)
		Else
			pd_rd = pd_db * (ArcCos(pd_db / (2 * pd_rm)) + pd_phi) - 2 * System.Math.Sqrt((pd_rm) ^ 2 - (pd_db / 2) ^ 2)
		End If
		Cal_rd_rdm = True
	End Function
	
	''' <summary>
	''' Given pd_rma, searches with Cal_rd_Limits for the roller size at each angle limit, then sets
	''' rdm = rma ∓ rd. The search starts at LrdMin and steps upward when pi_GT = 0, and starts at
	''' LrdMax and steps downward otherwise. Each step is half of LrdMax. rdLimit is the value
	''' returned when the search reaches the region where the rm square root fails.
	''' </summary>
	Private Function RollerLimits_rMa(ByRef pd_rma As Double, ByRef pd_LsbMin As Double, ByRef pd_LsbMax As Double, ByRef pd_LebMin As Double, ByRef pd_LebMax As Double, ByRef pd_LrmaMin As Double, ByRef pd_LrdMin As Double, ByRef pd_LrdMax As Double, ByRef pd_rdMin As Double, ByRef pd_rdMax As Double, ByRef pd_rdmMin As Double, ByRef pd_rdmMax As Double, ByRef pi_GT As Integer, ByRef pd_z As Double, ByRef pd_db As Double) As Boolean
		Dim ld_phi As Double
		
		Dim ld_alphaeb_max As Double
		Dim ld_alphaeb_min As Double
		
		Dim ld_rdMa_min As Double
		Dim ld_DeltarMa_min As Double
		Dim ld_rdLimit As Double
		Dim ld_rd As Double
		Dim ld_rd_zero As Double
		
		ld_rd_zero = 0.000001
		
		Cal_delta(ld_phi, pd_z)
		
		' An rma below its lower limit returns success and leaves the outputs unchanged.
		If pd_rma < pd_LrmaMin Then
			RollerLimits_rMa = True
			Exit Function
		End If
		
		If pi_GT = 0 Then
			
			ld_alphaeb_max = pd_LebMax / pd_db
			ld_alphaeb_min = pd_LebMin / pd_db
			
			ld_rdMa_min = pd_LrdMin
			' A zero start becomes 1e-6, so the search never begins at exactly zero.
			If ld_rdMa_min = 0 Then ld_rdMa_min = ld_rd_zero
			' For the Eb search, the fallback is rma − db·sin(phi/2); for the Sb search, it is
			' LrdMin.
			ld_rdLimit = pd_rma - pd_db * System.Math.Sin(ld_phi / 2)
			ld_DeltarMa_min = xPercent(pd_LrdMax, 50)
			
			'Roller = Eb
			Call Cal_rd_Limits(ld_rd, pd_db, pd_rma, ld_alphaeb_max, ld_phi, ld_rdMa_min, 1, ld_rdLimit, ld_DeltarMa_min, pi_GT, pd_LrdMin, pd_LrdMax)
			pd_rdMax = ld_rd
			
			ld_rdMa_min = pd_LrdMin
			If ld_rdMa_min = 0 Then ld_rdMa_min = ld_rd_zero
			ld_rdLimit = pd_LrdMin
			ld_DeltarMa_min = xPercent(pd_LrdMax, 50)
			
			'Roller = Sb
			Call Cal_rd_Limits(ld_rd, pd_db, pd_rma, ld_alphaeb_min, ld_phi, ld_rdMa_min, 1, ld_rdLimit, ld_DeltarMa_min, pi_GT, pd_LrdMin, pd_LrdMax)
			pd_rdMin = ld_rd
			
			pd_rdmMax = pd_rma - pd_rdMin
			pd_rdmMin = pd_rma - pd_rdMax
		Else
			
			ld_alphaeb_max = pd_LsbMax / pd_db
			ld_alphaeb_min = pd_LsbMin / pd_db
			
			ld_rdMa_min = pd_LrdMax
			If ld_rdMa_min = 0 Then ld_rdMa_min = ld_rd_zero
			ld_rdLimit = pd_db * System.Math.Sin(ld_phi / 2) - pd_rma
			ld_DeltarMa_min = xPercent(pd_LrdMax, 50)
			
			'-Roller = Eb
			Call Cal_rd_Limits(ld_rd, pd_db, pd_rma, ld_alphaeb_max, ld_phi, ld_rdMa_min, -1, ld_rdLimit, ld_DeltarMa_min, pi_GT, pd_LrdMin, pd_LrdMax)
			pd_rdMax = ld_rd
			
			ld_rdMa_min = pd_LrdMax
			If ld_rdMa_min = 0 Then ld_rdMa_min = ld_rd_zero
			ld_rdLimit = pd_db * System.Math.Sin(ld_phi / 2) - pd_rma
			ld_DeltarMa_min = xPercent(pd_LrdMax, 50)
			'-Roller = Sb
			Call Cal_rd_Limits(ld_rd, pd_db, pd_rma, ld_alphaeb_min, ld_phi, ld_rdMa_min, -1, ld_rdLimit, ld_DeltarMa_min, pi_GT, pd_LrdMin, pd_LrdMax)
			' A negative roller size from the downward search is floored at 0 before it becomes
			' rdMin.
			If ld_rd < 0 Then ld_rd = 0
			pd_rdMin = ld_rd
			
			pd_rdmMax = pd_rma + pd_rdMax
			pd_rdmMin = pd_rma + pd_rdMin
		End If
		
		RollerLimits_rMa = True
	End Function
	
	''' <summary>
	''' Solves for rd the equation f = acos(α) − 2β/db ± rd/db ∓ phi = 0. The radius follows from rm
	''' = (Ma ∓ rd)/(2·sin(delta/2)), with α = (db/2)/rm and β = √(rm² − (db/2)²). ld_rm holds rm
	''' squared, not rm. The search marches, refines and finishes with Newton in the same way as
	''' Cal_rm.
	''' </summary>
	Private Function Cal_rd_Limits(ByRef pd_rd As Double, ByRef pd_db As Double, ByRef pd_Ma As Double, ByRef pd_phi As Double, ByRef pd_delta As Double, ByRef pd_rdStart As Double, ByVal d_SignStep As Double, ByRef pd_rdLimit As Double, ByRef pd_rdStep As Double, ByRef pi_GT As Integer, ByRef pd_LrdMin As Double, ByRef pd_LrdMax As Double) As Boolean
		Dim ld_Alpha As Double
		Dim ld_beta As Double
		Dim ld_rm As Double
		Dim ld_f As Double
		Dim ld_fLinha As Double
		Dim Sigma As Integer
		Dim NR_Tol As Double
		Dim ld_rdOld As Double
		Dim ld_rdStep As Double
		Dim OldStep_mini As Integer
		Dim f_rdOld As Double
		Dim ld_rdVelho As Double
		Dim f_rdVelho As Double
		Dim Derivada_rd As Double
		Dim Sig As Boolean
		Dim Re_mini As Integer
		Dim Rd_zero As Double
		
		NR_Tol = NRTolCorrection((pd_db / 2) ^ 2)
		
		Re_mini = Power10(NR_Tol)
		Sig = False
		Rd_zero = 0
		
		pd_rd = pd_rdStart
		ld_rdStep = d_SignStep * pd_rdStep
		
		If pi_GT = 0 Then
			ld_rm = ((pd_Ma - pd_rd) / (2 * System.Math.Sin(pd_delta / 2))) ^ 2
			
			ld_Alpha = pd_db * System.Math.Sin(pd_delta / 2) / (pd_Ma - pd_rd)
			
			ld_beta = System.Math.Sqrt(ld_rm - (pd_db / 2) ^ 2)
			ld_f = ArcCos(ld_Alpha) - 2 / pd_db * ld_beta + pd_rd / pd_db - pd_phi
			
			Sigma = Sgn(ld_f)
			
			Do 
				
				ld_rdOld = pd_rd
				f_rdOld = ld_f
				
				pd_rd = pd_rd + ld_rdStep
				' Passing the roller limit LrdMax (or, in the other branch, LrdMin) works like the
				' LrmMin guard in Cal_rm. The first pass clamps just past the limit and arms Sig,
				' and a second pass returns the limit itself.
				If pd_rd > pd_LrdMax Then
					If Sig Then
						pd_rd = pd_LrdMax
						Cal_rd_Limits = True
						Exit Function
					End If
					Sig = True
					pd_rd = pd_LrdMax + xPercent(pd_LrdMax, NR_Tol) * d_SignStep * -1
				End If
				
				' When rm drops to db/2 or below, β would need a negative square root. The first
				' time, rd moves just beyond pd_rdLimit; a second time, the function returns
				' pd_rdLimit.
				If System.Math.Abs((pd_Ma - pd_rd) / (2 * System.Math.Sin(pd_delta / 2))) <= pd_db / 2 Then
					If Sig Then
						pd_rd = pd_rdLimit
						Cal_rd_Limits = True
						Exit Function
					End If
					Sig = True
					pd_rd = pd_rdLimit + xPercent(pd_rdLimit, NR_Tol) * d_SignStep * -1
				End If
				
				ld_rm = ((pd_Ma - pd_rd) / (2 * System.Math.Sin(pd_delta / 2))) ^ 2
				
				ld_Alpha = pd_db * System.Math.Sin(pd_delta / 2) / (pd_Ma - pd_rd)
				
				ld_beta = System.Math.Sqrt(ld_rm - (pd_db / 2) ^ 2)
				ld_f = ArcCos(ld_Alpha) - 2 / pd_db * ld_beta + pd_rd / pd_db - pd_phi
				
				ld_rdVelho = pd_rd
				f_rdVelho = ld_f
				
				OldStep_mini = Power10(ld_rdStep)
				If Sigma <> Sgn(ld_f) And Sig Then Sig = False
				If Re_mini < OldStep_mini And Sigma <> Sgn(ld_f) Then
					ld_rdStep = d_SignStep * System.Math.Abs(xPercent(ld_rdVelho - ld_rdOld, 1))
					pd_rd = ld_rdOld
					ld_f = f_rdOld
				End If
				
			Loop While Sigma = Sgn(ld_f)
			
			'Inverse Interpolation
			pd_rd = InverseInterpolation(ld_rdOld, f_rdOld, ld_rdVelho, f_rdVelho, Rd_zero)
			
			ld_f = 1
			While System.Math.Abs(ld_f) > NR_Tol
				ld_rm = ((pd_Ma - pd_rd) / (2 * System.Math.Sin(pd_delta / 2))) ^ 2
				
				ld_Alpha = pd_db * System.Math.Sin(pd_delta / 2) / (pd_Ma - pd_rd)
				
				ld_beta = System.Math.Sqrt(ld_rm - (pd_db / 2) ^ 2)
				ld_f = ArcCos(ld_Alpha) - 2 / pd_db * ld_beta + pd_rd / pd_db - pd_phi
				
				' Derivada_rd is the magnitude of d(rm²)/d(rd). The slope ld_fLinha combines it,
				' through β, with the α term and the ±1/db term of f.
				Derivada_rd = (pd_Ma - pd_rd) / (2 * System.Math.Sin(pd_delta / 2) ^ 2)
				
				Dim ld_DerivadaAl As Double
				Dim ld_DerivadaBe As Double
				
				ld_DerivadaAl = pd_db * System.Math.Sin(pd_delta / 2) / (pd_Ma - pd_rd) ^ 2
				ld_DerivadaBe = Derivada_rd / (2 * ld_beta)
				ld_fLinha = -ld_DerivadaAl / System.Math.Sqrt(1 - ld_Alpha ^ 2) - 2 / pd_db * ld_DerivadaBe + 1 / pd_db
				pd_rd = pd_rd - ld_f / ld_fLinha
			End While
		Else
			ld_rm = ((pd_Ma + pd_rd) / (2 * System.Math.Sin(pd_delta / 2))) ^ 2
			
			ld_Alpha = pd_db * System.Math.Sin(pd_delta / 2) / (pd_Ma + pd_rd)
			
			ld_beta = System.Math.Sqrt(ld_rm - (pd_db / 2) ^ 2)
			ld_f = ArcCos(ld_Alpha) - 2 / pd_db * ld_beta - pd_rd / pd_db + pd_phi
			
			Sigma = Sgn(ld_f)
			
			Do 
				
				ld_rdOld = pd_rd
				f_rdOld = ld_f
				
				pd_rd = pd_rd + ld_rdStep
				If pd_rd < pd_LrdMin Then
					If Sig Then
						pd_rd = pd_LrdMin
						Cal_rd_Limits = True
						Exit Function
					End If
					Sig = True
					pd_rd = pd_LrdMin + xPercent(pd_LrdMin, NR_Tol) * d_SignStep * -1
				End If
				
				If System.Math.Abs((pd_Ma + pd_rd) / (2 * System.Math.Sin(pd_delta / 2))) <= pd_db / 2 Then
					If Sig Then
						pd_rd = pd_rdLimit
						Cal_rd_Limits = True
						Exit Function
					End If
					Sig = True
					pd_rd = pd_rdLimit + xPercent(pd_rdLimit, NR_Tol) * d_SignStep * -1
				End If
				
				ld_rm = ((pd_Ma + pd_rd) / (2 * System.Math.Sin(pd_delta / 2))) ^ 2
				ld_Alpha = pd_db * System.Math.Sin(pd_delta / 2) / (pd_Ma + pd_rd)
				
				ld_beta = System.Math.Sqrt(ld_rm - (pd_db / 2) ^ 2)
				ld_f = ArcCos(ld_Alpha) - 2 / pd_db * ld_beta - pd_rd / pd_db + pd_phi
				
				ld_rdVelho = pd_rd
				f_rdVelho = ld_f
				
				OldStep_mini = Power10(ld_rdStep)
				If Sigma <> Sgn(ld_f) And Sig Then Sig = False
				If Re_mini < OldStep_mini And Sigma <> Sgn(ld_f) Then
					ld_rdStep = d_SignStep * System.Math.Abs(xPercent(ld_rdVelho - ld_rdOld, 1))
					pd_rd = ld_rdOld
					ld_f = f_rdOld
				End If
				
			Loop While Sigma = Sgn(ld_f)
			
			'Inverse Interpolation
			pd_rd = InverseInterpolation(ld_rdOld, f_rdOld, ld_rdVelho, f_rdVelho, Rd_zero)
			
			ld_f = 1
			While System.Math.Abs(ld_f) > NR_Tol
				ld_rm = ((pd_Ma + pd_rd) / (2 * System.Math.Sin(pd_delta / 2))) ^ 2
				
				ld_Alpha = pd_db * System.Math.Sin(pd_delta / 2) / (pd_Ma + pd_rd)
				
				ld_beta = System.Math.Sqrt(ld_rm - (pd_db / 2) ^ 2)
				ld_f = ArcCos(ld_Alpha) - 2 / pd_db * ld_beta - pd_rd / pd_db + pd_phi
				
				Derivada_rd = (pd_Ma + pd_rd) / (2 * System.Math.Sin(pd_delta / 2) ^ 2)
				
				Dim ld_DerivadaAl_rd As Double
				Dim ld_DerivadaBe_rd As Double
				
				ld_DerivadaAl_rd = pd_db * System.Math.Sin(pd_delta / 2) / (pd_Ma + pd_rd) ^ 2
				ld_DerivadaBe_rd = Derivada_rd / (2 * ld_beta)
				ld_fLinha = -ld_DerivadaAl_rd / System.Math.Sqrt(1 - ld_Alpha ^ 2) - 2 / pd_db * ld_DerivadaBe_rd - 1 / pd_db
				pd_rd = pd_rd - ld_f / ld_fLinha
			End While
		End If
		
		Cal_rd_Limits = True
	End Function
	
	''' <summary>
	''' Forward relation: for example, with rdm = 50 and rd = 5, rma is 55 when pi_GT = 0 and 45
	''' otherwise. Cal_rdM and Cal_rd below rearrange the same relation.
	''' </summary>
	Private Function Cal_rMa(ByRef pd_rma As Double, ByRef pd_rd As Double, ByRef pd_rdm As Double, ByRef pi_GT As Integer) As Boolean
		
		If pi_GT = 0 Then
			pd_rma = pd_rdm + pd_rd
		Else
			pd_rma = pd_rdm - pd_rd
		End If
		Cal_rMa = True
	End Function
	
	''' <summary>
	''' Inverse of Cal_rMa for rdm. With rma = 55 and rd = 5 under pi_GT = 0, rdm = 50.
	''' </summary>
	Private Function Cal_rdM(ByRef pd_rdm As Double, ByRef pd_rd As Double, ByRef pd_rma As Double, ByRef pi_GT As Integer) As Boolean
		
		If pi_GT = 0 Then
			pd_rdm = pd_rma - pd_rd
		Else
			pd_rdm = pd_rma + pd_rd
		End If
		Cal_rdM = True
	End Function
	
	''' <summary>
	''' Inverse of Cal_rMa for rd. The pi_GT ≠ 0 form rd = rdm − rma keeps rd positive when rma lies
	''' inside rdm.
	''' </summary>
	Private Function Cal_rd(ByRef pd_rd As Double, ByRef pd_rdm As Double, ByRef pd_rma As Double, ByRef pi_GT As Integer) As Boolean
		
		If pi_GT = 0 Then
			pd_rd = pd_rma - pd_rdm
		Else
			pd_rd = pd_rdm - pd_rma
		End If
		Cal_rd = True
	End Function
	
	Private Function Cal_WLimit(ByRef pd_w As Double, ByRef pd_a As Double, ByRef pd_m As Double, ByRef pd_s As Double, ByRef pd_z As Double, ByRef pd_zw As Double) As Boolean
		' The expression is cos(a)·m·((zw − 1)·md_pi + s/m + z·(tan a − a)), where tan a − a is
		' the involute function of a. For example, zw = 1 drops the md_pi term and leaves only the
		' thickness and involute parts.
		pd_w = System.Math.Cos(pd_a) * pd_m * ((pd_zw - 1) * md_pi + pd_s / pd_m + pd_z * (System.Math.Tan(pd_a) - pd_a))
		
		Cal_WLimit = True
	End Function
	
	''' <summary>
	''' Keeps ms_GPD as a list of given-parameter tokens such as "(da)". A zero value removes the
	''' token. Otherwise a token not already at position 0 is removed wherever it sits and
	''' re-inserted at the front, and the string is then passed through StdStrPLeft with 2. VB's And
	''' does not short-circuit, so StdStrPFind runs even when ms_GPD is empty.
	''' </summary>
	Private Sub GearDPSet(ByVal s_P As String, ByVal d_V As Double)
		
		If d_V = 0 Then
			ms_GPD = StdStrReplace(ms_GPD, s_P, "")
			Exit Sub
		End If
		
		If Not (ms_GPD.Length > 0 And StdStrPFind(ms_GPD, s_P) = 0) Then
			If StdStrPFind(ms_GPD, s_P) > -1 Then
				ms_GPD = StdStrReplace(ms_GPD, s_P, "")
			End If
			ms_GPD = ms_GPD.Insert(0, s_P)
			ms_GPD = StdStrPLeft(ms_GPD, 2)
		End If
		
	End Sub
	
	''' <summary>
	''' The order matters: GearDCalParaLimits reads the limits that GearDCalLimits fills, and the
	''' choice of da/df reads both. i_GD_Flag 1 takes each standard value when it lies strictly
	''' inside its limits, and otherwise the flank-line value. Flag 2 forces the flank-line values
	''' and marks both as given. Any other flag applies the flag-1 rule only to parameters without a
	''' token in ms_GPD. mb_GSD becomes True only when GearDCheckPara passes.
	''' </summary>
	Private Function GearDCal(ByVal i_GD_Flag As Integer) As Boolean
		
		'Precision Variables
		ms_ErrVar = ""
		ms_ErrDes = ""
		mb_GSD = False
		
		'-- RESET All GD PARAMETERS (da, df, m and d are kept) --
		Call GearDReset(2)
		
		' Without mb_GS and mb_GSV set, the function returns False after the reset, with the
		' limits zeroed and mb_GSD False.
		If Not mb_GS Then
			GearDCal = False
			Exit Function
		End If
		If Not mb_GSV Then
			GearDCal = False
			Exit Function
		End If
		
		'Calculate Limits
		Call GearDCalLimits()
		
		'--Calculate parameters
		Call GearDCalPara()
		
		'Calculate Parameters Limits
		Call GearDCalParaLimits()
		
		'Check Parameters
		If i_GD_Flag = 1 Then
			'"Da" and "Df" Bases
			ms_GPD = ""
			md_da = md_das
			If Not (md_LdaMin < md_da And md_da < md_LdaMax) Then
				'Do flank line calculation
				md_da = md_dal
			End If
			md_df = md_dfs
			If Not (md_LdfMin < md_df And md_df < md_LdfMax) Then
				md_df = md_dfl
			End If
			
		ElseIf i_GD_Flag = 2 Then
			'"Da,Df" Bases
			ms_GPD = "(da)(df)"
			md_da = md_dal
			md_df = md_dfl
		Else
			'Given Parameters
			'------------------------------------------------
			If StdStrPFind(ms_GPD, "(da)") = -1 Then
				md_da = md_das
				If Not (md_LdaMin < md_da And md_da < md_LdaMax) Then
					'Do flank line calculation
					md_da = md_dal
				End If
			End If
			'------------------------------------------------
			If StdStrPFind(ms_GPD, "(df)") = -1 Then
				md_df = md_dfs
				If Not (md_LdfMin < md_df And md_df < md_LdfMax) Then
					'Do flank line calculation
					md_df = md_dfl
				End If
			End If
			'------------------------------------------------
		End If
		
		If Not GearDCheckPara() Then
			GearDCal = False
			Exit Function
		End If
		
		'Set SUCCESS FLAGS
		mb_GSD = True
		
		GearDCal = True
	End Function
	
	Private Function GearDCalLimits() As Boolean
		
		'Da Limits
		Call Cal_da_df_Limits(md_LdaMin, md_LdaMax, md_LdfMin, md_LdfMax, mi_GT, md_db, md_sb, md_eb)
		
		GearDCalLimits = True
	End Function
	
	''' <summary>
	''' Both bounds are strict. When LdfMin is 0, any positive df passes the lower check. A failure
	''' names the offending variable in ms_ErrVar and the violated rule in ms_ErrDes, and later
	''' checks are skipped.
	''' </summary>
	Private Function GearDCheckPara() As Boolean
		
		'Check if parameters are inside them limits
		If Not (md_LdaMin < md_da And md_da < md_LdaMax) Then
			ms_ErrVar = "da"
			ms_ErrDes = DblToStdStr(md_LdaMin) & " < da < " & DblToStdStr(md_LdaMax)
			GearDCheckPara = False
			Exit Function
		End If
		
		If Not (md_LdfMin < md_df And md_df < md_LdfMax) Then
			ms_ErrVar = "df"
			ms_ErrDes = DblToStdStr(md_LdfMin) & " < df < " & DblToStdStr(md_LdfMax)
			GearDCheckPara = False
			Exit Function
		End If
		
		If mi_GT = 0 Then
			If Not (md_df < md_da) Then
				ms_ErrVar = "df"
				ms_ErrDes = "df < da"
				GearDCheckPara = False
				Exit Function
			End If
		Else
			If Not (md_df > md_da) Then
				ms_ErrVar = "da"
				ms_ErrDes = "da < df"
				GearDCheckPara = False
				Exit Function
			End If
		End If
		
		GearDCheckPara = True
	End Function
	
	Private Function GearDCalPara() As Boolean
		
		Call Cal_da(md_das, md_y, md_k, mi_GT, md_m, md_d, md_x)
		Call Cal_df(md_dfs, md_y, md_c, mi_GT, md_m, md_d, md_x)
		GearDCalPara = True
	End Function
	
	''' <summary>
	''' The flank-line values are derived through xPercent with 100 ∓ md_NRTol from the limits. When
	''' mi_GT = 0, both come from the da limits: dal from LdaMax and dfl from LdaMin. Otherwise both
	''' come from the df limits.
	''' </summary>
	Private Function GearDCalParaLimits() As Boolean
		
		'da flank line calculation
		If mi_GT = 0 Then
			md_dal = xPercent(100 - md_NRTol, md_LdaMax)
			md_dfl = xPercent(100 + md_NRTol, md_LdaMin)
		Else
			md_dal = xPercent(100 + md_NRTol, md_LdfMin)
			md_dfl = xPercent(100 - md_NRTol, md_LdfMax)
		End If
		
		GearDCalParaLimits = True
	End Function
	
	''' <summary>
	''' Flags 0 and 1 clear everything, including ms_GPD and the da/df error entries. Any other flag
	''' keeps values that ms_GPD marks as given. The limits and mb_GSD are always cleared. Flag 1 is
	''' passed on to GearBCReset as 2.
	''' </summary>
	Public Sub GearDReset(ByVal i_Flag As Integer)
		
		mb_GSD = False
		md_LdaMax = 0
		md_LdaMin = 0
		md_LdfMax = 0
		md_LdfMin = 0
		
		If i_Flag = 0 Or i_Flag = 1 Then
			'------------------------------------------------
			ms_GPD = ""
			'------------------------------------------------
			GearErrReset("da;df")
			'------------------------------------------------
			md_da = 0
			md_das = 0
			md_dal = 0
			'------------------------------------------------
			md_df = 0
			md_dfs = 0
			md_dfl = 0
			'------------------------------------------------
		Else
			'------------------------------------------------
			If StdStrPFind(ms_GPD, "(da)") = -1 Then
				md_da = 0
				md_das = 0
				md_dal = 0
			End If
			'------------------------------------------------
			If StdStrPFind(ms_GPD, "(df)") = -1 Then
				md_df = 0
				md_dfs = 0
				md_dfl = 0
			End If
			'------------------------------------------------
		End If
		
		If i_Flag = 1 Then i_Flag = 2
		Call GearBCReset(i_Flag)
		
	End Sub
	
	''' <summary>
	''' Each limit diameter comes from an angle (sb/db or |eb|/db) that Cal_teta turns into ld_Teta.
	''' The result is twice Pythagoras of the X and Y coordinates from the Evolvente helpers at that
	''' angle. A non-negative eb skips the calculation and gives 0. When pi_GT = 0, LdaMin is the eb
	''' diameter only if it exceeds db, and db otherwise, while LdfMin keeps the raw eb diameter,
	''' which may be 0. The else branch swaps the roles of da and df.
	''' </summary>
	Private Function Cal_da_df_Limits(ByRef pd_LdaMin As Double, ByRef pd_LdaMax As Double, ByRef pd_LdfMin As Double, ByRef pd_LdfMax As Double, ByRef pi_GT As Integer, ByRef pd_db As Double, ByRef pd_sb As Double, ByRef pd_eb As Double) As Boolean
		
		Dim ld_Teta As Double
		Dim ld_rCir_X As Double
		Dim ld_rCir_Y As Double
		Dim ld_Alpha As Double
		Dim ld_Da_sb As Double
		Dim ld_Da_eb As Double
		
		If pi_GT = 0 Then
			
			'-- PSb -> da
			ld_Alpha = pd_sb / pd_db
			Call Cal_teta(ld_Teta, ld_Alpha)
			ld_rCir_X = X_Coordinate_Evolvente(pd_db, ld_Teta)
			ld_rCir_Y = Y_Coordinate_Evolvente(pd_db, ld_Teta)
			
			ld_Da_sb = Pythagoras(ld_rCir_X, ld_rCir_Y) * 2
			
			'-- PEb -> da
			If pd_eb < 0 Then
				ld_Alpha = pd_eb / pd_db
				ld_Alpha = System.Math.Abs(ld_Alpha)
				Call Cal_teta(ld_Teta, ld_Alpha)
				ld_rCir_X = X_Coordinate_Evolvente(pd_db, ld_Teta)
				ld_rCir_Y = Y_Coordinate_Evolvente(pd_db, ld_Teta)
				
				ld_Da_eb = Pythagoras(ld_rCir_X, ld_rCir_Y) * 2
				
			Else
				ld_Da_eb = 0 ': Coloquei nula Ya q é uma engrenagem innternal
			End If
			
			pd_LdaMax = ld_Da_sb
			If ld_Da_eb > pd_db Then
				pd_LdaMin = ld_Da_eb
			Else
				pd_LdaMin = pd_db
			End If
			pd_LdfMax = ld_Da_sb
			pd_LdfMin = ld_Da_eb
			
		Else
			
			'-- Flag Ex
			'-- PEb -> df
			If pd_eb < 0 Then
				ld_Alpha = pd_eb / pd_db
				ld_Alpha = System.Math.Abs(ld_Alpha)
				Call Cal_teta(ld_Teta, ld_Alpha)
				ld_rCir_X = X_Coordinate_Evolvente(pd_db, ld_Teta)
				ld_rCir_Y = Y_Coordinate_Evolvente(pd_db, ld_Teta)
				
				ld_Da_eb = Pythagoras(ld_rCir_X, ld_rCir_Y) * 2
				
			Else
				ld_Da_eb = 0 ': Coloquei nula Ya q é uma engrenagem innternal
			End If
			
			'-- PSb -> df
			ld_Alpha = pd_sb / pd_db
			Call Cal_teta(ld_Teta, ld_Alpha)
			ld_rCir_X = X_Coordinate_Evolvente(pd_db, ld_Teta)
			ld_rCir_Y = Y_Coordinate_Evolvente(pd_db, ld_Teta)
			
			ld_Da_sb = Pythagoras(ld_rCir_X, ld_rCir_Y) * 2
			
			pd_LdfMax = ld_Da_sb
			If ld_Da_eb > pd_db Then
				pd_LdfMin = ld_Da_eb
			Else
				pd_LdfMin = pd_db
			End If
			pd_LdaMax = ld_Da_sb
			pd_LdaMin = ld_Da_eb ': Coloquei nula Ya q é uma engrenagem innternal
		End If
		Cal_da_df_Limits = True
	End Function
	
	''' <summary>
	''' With d = 40, m = 2, x = 0.5, y = 1 and k = 0 under pi_GT = 0, da = 40 + 2·(2 + 1) − 0 = 46.
	''' Cal_y_da inverts this back to y = 1.
	''' </summary>
	Private Function Cal_da(ByRef pd_da As Double, ByRef pd_y As Double, ByRef pd_k As Double, ByRef pi_GT As Integer, ByRef pd_m As Double, ByRef pd_d As Double, ByRef pd_x As Double) As Boolean
		
		If pi_GT = 0 Then
			pd_da = pd_d + 2 * (pd_y * pd_m + pd_x * pd_m) - 2 * pd_k * pd_m
		Else
			pd_da = pd_d - 2 * (pd_y * pd_m - pd_x * pd_m)
		End If
		
		Cal_da = True
	End Function
	
	''' <summary>
	''' With d = 40, m = 2, x = 0.5, y = 1 and c = 0.5 under pi_GT = 0, df = 40 − 2·(2 + 0.5 − 1) =
	''' 37. Cal_y_df recovers y = 1.
	''' </summary>
	Private Function Cal_df(ByRef pd_df As Double, ByRef pd_y As Double, ByRef pd_c As Double, ByRef pi_GT As Integer, ByRef pd_m As Double, ByRef pd_d As Double, ByRef pd_x As Double) As Boolean
		
		If pi_GT = 0 Then
			pd_df = pd_d - 2 * (pd_y * pd_m + pd_c - pd_x * pd_m)
		Else
			pd_df = pd_d + 2 * (pd_y * pd_m + pd_c + pd_x * pd_m)
		End If
		
		Cal_df = True
	End Function
	
	''' <summary>
	''' Solves Cal_da's relation for y. For example, da = 46, d = 40, k = 0, x = 0.5 and m = 2 give
	''' ((3) + 0 − 1)/2 = 1. m must be nonzero.
	''' </summary>
	Private Function Cal_y_da(ByRef pd_y As Double, ByRef pd_da As Double, ByRef pd_k As Double, ByRef pi_GT As Integer, ByRef pd_m As Double, ByRef pd_d As Double, ByRef pd_x As Double) As Boolean
		
		If pi_GT = 0 Then
			pd_y = ((pd_da - pd_d) / 2 + pd_k * pd_m - pd_x * pd_m) / pd_m
		Else
			pd_y = ((pd_d - pd_da) / 2 + pd_x * pd_m) / pd_m
		End If
		
		Cal_y_da = True
	End Function
	
	''' <summary>
	''' Solves Cal_df's relation for y. For example, df = 37 gives ((40 − 37)/2 + 1 − 0.5)/2 = 1.
	''' </summary>
	Private Function Cal_y_df(ByRef pd_y As Double, ByRef pd_df As Double, ByRef pd_c As Double, ByRef pi_GT As Integer, ByRef pd_m As Double, ByRef pd_d As Double, ByRef pd_x As Double) As Boolean
		
		If pi_GT = 0 Then
			pd_y = ((pd_d - pd_df) / 2 + pd_x * pd_m - pd_c) / pd_m
		Else
			pd_y = ((pd_df - pd_d) / 2 - pd_c - pd_x * pd_m) / pd_m
		End If
		
		Cal_y_df = True
	End Function
	
	''' <summary>
	''' Places da and df at the limit values through md_NRTol percentages, in the same way as
	''' GearDCalParaLimits. When pi_GT = 0 and LdfMin is 0, df takes LdaMin unscaled. In the other
	''' branch, a zero LdfMin is copied straight into da.
	''' </summary>
	Private Function DiameterLimits(ByRef pd_da As Double, ByRef pd_df As Double, ByRef pd_LdaMin As Double, ByRef pd_LdaMax As Double, ByRef pd_LdfMin As Double, ByRef pd_LdfMax As Double, ByRef pi_GT As Integer) As Boolean
		
		If pi_GT = 0 Then
			'----------------------------------------------------
			pd_da = xPercent(100 - md_NRTol, pd_LdaMax)
			'----------------------------------------------------
			If pd_LdfMin = 0 Then
				pd_df = pd_LdaMin
			Else
				pd_df = xPercent(100 + md_NRTol, pd_LdaMin)
			End If
			'----------------------------------------------------
		Else
			'----------------------------------------------------
			If pd_LdfMin = 0 Then
				pd_da = pd_LdfMin
			Else
				pd_da = xPercent(100 + md_NRTol, pd_LdfMin)
			End If
			'----------------------------------------------------
			pd_df = xPercent(100 - md_NRTol, pd_LdfMax)
			'----------------------------------------------------
		End If
		
		DiameterLimits = True
	End Function
End Class
