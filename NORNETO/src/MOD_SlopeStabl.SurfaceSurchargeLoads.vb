' Computes how surcharges load a slope-stability model: vertical resultants of strip loads on a
' slice, moments of horizontal line and strip loads about SLP.Y, and shares of point, vehicle and
' area loads added into a slope surface's Qy array. Ground elevations come from Y_Surface for the
' given stage and wall, and each result is scaled by the load factor LF. The Qy_ subs for point,
' vehicle and area loads skip loads outside a yMin..Ymax band and divide by its width, turning a
' 3D load into a per-unit-width one. The Find_Ylimits subs build such a band: they only widen
' y1..y2, so calling them in turn for several load kinds gives the union of their bands.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop

Imports System.Drawing.Drawing2D
Imports NORNETO.ModMain
Imports NORNETO.Mod_Math_PRB
Imports NORNETO.Mod_Math

Partial Module MOD_SlopeStabl

		''' <summary>
		''' Returns the vertical resultant of a linearly varying strip surcharge on one slice
		''' spanning xs1..xs2, with bottom edge ys1..ys2 and top edge yt1..yt2, times LF. In the
		''' surface-following branch q1Z and q2Z are also written back as the intensities at the
		''' clipped ends.
		''' </summary>
		Function Qy_StripLoad(ByRef MyN As Integer, ByRef SUR As ModMain.Surcharge, ByRef xs1 As Double, ByRef ys1 As Double, ByRef xs2 As Double, ByRef ys2 As Double, ByRef yt1 As Double, ByRef yt2 As Double, ByRef ST As ModMain.Stage, ByRef MyW As ModMain.Wall, Optional ByRef q1Z As Double = 0.0, Optional ByRef q2Z As Double = 0.0, Optional ByRef LF As Double = 1.0) As Double
			Dim Qy As Double
			Dim M As Double
			Dim Y1 As Double
			Dim Y2 As Double
			Dim Yt_e1 As Double
			Dim Yt_e2 As Double
			Dim xT As Double
			Dim yT As Double
			Dim yLow As Double
			Dim count As Double
			Dim xinter() As Double
			Dim yinter() As Double
			Dim qinter() As Double
			Dim i As Integer
			Dim x1 As Double
			Dim y3 As Double
			Dim x2 As Double
			Dim y4 As Double
			Dim cGEO As Double
			Dim dGEO As Double
			Dim eGEO As Double
			Dim IntersectionFound As Boolean

			Dim xA As Double
			Dim yA As Double
			Dim Area As Double
			Dim IsAlone As Boolean

			Qy = 0
			' An inactive load leaves the return value at its default of 0, so LF is never
			' applied.
			If (Not SUR.IsActive(MyN)) Then Exit Function

			' count starts at -1 so the first point found lands in index 0 and the second in index
			' 1, filling the two slots exactly.
			count = -1
			ReDim xinter(1)
			ReDim yinter(1)
			ReDim qinter(1)

			If (SUR.IsSurface) Then 'surcharge follows surface
				' Loads lying wholly left or wholly right of the slice give 0.
				If ((SUR.X(0) < xs1) And (SUR.X(1) < xs1)) Then Exit Function
				If ((SUR.X(0) > xs2) And (SUR.X(1) > xs2)) Then Exit Function

				' Intensity gradient along x, used to interpolate at clipped ends. Example: qZ 10
				' at x=0 and 30 at x=10 gives M=2; a slice from 4 to 6 inside the load gets q1Z=18
				' and q2Z=22.
				M = (SUR.qZ(1, MyN) - SUR.qZ(0, MyN)) / (SUR.X(1) - SUR.X(0)) 'slope of q load magntude over xs
				cGEO = (SUR.Z(1, MyN) - SUR.Z(0, MyN)) / (SUR.X(1) - SUR.X(0)) 'slope of load line over xs

				' Load covering the whole slice, with either end order: both ends clip to xs1 and
				' xs2 and their intensities are interpolated from end 0.
				If (SUR.X(0) < SUR.X(1)) Then
					If ((SUR.X(0) < xs1) And (SUR.X(1) > xs2)) Then
						Y1 = xs1
						q1Z = SUR.qZ(0, MyN) + M * (xs1 - SUR.X(0))

						Y2 = xs2
						q2Z = SUR.qZ(0, MyN) + M * (Y2 - SUR.X(0))
						GoTo FoundLimit
					End If
				Else
					If ((SUR.X(1) < xs1) And (SUR.X(0) > xs2)) Then
						Y1 = xs1
						q1Z = SUR.qZ(0, MyN) + M * (xs1 - SUR.X(0))

						Y2 = xs2
						q2Z = SUR.qZ(0, MyN) + M * (Y2 - SUR.X(0))
						GoTo FoundLimit
					End If
				End If

				' End 0 inside the slice; end 1 is inside, past the right edge or past the left
				' edge. Y1 and Y2 hold x positions here.
				If ((SUR.X(0) >= xs1) And (SUR.X(0) <= xs2)) Then
					Y1 = SUR.X(0)
					q1Z = SUR.qZ(0, MyN)
					If ((SUR.X(1) >= xs1) And (SUR.X(1) <= xs2)) Then
						Y2 = SUR.X(1)
						q2Z = SUR.qZ(1, MyN)
						GoTo FoundLimit
					ElseIf (SUR.X(1) > xs2) Then
						Y2 = xs2
						q2Z = q1Z + M * (Y2 - Y1)
						GoTo FoundLimit
					ElseIf (SUR.X(1) < xs1) Then
						Y2 = xs1
						q2Z = q1Z + M * (Y2 - Y1)
						GoTo FoundLimit
					End If
				End If

				' Only end 1 inside the slice; end 0 clips to whichever edge it lies beyond, with
				' its intensity interpolated back from end 1.
				If ((SUR.X(1) >= xs1) And (SUR.X(1) <= xs2)) Then
					Y2 = SUR.X(1)
					q2Z = SUR.qZ(1, MyN)
					If (SUR.X(0) > xs2) Then
						Y1 = xs2
						q1Z = q2Z + M * (Y1 - Y2)
						GoTo FoundLimit
					ElseIf (SUR.X(0) < xs1) Then
						Y1 = xs1
						q1Z = q2Z + M * (Y1 - Y2)
						GoTo FoundLimit
					End If
				End If
				' Reached only when none of the cases above matched, returning 0.
				Exit Function
FoundLimit:
				' The resultant is the mean intensity times the chord length along the ground
				' between the clipped ends. Example: x 4 and 6 with ground at 10 and 11.5 gives
				' length 2.5; with q 18 and 22, Qy=50.
				yA = Y_Surface(MyN, Y1, ST, MyW)
				xA = Y_Surface(MyN, Y2, ST, MyW)

				Area = Math.Sqrt((Y1 - Y2) ^ 2 + (yA - xA) ^ 2)
				Qy = (q1Z + q2Z) * Area / 2
			ElseIf (Not SUR.IsSurface) Then

				' Non-surface load: a segment in the x-z plane. eGEO and dGEO interpolate the
				' slice top and bottom elevations at any x.
				eGEO = (yt2 - yt1) / (xs2 - xs1) 'slope of top segment connecting xs1 and xs2
				dGEO = (ys2 - ys1) / (xs2 - xs1) 'slope of bottom segment connecting xs1 and xs2
				' Vertical load line: M is the intensity gradient per unit z. If its x falls
				' within the slice, its z range is clipped to lie between the slice bottom yLow
				' and top yT there.
				If ((SUR.X(0) = SUR.X(1))) Then
					M = (SUR.qZ(1, MyN) - SUR.qZ(0, MyN)) / (SUR.Z(1, MyN) - SUR.Z(0, MyN))

					If ((xs1 <= SUR.X(0)) And (SUR.X(0) <= xs2)) Then

						yT = yt1 + eGEO * (SUR.X(0) - xs1)
						yLow = ys1 + dGEO * (SUR.X(0) - xs1)

						' Both ends above the slice top or both below its bottom give 0.
						If (SUR.Z(0, MyN) >= yT) And (SUR.Z(1, MyN) >= yT) Then
							Qy = 0
							GoTo LoadFound
						ElseIf (SUR.Z(0, MyN) <= yLow) And (SUR.Z(1, MyN) <= yLow) Then
							Qy = 0
							GoTo LoadFound
						ElseIf ((yLow <= SUR.Z(0, MyN)) And (SUR.Z(0, MyN) <= yT)) Then
							If ((yLow <= SUR.Z(1, MyN)) And (SUR.Z(1, MyN) <= yT)) Then ' both in embankment
								' Example: Z 2 to 6, q 10 to 30, yLow 0, yT 4 takes the next
								' branch: M=5, q2Z=20, Qy=(10+20)*2/2=30.
								Qy = Math.Abs(SUR.Z(0, MyN) - SUR.Z(1, MyN)) * (SUR.qZ(0, MyN) + SUR.qZ(1, MyN)) / 2
								GoTo LoadFound
							ElseIf (SUR.Z(1, MyN) > yT) Then
								q2Z = M * (yT - SUR.Z(0, MyN)) + SUR.qZ(0, MyN)
								Qy = (SUR.qZ(0, MyN) + q2Z) * Math.Abs(yT - SUR.Z(0, MyN)) / 2
								GoTo LoadFound
							ElseIf (SUR.Z(1, MyN) < yLow) Then
								q2Z = M * (yLow - SUR.Z(0, MyN)) + SUR.qZ(0, MyN)
								Qy = (SUR.qZ(0, MyN) + q2Z) * Math.Abs(yLow - SUR.Z(0, MyN)) / 2
								GoTo LoadFound
							End If
						Else
							' Z(0) lies outside the slice height: end 1 keeps its own intensity,
							' and end 0 is moved to yT or yLow with the intensity there
							' interpolated.
							q2Z = SUR.qZ(1, MyN)
							If (SUR.Z(0, MyN) > yT) Then
								q1Z = M * (yT - SUR.Z(0, MyN)) + SUR.qZ(0, MyN)
								Qy = (q1Z + q2Z) * Math.Abs(yT - SUR.Z(1, MyN)) / 2
								GoTo LoadFound
							ElseIf (SUR.Z(0, MyN) < yLow) Then
								q1Z = M * (yLow - SUR.Z(0, MyN)) + SUR.qZ(0, MyN)
								Qy = (q1Z + q2Z) * Math.Abs(yLow - SUR.Z(1, MyN)) / 2
								GoTo LoadFound
							Else
								Exit Function
							End If
						End If
						GoTo LoadFound
					End If
				End If

				' Inclined load: up to two points of the load segment inside the slice are
				' collected, first its endpoints, then crossings with the left, right, bottom and
				' top boundaries in that order, and the search stops at the second point.
				M = (SUR.qZ(1, MyN) - SUR.qZ(0, MyN)) / (SUR.X(1) - SUR.X(0)) 'slope of q load magntude over xs
				cGEO = (SUR.Z(1, MyN) - SUR.Z(0, MyN)) / (SUR.X(1) - SUR.X(0)) 'slope of load line over xs

				'Find first intersection of load lines with surface
				'-------------------------------------------------------
				yT = yt1 + eGEO * (SUR.X(0) - xs1)
				yLow = ys1 + dGEO * (SUR.X(0) - xs1)

				' An endpoint counts when its x lies within the slice and its z lies between the
				' slice bottom and top at that x.
				If (xs1 <= SUR.X(0)) And (SUR.X(0) <= xs2) Then
					If (SUR.Z(0, MyN) <= yT) And (SUR.Z(0, MyN) >= yLow) Then

						count += 1
						xinter(count) = SUR.X(0)
						yinter(count) = SUR.Z(0, MyN)
						If count = 1 Then GoTo Analyze_Interesections
					End If
				End If

				yT = yt1 + eGEO * (SUR.X(1) - xs1)
				yLow = ys1 + dGEO * (SUR.X(1) - xs1)

				If (xs1 <= SUR.X(1)) And (SUR.X(1) <= xs2) Then
					If (SUR.Z(1, MyN) <= yT) And (SUR.Z(1, MyN) >= yLow) Then
						count += 1
						xinter(count) = SUR.X(1)
						yinter(count) = SUR.Z(1, MyN)
						If (count = 1) Then
							GoTo Analyze_Interesections
						End If
					End If
				End If

				'-------------------------------------------------------
				'Find second intersection of load lines and surface, otherwise conidered they do not intersect
				'check left boundary

				IntersectionFound = LineSegmentsIntesect(xs1, ys1, xs1, yt1, SUR.X(0), SUR.Z(0, MyN), SUR.X(1), SUR.Z(1, MyN), yT, yLow)
				' yT and yLow are reused here to carry the crossing's x and y, as they are stored
				' into xinter and yinter.
				If IntersectionFound Then
					count += 1
					xinter(count) = yT
					yinter(count) = yLow
					If (count = 1) Then
						GoTo Analyze_Interesections
					End If
				End If

				'check right boundary
				IntersectionFound = LineSegmentsIntesect(xs2, ys2, xs2, yt2, SUR.X(0), SUR.Z(0, MyN), SUR.X(1), SUR.Z(1, MyN), yT, yLow)
				If IntersectionFound Then
					count += 1
					xinter(count) = yT
					yinter(count) = yLow
					If (count = 1) Then
						GoTo Analyze_Interesections
					End If
				End If

				' lower boundary
				IntersectionFound = LineSegmentsIntesect(xs1, ys1, xs2, ys2, SUR.X(0), SUR.Z(0, MyN), SUR.X(1), SUR.Z(1, MyN), yT, yLow)
				If IntersectionFound Then
					count += 1
					xinter(count) = yT
					yinter(count) = yLow
					If (Count = 1) Then
						GoTo Analyze_Interesections
					End If
				End If

				' Top boundary of the slice.
				IntersectionFound = LineSegmentsIntesect(xs1, yt1, xs2, yt2, SUR.X(0), SUR.Z(0, MyN), SUR.X(1), SUR.Z(1, MyN), yT, yLow)
				If IntersectionFound Then
					count += 1
					xinter(count) = yT
					yinter(count) = yLow

					If (count = 1) Then
						GoTo Analyze_Interesections
					End If
				End If

				' Fewer than two points found gives 0.
				Qy = 0
				GoTo LoadFound
Analyze_Interesections:
				' Intensities are interpolated in x from end 0 and multiplied by the chord length
				' between the two points. Example: points (2,3) and (5,7), qZ(0)=10 at X(0)=0, M=2
				' gives q 14 and 20, length 5, Qy=85.
				If count = 1 Then
					qinter(0) = SUR.qZ(0, MyN) + M * (xinter(0) - SUR.X(0))
					qinter(1) = SUR.qZ(0, MyN) + M * (xinter(1) - SUR.X(0))

					xT = Math.Sqrt((xinter(1) - xinter(0)) ^ 2 + (yinter(1) - yinter(0)) ^ 2)
					Qy = xT * (qinter(0) + qinter(1)) / 2
				Else

				End If
			End If
' Both branches join here so LF is applied once.
LoadFound:

			Qy_StripLoad = Qy * LF
		End Function

		''' <summary>
		''' Returns the moment of a horizontal line load about SLP.Y: Px times the lever arm SLP.Y -
		''' Z times LF. The arm stays 0 unless the load is on the wall, or its x lies within the
		''' slope surface's x range and it either follows the ground or sits at or below ground and
		''' above the slope surface beneath it.
		''' </summary>
		Function MQx_LineLoad(ByRef MyN As Integer, ByRef L As ModMain.LineLoad, ByRef ST As ModMain.Stage, ByRef S As SlopeSurface, SLP As SlopePoint, ByRef MyW As ModMain.Wall, ByRef LF As Double) As Double
			Dim i As Integer
			Dim n As Integer
			Dim CumQy As Double
			Dim M As Double
			Dim arm As Double
			Dim node As Integer
			Dim yseg0 As Integer
			Dim yseg As Integer

			MQx_LineLoad = 0
			If (Not L.IsActive(MyN)) Then Exit Function

			arm = 0
			If (Not L.IsOnWall) Then
				node = S.xs.GetUpperBound(0)
				If L.X >= S.xs(0) And L.X <= S.xs(node) Then
					If L.IsSurface Then
						arm = SLP.Y - L.Z(MyN)
					Else
						yseg0 = Y_Surface(MyN, L.X, ST, MyW)
						' A load above the ground surface has no arm.
						If L.Z(MyN) > yseg0 Then
							arm = 0
						Else
							' Finds the slope surface segment under L.X and interpolates its
							' elevation there. At a shared node both adjacent segments match and
							' set the same arm.
							For i = 0 To node - 1
								If (L.X >= S.xs(i)) And (L.X <= S.xs(i + 1)) Then
									yseg = S.ys(i) + (L.X - S.xs(i)) * (S.ys(i + 1) - S.ys(i)) / (S.xs(i + 1) - S.xs(i))
									If (L.Z(MyN) > yseg) Then
										arm = SLP.Y - L.Z(MyN)
									End If
								End If
							Next i
						End If
					End If
				End If
			Else
				' Wall loads always take the full arm.
				arm = SLP.Y - L.Z(MyN)
			End If


			MQx_LineLoad = L.Px(MyN) * arm * LF
		End Function

		''' <summary>
		''' Returns the moment of a horizontal strip surcharge qX about SLP.Y, times LF. Wall loads
		''' use a closed-form trapezoid resultant at its centroid height; other loads are cut into n
		''' pieces, and each piece adds its resultant times SLP.Y minus its centroid height when the
		''' centroid passes the checks. Any exception gives 0.
		''' </summary>
		Function MQx_StripLoad(ByRef MyN As Integer, ByRef S As ModMain.Surcharge, ByRef SF As SlopeSurface, ByRef ST As ModMain.Stage, ByRef SLP As SlopePoint, ByRef MyW As ModMain.Wall, ByRef LF As Double) As Double
			Dim i, node As Integer
			Dim yA1, xAj, xAk, yAj As Double
			Dim xA2, yA2 As Double
			Dim YA3, yintA As Double
			Dim yA4, q3x, qM, qJ, qK As Double
			Dim CumQx, xG, yG As Double
			Dim Glx, Gly As Double
			Dim xb1, qY1, qY2 As Double
			Dim ydepth As Double
			Dim wi_load, dys, z As Double
			Dim n As Integer
			Dim m As Double
			Dim da As Double
			Dim yaB, a As Double
			Dim Intersection As Boolean
			Dim j As Integer
			Dim c As Double
			Dim xB, zb, xA1, yB As Double
			Dim dzs, Zsearch0 As Double

			' Each loop makes n passes, one per piece, then steps on to the next piece.
			n = 40
			' Index of the last slope surface node, giving the x range pieces must fall within.
			node = SF.xs.GetUpperBound(0)
			MQx_StripLoad = 0
			Dim i_error As Integer
			Try
				If S.IsActive(MyN) Then
					If S.IsOnWall Then 'surcharge goes over the back of the wall

						'find edges of load
						yA1 = S.Z(0, MyN)
						YA3 = S.Z(1, MyN)
						'area of trapezoid
						yA1 = (S.qX(0, MyN) + S.qX(1, MyN)) * (S.Z(1, MyN) - S.Z(0, MyN)) / 2
						' A zero resultant exits with CumQx still 0.
						If yA1 = 0 Then
							GoTo ExitMe
						End If
						'location of centroid, y_bar
						YA3 = (S.qX(1, MyN) - S.qX(0, MyN)) * (S.Z(1, MyN) - S.Z(0, MyN)) / 2
						xA2 = S.qX(0, MyN) * (S.Z(1, MyN) - S.Z(0, MyN))
						' Gly is the height of the centroid of the trapezoidal pressure diagram,
						' split into a rectangle (xA2) and a triangle (YA3) whose centroid sits
						' two thirds of the way from Z(0). Example: qX 10 and 20 over Z 0 to 3 gives
						' yA1=45, xA2=30, YA3=15 and Gly=(30*1.5+15*2)/45=1.67.
						Gly = (xA2 * (S.Z(1, MyN) + S.Z(0, MyN)) / 2 + YA3 * (S.Z(0, MyN) + 2 * (S.Z(1, MyN) - S.Z(0, MyN)) / 3)) / yA1
						' Math.Sign makes a load listed from top to bottom give the same moment as
						' one listed from bottom to top. With the example above and SLP.Y=10,
						' CumQx=45*(10-1.67)=375.
						CumQx = yA1 * Math.Sign(S.Z(1, MyN) - S.Z(0, MyN)) * (SLP.Y - Gly)

					Else
						If S.IsSurface Then ' surcharge go over surface
							' Each piece runs from xB to xA1 with ground elevations zb and yB and
							' intensities q3x and yA2; qM is its sloped length and qY1 its
							' resultant. Example: X 0 to 40, qX 5 to 25 gives dys=1, m=0.5, so the
							' first piece spans intensities 5 to 5.5.
							dys = (S.X(1) - S.X(0)) / n
							xB = S.X(0)
							zb = S.Z(0, MyN)
							q3x = S.qX(0, MyN)
							m = S.qX(1, MyN) - S.qX(0, MyN)

							' Equal end x values leave no pieces, so the moment is 0.
							If (S.X(1) <> S.X(0)) Then
								m = m / (S.X(1) - S.X(0))
								For i = 1 To n
									xA1 = xB + dys
									yA2 = q3x + m * dys
									yB = Y_Surface(MyN, xA1, ST, MyW)
									qM = Math.Sqrt(dys ^ 2 + (yB - zb) ^ 2)
									qY1 = (q3x + yA2) * qM / 2
									' Find_Centroid_TrapezoidVals returns the piece centroid
									' through xG and Gly; the piece counts only when it returns
									' True and xG lies within the slope surface's x range.
									Intersection = Find_Centroid_TrapezoidVals(xB, zb, xA1, q3x, yB, yA2, xG, Gly)
									If Intersection Then
										If xG >= SF.xs(0) And xG <= SF.xs(node) Then 'centroid is with surface
											ydepth = SLP.Y - Gly
											CumQx = CumQx + ydepth * qY1
										End If

									End If
									' Each piece's far-end values become the next piece's start,
									' so the pieces chain without gaps.
									xB = xA1 : zb = yB : q3x = yA2
								Next i
							End If
						Else
							' Free inclined load: z steps linearly along the load line instead of
							' following the ground.
							dys = (S.X(1) - S.X(0)) / n
							dzs = (S.Z(1, MyN) - S.Z(0, MyN)) / n
							xB = S.X(0)
							zb = S.Z(0, MyN)
							q3x = S.qX(0, MyN)
							If (S.X(1) <> S.X(0)) Then
								m = S.qX(1, MyN) - S.qX(0, MyN)
								m = m / (S.X(1) - S.X(0))
								For i = 1 To n
									xA1 = xB + dys
									yA2 = q3x + m * dys
									yB = zb + dzs
									qM = Math.Sqrt(dys ^ 2 + (yB - zb) ^ 2)
									qY1 = (q3x + yA2) * qM / 2
									Intersection = Find_Centroid_TrapezoidVals(xB, zb, xA1, q3x, yB, yA2, xG, Gly)
									' A piece counts only when its centroid lies between the slope
									' surface elevation Zsearch0 and the ground yG at xG, and both
									' lookups succeed.
									If (xG >= SF.xs(0) And xG <= SF.xs(node)) Then
										yG = Y_Surface(MyN, xG, ST, MyW)
										Dim intersectiony2 As Boolean
										intersectiony2 = Y_SpecificSurface(SF.xs, SF.ys, xG, Zsearch0)
										If (intersectiony2 And Intersection) Then
											If (Gly <= yG) And (Gly >= Zsearch0) Then
												ydepth = SLP.Y - Gly
												CumQx = CumQx + ydepth * qY1
											End If
										End If
									End If
									xB = xA1 : zb = yB : q3x = yA2
								Next i
							Else
								'trapezoid along y-axis
								dzs = (S.Z(1, MyN) - S.Z(0, MyN)) / n
								xB = S.X(0)
								xA1 = xB
								zb = S.Z(0, MyN)
								q3x = S.qX(0, MyN)
								qM = Math.Abs(dzs)
								For i = 1 To n
									yA2 = q3x + (S.qX(1, MyN) - S.qX(0, MyN)) / n
									yB = zb + dzs
									qY1 = (q3x + yA2) * qM / 2
									Intersection = Find_Centroid_TrapezoidVals(xB, zb, xA1, q3x, yB, yA2, xG, Gly)
									If (xG >= SF.xs(0) And xG <= SF.xs(node)) Then
										yG = Y_Surface(MyN, xG, ST, MyW)
										Dim intersectiony2 As Boolean
										intersectiony2 = Y_SpecificSurface(SF.xs, SF.ys, xG, Zsearch0)
										If (intersectiony2 And Intersection) Then
											If (Gly <= yG) And (Gly >= Zsearch0) Then
												ydepth = SLP.Y - Gly
												CumQx = CumQx + ydepth * qY1
											End If
										End If
									End If
									' xB stays fixed because every piece shares the same x.
									zb = yB : q3x = yA2
								Next i
							End If
						End If
					End If
				End If
			Catch ex1 As Exception
				' Any failure in the lookups or arithmetic zeroes the moment.
				CumQx = 0
			End Try
ExitMe:
			' Also reached from the zero-resultant exit.
			MQx_StripLoad = CumQx * LF
		End Function


		''' <summary>
		''' Adds a point load's Pz times LF, divided by the band width, to Qy of the slope segment
		''' whose x interval holds the load, when its y lies in the band and its z lies between the
		''' segment and the ground. Example: Pz 100, LF 1.5, band width 3 adds 50.
		''' </summary>
		Sub Qy_PointLoad(ByRef MyN1 As Integer, ByRef L As MOD_Surcharges.PointLoad, ByRef ST As ModMain.Stage, ByRef S As SlopeSurface, ByRef MYW As ModMain.Wall, ByRef LF As Double, ByRef yMin As Double, ByRef Ymax As Double)
			Dim n As Integer
			Dim i As Integer
			Dim X1 As Double
			Dim x2 As Double
			Dim Y1 As Double
			Dim y2 As Double
			Dim ytop As Double
			Dim ylow As Double
			Dim Y As Double
			Dim Yn As Integer
			Dim MyN As Integer

			' Stage indexes past the end of IsActive are clamped to the last entry.
			MyN = Math.Min(MyN1, L.IsActive.GetUpperBound(0))

			If (Not L.IsActive(MyN)) Then Exit Sub
			If (L.Y < yMin) Or (L.Y > Ymax) Then Exit Sub

			n = S.xs.GetUpperBound(0)
			x1 = S.xs(0)
			Y1 = S.ys(0)
			For i = 1 To n
				x2 = S.xs(i)
				y2 = S.ys(i)
				' Intervals are half-open, so a load exactly at the last node's x matches no
				' segment.
				If (L.X >= x1) And (L.X < x2) Then
					ytop = Y_Surface(MyN, L.X, ST, MYW)

					ylow = (y2 - Y1) / (x2 - x1) * (L.X - x1) + Y1
					If (ytop >= L.Z(MyN)) And (L.Z(MyN) >= ylow) Then
						' Only the first matching segment receives the load.
						S.Qy(i - 1) += L.Pz(MyN) * LF / Math.Abs(Ymax - yMin)
						Exit For
					End If
				End If

				x1 = x2
				Y1 = y2
			Next i
		End Sub

		''' <summary>
		''' Each axle j has two wheels, index 0 and 1, each carrying half of AxleLoad and placed
		''' like a point load. Example: AxleLoad 80, LF 1, band width 4 adds 10 per wheel.
		''' </summary>
		Sub Qy_Vehicle(ByRef MyN1 As Integer, ByRef L As MOD_Surcharges.Vehicle, ByRef ST As ModMain.Stage, ByRef S As SlopeSurface, ByRef MYW As ModMain.Wall, ByRef LF As Double, ByRef yMin As Double, ByRef Ymax As Double)
			Dim yLine As Double
			Dim xLine As Double
			Dim yAxle As Double
			Dim xAxle As Double
			Dim yA As Double
			Dim yT As Double
			Dim a As Integer
			Dim j As Integer
			Dim n As Integer
			Dim i As Integer
			Dim MyN As Integer

			MyN = Math.Min(MyN1, L.IsActive.GetUpperBound(0))
			If (Not L.IsActive(MyN)) Then Exit Sub

			For j = 0 To L.AxleOffset.GetUpperBound(0)
				n = S.xs.GetUpperBound(0)

				'breaks into two segment Left-half and Right-half
				xAxle = S.xs(0)
				yAxle = S.ys(0)
				' A wheel outside the band is skipped by jumping past its search; the second wheel
				' is checked independently.
				If (L.yA(j, 0, MyN) < yMin) Or (L.yA(j, 0, MyN) > Ymax) Then GoTo LR1
				For a = 1 To n
					xLine = S.xs(a)
					yLine = S.ys(a)
					If (L.xA(j, 0, MyN) >= xAxle) And (L.xA(j, 0, MyN) < xLine) Then
						'height of line
						yA = Y_Surface(MyN, L.xA(j, 0, MyN), ST, MYW)
						yT = (yLine - yAxle) / (xLine - xAxle) * (L.xA(j, 0, MyN) - xAxle) + yAxle
						If (yA >= L.zA(j, 0, MyN)) And (L.zA(j, 0, MyN) >= yT) Then
							S.Qy(a - 1) += 0.5 * L.AxleLoad(j) * LF / Math.Abs(Ymax - yMin)
							Exit For
						End If
					End If
					xAxle = xLine
					yAxle = yLine
				Next a
LR1:
				' Same test and search for the second wheel of the axle.
				If (L.yA(j, 1, MyN) < yMin) Or (L.yA(j, 1, MyN) > Ymax) Then GoTo LR2

				'does it hit the right-half ?
				xAxle = S.xs(0)
				yAxle = S.ys(0)
				For a = 1 To n
					xLine = S.xs(a)
					yLine = S.ys(a)
					If (L.xA(j, 1, MyN) >= xAxle) And (L.xA(j, 1, MyN) < xLine) Then
						yA = Y_Surface(MyN, L.xA(j, 1, MyN), ST, MYW)
						yT = (yLine - yAxle) / (xLine - xAxle) * (L.xA(j, 1, MyN) - xAxle) + yAxle
						If (yA >= L.zA(j, 1, MyN)) And (L.zA(j, 1, MyN) >= yT) Then
							S.Qy(a - 1) += 0.5 * L.AxleLoad(j) * LF / Math.Abs(Ymax - yMin)
							Exit For
						End If
					End If
					xAxle = xLine
					yAxle = yLine
				Next a
LR2:
			Next j
		End Sub

		''' <summary>
		''' Spreads a uniform area surcharge, given by plan outline L.X, L.Y, over slope segments:
		''' each qualifying segment gets the outline's area within the segment's x span and the
		''' band, times qZ times LF divided by the band width.
		''' </summary>
		Sub Qy_UniformAreaSurcharge(ByRef MyN1 As Integer, ByRef L As MOD_Surcharges.UniformAreaSurcharge, ByRef ST As ModMain.Stage, ByRef S As SlopeSurface, ByRef MYW As ModMain.Wall, ByRef LF As Double, ByRef yMin As Double, ByRef Ymax As Double)
			Dim P As Double
			Dim x1 As Double
			Dim y2 As Double
			Dim xLine As Double
			Dim yLine As Double
			Dim yline2 As Double
			Dim yline3 As Double
			Dim i As Integer
			Dim n As Integer
			Dim MyN As Integer
			Dim Area As Double
			Dim q As Double
			Dim xmin As Double
			Dim xmax As Double

			Dim dx As Double
			Dim dy As Double

			MyN = Math.Min(MyN1, L.IsActive.GetUpperBound(0))
			If (Not L.IsActive(MyN)) Then Exit Sub 'has surcharge been activated

			xmax = Array_FindMax(L.X)
			xmin = Array_FindMin(L.X)

			n = S.xs.GetUpperBound(0)
			' Dividing by the band width turns plan area times pressure into a load per unit
			' width.
			q = L.qZ(MyN) * LF / Math.Abs(Ymax - yMin)
			For i = 1 To n
				' Only segments lying wholly within the outline's x extent are loaded; segments
				' that only partly overlap are skipped.
				If S.xs(i - 1) < xmin Then GoTo NextSeg
				If S.xs(i) > xmax Then GoTo NextSeg

				'Find centroid of slope segment
				dx = 0.5 * (S.xs(i - 1) + S.xs(i))
				dy = 0.5 * (S.ys(i - 1) + S.ys(i))
				' The load must lie at or below the mean of ytL and ytR at this segment and at or
				' above the segment's mid elevation dy.
				yLine = 0.5 * (S.ytL(i - 1) + S.ytR(i - 1))
				If L.Z(MyN) > yLine Then GoTo NextSeg
				If L.Z(MyN) < dy Then
					GoTo NextSeg
				End If

				Area = Path_Area_WithinBoundaries(L.X, L.Y, S.xs(i), S.xs(i - 1), Ymax, yMin)

				P = Area * q
				S.Qy(i - 1) += P

NextSeg:
			Next i

		End Sub

		''' <summary>
		''' Widens y1..y2 with a band chosen by SL.L3D_Type: 0 is the wall width about MyW.Y; 1
		''' spans MyW.Y and the y of every active point load, or the wall width if none is active; 2
		''' uses the widest of the wall and active supports; 3 uses fixed offsets from MyW.Y.
		''' Example: type 0 with Y=5, S=4 gives 3..7.
		''' </summary>
		Sub Find_Ylimits_PointLoads(ByRef MyN1 As Integer, ByRef MyW As ModMain.Wall, ByRef SP() As ModMain.Support, ByRef F1() As MOD_Surcharges.PointLoad, ByRef y1 As Double, ByRef y2 As Double, ByRef SL As SlopeSearch)
			Dim i As Double
			Dim n As Double
			Dim k As Double

			Dim ysup1 As Double
			Dim ysup2 As Double
			Dim MyN As Double
			Dim IsAssigned As Boolean

			Dim SWx As Double
			IsAssigned = False

			If SL.L3D_Type = 0 Then 'check all loads
				ysup1 = MyW.Y - MyW.S / 2
				ysup2 = MyW.Y + MyW.S / 2

			ElseIf SL.L3D_Type = 1 Then 'check point loads
				' Starting at MyW.Y keeps the wall centre inside the band; loads at y 2 and 9 with
				' Y=5 give 2..9.
				ysup1 = MyW.Y : ysup2 = MyW.Y
				Try
					n = F1.GetUpperBound(0)
					For i = 0 To n
						MyN = MyN1
						MyN = Math.Min(MyN, F1(i).IsActive.GetUpperBound(0))
						If F1(CInt(i)).IsActive(CInt(MyN)) Then
							ysup1 = Math.Min(ysup1, F1(i).Y)
							ysup2 = Math.Max(ysup2, F1(i).Y)
							IsAssigned = True
						End If
					Next i
					If Not IsAssigned Then 'default to width of wall
						ysup1 = MyW.Y - MyW.S / 2 : ysup2 = MyW.Y + MyW.S / 2
						GoTo SetYlimits
					End If
				Catch ex As Exception
					' Any failure, such as F1 being Nothing, falls back to the wall width.
					ysup1 = MyW.Y - MyW.S / 2
					ysup2 = MyW.Y + MyW.S / 2
				End Try

			ElseIf SL.L3D_Type = 2 Then 'check support loads with hydrotatic loads
				SWx = MyW.S
				ysup1 = MyW.Y - MyW.S / 2 : ysup2 = MyW.Y + MyW.S / 2
				Try
					n = SP.GetUpperBound(0)
					For i = 0 To n
						' MyN1 is not clamped here, so a stage beyond a support's IsActive range
						' throws and the catch keeps the wall width.
						If SP(i).IsActive(CInt(MyN1)) Then
							SWx = Math.Max(SWx, SP(i).S)
							IsAssigned = True
						End If
					Next i
					ysup1 = MyW.Y - SWx / 2 : ysup2 = MyW.Y + SWx / 2
				Catch ex As Exception
					ysup1 = MyW.Y - MyW.S / 2 : ysup2 = MyW.Y + MyW.S / 2
				End Try

			ElseIf SL.L3D_Type = 3 Then 'check support loads with hydrotatic loads
				' Taking min and max means the two offsets may be given in either order.
				ysup1 = MyW.Y + Math.Min(SL.L3D_Ymin, SL.L3D_Yplus)
				ysup2 = MyW.Y + Math.Max(SL.L3D_Yplus, SL.L3D_Ymin)

			Else
				'nothing
			End If
SetYlimits:
			' y1 and y2 only grow, so the band accumulates across calls.
			y1 = Math.Min(y1, ysup1)
			y2 = Math.Max(y2, ysup2)
		End Sub

		''' <summary>
		''' Same band rules as for point loads, except that type 1 collects the y of both wheels on
		''' every axle of each active vehicle.
		''' </summary>
		Sub Find_Ylimits_VehicleLoads(ByRef MyN As Integer, ByRef MyW As ModMain.Wall, ByRef SP() As ModMain.Support, ByRef F1() As MOD_Surcharges.Vehicle, ByRef y1 As Double, ByRef y2 As Double, ByRef SL As SlopeSearch)
			Dim i As Double
			Dim n As Double
			Dim k As Double

			Dim ysup1 As Double
			Dim ysup2 As Double
			Dim MyNv As Integer
			Dim IsAssigned As Boolean

			Dim SWx As Double
			IsAssigned = False

			If SL.L3D_Type = 0 Then 'check all loads
				ysup1 = MyW.Y - MyW.S / 2
				ysup2 = MyW.Y + MyW.S / 2

			ElseIf SL.L3D_Type = 1 Then 'check point loads
				ysup1 = MyW.Y : ysup2 = MyW.Y
				Try
					n = F1.GetUpperBound(0)
					For i = 0 To n
						' Activity is tested at MyN itself; MyNv is clamped only for reading wheel
						' positions, and an out-of-range index throws and falls back to the wall
						' width.
						If F1(CInt(i)).IsActive(CInt(MyN)) Then 'check if it has been activted
							MyNv = MyN
							MyNv = Math.Min(MyNv, F1(CInt(i)).IsActive.GetUpperBound(0))
							'check the wheels of each axle
							Dim j As Double
							For j = 0 To F1(CInt(i)).AxleOffset.GetUpperBound(0)
								ysup1 = Math.Min(ysup1, F1(i).yA(j, 0, MyNv))
								ysup2 = Math.Max(ysup2, F1(i).yA(j, 0, MyNv))
								ysup1 = Math.Min(ysup1, F1(i).yA(j, 1, MyNv))
								ysup2 = Math.Max(ysup2, F1(i).yA(j, 1, MyNv))
								IsAssigned = True
							Next j
						End If
					Next i
					If Not IsAssigned Then 'default to width of wall
						ysup1 = MyW.Y - MyW.S / 2 : ysup2 = MyW.Y + MyW.S / 2
						GoTo SetYlimits
					End If
				Catch ex As Exception
					ysup1 = MyW.Y - MyW.S / 2
					ysup2 = MyW.Y + MyW.S / 2
				End Try

			ElseIf SL.L3D_Type = 2 Then 'check support loads with hydrotatic loads
				SWx = MyW.S
				ysup1 = MyW.Y - MyW.S / 2 : ysup2 = MyW.Y + MyW.S / 2
				Try
					n = SP.GetUpperBound(0)
					For i = 0 To n
						If SP(CInt(i)).IsActive(CInt(MyN)) Then
							SWx = Math.Max(SWx, SP(i).S)
							IsAssigned = True
						End If
					Next i
					ysup1 = MyW.Y - SWx / 2 : ysup2 = MyW.Y + SWx / 2
				Catch ex As Exception
					ysup1 = MyW.Y - MyW.S / 2 : ysup2 = MyW.Y + MyW.S / 2
				End Try

			ElseIf SL.L3D_Type = 3 Then 'check support loads with hydrotatic loads
				ysup1 = MyW.Y + Math.Min(SL.L3D_Ymin, SL.L3D_Yplus)
				ysup2 = MyW.Y + Math.Max(SL.L3D_Yplus, SL.L3D_Ymin)

			Else
				'nothing
			End If
SetYlimits:
			y1 = Math.Min(y1, ysup1)
			y2 = Math.Max(y2, ysup2)
		End Sub

		''' <summary>
		''' Same band rules as for point loads, except that type 1 collects the y of every vertex in
		''' each active surcharge's plan outline.
		''' </summary>
		Sub Find_Ylimits_UniformAreaSurcharges(ByRef MyN1 As Integer, ByRef MyW As ModMain.Wall, ByRef SP() As ModMain.Support, ByRef F1() As MOD_Surcharges.UniformAreaSurcharge, ByRef y1 As Double, ByRef y2 As Double, ByRef SL As SlopeSearch)
			Dim i As Double
			Dim n As Double
			Dim k As Double

			Dim ysup1 As Double
			Dim ysup2 As Double
			Dim MyN As Double
			Dim IsAssigned As Boolean

			Dim SWx As Double

			If SL.L3D_Type = 0 Then 'check all loads
				ysup1 = MyW.Y - MyW.S / 2
				ysup2 = MyW.Y + MyW.S / 2

			ElseIf SL.L3D_Type = 1 Then 'check point loads
				ysup1 = MyW.Y : ysup2 = MyW.Y
				Try
					n = F1.GetUpperBound(0)
					For i = 0 To n
						MyN = MyN1
						MyN = Math.Min(MyN, F1(i).IsActive.GetUpperBound(0))
						' The activity test sits inside the vertex loop, so an active surcharge
						' contributes all of its vertices.
						For k = 0 To F1(i).Y.GetUpperBound(0)
							If F1(CInt(i)).IsActive(CInt(MyN)) Then 'check if it has been activted
								ysup1 = Math.Min(ysup1, F1(i).Y(k))
								ysup2 = Math.Max(ysup2, F1(i).Y(k))
								IsAssigned = True
							End If
						Next k
					Next i
					If Not IsAssigned Then 'default to width of wall
						ysup1 = MyW.Y - MyW.S / 2 : ysup2 = MyW.Y + MyW.S / 2
						GoTo SetYlimits
					End If
				Catch ex As Exception
					ysup1 = MyW.Y - MyW.S / 2
					ysup2 = MyW.Y + MyW.S / 2
				End Try

			ElseIf SL.L3D_Type = 2 Then 'check support loads with hydrotatic loads
				SWx = MyW.S
				ysup1 = MyW.Y - MyW.S / 2 : ysup2 = MyW.Y + MyW.S / 2
				Try
					n = SP.GetUpperBound(0)
					For i = 0 To n
						If SP(CInt(i)).IsActive(CInt(MyN1)) Then
							SWx = Math.Max(SWx, SP(i).S)
							IsAssigned = True
						End If
					Next i
					ysup1 = MyW.Y - SWx / 2 : ysup2 = MyW.Y + SWx / 2
				Catch ex As Exception
					ysup1 = MyW.Y - MyW.S / 2 : ysup2 = MyW.Y + MyW.S / 2
				End Try

			ElseIf SL.L3D_Type = 3 Then 'check support loads with hydrotatic loads
				ysup1 = MyW.Y + Math.Min(SL.L3D_Ymin, SL.L3D_Yplus)
				ysup2 = MyW.Y + Math.Max(SL.L3D_Yplus, SL.L3D_Ymin)

			Else
				'nothing
			End If
SetYlimits:
			' The band only grows, as in the other limit subs.
			y1 = Math.Min(y1, ysup1)
			y2 = Math.Max(y2, ysup2)
		End Sub

End Module
