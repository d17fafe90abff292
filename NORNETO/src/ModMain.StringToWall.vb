' Converts between a wall's text record and the Wall structure: StringToWall reads a record
' starting at a character offset, and UserBeamToString writes one user-beam line. Reading moves a
' single offset through the string, taking each field up to DIVS (inside a line) or vbCrLf (at
' line end) and then stepping past that delimiter. Nested records are handed to StringToSlab,
' StringToSheetPile, StringToSteelBeam and StringToUserBeam, and the offset each returns is where
' reading resumes. The file version MyVer decides which fields are present, and fields missing
' from older versions get defaults or are derived from fields already read, so the order of reads
' must match the order the record was written.
Partial Module ModMain

    ''' <summary>
    ''' Fills W from e starting at offset nST and returns the offset just past the wall's last
    ''' field, so the caller can keep parsing the next record. NoStages is only used for older files
    ''' that store no per-stage flags.
    ''' </summary>
    Public Function StringToWall(ByRef e As String, ByVal nST As Integer, ByRef W As Wall, ByVal MyVer As Double, ByRef DIVS As String, ByRef NoStages As Integer) As Integer
        Dim se As String
        Dim Lsize As Integer
        Dim J As Integer
        Dim Msg1 As String


        Dim n As Object
        ' Index of the last character of e, passed to every GetTextToChar call as the upper bound
        ' of the search.
        n = e.Length - 1
        Dim no As Integer

        no = nST
        ' Worked example: with nST = 0 and e beginning "Wall1" & vbCrLf & "12.5,", the name is
        ' "Wall1" (5 characters), so no = 0 + 5 + 2 = 7, which is where "12.5" starts.
        W.Name = GetTextToChar(e, no, n, vbCrLf, True)
        se = W.Name.ToString
        no = no + se.Length + 2

        ' Each field step adds the field length plus 1, which assumes DIVS is a single character.
        ' Because the length is taken from the stored value's ToString, the value must render back
        ' to exactly as many characters as the text it was read from, or every later read is
        ' shifted.
        W.X = GetTextToChar(e, no, n, DIVS, True)
        se = W.X.ToString
        no = no + se.Length + 1

        W.Top = GetTextToChar(e, no, n, DIVS, True)
        se = W.Top.ToString
        no = no + se.Length + 1

        W.Econc = GetTextToChar(e, no, n, DIVS, True)
        se = W.Econc.ToString
        no = no + se.Length + 1

        W.Esteel = GetTextToChar(e, no, n, DIVS, True)
        se = W.Esteel.ToString
        no = no + se.Length + 1

        W.Fc = GetTextToChar(e, no, n, DIVS, True)
        se = W.Fc.ToString
        no = no + se.Length + 1

        W.FyRebar = GetTextToChar(e, no, n, DIVS, True)
        se = W.FyRebar.ToString
        no = no + se.Length + 1

        W.FySteel = GetTextToChar(e, no, n, DIVS, True)
        se = W.FySteel.ToString
        no = no + se.Length + 1

        W.ELpass = GetTextToChar(e, no, n, DIVS, True)
        se = W.ELpass.ToString
        no = no + se.Length + 1

        W.Nd = GetTextToChar(e, no, n, DIVS, True)
        se = W.Nd.ToString
        no = no + se.Length + 1

        W.L = GetTextToChar(e, no, n, DIVS, True)
        se = W.L.ToString
        no = no + se.Length + 1

        W.Lb = GetTextToChar(e, no, n, DIVS, True)
        se = W.Lb.ToString
        no = no + se.Length + 1

        W.S = GetTextToChar(e, no, n, DIVS, True)
        se = W.S.ToString
        no = no + se.Length + 1

        W.Sact = GetTextToChar(e, no, n, DIVS, True)
        se = W.Sact.ToString
        no = no + se.Length + 1

        W.Spass = GetTextToChar(e, no, n, DIVS, True)
        se = W.Spass.ToString
        no = no + se.Length + 1

        ' Here the raw text is kept in se, so the offset advance uses the characters as read and
        ' not the converted value.
        se = GetTextToChar(e, no, n, DIVS, True)
        W.UseElPass = se
        no = no + se.Length + 1

        se = GetTextToChar(e, no, n, DIVS, True)
        W.WallType = se
        no = no + se.Length + 1

        ' The last field on a line ends at vbCrLf, so the step past it is 2 characters instead of
        ' 1.
        se = GetTextToChar(e, no, n, vbCrLf, True)
        W.W = se
        no = no + se.Length + 2


        W.DFrictionType = GetTextToChar(e, no, n, DIVS, True)
        se = W.DFrictionType.ToString
        no = no + se.Length + 1

        W.DFR = GetTextToChar(e, no, n, DIVS, True)
        se = W.DFR.ToString
        no = no + se.Length + 1

        W.DFRP = GetTextToChar(e, no, n, vbCrLf, True)
        se = W.DFRP.ToString
        no = no + se.Length + 2

        ' MyVer is compared numerically, so a field exists only in files whose version is at least
        ' the threshold. For example, a 4.0 file carries Y, while a 3.9 file skips straight to the
        ' next gated field.
        If MyVer >= 4 Then
            W.Y = GetTextToChar(e, no, n, vbCrLf, True)
            se = W.Y.ToString
            no = no + se.Length + 2

        End If

        If MyVer >= 6.11 Then
            se = GetTextToChar(e, no, n, vbCrLf, True)
            W.UseReinforcement = se
            no = no + se.Length + 2
        End If

        ' Files up to 8.136 hold exactly one slab record. A file at 8.14 takes the Else branch and
        ' reads a slab count instead.
        If MyVer <= 8.136 Then

            ReDim Preserve W.Diaphragm(0 To 0)
            ReDim Preserve W.Lslabsection(0 To 0)
            ' The single slab section takes the full wall length.
            W.Lslabsection(0) = W.L
            no = StringToSlab(e, no, W.Diaphragm(0), DIVS, MyVer)
            ' The spiral and reinforcement fields for that one slab exist only from 6.14 on; for
            ' older files they keep whatever StringToSlab left in them.
            If MyVer >= 6.14 Then
                se = GetTextToChar(e, no, n, DIVS, True)
                W.Diaphragm(0).IsSpiral = se
                no = no + se.Length + 1
                se = GetTextToChar(e, no, n, DIVS, True)
                W.Diaphragm(0).Rv.Name = se
                no = no + se.Length + 1
                se = GetTextToChar(e, no, n, DIVS, True)
                W.Diaphragm(0).Rv.Ast = se
                no = no + se.Length + 1
                se = GetTextToChar(e, no, n, DIVS, True)
                W.Diaphragm(0).Rv.D = se
                no = no + se.Length + 1
                se = GetTextToChar(e, no, n, DIVS, True)
                W.Diaphragm(0).Sh = se
                no = no + se.Length + 1
                se = GetTextToChar(e, no, n, vbCrLf, True)
                W.Diaphragm(0).Sv = se
                no = no + se.Length + 2
            End If

        Else

            ' Lsize is an upper index, not a count. A stored 2 gives three slab sections, indexed
            ' 0 to 2.
            se = GetTextToChar(e, no, n, DIVS, True)
            Lsize = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, vbCrLf, True)
            W.UseMultipleSlabs = se
            no = no + se.Length + 2

            ' ReDim Preserve keeps any Diaphragm and Lslabsection entries already in W. Each one
            ' is then overwritten by the loop below.
            ReDim Preserve W.Diaphragm(0 To Lsize)
            ReDim Preserve W.Lslabsection(0 To Lsize)
            ' Each slab block is its section length on its own line, then the slab record, then
            ' one line of spiral and reinforcement fields.
            For J = 0 To Lsize

                se = GetTextToChar(e, no, n, vbCrLf, True)
                W.Lslabsection(J) = se
                no = no + se.Length + 2

                no = StringToSlab(e, no, W.Diaphragm(J), DIVS, MyVer)

                se = GetTextToChar(e, no, n, DIVS, True)
                W.Diaphragm(J).IsSpiral = se
                no = no + se.Length + 1

                se = GetTextToChar(e, no, n, DIVS, True)
                W.Diaphragm(J).Rv.Name = se
                no = no + se.Length + 1

                se = GetTextToChar(e, no, n, DIVS, True)
                W.Diaphragm(J).Rv.Ast = se
                no = no + se.Length + 1

                se = GetTextToChar(e, no, n, DIVS, True)
                W.Diaphragm(J).Rv.D = se
                no = no + se.Length + 1

                se = GetTextToChar(e, no, n, DIVS, True)
                W.Diaphragm(J).Sh = se
                no = no + se.Length + 1

                se = GetTextToChar(e, no, n, vbCrLf, True)
                W.Diaphragm(J).Sv = se
                no = no + se.Length + 2

            Next J
        End If



        ' The sheet pile and steel beam records follow the slab data directly. Each reader returns
        ' the offset where the next field starts.
        no = StringToSheetPile(e, no, W.Sheet, DIVS, MyVer)

        no = StringToSteelBeam(e, no, W.Beam, DIVS, MyVer)
        ' DES is set from the section just read, so it always matches the stored beam section.
        W.Beam.DES = W.Beam.Section

        'DOUBLE BEAM
        If MyVer < 7.04 Then
            ' Files before 7.04 store no user beams, so one default beam is built spanning the
            ' wall from Top down to Top - L. For example, Top 100 and L 30 give Zbot 70.
            ReDim W.UserBeams(0 To 0)
            W.UserBeams(0).E = 1
            W.UserBeams(0).ERC1 = 0
            W.UserBeams(0).ERC2 = 0
            W.UserBeams(0).I = 1
            W.UserBeams(0).Ztop = W.Top
            W.UserBeams(0).Zbot = W.Top - W.L
        Else
            ' The stored value is again an upper index, so a stored 0 means one user beam.
            se = GetTextToChar(e, no, n, vbCrLf, True)
            Lsize = se
            no = no + se.Length + 2

            ReDim W.UserBeams(0 To Lsize)

            For J = 0 To Lsize
                no = StringToUserBeam(e, no, W.UserBeams(J), MyVer, DIVS)
            Next
        End If

        If MyVer >= 7.06 Then
            se = GetTextToChar(e, no, n, DIVS, True)
            W.SP_ClaysIgnore = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, vbCrLf, True)
            W.SP_ClaysM = se
            no = no + se.Length + 2
        Else
            W.SP_ClaysIgnore = False
            W.SP_ClaysM = 1.5
        End If

        If MyVer >= 8.06 Then
            se = GetTextToChar(e, no, n, vbCrLf, True) 'alpha AASHTO(0.8 - .0015 DELTA)
            W.DELTA = se
            no = no + se.Length + 2
        Else
            ' Older files derive DELTA from the wall length and Nd, rounded to 3 decimals. For
            ' example, L 40 and Nd 3 give 13.333.
            W.DELTA = Math.Round(W.L / W.Nd, 3)
        End If

        If MyVer <= 8.062 Then
            ' Any UnitSystem other than 1 or 2 leaves gConc and gSteel as they were in W.
            Select Case GeneralInfo.UnitSystem
                Case 1
                    W.gConc = 0.15
                    W.gSteel = 0.49

                Case 2
                    W.gConc = 25.0
                    W.gSteel = 76.9


            End Select
        Else

            se = GetTextToChar(e, no, n, DIVS, True)
            W.gConc = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, vbCrLf, True)
            W.gSteel = se
            no = no + se.Length + 2

        End If

        If MyVer < 8.065 Then
            W.adhesionPer = 66
        Else
            se = GetTextToChar(e, no, n, vbCrLf, True)
            W.adhesionPer = se
            no = no + se.Length + 2
        End If

        If MyVer >= 8.07 Then

            se = GetTextToChar(e, no, n, DIVS, True)
            W.FcTP = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, vbCrLf, True)
            W.UsePlainConcrete = se
            no = no + se.Length + 2
        Else
            W.FcTP = 10.0#
            W.UsePlainConcrete = False
        End If

        If MyVer >= 8.0743 Then

            se = GetTextToChar(e, no, n, vbCrLf, True)
            W.FillWConcrete = se
            no = no + se.Length + 2
        Else
            W.FillWConcrete = False 'New 8.0743
        End If

        If MyVer >= 8.0744 Then

            se = GetTextToChar(e, no, n, DIVS, True)
            W.UsePipeThread = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, vbCrLf, True)
            W.ThreadReduce = se
            no = no + se.Length + 2
        Else
            W.UsePipeThread = False
            W.ThreadReduce = 50.0#
        End If

        ' There is no Else branch here, so for files before 8.08 the three material indices keep
        ' whatever values W already held.
        If MyVer >= 8.08 Then
            se = GetTextToChar(e, no, n, DIVS, True)
            W.SteelMatIndex = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, DIVS, True)
            W.ConcMatIndex = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, vbCrLf, True)
            W.ConcSteelIndex = se
            no = no + se.Length + 2
        End If

        If MyVer >= 8.081 Then
            se = GetTextToChar(e, no, n, DIVS, True)
            W.FIX_ROT_bot = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, DIVS, True)
            W.FIX_ROT_top = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, DIVS, True)
            W.FIX_TR_bot = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, vbCrLf, True)
            W.FIX_TR_top = se
            no = no + se.Length + 2
        Else
            ' Older files get all four end fixity flags set to True.
            W.FIX_ROT_bot = True
            W.FIX_ROT_top = True
            W.FIX_TR_bot = True
            W.FIX_TR_top = True
        End If

        If MyVer >= 8.1 Then
            se = GetTextToChar(e, no, n, DIVS, True)
            W.LagType = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, DIVS, True)
            W.LagPosition = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, DIVS, True)
            W.LagIndex_Conc = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, DIVS, True)
            W.LagIndex_Timber = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, vbCrLf, True)
            W.LagPositionUser = se
            no = no + se.Length + 2
        Else
            W.LagType = 0
            W.LagPosition = 0
            W.LagIndex_Conc = 0
            W.LagIndex_Timber = 0
            W.LagPositionUser = 0
        End If

        If MyVer >= 8.119 Then
            se = GetTextToChar(e, no, n, vbCrLf, True) 'concrete effective thickness
            W.ConcreteEffectI = se
            no = no + se.Length + 2
        Else
            W.ConcreteEffectI = 25.0#

        End If

        If MyVer >= 8.128 Then
            se = GetTextToChar(e, no, n, vbCrLf, True) 'LxUnbracedpos
            W.LxUnbraced_Subgrade = se
            no = no + se.Length + 2
        Else
            W.LxUnbraced_Subgrade = 5.0#

        End If

        If MyVer >= 8.144 Then
            se = GetTextToChar(e, no, n, DIVS, True) 'UsePileOffset
            W.UsePileOffset = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, DIVS, True) 'PileOffset
            W.PileOffset = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, DIVS, True) 'PileOffsetRigidBehavior
            W.PileOffsetRigidBehavior = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, vbCrLf, True) 'PileOffsetStiffnessFactor
            W.PileOffsetStiffnessFactor = se
            no = no + se.Length + 2
        Else
            W.UsePileOffset = False
            W.PileOffset = 0.0#
            W.PileOffsetRigidBehavior = False
            W.PileOffsetStiffnessFactor = 0.0#

        End If

        If MyVer >= 8.145 Then
            se = GetTextToChar(e, no, n, vbCrLf, True)
            W.adhesionPerSu = se
            no = no + se.Length + 2
        Else
            W.adhesionPerSu = 0.0#

        End If

        ' The comparison is <= 8.146, so UseCover is stored only from versions above 8.146.
        If MyVer <= 8.146 Then
            W.UseCover = False
        Else
            se = GetTextToChar(e, no, n, vbCrLf, True) 'UseCover
            W.UseCover = se
            no = no + se.Length + 2
        End If

        If MyVer <= 8.16 Then
            ' Older files mark the wall active in every stage. NoStages 3 gives four True flags
            ' (stages 0 to 3), and a negative NoStages gives a single True entry.
            If NoStages >= 0 Then
                ReDim W.IsActive(0 To NoStages)
                For J = 0 To NoStages
                    W.IsActive(J) = True
                Next
            Else
                ReDim W.IsActive(0 To 0)
                W.IsActive(0) = True
            End If
        Else

            se = GetTextToChar(e, no, n, vbCrLf, True) 'NO Stages
            Lsize = se
            no = no + se.Length + 2
            ' A negative stored upper index means no stage flags, so IsActive is cleared instead
            ' of sized.
            If Lsize >= 0 Then
                ReDim W.IsActive(0 To Lsize)
                For J = 0 To Lsize
                    se = GetTextToChar(e, no, n, vbCrLf, True)
                    W.IsActive(J) = se
                    no = no + se.Length + 2
                Next
            Else
                Try
                    W.IsActive = Nothing
                Catch ex As Exception

                End Try
            End If
        End If

        If MyVer >= 8.165 Then
            se = GetTextToChar(e, no, n, DIVS, True) 'Dual Channel
            W.UseDoubleChannel = se
            no = no + se.Length + 1

            se = GetTextToChar(e, no, n, vbCrLf, True) '= Channel Distance
            W.ChannelOffset = se
            no = no + se.Length + 2
        Else
            W.UseDoubleChannel = False
            W.ChannelOffset = 5.0#

        End If

        If MyVer >= 8.183 Then
            ' No explicit offset step follows GetTextToCharNew calls, unlike the GetTextToChar
            ' reads above.
            W.IsSlave = GetTextToCharNew(e, no, vbCrLf)
        Else
            W.IsSlave = False 'wall dominant by default unless new ver
        End If
        ' Swater starts as a copy of Sact and is replaced by the stored value only for files from
        ' 9.047 on.
        W.Swater = W.Sact 'dOES NOT EXIST IN HWALLS

        'Wall Types change from 9.45, no need to store the Wall type classes and pipe Diameters
        If MyVer <= 9.045 Then
            Dim myWallType As New WallTypeClass
            ' For files up to 9.045, the wall type class is derived from the fields already parsed
            ' into W, so this must stay after all earlier reads.
            W.WallTypeClassIndex = myWallType.DetermineWallTypeClassInteger(W)
            W.PipeIsCustom = False
            W.PileType = 0
        Else
            W.WallTypeClassIndex = GetTextToCharNew(e, no, DIVS)
            W.PipeIsCustom = GetTextToCharNew(e, no, DIVS)
            W.PileType = GetTextToCharNew(e, no, vbCrLf)
        End If

        If MyVer >= 9.047 Then
            W.Swater = GetTextToCharNew(e, no, vbCrLf)
        End If

        If MyVer >= 9.057 Then
            W.PipesIncludeConcreteCap = GetTextToCharNew(e, no, vbCrLf)
        Else
            W.PipesIncludeConcreteCap = False
        End If


        ' Offset just past the wall record, for the caller to continue reading from.
        Return no
    End Function

    ''' <summary>
    ''' Appends one user-beam line to e: Ztop, Zbot and E, then I, ERC1 and ERC2, with DIVS between
    ''' fields and vbCrLf at the end.
    ''' </summary>
    Public Sub UserBeamToString(ByRef e As String, ByRef B As UserBeam, ByRef DIVS As String, ByRef MyVER As Double)
        e = e & CStr(B.Ztop) & DIVS & CStr(B.Zbot) & DIVS & CStr(B.E) & DIVS
        ' UserMatIndex and t are written only for version 8.148 and later, so whatever reads this
        ' line must take those two fields under the same version rule.
        If MyVER >= 8.148 Then
            e = e & CStr(B.UserMatIndex) & DIVS & CStr(B.t) & DIVS
        End If
        e = e & CStr(B.I) & DIVS & CStr(B.ERC1) & DIVS & CStr(B.ERC2) & vbCrLf

    End Sub

   
End Module
