' Turns the text entries of an imported structural material change into MaterialChange records
' appended to a DesignSection, and resets the horizontal project limits of its stages.
' WINPARA_SetSTRMATCHANGE splits each entry with WINPARA_RET_StructuralMaterialChangePARAM into a
' keyword and a value. An Id entry selects a material name, and a later YoungModulus entry
' converts the modulus and records a change for that material. It then records the same modulus
' for each concrete, steel or rebar material linked to it. The two Reset_ routines move the outer
' surface points and the left and right limits to given X values. The structures hold imported
' wall, surcharge, soil and beam data.
Imports NORNETO.MOD_Soils_Structures
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MOD_Ty
Partial Module MOD_ImportParatie
    ''' <summary>
    ''' Wall property read from the import; force and length units are each kept as a unit code plus
    ''' an exponent.
    ''' </summary>
    Public Structure WINPARA_WallProp
        Dim Name As String
        Dim MAT As String
        Dim Id As String
        Dim ForceUnit As Integer
        Dim ForceExponent As Integer
        Dim LengthUnit As Integer
        Dim LengthExponent As Integer
        Dim [Type] As Integer 'sw.WallPropType.GenericEquivalent
        Dim Thickness As Double
        Dim PileDiameter As Double
        Dim PileStep As Double 'm
        Dim Inertia As Double
        Dim Diameter As Double  'mm
        Dim Description As String
        Dim MaterialName As String
        Dim MaterialOuterPileName As String
        Dim HomegeneizeToOuterPileMaterial As Integer
    End Structure
    ''' <summary>
    ''' Surcharge data for one load case index (IdxLC), with a Surch value and an Elev value for
    ''' each DH/UH and LW/RW pairing.
    ''' </summary>
    Public Structure WINPARA_SURCH
        Dim IdxLC As Integer
        Dim DH_Surch_LW As Double
        Dim DH_Elev_LW As Double
        Dim UH_Surch_LW As Double
        Dim UH_Elev_LW As Double
        Dim DH_Surch_RW As Double
        Dim DH_Elev_RW As Double
        Dim UH_Surch_RW As Double
        Dim UH_Elev_RW As Double
    End Structure
    ''' <summary>
    ''' Soil record whose parameters are all held as text. Only IsUsed and iSTEP are typed values.
    ''' </summary>
    Public Structure WINPARA_mSOIL
        Dim IdxLC As String
        Dim Id As String
        Dim SoilNote As String
        Dim GammaD As String
        Dim GammaP As String
        Dim GammaW As String
        Dim UH_Cohesion As String
        Dim UH_Friction As String
        Dim UH_Delta As String
        Dim UH_Ka As String
        Dim UH_Kp As String
        Dim UH_Stifac As String
        Dim UH_Permeability As String
        Dim DH_Cohesion As String
        Dim DH_Friction As String
        Dim DH_Delta As String
        Dim DH_Ka As String
        Dim DK_Kp As String
        Dim DH_Stifac As String
        Dim DH_Permeability As String
        Dim Note As String
        Dim UH_UndCohesion As String
        Dim UH_UndFriction As String
        Dim UH_UndYoung As String
        Dim UH_UndWinkler As String
        Dim DH_UndCohesion As String
        Dim DH_UndFriction As String
        Dim DH_UndYoung As String
        Dim DH_UndWinkler As String
        Dim nUH_Behaviour As String
        Dim nDH_Behaviour As String
        Dim IsUsed As Boolean
        Dim iSTEP As Integer
    End Structure
    ''' <summary>
    ''' Beam segment between a top and a bottom elevation. It names its wall property by string and
    ''' is active from LCActiveFromStep to LCActiveToStep.
    ''' </summary>
    Public Structure WINPARA_Beam
        Dim Id As String
        Dim TopElevation As Double
        Dim BottomElevation As Double
        Dim WallProperty As String
        Dim LCActiveFromStep As Integer
        Dim LCActiveToStep As Integer
        Dim BottomRotation As Integer
        Dim BottomTranstion As Integer
        Dim TopRotation As Integer
        Dim TopTranslation As Integer
    End Structure
    ''' <summary>
    ''' Appends to DS.MAT_Changes and never clears it, so existing entries are kept. MAT_PARC,
    ''' MAT_PARS and MAT_PARR are indexed like ModMain.Concrete, ModMain.Steel and
    ''' ModMain.RebarSteel. Each of their entries holds the MAT_NAME index of the material it is
    ''' linked to.
    ''' </summary>
    Public Sub WINPARA_SetSTRMATCHANGE(ByRef AO As Object, ByRef DS As DesignSection, ByRef MyN As Integer, ByRef MAT_NAME() As String, ByRef MAT_TypeDeep() As Integer, ByRef MAT_IndexDeep() As Integer, ByRef ConvF As Double, ByRef ConvL As Double, ByVal MyU As Integer, ByRef MAT_PARS() As Integer, ByRef MAT_PARC() As Integer, ByRef MAT_PARR() As Integer)
        Dim INK As String
        Dim i As Integer
        Dim TMP As String
        Dim txtTMP As String
        Dim INP As String = " "
        Dim txtTmpOld As String
        Dim J As Integer
        Dim NXmat As Integer
        Dim Xtmp As Double
        Dim ii As Integer
        Dim jj As Integer
        Dim iID As Integer
        Try
            ' Any exception in the loop is caught by the outer Try, so the remaining entries are
            ' skipped. For example, CDbl fails on a non-numeric modulus.
            NXmat = AO.getUpperbound(0)
            For i = 0 To NXmat
                ' INP is reset before parsing because the helper leaves it unchanged when a line
                ' cannot be split. The " " then matches no case, and the line is ignored.
                INP = " "
                ' The appended vbCrLf gives the helper an end marker when the value is the last
                ' word on the line.
                TMP = AO(i).ToString + vbCrLf
                txtTmpOld = WINPARA_RET_StructuralMaterialChangePARAM(TMP, INP)
                txtTMP = txtTmpOld
                Select Case INP
                    ' INK persists across iterations, so an Id entry must come before its
                    ' YoungModulus entry. The surrounding quotes are stripped so the name can
                    ' match MAT_NAME.
                    Case "Id"
                        INK = txtTMP
                        INK = INK.Replace("""", "")
                    Case "YoungModulus"
                        'mod2009 03 17: unita di misure di forza lunghezza "ConvF, ConvL" attenzione
                        Xtmp = CDbl(txtTmpOld)
                        ' Converts by force over length squared. For example, 30000 with ConvF =
                        ' 1000 and ConvL = 10 gives 30000 * 1000 / 100 = 300000.
                        Xtmp = Xtmp * (ConvF / (ConvL ^ 2))
                        ' MyU 1 or 2 applies a further scale factor and rounds to 7 decimals. Any
                        ' other MyU keeps the converted value unrounded.
                        Select Case MyU
                            Case 1
                                Xtmp = Xtmp * 0.006944444444444444
                                Xtmp = Math.Round(Xtmp, 7)
                            Case 2
                                Xtmp = Xtmp * 0.001
                                Xtmp = Math.Round(Xtmp, 7)
                        End Select
                        Try
                            'cerco nome materiale in meterialD.id.name quindi tipo e posizione
                            For ii = 0 To (MAT_NAME.GetUpperBound(0))
                                If MAT_NAME(ii) = INK Then
                                    ' When MAT_Changes has not been allocated yet, GetUpperBound
                                    ' throws. J = -1 then makes the first new entry index 0.
                                    Try
                                        J = DS.MAT_Changes.GetUpperBound(0)
                                    Catch ex As Exception
                                        J = -1
                                    End Try
                                    J = J + 1
                                    ReDim Preserve DS.MAT_Changes(J)
                                    INP = J & " change " & MAT_NAME(ii) & " From Paratie E= " & Xtmp
                                    ' The leading J in the label is the entry's own array index.
                                    ' Every change from this call uses stage MyN + 1.
                                    DS.MAT_Changes(J) = New MaterialChange(INP, MyN + 1, MAT_TypeDeep(ii), MAT_IndexDeep(ii), Xtmp)
                                    ' Each linked material gets its own entry with the same
                                    ' modulus. Type 0 cascades to concrete and rebar, type 1 to
                                    ' steel and rebar, and type 2 to concrete and steel. In the
                                    ' new entries, steel is coded 0, concrete 1 and rebar 2.
                                    Select Case MAT_TypeDeep(ii)
                                        Case 0
                                            Try
                                                ' If a link array is Nothing, the empty Catch skips
                                                ' that material kind, and the other kinds still
                                                ' cascade.
                                                For iID = 0 To (MAT_PARC.GetUpperBound(0))
                                                    If MAT_PARC(iID) = ii Then
                                                        J = J + 1
                                                        ReDim Preserve DS.MAT_Changes(J)
                                                        INP = J & " change " & ModMain.Concrete(iID).Name & " (" & MAT_NAME(ii) & " )From Paratie E= " & Xtmp
                                                        DS.MAT_Changes(J) = New MaterialChange(INP, MyN + 1, 1, iID, Xtmp)
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                For iID = 0 To (MAT_PARR.GetUpperBound(0))
                                                    If MAT_PARR(iID) = ii Then
                                                        J = J + 1
                                                        ReDim Preserve DS.MAT_Changes(J)
                                                        INP = J & " change " & ModMain.RebarSteel(iID).Name & " (" & MAT_NAME(ii) & " )From Paratie E= " & Xtmp
                                                        DS.MAT_Changes(J) = New MaterialChange(INP, MyN + 1, 2, iID, Xtmp)
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try
                                        Case 1
                                            Try
                                                For iID = 0 To (MAT_PARS.GetUpperBound(0))
                                                    If MAT_PARS(iID) = ii Then
                                                        J = J + 1
                                                        ReDim Preserve DS.MAT_Changes(J)
                                                        INP = J & " change " & ModMain.Steel(iID).Name & " (" & MAT_NAME(ii) & " )From Paratie E= " & Xtmp
                                                        DS.MAT_Changes(J) = New MaterialChange(INP, MyN + 1, 0, iID, Xtmp)
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                For iID = 0 To (MAT_PARR.GetUpperBound(0))
                                                    If MAT_PARR(iID) = ii Then
                                                        J = J + 1
                                                        ReDim Preserve DS.MAT_Changes(J)
                                                        INP = J & " change " & ModMain.RebarSteel(iID).Name & " (" & MAT_NAME(ii) & " )From Paratie E= " & Xtmp
                                                        DS.MAT_Changes(J) = New MaterialChange(INP, MyN + 1, 2, iID, Xtmp)
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try

                                        Case 2
                                            Try
                                                For iID = 0 To (MAT_PARC.GetUpperBound(0))
                                                    If MAT_PARC(iID) = ii Then
                                                        J = J + 1
                                                        ReDim Preserve DS.MAT_Changes(J)
                                                        INP = J & " change " & ModMain.Concrete(iID).Name & " (" & MAT_NAME(ii) & " )From Paratie E= " & Xtmp
                                                        DS.MAT_Changes(J) = New MaterialChange(INP, MyN + 1, 1, iID, Xtmp)
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                For iID = 0 To (MAT_PARS.GetUpperBound(0))
                                                    If MAT_PARS(iID) = ii Then
                                                        J = J + 1
                                                        ReDim Preserve DS.MAT_Changes(J)
                                                        INP = J & " change " & ModMain.Steel(iID).Name & " (" & MAT_NAME(ii) & " )From Paratie E= " & Xtmp
                                                        DS.MAT_Changes(J) = New MaterialChange(INP, MyN + 1, 0, iID, Xtmp)
                                                    End If
                                                Next
                                            Catch ex As Exception
                                            End Try
                                    End Select
                                    ' Only the first MAT_NAME entry equal to INK gets a change,
                                    ' even if the name is repeated.
                                    Exit For
                                End If
                            Next
                        Catch ex As Exception
                            ' A failure during the search clears INK. A later YoungModulus entry
                            ' then needs a new Id to match anything.
                            INK = ""
                        End Try
                        Exit Select
                End Select


            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the word after the first space and writes the text before that space into INP. For
    ''' example, "YoungModulus 21000" + vbCrLf gives INP = "YoungModulus" and returns "21000".
    ''' </summary>
    Public Function WINPARA_RET_StructuralMaterialChangePARAM(ByRef tempIN As String, ByRef INP As String) As String
        Dim VVV As String = "~"
        Dim CH_IND_END As Integer
        Try
            ' With no space in the line, IndexOf returns -1 and Substring throws. The function
            ' then returns "~" and leaves INP untouched.
            Dim CH_INIZIO As Integer = tempIN.IndexOf(" ")
            Dim CH_FINE As Integer
            Dim TP As String
            TP = tempIN.Substring(0, CH_INIZIO)
            CH_INIZIO = CH_INIZIO + 1
            CH_FINE = tempIN.IndexOf(" ", CH_INIZIO)
            ' With no second space, the value runs to the line break. Otherwise only the first
            ' word after the keyword is returned.
            If CH_FINE = -1 Then
                CH_FINE = tempIN.IndexOf(vbCrLf, CH_INIZIO)
            End If
            VVV = tempIN.Substring(CH_INIZIO, CH_FINE - CH_INIZIO)
            Select Case TP
                Case "Id"
                Case "IdxLC"
                Case "Description"
                Case "YoungModulus"
            End Select
            ' INP is assigned only after both substrings succeed, so on any failure the caller
            ' never sees a partial keyword.
            INP = TP
        Catch ex As Exception

        End Try
        Return VVV
    End Function

    ''' <summary>
    ''' Sets the X of the first left-surface point of every stage to Xmin, and sets both Left
    ''' limits. The right side is set to Xmax here only when there is no right wall.
    ''' </summary>
    Sub Reset_LeftProjectLimit(ByRef Xmin As Double, ByRef Xmax As Double, ByRef DS As DesignSection)
        ' With On Error Resume Next, a stage whose surface array is missing does not stop the
        ' limit assignments that follow.
        On Error Resume Next
        Dim i As Integer
        For i = 0 To DS.Stages.GetUpperBound(0)
            DS.Stages(i).SurfaceL(0).X = Xmin
        Next
        DS.ProjectInfo.Left = Xmin
        DS.MyInfo.Left = Xmin
        ' With a right wall, the right limit comes from the right-wall stages instead, through
        ' Reset_RightWallRightProjectLimit.
        If DS.UseRightWall = False Then
            For i = 0 To DS.Stages.GetUpperBound(0)
                DS.Stages(i).SurfaceR(DS.Stages(i).SurfaceR.GetUpperBound(0)).X = Xmax
            Next
            DS.ProjectInfo.Right = Xmax
            DS.MyInfo.Right = Xmax
        End If
    End Sub
    ''' <summary>
    ''' Counterpart for the right-wall case: moves the last right-surface point of every StagesR
    ''' stage to Xmax and sets both Right limits. It does nothing when UseRightWall is False.
    ''' </summary>
    Sub Reset_RightWallRightProjectLimit(ByRef Xmax As Double, ByRef DS As DesignSection)
        On Error Resume Next
        Dim i As Integer
        If DS.UseRightWall = True Then
            For i = 0 To DS.StagesR.GetUpperBound(0)
                DS.StagesR(i).SurfaceR(DS.StagesR(i).SurfaceR.GetUpperBound(0)).X = Xmax
            Next
            DS.ProjectInfo.Right = Xmax
            DS.MyInfo.Right = Xmax
        End If
    End Sub

End Module
