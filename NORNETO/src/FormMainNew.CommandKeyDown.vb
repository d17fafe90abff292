' Handles key presses in the command text box of the main user control and turns the typed text
' into actions. When Enter is pressed, the text is first checked against a series of keyword
' commands. Some match the whole text exactly and others match a prefix. These commands toggle
' shared option flags, open estimate or editor forms, reset or rename stages, move design sections
' and save or open results. If a drawing tool is active in DeepCommandManager, the raw text is
' then parsed as a coordinate and fed into that tool's click sequence. ClickIs counts the points,
' ClickedX/ClickedY or PointSelectX/PointSelectY hold them, and an Enter that is not a coordinate
' finishes the polyline tools. Keyword commands mostly work on the parent section DESPROJ and
' tools on its parent nWall; paths that do not return early clear the box, redraw and finish in
' UpdateCurrentCommand.
Imports System.IO
Imports System.Xml.Serialization
Imports NORNETO.MODprojectInfo

Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Runs for every key pressed in MTXT_Command. Delete in an empty box goes to the mouse
    ''' handler, Enter runs keyword commands and then the active tool, and Backspace trims the text.
    ''' Many branches return with Exit Sub, which skips the shared tail that clears the box and
    ''' redraws, and also skips the final UpdateCurrentCommand call, so the result of each branch
    ''' depends on whether it returns early.
    ''' </summary>
    Public Sub MTXT_COMMAND_KD(sender As Object, ex As System.Windows.Forms.KeyEventArgs) Handles MTXT_Command.KeyDown
        '======================================================================================
        '<summary>
        ' This subroutine handles all keyboard presses at that current textbox!
        '</summary>
        '<remarks></remarks>
        '======================================================================================
        Select Case ex.KeyData
            ' F5 to F9 only leave this Select; they then take the same path as any other key that
            ' is neither Enter, Delete nor Backspace, which ends in UpdateCurrentCommand.
            Case Keys.F5
                Exit Select
            Case Keys.F6
                Exit Select
            Case Keys.F7
                Exit Select
            Case Keys.F8
                Exit Select
            Case Keys.F9
                Exit Select
        End Select

        '=================================================================================================
        Dim nLineIs As Integer, LIMIT As Integer, nWALLindex As Integer, I As Integer
        ' Many of these locals are reused for unrelated purposes by different commands: Section,
        ' Stage, nLineIs, LineNo, LineName, Layer and SFX each mean something different per
        ' branch. Visual Basic ignores case, so stage, section, RESPONSE and ItemStr used below
        ' are the same variables as Stage, Section, Response and itemStr declared here.
        Dim MyChar As Char, myCommand As String, Section As Integer, MyCommand2 As String, Layer As Integer
        Dim layerline As Integer, Layercur As Integer, SoilIs As Integer, xnew As Double, IsOK_To1 As Boolean
        Dim nWall As Integer, Stage As Integer, Response As Integer, MyState As Boolean, WallIndex As Integer
        Dim nSect As Integer, SFX As Double, SFY As Double, SFX2 As Double, SFY2 As Double, Foundlen As Integer
        Dim j As Integer, k As Integer, AnchorLen As Double, BFS As Double, prevlen As Integer, prevstart As Integer
        Dim myChars() As Char, nHelix As Integer, jj As Integer, kk As Integer, Message2 As String, RowClicked As Integer
        Dim MyMessageIs As String, REVVALUE As Integer, wall_x As Integer, wall_z As Integer, mysoil As Integer
        Dim LineName As String, width As Integer, TSlen As Integer, totallen As Integer, LastSect As Integer
        Dim MyMacro As String(), MaxSect As Integer, LineNo As Integer, SoilLwithin As Integer, sk As Double
        Dim CurrentSelSoil As Boolean, CursorIsOnWall As Boolean, SoilIsOnLayer As Integer, CMBuse As Boolean
        Dim S() As String, HLi As Integer, TLi As Integer, okk As Boolean, sf As Double
        Dim Vr As Double, Vl As Double, Ks As Boolean, StagesOK As Boolean, TieBn As Boolean, CircRadOK As Boolean
        Dim DesignPro As Boolean, General_Soil As MOD_SoilCodes.General_SoilCode
        Dim MX As Double, MZ As Double, MY As Double, isOK As Boolean, ifrom As Integer, issTRIN As Boolean
        Dim Xfrom As Double, itemStr As String, DespIsCalc As Boolean, DespUSes As Boolean, RET As Integer
        Dim FTR As Boolean, ToX As Double, isTruss As Boolean, MyFile As String, DesignArea As Double, XB(4) As Double
        Dim DATE_OF_FILE_SAVED As Date, YB() As Double, NAMEPROJ As String, IDNUMBER As String, RDIII As Double
        Dim DATECALC As String, DESPROJ As Integer, MidLayer As Integer, Toz As Double, nfrom As Integer, AddLo As Double
        Dim ONCORNER As Boolean, STARTFIX As Boolean, ENDFIX As Boolean, ValueIs As Double, nLS As Integer, StSt As String
        Dim FQ As Double, DMYFILE As String, UL As Boolean, isok2 As Boolean, UW As Double, UB As Double, TopX As Double
        Dim BottomX As Double, OKLZ As Boolean, UnSu As Integer, XLOST As Double, TblNo As Integer, Ks2 As Boolean
        Dim nTie As Integer, Xcoord As Double, Zcoord As Double, ZETA As Double, NS As Integer, Fs As Integer
        Dim OTHERBORING As Boolean, BH As Double, SECXX As Integer, DSINTW As Integer, SCALE1 As Double
        Dim LINEVAL As Double, CORNERFIXITY As Boolean, MySoilToolEXE As String, XMX() As Double
        Dim EvalX As Double, EvalY As Double, DeltaMultiKp As Double, CUV As Double, VCkas As Double
        Dim UpdateGrph As Boolean, calculated As Boolean, RESULTtext As String, LAYERTEMP As Integer

        '===============================================================================================
        Key.KeyD = ex.KeyData
        '===============================================================================================
        For i = 0 To DesignSections.GetUpperBound(0)
            ' LastSect ends as the largest stage upper bound found in any design section, starting
            ' from the Integer default of 0. For example, sections with 3 and 5 stages have upper
            ' bounds 2 and 4, so LastSect becomes 4. It later sizes the per-stage property names
            ' of a new custom layer line and is passed to Default_Footing.
            LastSect = Math.Max(LastSect, DesignSections(i).Stages.GetUpperBound(0))
        Next
        '===============================================================================================
        myCommand = MTXT_Command.Text.ToUpper
        '===============================================================================================


        LineName = myCommand

        ' KeyValue is the key code without modifier flags, unlike KeyData above, which keeps them.
        ' The Delete, Enter (13) and Backspace tests below use this code, so for example
        ' Shift+Enter is also treated as Enter.
        Key.KeyC = ex.KeyValue
        ' Stage starts as the current stage of the current section nSectionCur. The STR commands
        ' replace it with the last stage and MOVE DS reuses it as a section index, so later code
        ' in the same keypress sees the changed value.
        Stage = DesignSections(nSectionCur).StageCur


        ' IsOK_To1 says whether this stage has results. The drawing tools below test it, together
        ' with IsCalculated or DesignPro, to decide whether to warn before results are discarded.
        ' The RESULT command parser may overwrite it first with the flag it reads from the text.
        IsOK_To1 = DesignSections(nSectionCur).Stages(Stage).IsCalculated
        ' DesignPro says whether the whole current section is calculated; the water, pore
        ' pressure, layer, slope, soil nail facing and MSE tools use it in their warning test.
        DesignPro = DesignSections(nSectionCur).IsCalculated
        ' DESPROJ is the section index GetMyDSparent returns for nSectionCur. Most keyword
        ' commands work on DesignSections(DESPROJ). STR, GEN WEDGES and SECTION X use nSectionCur
        ' directly, and RESULTPOSITION reads nDesignSection.
        DESPROJ = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        '=======================================================================================================
        Try
            ' Delete in an empty command box sets UserIsPressingDeleteB and calls Me_MouseDown
            ' with Nothing as its event arguments, then returns without running
            ' UpdateCurrentCommand. If that call throws, the exception is swallowed and the key
            ' falls through to the non-Enter path below.
            If Key.KeyC = Keys.Delete And myCommand = "" Then
                UserIsPressingDeleteB = True
                Me.Me_MouseDown(Me, Nothing)
                Exit Sub
            End If
        Catch ex5 As Exception
        End Try
        ' Enter runs the typed text. All keyword tests below compare against the upper-cased text,
        ' so typed commands are case-insensitive, but spacing must match exactly, for example the
        ' single space after "=" in "SHOW DEBUG= TRUE".
        If Key.KeyC = 13 Then
            ' SHOW TEST and HIDE TEST switch the visibility and enabled state of GroupBox1
            ' together.
            If myCommand = "SHOW TEST" Then
                Me.GroupBox1.Visible = True
                Me.GroupBox1.Enabled = True
            End If
            If myCommand = "HIDE TEST" Then
                Me.GroupBox1.Visible = False
                Me.GroupBox1.Enabled = False
            End If
            ' These two commands set the shared ReadMetricSteelMemberDatabase flag in ModMain; any
            ' other spelling leaves it unchanged.
            If myCommand = "READMETRICDB= TRUE" Then
                ModMain.ReadMetricSteelMemberDatabase = True
            End If
            If myCommand = "READMETRICDB= FALSE" Then
                ModMain.ReadMetricSteelMemberDatabase = False
            End If
            ' Either spelling turns the debug messages on; the matching off commands are handled a
            ' few lines further down.
            If myCommand = "SHOW DEBUG= TRUE" Or myCommand = "SHOW DEBUG" Then ModMain.ShowDebugMsg = True
            ' Each of these enable commands only sets its module flag to True. HIDE TRENCH is the
            ' only command in this group that sets a flag back to False.
            If myCommand = "ENABLE SLOPE ITEMS" Then ModMain.EnableSlopeItems = True
            If myCommand = "ENABLE TRENCH" Then MOD_SlurryTrench.EnableTrench = True
            If myCommand = "ENABLE PILES" Then MOD_Piles.EnablePiles = True
            If myCommand = "HIDE TRENCH" Then MOD_SlurryTrench.EnableTrench = False

            ' STR LEFT and STR RIGHT run Calculate_DesignSectionWallCapacities on the current
            ' section for its last stage, using a freshly reset General_Soil code. They pass 0 for
            ' the left side and 1 for the right side as the section argument, with TXT_TEST3 as
            ' one of the arguments. Stage stays at the last stage for the rest of this keypress.
            If myCommand = "STR RIGHT" Or myCommand = "STR LEFT" Then
                Reset_SoilCode(General_Soil)
                stage = DesignSections(nSectionCur).Stages.GetUpperBound(0)
                section = 0
                If myCommand = "STR RIGHT" Then section = 1
                Calculate_DesignSectionWallCapacities(DesignSections(nSectionCur), General_Soil, stage, section, TXT_TEST3, nSectionCur, 0, DesignSections(nSectionCur).UseCustomLineMode)
            End If
            ' ERASE LAYER LINES turns off custom line mode for DESPROJ and drops its layer lines.
            ' Setting UpdateGrph makes the shared tail run ExamineAllLinks on nWall before
            ' redrawing.
            If myCommand = "ERASE LAYER LINES" Then
                DesignSections(DESPROJ).UseCustomLineMode = False
                Try
                    DesignSections(DESPROJ).LayerLines = Nothing
                Catch ex1 As Exception
                End Try
                UpdateGrph = True
            End If
            '===============================================================================================
            If myCommand = "SHOW DEBUG= FALSE" Or myCommand = "HIDE DEBUG" Then ModMain.ShowDebugMsg = False

            ' SHOW SLOPE and HIDE SLOPE set slot 18 of DrawMyResults, the same array the RESULT
            ' command writes by index.
            If myCommand = "SHOW SLOPE" Then ModMain.DrawMyResults(18) = True

            ' USE CAVER EXE sets the shared UseCaverEXE flag to True or False.
            If myCommand = "USE CAVER EXE= TRUE" Then UseCaverEXE = True
            If myCommand = "USE CAVER EXE= FALSE" Then UseCaverEXE = False

            If myCommand = "HIDE SLOPE" Then ModMain.DrawMyResults(18) = False
            ' KP ESTIMATE opens FRM_SelectKp for the first soil layer of DESPROJ's boring,
            ' Layers(1), since layer lists here are read from index 1. FQ is that soil's FR value.
            ' XLOST is the wall friction, taken from wall 0's DFrictionType when the stage uses
            ' wall friction.
            If myCommand = "KP ESTIMATE" Then
                SoilIs = ModBorings.Borings(DesignSections(DESPROJ).BoringIndex).Layers(1)
                FQ = MODsoils.Soils(SoilIs).FR
                XLOST = 0.0#
                If DesignSections(DESPROJ).Stages(Stage).UseWallFRP Then
                    Select Case DesignSections(DESPROJ).MyWall(0).DFrictionType
                        Case 0
                            XLOST = 0.0#
                        ' Friction type 1 takes DFRP as a percentage of FQ: with DFRP 50 and FQ
                        ' 30, XLOST is 15. Type 2 uses DFR as given, and type 0, or a stage
                        ' without wall friction, keeps 0.
                        Case 1
                            XLOST = DesignSections(DESPROJ).MyWall(0).DFRP * FQ / 100.0#
                        Case 2
                            XLOST = DesignSections(DESPROJ).MyWall(0).DFR
                    End Select
                End If
                ' When the stage has earthquake loading, the absolute values of both accelerations
                ' are passed. Otherwise EvalX and EvalY keep the Double default of 0 set when they
                ' were declared.
                If DesignSections(DESPROJ).Stages(Stage).EQ_Use Then
                    EvalX = Math.Abs(DesignSections(DESPROJ).Stages(Stage).EQ_ax)
                    EvalY = Math.Abs(DesignSections(DESPROJ).Stages(Stage).EQ_ay)
                End If
                ' DeltaMultiKp is not assigned anywhere in this method, so the form receives 0 for
                ' it. Nothing is read back from the form here.
                Dim p3 As New FRM_SelectKp(FQ, XLOST, DeltaMultiKp, 1, EvalX, EvalY)

            End If

            ' KA ESTIMATE follows the same steps as KP ESTIMATE and also passes the soil's
            ' cohesion c as CUV. VCkas is not assigned in this method, so it is passed as 0.
            If myCommand = "KA ESTIMATE" Then
                SoilIs = ModBorings.Borings(DesignSections(DESPROJ).BoringIndex).Layers(1)
                FQ = MODsoils.Soils(SoilIs).FR
                CUV = MODsoils.Soils(SoilIs).c
                XLOST = 0.0#
                If DesignSections(DESPROJ).Stages(Stage).UseWallFRP Then
                    Select Case DesignSections(DESPROJ).MyWall(0).DFrictionType
                        Case 0
                            XLOST = 0.0#
                        Case 1
                            XLOST = DesignSections(DESPROJ).MyWall(0).DFRP * FQ / 100.0#
                        Case 2
                            XLOST = DesignSections(DESPROJ).MyWall(0).DFR
                    End Select
                End If
                If DesignSections(DESPROJ).Stages(Stage).EQ_Use Then
                    EvalX = Math.Abs(DesignSections(DESPROJ).Stages(Stage).EQ_ax)
                    EvalY = Math.Abs(DesignSections(DESPROJ).Stages(Stage).EQ_ay)

                End If
                ' The values passed to FRM_SelectKa are FQ, XLOST, VCkas, the earthquake
                ' accelerations and CUV; nothing is read back from the form.
                Dim p2 As New FRM_SelectKa(FQ, XLOST, VCkas, 1, EvalX, EvalY, CUV, 1)

            End If

            '===============================================================================================
            If myCommand = "CONNECT SUPPORTS" Then
                ' CONNECT SUPPORTS returns at once if DESPROJ has no supports. This skips the
                ' shared tail, so the text stays in the box. It changes supports only when the
                ' section has a right wall.
                If DesignSections(DESPROJ).Supports Is Nothing Then Exit Sub
                If DesignSections(DESPROJ).UseRightWall Then
                    For j = 0 To DesignSections(DESPROJ).Supports.GetUpperBound(0)
                        ' Supports of type 1 or 3 are made to run from wall 0 to wall 1. Other
                        ' support types keep their wall indices.
                        If DesignSections(DESPROJ).Supports(j).Type = 3 Or DesignSections(DESPROJ).Supports(j).Type = 1 Then
                            DesignSections(DESPROJ).Supports(j).WallIndex = 0
                            DesignSections(DESPROJ).Supports(j).WallIndexEnd = 1
                        End If
                    Next j
                    ' Coordinates are rechecked first and lengths second, so the length pass works
                    ' on the updated coordinates of the reconnected supports.
                    Recheck_SupportCoord(DesignSections(DESPROJ).MyWall, DesignSections(DESPROJ).Supports, DesignSections(DESPROJ).Stages, DesignSections(DESPROJ))
                    Recheck_SupportLengths(DesignSections(DESPROJ).Supports, DesignSections(DESPROJ).MyWall, DesignSections(DESPROJ).Stages, DesignSections(DESPROJ).ProjectInfo, DesignSections(DESPROJ))
                    UpdateGrph = True
                End If
            End If
            '===============================================================================================
            If myCommand = "SAVE RESULTS" Then
                ' SAVE RESULTS calls SaveToFile with an empty path, a tab separator, MyVersion and
                ' the current time as text. It also passes a new ProgressBar that is never added
                ' to any form. The confirmation box runs once the call returns.
                Dim AA1 As New MOD_ResultsFile.ResultsFile, SU As New ProgressBar
                AA1.SaveToFile("", DesignSections, vbTab, MyVersion, Now.ToString(), SU)
                MsgBox("Results Saved", vbOKOnly, "Note: Results Saved")
            End If

            '===============================================================================================
            If myCommand = "OPEN RESULTS" Then
                ' OPEN RESULTS mirrors SAVE RESULTS through OpenFile. OKLZ is passed in, but this
                ' method never reads it afterwards.
                Dim AA1 As New MOD_ResultsFile.ResultsFile, SU As New ProgressBar
                AA1.OpenFile("", DesignSections, vbTab, MyVersion, Now.ToString(), SU, OKLZ)
                MsgBox("Results Retrieved", vbOKOnly, "Note: Results Retrieved")
            End If
            '===============================================================================================
            Try
                ' Substring(0, 12) throws for text shorter than 12 characters. The shared catch
                ' below swallows this, so short commands skip both graph commands and carry on.
                ' The same catch also covers the number parsing inside.
                If myCommand.Substring(0, 12) = "RESET GRAPHS" Then
                    LineNo = 200
                    Try
                        ' The number starts after "RESET GRAPHS ". "RESET GRAPHS 80" gives 80.
                        ' Plain "RESET GRAPHS" asks for Substring(13, -1), which throws, so LineNo
                        ' falls back to 125; non-numeric text also falls back to 125.
                        LineNo = CInt(myCommand.Substring(13, myCommand.Length - 13))
                    Catch ex1 As Exception
                        LineNo = 125
                    End Try
                    ' The data series settings are reset with LineNo first, then their
                    ' language-dependent part is refreshed for LangNumber.
                    ResetResultDataSeriesSettings(DrawResultsSettings, DrawMyResults, LineNo)
                    ResetResultDataSeriesSettingsLanguage(DrawResultsSettings, LangNumber)
                End If
                If myCommand.Substring(0, 12) = "STACK GRAPHS" Then

                    LineNo = 0
                    Try
                        ' "STACK GRAPHS 2" stores 2 in DESPROJ's StackDiagramsTypeL. A missing or
                        ' non-numeric value stores 0.
                        LineNo = CInt(myCommand.Substring(13, myCommand.Length - 13))
                    Catch ex1 As Exception
                        LineNo = 0
                    End Try
                    DesignSections(DESPROJ).StackDiagramsTypeL = LineNo

                End If
            Catch ex4 As Exception
            End Try


            Try
                ' Parses "RESULT n flag", which sets slot n of DrawMyResults. Text without a space
                ' makes Substring(0, -1) throw, which is swallowed.
                LineNo = LineName.IndexOf(" ")
                Message2 = LineName.Substring(0, LineNo)
                If Message2 = "RESULT" Then
                    ' For "RESULT 5 TRUE", the first space is at 6 and the second at 8. Section
                    ' becomes "5", which is converted implicitly to 5. The flag text is taken from
                    ' index 9 to the end as "TRUE", and DrawMyResults(5) is set to True.
                    nLineIs = LineName.IndexOf(" ", LineNo + 1) 'Find Section Delimiter!
                    ' "RESULT LEFT 3" also reaches this point, but converting "LEFT" to Integer
                    ' throws. The exception is swallowed, so that command falls through to its own
                    ' handler further down.
                    Section = LineName.Substring(LineNo + 1, nLineIs - LineNo - 1) 'Get result number!
                    LineNo = nLineIs + 1
                    nLineIs = LineName.Length
                    Message2 = LineName.Substring(LineNo, nLineIs - LineNo)
                    ' CBool accepts "TRUE" or "FALSE", and numeric text where 0 means False.
                    ' IsOK_To1 is overwritten here, which changes the reset-results warning test
                    ' of any tool branch reached later in the same keypress.
                    IsOK_To1 = CBool(Message2)
                    DrawMyResults(Section) = IsOK_To1
                End If
            Catch ex1 As Exception
            End Try
            '===============================================================================================
            Try
                ' SHOW SLOPE ALL sets Show_IntermediateSliceResults and returns before the shared
                ' tail, so the text stays in the command box.
                If myCommand = "SHOW SLOPE ALL= TRUE" Then
                    Show_IntermediateSliceResults = True
                    Exit Sub
                End If
                If myCommand = "SHOW SLOPE ALL= FALSE" Then
                    Show_IntermediateSliceResults = False
                    Exit Sub
                End If
            Catch ex3 As Exception
            End Try
            '===============================================================================================
            Try
                ' RENUMBER STAGES names each stage of DESPROJ with its bare index, giving "0", "1"
                ' and so on. It also names the right-wall stages when the section has a right
                ' wall, and sets the matching tab text.
                If myCommand = "RENUMBER STAGES" Then
                    LIMIT = DesignSections(DESPROJ).Stages.GetUpperBound(0)
                    For IS_ As Integer = 0 To LIMIT
                        DesignSections(DESPROJ).Stages(IS_).Name = CStr(IS_)
                        If DesignSections(DESPROJ).UseRightWall = True Then
                            DesignSections(DESPROJ).StagesR(IS_).Name = CStr(IS_)
                        End If
                        ' TabPages(IS_) must exist for every stage index. If there are fewer tabs
                        ' than stages, the exception stops the loop partway, with the earlier
                        ' stages already renamed, and skips the tree refresh below.
                        TBC_Stages.TabPages(IS_).Text = IS_.ToString
                    Next
                    UpdateGenTreeNow = True
                    Me.ParentForm.Invalidate()
                End If
                If myCommand = "RENAME STAGES" Then
                    LIMIT = DesignSections(DESPROJ).Stages.GetUpperBound(0)
                    For IS_ As Integer = 0 To LIMIT
                        ' RENAME STAGES gives "Stage n", or "Fase n" when LangNumber is 1.
                        ' Right-wall stages copy the left stage's name.
                        DesignSections(DESPROJ).Stages(IS_).Name = "Stage " + CStr(IS_)
                        If LangNumber = 1 Then DesignSections(DESPROJ).Stages(IS_).Name = "Fase " & CStr(IS_)
                        If DesignSections(DESPROJ).UseRightWall = True Then
                            DesignSections(DESPROJ).StagesR(IS_).Name = DesignSections(DESPROJ).Stages(IS_).Name
                        End If
                        ' The tab text is set to "Stage n" in every language, independent of the
                        ' stage name chosen above.
                        TBC_Stages.TabPages(IS_).Text = "Stage " & CStr(IS_)
                    Next
                    UpdateGenTreeNow = True
                    Me.ParentForm.Invalidate()
                End If
            Catch ex2 As Exception
            End Try
            '===============================================================================================
            Try
                If myCommand = "RESET CALCULATED" Then
                    ' RESET CALCULATED clears the results of DESPROJ only and returns before the
                    ' shared tail. Exact matching keeps it apart from RESET CALCULATED ALL below.
                    ResetCalculatedDesignSection(DesignSections(DESPROJ), False)
                    Me.ParentForm.Invalidate()
                    Exit Sub
                End If
            Catch ex3 As Exception
            End Try
            '===============================================================================================
            Try
                If myCommand = "RESET CALCULATED ALL" Then
                    ' RESET CALCULATED ALL clears the results of every design section, indices 0
                    ' to the upper bound, and then repaints the parent form.
                    LIMIT = DesignSections.GetUpperBound(0)
                    For IS_ As Integer = 0 To LIMIT
                        ResetCalculatedDesignSection(DesignSections(IS_), False)
                    Next
                    Me.ParentForm.Invalidate()
                    Exit Sub
                End If
            Catch ex3 As Exception
            End Try
            '===============================================================================================
            Try
                ' FULL FILE READ sets the shared UseFullFileRead flag to True or False; any other
                ' text after "=" leaves it unchanged.
                If myCommand = "FULL FILE READ= TRUE" Then
                    UseFullFileRead = True
                ElseIf myCommand = "FULL FILE READ= FALSE" Then
                    UseFullFileRead = False
                End If
            Catch ex2 As Exception
            End Try
            '===============================================================================================
            Try
                ' ENABLE HELICAL= TRUE only switches the flag on; no command in this method
                ' switches it off.
                If myCommand = "ENABLE HELICAL= TRUE" Then
                    EnableHelicalAnchors = True
                End If
            Catch ex2 As Exception
            End Try
            '===============================================================================================
            Try
                If myCommand = "SHOW HELICALS" Then
                    ' SHOW HELICALS constructs FRM_Helical with 0 and the DESPROJ index.
                    Dim kj As New FRM_Helical(0, DESPROJ)
                End If
            Catch ex2 As Exception
            End Try
            '===============================================================================================
            Try
                ' "ACTUALSCALE 50" takes the text from the first space, " 50", and CDbl converts
                ' it to 50 despite the leading space. The option flag is set before parsing, so
                ' bad numbers leave the flag on with the old scale. Text without a space makes
                ' Substring(-1, ...) throw. Any such exception jumps to the catch below and skips
                ' the remaining tests in this block.
                If myCommand.StartsWith("ACTUALSCALE") Then
                    OptionSetActualScale = True
                    nLineIs = myCommand.IndexOf(" ", 0)
                    SFX = CDbl(CStr(myCommand.Substring(nLineIs, myCommand.Length - nLineIs)))
                    ActualUserScale = SFX
                    Exit Sub
                End If
                ' DRAWSCALE only switches actual scale off; the stored ActualUserScale is kept for
                ' the next ACTUALSCALE.
                If myCommand.StartsWith("DRAWSCALE") Then
                    OptionSetActualScale = False
                    Exit Sub
                End If
                ' PAPERSTYLE is matched by prefix, so any text after "YES" or "NO" is ignored.
                If myCommand.StartsWith("PAPERSTYLE= YES") Then
                    OptionDrawPaperStyle = True
                    Exit Sub
                End If
                If myCommand.StartsWith("PAPERSTYLE= NO") Then
                    OptionDrawPaperStyle = False
                    Exit Sub
                End If
                ' RESULTSCALE parses its number from the first space in the same way as
                ' ACTUALSCALE and stores it in CustomResultUserScale.
                If myCommand.StartsWith("RESULTSCALE") Then
                    OptionSetCustomResultScale = True
                    nLineIs = myCommand.IndexOf(" ", 0)
                    SFX = CDbl(CStr(myCommand.Substring(nLineIs, myCommand.Length - nLineIs)))
                    CustomResultUserScale = SFX
                    Exit Sub
                End If
                ' RESULTPOSITION= YES places the left results at wall 0's X. It places the right
                ' results 10 units to the right of wall 0, or at wall 1's X when the section has a
                ' right wall. For example, wall 0 at X 5 with no right wall gives 5 and 15.
                If myCommand.StartsWith("RESULTPOSITION= YES") Then
                    OptionUseCustomResultPositions = True
                    PositionLeftWallResultsX = DesignSections(nDesignSection).MyWall(0).X
                    PositionRightWallResultsX = DesignSections(nDesignSection).MyWall(0).X + 10.0#
                    If DesignSections(nDesignSection).UseRightWall Then
                        PositionRightWallResultsX = DesignSections(nDesignSection).MyWall(1).X
                    End If
                    Exit Sub
                End If
                If myCommand.StartsWith("RESULTPOSITION= NO") Then
                    OptionUseCustomResultPositions = False
                    Exit Sub
                End If

                If myCommand.StartsWith("RESULT LEFT") Then
                    ' Searching for a space from index 9 skips the space after "RESULT". In
                    ' "RESULT LEFT 12.5" the space after LEFT is at 11, so " 12.5" is parsed as
                    ' 12.5. In "RESULT RIGHT 3" the space is at 12.
                    nLineIs = myCommand.IndexOf(" ", 9)
                    SFX = CDbl(CStr(myCommand.Substring(nLineIs, myCommand.Length - nLineIs)))
                    PositionLeftWallResultsX = SFX
                    Exit Sub
                End If
                If myCommand.StartsWith("RESULT RIGHT") Then
                    nLineIs = myCommand.IndexOf(" ", 9)
                    SFX = CDbl(CStr(myCommand.Substring(nLineIs, myCommand.Length - nLineIs)))
                    PositionRightWallResultsX = SFX
                    Exit Sub
                End If
                If myCommand.StartsWith("ENABLE USER GRAPHS") Then
                    EnableCustomUserGraphs = True
                    Exit Sub
                End If
            Catch ex1 As Exception

            End Try
            '===============================================================================================
            Try
                ' GEN WEDGES picks the section side from the end of the text: "0" or "1" chooses
                ' Section, and LEFT gives -1 while RIGHT gives +1. For example, "GEN WEDGES 1
                ' RIGHT" gives Section 1 and direction 1. A number ending in 0, such as "10 LEFT",
                ' also matches "0 LEFT". With no match, both stay at their default of 0.
                If myCommand.StartsWith("GEN WEDGES") Then
                    If myCommand.EndsWith("0 LEFT") Then
                        Section = 0
                        nLineIs = -1
                    End If
                    If myCommand.EndsWith("0 RIGHT") Then
                        Section = 0
                        nLineIs = 1
                    End If
                    If myCommand.EndsWith("1 LEFT") Then
                        Section = 1
                        nLineIs = -1
                    End If
                    If myCommand.EndsWith("1 RIGHT") Then
                        Section = 1
                        nLineIs = 1
                    End If
                    ' The wedge test runs on the current section nSectionCur for the current
                    ' stage. Unlike most blocks here, any exception is shown to the user in a
                    ' message box.
                    GenerateEquivalentKaKpTest(DesignSections(nSectionCur), Stage, Section, nLineIs, MODsoils.Soils)
                    Exit Sub
                End If
            Catch EX8 As Exception
                MsgBox(EX8.ToString)
            End Try
            '===============================================================================================
            If myCommand.StartsWith("SHOW BATCH") Then
                ' SHOW BATCH sets Show_BatchOptions and returns before the shared tail.
                Show_BatchOptions = True
                Exit Sub
            End If
            Try
                ' "SECTION X 12.5" has length 14, so 4 characters from index 10 give "12.5". The
                ' value is stored in the shared Xcur. Plain "SECTION X" asks for a length of -1,
                ' which throws and is swallowed.
                If myCommand.StartsWith("SECTION X") Then
                    Dim tempBoring As New ModBorings.Boring
                    Dim linescr As ModBorings.SurfaceLine = New ModBorings.SurfaceLine
                    nLineIs = myCommand.Length
                    RESPONSE = nLineIs - 10
                    MY = CDbl(myCommand.Substring(10, RESPONSE))
                    Xcur = MY
                    ' An equivalent boring is generated at that X for the current stage of
                    ' nSectionCur. Its layers from index 1 are listed with elevations rounded to 3
                    ' decimals and their soil names.
                    linescr.GenerateEquivalentBoringAtX(Stage, Xcur, DesignSections(nSectionCur), tempBoring, MODsoils.Soils)
                    RESULTtext = ""
                    For j = 1 To tempBoring.Layers.GetUpperBound(0)
                        RESULTtext = RESULTtext & "L" & j & ", EL: " & Math.Round(tempBoring.El(j), 3) & ", Type: " & Soils(tempBoring.Layers(j)).Name + vbNewLine
                    Next
                    MsgBox(RESULTtext, vbOKOnly, "Layer section at x=" & Xcur)
                    Exit Sub
                End If
            Catch ex2 As Exception
            End Try
            Try
                ' HELLO, CIAO and HELLO WORLD set EnableTeamPic and show a fixed credits message.
                ' The message is in Italian when LangNumber is 1 and in English otherwise. The
                ' command then returns before the shared tail.
                If myCommand = "HELLO" Or myCommand = "CIAO" Or myCommand = "HELLO WORLD" Then
                    EnableTeamPic = True
                    If LangNumber <> 1 Then
                        MyMessageIs = "DeepXcav 2011: Hello by the development team"
                        MyCommand2 = "The development team would like to thank you for using our software." + vbNewLine
                        MyCommand2 += "This program has been created with a lot of love and effort :)" + vbNewLine
                        MyCommand2 += "Example Software LLC: John Smith" + vbNewLine
                        MyCommand2 += "                      Jane Doe." + vbNewLine
                        MyCommand2 += "Sample Engineering S.R.L: Mark Taylor, Paul Green" + vbNewLine
                        MyCommand2 += "Partner Software:     Luke White, Anna Brown, Mary Black, Peter Gray" + vbNewLine
                        MyCommand2 += "Many thanks to everybody that also helped but is not mentioned here." + vbNewLine
                        MyCommand2 += "We wish that this program helps you finish this project soon so you "
                        MyCommand2 += "can enjoy you weekend by the sea or mountain more often :)" + vbNewLine

                        MsgBox(MyCommand2, vbOKOnly, MyMessageIs)
                    Else
                        MyMessageIs = "ParatiePlus: Un saluto dalla squadra di sviluppo di Paratie Plus 2011"
                        MyCommand2 = "La squadra di sviluppo ti ringrazia per aver scelto Paratie Plus 2011." + vbNewLine
                        MyCommand2 += "Questo programma è stato creato con amore e sacrificio dalle seguenti persone:" + vbNewLine
                        MyCommand2 += "Example Software LLC:" & vbTab & "John Smith" + vbNewLine
                        MyCommand2 += "                 " & vbTab & "Jane Doe" + vbNewLine
                        MyCommand2 += "Sample Engineering S.R.L.:" & vbTab & vbTab & "Mark Taylor, Paul Green" + vbNewLine
                        MyCommand2 += "Partner Software:" & vbTab & vbTab & "Peter Gray, Anna Brown, Luke White, Mary Black" + vbNewLine
                        MyCommand2 += "Grazie anche a tutte le persone che ci hanno aiutato ma che non sono qui menzionate." + vbNewLine
                        MyCommand2 += "Speriamo che Paratie Plus vi aiuti a terminare più velocemente il vostro lavoro in modo da godervi una meritata vacanza!"

                        MsgBox(MyCommand2, vbOKOnly, MyMessageIs)
                    End If
                    Exit Sub
                End If
            Catch ex1 As Exception
            End Try
            Try
                ' Text shorter than 7 characters makes Substring throw, and the catch swallows it,
                ' so short commands simply skip MOVE DS.
                ItemStr = myCommand.Substring(0, 7)
                If ItemStr = "MOVE DS" Then
                    ' "MOVE DS 2 TO 0" has its first "T" from index 8 at 10. " 2 " between index 7
                    ' and that T becomes 2, and " 0" after "TO" becomes 0. MoveDesignSection then
                    ' receives 2 and 0 through the reused Section and Stage variables.
                    nLineIs = myCommand.IndexOf("T", 8)
                    LineName = myCommand.Substring(7, nLineIs - 7)
                    Section = CInt(LineName)
                    LineName = myCommand.Substring(nLineIs + 2, myCommand.Length - nLineIs - 2)
                    Stage = CInt(LineName)
                    MoveDesignSection(DesignSections, Section, Stage)
                    ' After the move, the section tabs are renamed and the tree is refreshed, then
                    ' the handler returns before the shared tail.
                    MyMainForm.RenameSectionTabs()
                    UpdateGenTreeNow = True
                    If DESPROJ = Section Then
                        DESPROJ = Stage
                    ElseIf DESPROJ = Stage Then
                        DESPROJ = Section
                    End If
                    Me.ParentForm.Invalidate()
                    Exit Sub
                End If
            Catch ex1 As Exception
            End Try
            '==========================================================================================================================
            nWall = MOD_DesignSections.GetMyDSparent(DesignSections, DESPROJ)


            ' From here only the active tool runs, acting on nWall, the parent of DESPROJ. Each
            ' tool reads the raw, not upper-cased, text and asks TEXT_ToCoordinates for X, Y and
            ' Z. In the excavation tool, a parsed point is appended, while any Enter that does not
            ' parse, including an empty box, finishes the drawn line.
            If DeepCommandManager.IsActive("PushExcavate") Then

                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)

                If isok2 Then
                    '-----------------------------------------------------------------------------------------
                    If ClickIs = 0 Then UseClickedXY = True
                    ' ReDim Preserve grows both arrays to hold index ClickIs. After ClickIs has
                    ' been reset to 0, the next point shrinks them back to a single element, so a
                    ' new line starts with only that point.
                    ReDim Preserve ClickedX(ClickIs)
                    ReDim Preserve ClickedY(ClickIs)
                    ClickedX(ClickIs) = MX
                    ClickedY(ClickIs) = MY
                    ClickIs += 1
                    MTXT_Command.Text = ""
                    '-----------------------------------------------------------------------------------------
                Else
                    ' The excavation warns when the global IsCalculated flag or the stage's
                    ' IsOK_To1 is set. The tools further down test DesignPro instead of
                    ' IsCalculated.
                    If IsCalculated Or IsOK_To1 Then

                        If LangNumber <> 1 Then
                            MyCommand2 = "DeepXcav: Warning"
                            myCommand = "This action will reset project results." + vbNewLine
                            myCommand += "Do you want to proceed?"
                        Else
                            MyCommand2 = "ParatiePlus: Attenzione!"
                            myCommand = "Quest'azione azzererà i risultati." + vbNewLine
                            myCommand += "Vuoi proseguire?"
                        End If

                        Beep()
                        Response = MsgBox(myCommand, MsgBoxStyle.OkCancel, MyCommand2)
                        ' MsgBox returns 1 when OK is chosen. On Cancel, nothing changes: ClickIs
                        ' and the points stay, and the tool stays active, so more points can be
                        ' added before Enter is pressed again.
                        If Response = 1 Then
                            IsCalculated = False
                            DesignSections(nWall).Stages(stage).IsCalculated = False
                            ClickIs = 0
                            ' ClickIs is reset before excavating, but ClickedX and ClickedY still
                            ' hold the points passed to PerformExcavation. The right side is
                            ' excavated from StagesR and wall 1 only when the section has a right
                            ' wall and at least two walls.
                            PerformExcavation(stage, DesignSections(nWall).Stages(stage), DesignSections(nWall).MyWall(0), ClickedX, ClickedY)
                            If DesignSections(nWall).UseRightWall And DesignSections(nWall).MyWall.GetUpperBound(0) > 0 Then PerformExcavation(stage, DesignSections(nWall).StagesR(stage), DesignSections(nWall).MyWall(1), ClickedX, ClickedY)
                            ' Surface loads are adjusted once, after both sides. UpdateGrph makes
                            ' the tail run ExamineAllLinks. The excavation does not call
                            ' ResetAllCommand, so the tool stays active for another line.
                            AdjustSurfaceLoads(DesignSections(nWall))
                            UpdateGrph = True
                            UpdateTreeAll = False
                            UpdateTreeItem = 0
                            UpdateGenTreeNow = True
                        End If
                    Else
                        ' Without results, no prompt is shown and the same excavation runs
                        ' directly, also clearing the stage's IsCalculated flag.
                        ClickIs = 0
                        IsCalculated = False
                        DesignSections(nWall).Stages(stage).IsCalculated = False
                        PerformExcavation(stage, DesignSections(nWall).Stages(stage), DesignSections(nWall).MyWall(0), ClickedX, ClickedY)
                        If DesignSections(nWall).UseRightWall And DesignSections(nWall).MyWall.GetUpperBound(0) > 0 Then PerformExcavation(stage, DesignSections(nWall).StagesR(stage), DesignSections(nWall).MyWall(1), ClickedX, ClickedY)
                        AdjustSurfaceLoads(DesignSections(nWall))
                        UpdateGrph = True
                        UpdateTreeAll = False
                        UpdateTreeItem = 0
                        UpdateGenTreeNow = True
                    End If
                End If

            ElseIf DeepCommandManager.IsActive("PushBackfill") Then
                ' The backfill tool collects points and finishes the line in the same way as
                ' excavation, calling PerformBackfill for the left stage with wall 0 and, when the
                ' section has a right wall, for StagesR with wall 1.
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    '-----------------------------------------------------------------------------------------
                    If ClickIs = 0 Then UseClickedXY = True
                    ReDim Preserve ClickedX(ClickIs)
                    ReDim Preserve ClickedY(ClickIs)
                    ClickedX(ClickIs) = MX
                    ClickedY(ClickIs) = MY
                    ClickIs += 1
                    MTXT_Command.Text = ""
                    '-----------------------------------------------------------------------------------------
                Else
                    If IsCalculated Or IsOK_To1 Then

                        If LangNumber <> 1 Then
                            MyCommand2 = "DeepXcav: Warning"
                            myCommand = "This action will reset project results." + vbNewLine
                            myCommand += "Do you want to proceed?"
                        Else
                            MyCommand2 = "ParatiePlus: Attenzione!"
                            myCommand = "Quest'azione azzererà i risultati." + vbNewLine
                            myCommand += "Vuoi proseguire?"
                        End If

                        Beep()
                        Response = MsgBox(myCommand, MsgBoxStyle.OkCancel, MyCommand2)
                        ' On OK, the backfill resets ClickIs and the calculated flags before
                        ' filling. IsOK_To1 is only a local copy, so clearing it does not change
                        ' the stored stage.
                        If Response = 1 Then
                            ClickIs = 0
                            IsCalculated = False
                            IsOK_To1 = False
                            PerformBackfill(stage, DesignSections(nWall).Stages(stage), DesignSections(nWall).MyWall(0), ClickedX, ClickedY)
                            If DesignSections(nWall).UseRightWall Then PerformBackfill(stage, DesignSections(nWall).StagesR(stage), DesignSections(nWall).MyWall(1), ClickedX, ClickedY)
                            AdjustSurfaceLoads(DesignSections(nWall))
                            UpdateGrph = True
                            UpdateTreeAll = False
                            UpdateTreeItem = 0
                            UpdateGenTreeNow = True
                        End If
                    Else
                        ' Without results, the backfill runs without a prompt and leaves the
                        ' calculated flags as they are. The tool is not reset, as with excavation.
                        ClickIs = 0

                        PerformBackfill(stage, DesignSections(nWall).Stages(stage), DesignSections(nWall).MyWall(0), ClickedX, ClickedY)
                        If DesignSections(nWall).UseRightWall Then PerformBackfill(stage, DesignSections(nWall).StagesR(stage), DesignSections(nWall).MyWall(1), ClickedX, ClickedY)
                        AdjustSurfaceLoads(DesignSections(nWall))
                        UpdateGrph = True
                        UpdateTreeAll = False
                        UpdateTreeItem = 0
                        UpdateGenTreeNow = True
                    End If
                End If

                '############################***######################################
            ElseIf DeepCommandManager.IsActive("PushDrawWater") Then
                ' The water tool collects points in the same way; an Enter that does not parse
                ' turns them into a custom water surface for the current stage.
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    '-----------------------------------------------------------------------------------------
                    If ClickIs = 0 Then UseClickedXY = True
                    ReDim Preserve ClickedX(ClickIs)
                    ReDim Preserve ClickedY(ClickIs)
                    ClickedX(ClickIs) = MX
                    ClickedY(ClickIs) = MY
                    ClickIs += 1
                    MTXT_Command.Text = ""
                    '-----------------------------------------------------------------------------------------
                Else
                    ' Response is preset to OK, so when neither the section nor the stage has
                    ' results, no prompt is shown and the surface is built directly.
                    Response = 1
                    If DesignPro Or IsOK_To1 Then
                        If LangNumber <> 1 Then
                            MyCommand2 = "DeepXcav: Warning"
                            myCommand = "This action will reset project results." + vbNewLine
                            myCommand += "Do you want to proceed?"
                        Else
                            MyCommand2 = "ParatiePlus: Attenzione!"
                            myCommand = "Quest'azione azzererà i risultati." + vbNewLine
                            myCommand += "Vuoi proseguire?"
                        End If
                        Beep()
                        Response = MsgBox(myCommand, MsgBoxStyle.OkCancel, MyCommand2)
                    End If
                    If Response = 1 Then
                        ClickIs = 0
                        IsCalculated = False
                        IsOK_To1 = False
                        nLineIs = DesignSections(nWall).Stages.GetUpperBound(0)
                        ' CustomSurface is resized to one entry per stage while keeping the other
                        ' stages' lines. With stage upper bound 4 it holds 5 entries, and the
                        ' current stage's slot gets a new line built from the clicked points,
                        ' limited by the project's Left and Right values passed in.
                        ReDim Preserve DesignSections(nWall).Water(0).CustomSurface(nLineIs)
                        DesignSections(nWall).Water(0).CustomSurface(stage) = New ModBorings.SurfaceLine
                        DesignSections(nWall).Water(0).CustomSurface(stage).GenerateFromXYvalues(ClickedX, ClickedY, True, DesignSections(nWall).ProjectInfo.Left, DesignSections(nWall).ProjectInfo.Right)
                        If DesignSections(nWall).UseRightWall Then
                            ReDim Preserve DesignSections(nWall).Water(1).CustomSurface(nLineIs)
                            DesignSections(nWall).Water(1).CustomSurface(stage) = New ModBorings.SurfaceLine

                            ' With a right wall, water(1) gets its own new line, which Copy fills
                            ' from the left side's line instead of building it again from the
                            ' points.
                            DesignSections(nWall).Water(0).CustomSurface(stage).Copy(DesignSections(nWall).Water(0).CustomSurface(stage), DesignSections(nWall).Water(1).CustomSurface(stage))
                        End If

                        ' The user is asked only when this stage does not yet use a custom
                        ' surface. Yes turns it on for the left side and, with a right wall, for
                        ' the right side as well.
                        If DesignSections(nWall).Water(0).UseCustomSurface(stage) = False Then
                            If LangNumber = 1 Then
                                myCommand = "Si desidera utilizzare la falda personalizzata?"
                                MyCommand2 = "ParatiePlus: Avviso"
                            Else
                                myCommand = "Would you like to use this custom water surface?"
                                MyCommand2 = "Option: Use custom water surface?"
                            End If

                            If MsgBox(myCommand, MsgBoxStyle.YesNo, MyCommand2) = MsgBoxResult.Yes Then
                                DesignSections(nWall).Water(0).UseCustomSurface(stage) = True
                                If DesignSections(nWall).UseRightWall Then DesignSections(nWall).Water(1).UseCustomSurface(stage) = True
                            End If
                        End If
                    End If
                    ' Whether OK or Cancel was chosen, ClickIs returns to 0 and the tool ends, so
                    ' a cancelled line is discarded.
                    DeepCommandManager.ResetAllCommand()
                    ClickIs = 0
                    UpdateGrph = True
                    UpdateTreeAll = False
                    UpdateTreeItem = 0
                    UpdateGenTreeNow = True
                End If
                '############################***######################################
            ElseIf DeepCommandManager.IsActive("PushDrawWaterPorePressureLine") Then
                ' The pore pressure tool collects points like the water tool; an Enter that does
                ' not parse appends a new pore pressure line to the section.
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    '-----------------------------------------------------------------------------------------
                    If ClickIs = 0 Then UseClickedXY = True
                    ReDim Preserve ClickedX(ClickIs)
                    ReDim Preserve ClickedY(ClickIs)
                    ClickedX(ClickIs) = MX
                    ClickedY(ClickIs) = MY
                    ClickIs += 1
                    '-----------------------------------------------------------------------------------------
                Else
                    Response = 1
                    If DesignPro Or IsOK_To1 Then
                        If LangNumber <> 1 Then
                            MyCommand2 = "DeepXcav: Warning"
                            myCommand = "This action will reset project results." + vbNewLine
                            myCommand += "Do you want to proceed?"
                        Else
                            MyCommand2 = "ParatiePlus: Attenzione!"
                            myCommand = "Quest'azione azzererà i risultati." + vbNewLine
                            myCommand += "Vuoi proseguire?"
                        End If

                        Beep()
                        Response = MsgBox(myCommand, MsgBoxStyle.OkCancel, MyCommand2)
                    End If
                    If Response = 1 Then
                        ClickIs = 0
                        IsCalculated = False
                        IsOK_To1 = False
                        nLineIs = DesignSections(nWall).Stages.GetUpperBound(0)
                        ' The append pattern used by the next tools: Nothing gives -1, the
                        ' increment makes it 0, and ReDim Preserve creates or extends the array,
                        ' so the new line always takes the last index.
                        If DesignSections(nWall).PorePressureLines Is Nothing Then
                            Layer = -1
                        Else
                            Layer = DesignSections(nWall).PorePressureLines.GetUpperBound(0)
                        End If
                        Layer += 1
                        ReDim Preserve DesignSections(nWall).PorePressureLines(Layer)
                        DesignSections(nWall).PorePressureLines(Layer) = New ModBorings.SurfaceLine
                        DesignSections(nWall).PorePressureLines(Layer).GenerateFromXYvalues(ClickedX, ClickedY, True, DesignSections(nWall).ProjectInfo.Left, DesignSections(nWall).ProjectInfo.Right)
                        ' GeneralType 3 marks the line as a pore pressure line. Its per-stage
                        ' property names are sized from the stage upper bound, it starts with no
                        ' parameters used, and its first property name is set to the water
                        ' pressure label.
                        DesignSections(nWall).PorePressureLines(Layer).GeneralType = 3 'Pore pressure line!
                        DesignSections(nWall).PorePressureLines(Layer).ResetPropertyNamesIndexST(nLineIs)
                        DesignSections(nWall).PorePressureLines(Layer).ParametersUsed = 0
                        DesignSections(nWall).PorePressureLines(Layer).PropertyNames(0) = "Water pressure u"


                        ' Only when the current stage is not yet in pore pressure line mode is the
                        ' user asked, in English only, whether to switch. Yes sets it for the left
                        ' side and, with a right wall, for the right side.
                        If DesignSections(nWall).Water(0).UsePorePressureLines(stage) = False Then
                            myCommand = "Would you like to switch to the pore pressure line mode?"
                            MyCommand2 = "Option: Use pore pressure lines?"

                            If MsgBox(myCommand, MsgBoxStyle.YesNo, MyCommand2) = MsgBoxResult.Yes Then
                                DesignSections(nWall).Water(0).UsePorePressureLines(stage) = True
                                If DesignSections(nWall).UseRightWall Then DesignSections(nWall).Water(1).UsePorePressureLines(stage) = True
                            End If
                        End If


                    End If
                    ClickIs = 0
                    '############################***######################################
                    DeepCommandManager.ResetAllCommand()
                    UpdateGrph = True
                    UpdateTreeAll = False
                    UpdateTreeItem = 0
                    UpdateGenTreeNow = True
                End If
                '############################***######################################
            ElseIf DeepCommandManager.IsActive("PushDrawCustomLayer") Then
                ' The custom layer tool collects points like the water tool; an Enter that does
                ' not parse builds a new layer line and inserts it among the section's layer
                ' lines.
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    '-----------------------------------------------------------------------------------------
                    If ClickIs = 0 Then UseClickedXY = True
                    ReDim Preserve ClickedX(ClickIs)
                    ReDim Preserve ClickedY(ClickIs)
                    ClickedX(ClickIs) = MX
                    ClickedY(ClickIs) = MY
                    ClickIs += 1
                    '-----------------------------------------------------------------------------------------
                Else
                    Response = 1
                    If (DesignPro) Or IsOK_To1 Then
                        If LangNumber <> 1 Then
                            MyCommand2 = "DeepXcav: Warning"
                            myCommand = "This action will reset project results." + vbNewLine
                            myCommand += "Do you want to proceed?"
                        Else
                            MyCommand2 = "ParatiePlus: Attenzione!"
                            myCommand = "Quest'azione azzererà i risultati." + vbNewLine
                            myCommand += "Vuoi proseguire?"
                        End If
                        Beep()
                        Response = MsgBox(myCommand, MsgBoxStyle.OkCancel, MyCommand2)
                    End If
                    If Response = 1 Then
                        ClickIs = 0
                        IsCalculated = False
                        IsOK_To1 = False
                        nLineIs = DesignSections(nWall).Stages.GetUpperBound(0)

                        Dim TempLine As New ModBorings.SurfaceLine
                        ' The temporary line is built from the clicked points, limited by the
                        ' project's Left and Right, then marked as a layer line with GeneralType 1
                        ' and Index 1.
                        TempLine.GenerateFromXYvalues(ClickedX, ClickedY, True, DesignSections(nWall).ProjectInfo.Left, DesignSections(nWall).ProjectInfo.Right)
                        TempLine.Index = 1
                        TempLine.GeneralType = 1 'layer line!

                        'sampling the layer
                        If DesignSections(nWall).LayerLines Is Nothing Then GenerateSurfaceLines(DesignSections(nWall))
                        ' If the section had no layer lines, GenerateSurfaceLines builds them
                        ' first so there is an array to insert into. Custom line mode is switched
                        ' on in either case.
                        DesignSections(nWall).UseCustomLineMode = True

                        ' The insertion index is the layer found at the first clicked point for
                        ' this stage. A negative result becomes 0, so a point outside any layer
                        ' still gives index 0, and the name then reads "New layer 0".
                        Layer = LayerAt_XYZ(stage, ClickedX(0), ClickedY(0), DesignSections(nWall).Stages(stage), ModBorings.Borings(DesignSections(nWall).BoringIndex), DesignSections(nWall).MyWall(0), DesignSections(nWall), True)
                        Layer = Math.Max(Layer, 0)
                        TempLine.MyName = "New layer " & CStr(Layer)

                        TempLine.ResetPropertyNamesIndexST(LastSect)
                        ' The line is inserted at index Layer, and the editor then receives
                        ' LayerLines(Layer), the same index. Links are examined straight away, and
                        ' again in the tail because UpdateGrph is set.
                        TempLine.InsertInArray(DesignSections(nWall).LayerLines, Layer, TempLine)
                        Dim f_1 As New FRM_EditSurfaceLine(DesignSections(nWall).LayerLines(Layer), DesignSections(nWall), nWall, stage)
                        MOD_DesignSections.ExamineAllLinks(nWall, DesignSections)

                    End If
                    ClickIs = 0
                    DeepCommandManager.ResetAllCommand()
                    UpdateGrph = True
                    UpdateTreeAll = False
                    UpdateTreeItem = 0
                    UpdateGenTreeNow = True
                End If
            ElseIf DeepCommandManager.IsActive("PushDrawCustomSlope") Then
                ' The custom slope tool collects points; an Enter that does not parse appends a
                ' user failure surface to the current stage's CustomSlopeSurface list.
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    '-----------------------------------------------------------------------------------------
                    If ClickIs = 0 Then UseClickedXY = True
                    ReDim Preserve ClickedX(ClickIs)
                    ReDim Preserve ClickedY(ClickIs)
                    ClickedX(ClickIs) = MX
                    ClickedY(ClickIs) = MY
                    ClickIs += 1
                    '-----------------------------------------------------------------------------------------
                Else
                    Response = 1
                    If (DesignPro) Or IsOK_To1 Then

                        If LangNumber <> 1 Then
                            MyCommand2 = "DeepXcav: Warning"
                            myCommand = "This action will reset project results." + vbNewLine
                            myCommand += "Do you want to proceed?"
                        Else
                            MyCommand2 = "ParatiePlus: Attenzione!"
                            myCommand = "Quest'azione azzererà i risultati." + vbNewLine
                            myCommand += "Vuoi proseguire?"
                        End If
                        Beep()
                        Response = MsgBox(myCommand, MsgBoxStyle.OkCancel, MyCommand2)
                    End If
                    If Response = 1 Then
                        ClickIs = 0
                        IsCalculated = False
                        IsOK_To1 = False
                        nLineIs = DesignSections(nWall).Stages.GetUpperBound(0)
                        If DesignSections(nWall).Stages(stage).CustomSlopeSurface Is Nothing Then
                            Layer = -1
                        Else
                            Layer = DesignSections(nWall).Stages(stage).CustomSlopeSurface.GetUpperBound(0)
                        End If
                        Layer += 1
                        ReDim Preserve DesignSections(nWall).Stages(stage).CustomSlopeSurface(Layer)
                        DesignSections(nWall).Stages(stage).CustomSlopeSurface(Layer) = New ModBorings.SurfaceLine
                        ' Unlike the water and layer lines, this line is built with False as the
                        ' third argument, and GeneralType 2 marks it as a failure surface.
                        DesignSections(nWall).Stages(stage).CustomSlopeSurface(Layer).GenerateFromXYvalues(ClickedX, ClickedY, False, DesignSections(nWall).ProjectInfo.Left, DesignSections(nWall).ProjectInfo.Right)
                        DesignSections(nWall).Stages(stage).CustomSlopeSurface(Layer).GeneralType = 2 'Custom failure surface
                        DesignSections(nWall).Stages(stage).CustomSlopeSurface(Layer).MyName = "User specified failure surface"

                        Dim f_2 As New FRM_EditSurfaceLine(DesignSections(nWall).Stages(stage).CustomSlopeSurface(Layer), DesignSections(nWall), nWall, Section)

                        ' If the slope analysis does not yet use user surfaces, the user is asked
                        ' whether to turn that on for SlopeSR(0).
                        If DesignSections(nWall).SlopeSR(0).UseUserSurface = False Then
                            myCommand = "Would you like to use the user specified slope failure surfaces in the slope stability analysis"
                            MyCommand2 = "Option: Use user specified surfaces?"

                            If MsgBox(myCommand, MsgBoxStyle.YesNo, MyCommand2) = MsgBoxResult.Yes Then
                                DesignSections(nWall).SlopeSR(0).UseUserSurface = True
                            End If
                        End If

                    End If
                    ClickIs = 0
                    DeepCommandManager.ResetAllCommand()
                    UpdateGrph = True
                    UpdateTreeAll = False
                    UpdateTreeItem = 0
                    UpdateGenTreeNow = True

                End If

            ElseIf DeepCommandManager.IsActive("PushAddSoilNailingFace") Then
                ' The soil nail facing tool collects points; an Enter that does not parse appends
                ' a facing sized for all stages and builds it from the clicked line.
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    '-----------------------------------------------------------------------------------------
                    If ClickIs = 0 Then UseClickedXY = True
                    ReDim Preserve ClickedX(ClickIs)
                    ReDim Preserve ClickedY(ClickIs)
                    ClickedX(ClickIs) = MX
                    ClickedY(ClickIs) = MY
                    ClickIs += 1
                    '-----------------------------------------------------------------------------------------
                Else
                    Response = 1
                    If (DesignPro) Or IsOK_To1 Then

                        If LangNumber <> 1 Then
                            MyCommand2 = "DeepXcav: Warning"
                            myCommand = "This action will reset project results." + vbNewLine
                            myCommand += "Do you want to proceed?"
                        Else
                            MyCommand2 = "ParatiePlus: Attenzione!"
                            myCommand = "Quest'azione azzererà i risultati." + vbNewLine
                            myCommand += "Vuoi proseguire?"
                        End If
                        Beep()
                        Response = MsgBox(myCommand, MsgBoxStyle.OkCancel, MyCommand2)
                    End If
                    If Response = 1 Then
                        ClickIs = 0
                        IsCalculated = False
                        IsOK_To1 = False
                        nLineIs = DesignSections(nWall).Stages.GetUpperBound(0)
                        If DesignSections(nWall).SoilNailFacings Is Nothing Then
                            Layer = -1
                        Else
                            Layer = DesignSections(nWall).SoilNailFacings.GetUpperBound(0)
                        End If
                        Layer += 1
                        ReDim Preserve DesignSections(nWall).SoilNailFacings(Layer)
                        DesignSections(nWall).SoilNailFacings(Layer) = New MOD_SlopeStabl.SoilNailFacing(DesignSections(nWall).Stages.GetUpperBound(0))
                        DesignSections(nWall).SoilNailFacings(Layer).GenerateFromLine(ClickedX, ClickedY, Section)
                        DesignSections(nWall).SoilNailFacings(Layer).Type = 0 'Soil Nail Facing line
                        DesignSections(nWall).SoilNailFacings(Layer).Name = "Soil nail facing"

                        ' The editor works on the facing's line L, and only after that is its
                        ' drawing line generated.
                        Dim f_3 As New FRM_EditSurfaceLine(DesignSections(nWall).SoilNailFacings(Layer).L, DesignSections(nWall), nWall, Section)
                        DesignSections(nWall).SoilNailFacings(Layer).GenerateDrawingLine()

                    End If
                    ClickIs = 0
                    DeepCommandManager.ResetAllCommand()
                    UpdateGrph = True
                    UpdateTreeAll = False
                    UpdateTreeItem = 0
                    UpdateGenTreeNow = True

                End If

            ElseIf DeepCommandManager.IsActive("PushAddMSEWall") Then
                ' The MSE wall tool stores points, but after the third point ClickIs wraps to 0. A
                ' fourth point therefore shrinks both arrays back to one element holding only that
                ' point.
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    '-----------------------------------------------------------------------------------------
                    If ClickIs = 0 Then UseClickedXY = True
                    ReDim Preserve ClickedX(ClickIs)
                    ReDim Preserve ClickedY(ClickIs)
                    ClickedX(ClickIs) = MX
                    ClickedY(ClickIs) = MY
                    ClickIs += 1
                    If ClickIs = 3 Then ClickIs = 0
                    ' Adding a point returns at once, so the command box keeps the typed
                    ' coordinates and UpdateCurrentCommand is not called.
                    Exit Sub
                    '-----------------------------------------------------------------------------------------
                Else
                    Response = 1
                    If (DesignPro) Or IsOK_To1 Then

                        If LangNumber <> 1 Then
                            MyCommand2 = "DeepXcav: Warning"
                            myCommand = "This action will reset project results." + vbNewLine
                            myCommand += "Do you want to proceed?"
                        Else
                            MyCommand2 = "ParatiePlus: Attenzione!"
                            myCommand = "Quest'azione azzererà i risultati." + vbNewLine
                            myCommand += "Vuoi proseguire?"
                        End If
                        Beep()
                        Response = MsgBox(myCommand, MsgBoxStyle.OkCancel, MyCommand2)
                    End If
                    If Response = 1 Then
                        ClickIs = 0
                        IsCalculated = False
                        IsOK_To1 = False
                        nLineIs = DesignSections(nWall).Stages.GetUpperBound(0)
                        If DesignSections(nWall).MSEwalls Is Nothing Then
                            Layer = -1
                        Else
                            Layer = DesignSections(nWall).MSEwalls.GetUpperBound(0)
                        End If
                        Layer += 1
                        ReDim Preserve DesignSections(nWall).MSEwalls(Layer)
                        DesignSections(nWall).MSEwalls(Layer) = New MOD_MSE.MSEwall
                        ' The block wall is generated from the stored points for the current
                        ' stage, given WallType 1 and named with its array index, such as "MSE
                        ' wall 0". Then FRM_MseWall is constructed on it.
                        DesignSections(nWall).MSEwalls(Layer).GenerateBlockWallFromUserPoints(ClickedX, ClickedY, DesignSections(nWall), stage)
                        DesignSections(nWall).MSEwalls(Layer).WallType = 1

                        DesignSections(nWall).MSEwalls(Layer).Name = "MSE wall " & CStr(Layer)
                        With DesignSections(nWall).MSEwalls(Layer)
                            Dim f_4 As New FRM_MseWall(DesignSections(nWall).MSEwalls(Layer))
                        End With
                    End If
                    ClickIs = 0
                    DeepCommandManager.ResetAllCommand()
                    UpdateGrph = True
                    UpdateTreeAll = False
                    UpdateTreeItem = 0
                    UpdateGenTreeNow = True
                End If

            ElseIf DeepCommandManager.IsActive("PushAddSurcharge") Then
                ' A surface surcharge takes two clicks. The first must not be on a wall and is
                ' stored in PointSelectX(1) and PointSelectY(1); a first click on a wall resets
                ' the counter.
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    ClickIs += 1
                    If ClickIs = 1 Then
                        Xcur = MX
                        Zcur = MY
                        SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, False, True, stage)
                        If SECXX < 0 Then
                            PointSelectX(1) = MX
                            PointSelectY(1) = MY
                            Exit Sub
                        Else
                            ClickIs = 0
                            Exit Sub
                        End If
                    End If


                    If ClickIs >= 2 Then
                        Xcur = MX
                        Zcur = MY
                        ' The second point is accepted when it is off every wall or lies exactly
                        ' at wall 0's X. Wall detection here is called with flags opposite to the
                        ' first click.
                        SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, True, False, stage)
                        If SECXX < 0 Or Xcur = DesignSections(nWall).MyWall(0).X Then
                            ' Both points must be on the same side of wall 0. For example, with
                            ' wall 0 at X 10, a first point at 12 and a second at 8 is rejected.
                            ' ClickIs stays at 2 or more, so the next point is again treated as
                            ' the second.
                            If PointSelectX(1) > DesignSections(nWall).MyWall(0).X And Xcur < DesignSections(nWall).MyWall(0).X Then
                                MsgBox("Second surcharge point must be on right side of wall.")
                                Exit Sub
                            End If
                            If PointSelectX(1) < DesignSections(nWall).MyWall(0).X And Xcur > DesignSections(nWall).MyWall(0).X Then
                                MsgBox("Second surcharge point must be on left side of wall.")
                                Exit Sub
                            End If
                            PointSelectX(2) = MX
                            PointSelectY(2) = MY
                            Try
                                ' The surcharge is added between the two points with starting
                                ' values 1.0 and 0.0. Any exception is swallowed, and the tool
                                ' still ends.
                                AddNewSurfaceSurcharge(DesignSections(nWall).Surcharges, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2), 1.0#, 0.0#, nWall)
                            Catch ex5 As Exception
                            End Try
                            ClickIs = 0
                            DrawRoutines123()
                            DeepCommandManager.ResetAllCommand()
                            UpdateGrph = True
                            UpdateTreeAll = False
                            UpdateTreeItem = 0
                            UpdateGenTreeNow = True
                            Exit Sub
                        End If
                    End If
                End If

            ElseIf DeepCommandManager.IsActive("PushAddPointLoad") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, False, True, stage)
                    ClickIs += 1
                    ' A point load needs one click off the walls. It is added as a surface line
                    ' load with starting values 1.0 and 0.0, and the handler returns.
                    If ClickIs = 1 Then
                        Xcur = MX
                        Zcur = MY
                        SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, False, True, stage)
                        If SECXX < 0 Then
                            PointSelectX(1) = MX
                            PointSelectY(1) = MY
                            UpdateGrph = True
                            UpdateTreeAll = False
                            UpdateTreeItem = 0
                            UpdateGenTreeNow = True
                            Try
                                AddNewSurfaceLineLoad(DesignSections(nWall).LineLoads, False, PointSelectX(1), PointSelectY(1), 1.0#, 0.0#, nWall)
                                ClickIs = 0
                                DeepCommandManager.ResetAllCommand()
                                Exit Sub
                            Catch ex6 As Exception
                                ' If the first attempt throws, the line loads are resized to the
                                ' section's stage count and the add is retried with True as its
                                ' second argument.
                                ClickIs = 0
                                RedimMyLineLoads(DesignSections(nWall).LineLoads, DesignSections(nWall).Stages.GetUpperBound(0))
                                AddNewSurfaceLineLoad(DesignSections(nWall).LineLoads, True, PointSelectX(1), PointSelectY(1), 1.0#, 0.0#, nWall)
                                DeepCommandManager.ResetAllCommand()
                                Exit Sub
                            End Try
                        End If
                    End If
                End If

            ElseIf DeepCommandManager.IsActive("PushAddWallSurcharge") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    ClickIs += 1
                    Xcur = MX
                    Zcur = MY
                    ' A wall surcharge needs both clicks on a wall. Each X snaps to the X of the
                    ' wall clicked, while the Y keeps the clicked elevation.
                    If ClickIs = 1 Then
                        SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, False, True, stage)
                        If SECXX >= 0 Then
                            PointSelectX(1) = DesignSections(nWall).MyWall(SECXX).X
                            PointSelectY(1) = Zcur
                            Exit Sub
                        Else
                            ClickIs = 0
                            Exit Sub
                        End If
                    End If

                    If ClickIs >= 2 Then
                        SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, False, True, stage)
                        If SECXX >= 0 Then
                            PointSelectX(2) = DesignSections(nWall).MyWall(SECXX).X
                            PointSelectY(2) = Zcur
                            Try
                                ' After adding, the last surcharge is tied to the wall found by
                                ' the second click. If the first add throws, the surcharges are
                                ' resized with RedimMySurcharges and the add is retried with True.
                                AddNewWallSurcharge(DesignSections(nWall).Surcharges, False, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2), 0.0#, 1.0#, nWall)
                                DesignSections(nWall).Surcharges(DesignSections(nWall).Surcharges.GetUpperBound(0)).WallIndex = SECXX
                            Catch ex9 As Exception
                                RedimMySurcharges(DesignSections(nWall).Surcharges, DesignSections(nWall))
                                AddNewWallSurcharge(DesignSections(nWall).Surcharges, True, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2), 0.0#, 1.0#, nWall)
                                DesignSections(nWall).Surcharges(DesignSections(nWall).Surcharges.GetUpperBound(0)).WallIndex = SECXX
                            End Try
                            UpdateGrph = True
                            ClickIs = 0
                            DeepCommandManager.ResetAllCommand()
                            DrawRoutines123()
                            UpdateGrph = True
                            UpdateTreeAll = False
                            UpdateTreeItem = 0
                            UpdateGenTreeNow = True
                            Exit Sub
                        End If
                    End If
                End If

            ElseIf DeepCommandManager.IsActive("PushAddWallLineLoad") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    Xcur = MX
                    Zcur = MY
                    SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, False, True, stage)
                    ClickIs += 1
                    ' A wall line load needs one click on a wall. It snaps to that wall's X, is
                    ' added with starting values 0.0 and 1.0, and is then tied to that wall. If
                    ' this throws, the tool stays active.
                    If ClickIs = 1 Then
                        SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, False, True, stage)
                        If SECXX >= 0 Then
                            PointSelectX(1) = DesignSections(nWall).MyWall(SECXX).X
                            PointSelectY(1) = Zcur
                            UpdateGrph = True
                            UpdateTreeAll = False
                            UpdateTreeItem = 0
                            UpdateGenTreeNow = True
                            Try
                                AddNewWallLineLoad(DesignSections(nWall).LineLoads, PointSelectX(1), PointSelectY(1), 0.0#, 1.0#, nWall)
                                DesignSections(nWall).LineLoads(DesignSections(nWall).LineLoads.GetUpperBound(0)).WallIndex = SECXX
                                ClickIs = 0
                                DeepCommandManager.ResetAllCommand()
                                Exit Sub
                            Catch ex12 As Exception
                            End Try
                        End If
                    End If
                End If

            ElseIf DeepCommandManager.IsActive("PushAddTieback") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    Xcur = MX
                    Zcur = MY
                    ClickIs += 1
                    ' The first tieback click must hit a wall, and SEL_i keeps that wall's index
                    ' for AddNewTieback.
                    If ClickIs = 1 Then
                        SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, False, True, stage)
                        SEL_i = -1
                        If SECXX >= 0 Then
                            If DesignSections(nWall).MyWall(SECXX).WallType <> 7 Then
                                ' For walls other than type 7, the head sits at the wall's X plus
                                ' W, and types 0 and 3 with UsePileOffset add PileOffset. For
                                ' example, X 10, W 0.6 and offset 0.25 give 10.85. Type 7 walls
                                ' use the clicked X.
                                PointSelectX(1) = DesignSections(nWall).MyWall(SECXX).X + DesignSections(nWall).MyWall(SECXX).W
                                If DesignSections(nWall).MyWall(SECXX).UsePileOffset And (DesignSections(nWall).MyWall(SECXX).WallType = 0 Or DesignSections(nWall).MyWall(SECXX).WallType = 3) Then
                                    PointSelectX(1) += DesignSections(nWall).MyWall(SECXX).PileOffset
                                End If
                            Else
                                PointSelectX(1) = Xcur
                            End If
                            PointSelectY(1) = Zcur
                            SEL_i = SECXX

                            Exit Sub
                        Else
                            ClickIs = 0
                            Exit Sub
                        End If
                    End If

                    If ClickIs >= 2 Then
                        SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, True, False, stage)
                        ' The second tieback point must be off every wall; a click on a wall is
                        ' ignored, and the counter keeps counting.
                        If SECXX < 0 Then
                            PointSelectX(2) = Xcur
                            PointSelectY(2) = Zcur
                            UpdateGrph = True

                            Try
                                ' The tieback runs from the wall point to the second point with
                                ' 20.0 and the first tieback type Tiebacks(0), from wall SEL_i
                                ' with no end wall (-1), in the current stage.
                                AddNewTieback(DesignSections(nWall).Supports, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2), 20.0#, Tiebacks(0), nWall, SEL_i, -1, Stage)

                            Catch ex14 As Exception

                            End Try

                            ClickIs = 0
                            DeepCommandManager.ResetAllCommand()
                            ' The support editor opens on the last support, even if AddNewTieback
                            ' threw and added nothing.
                            Dim frminsert As New FRM_ModSupport(DesignSections(nWall).Supports.GetUpperBound(0), Stage, nWall, False)
                            UpdateTreeAll = True
                            UpdateTreeItem = 0
                            UpdateGenTreeNow = True
                            DrawRoutines123()

                        End If
                    End If
                End If

            ElseIf DeepCommandManager.IsActive("PushAddStrut") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    Xcur = MX
                    Zcur = MY
                    ClickIs += 1
                    ' The strut's first click is handled like the tieback's, including the
                    ' PileOffset rule for wall types 0 and 3.
                    If ClickIs = 1 Then
                        SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, False, True, stage)
                        If SECXX >= 0 Then
                            If DesignSections(nWall).MyWall(SECXX).WallType <> 7 Then
                                PointSelectX(1) = DesignSections(nWall).MyWall(SECXX).X + DesignSections(nWall).MyWall(SECXX).W
                                If DesignSections(nWall).MyWall(SECXX).UsePileOffset And (DesignSections(nWall).MyWall(SECXX).WallType = 0 Or DesignSections(nWall).MyWall(SECXX).WallType = 3) Then
                                    PointSelectX(1) += DesignSections(nWall).MyWall(SECXX).PileOffset
                                End If
                            Else
                                PointSelectX(1) = Xcur
                            End If
                            PointSelectY(1) = Zcur
                            SEL_i = SECXX
                            Exit Sub
                        Else
                            ClickIs = 0
                            Exit Sub
                        End If
                    End If

                    If ClickIs >= 2 Then
                        SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, True, False, stage)
                        PointSelectX(2) = Xcur
                        ' The strut end takes the second click's X but the first click's
                        ' elevation, so every strut is horizontal.
                        PointSelectY(2) = PointSelectY(1)
                        Try
                            ' The second click may land anywhere. SECXX, a wall index or negative
                            ' when no wall is hit, is passed as the end wall together with the
                            ' start wall SEL_i.
                            AddNewStrut(DesignSections(nWall).Supports, False, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2), 20.0#, Struts(0), nWall, SEL_i, SECXX, stage)
                        Catch ex15 As Exception

                        End Try
                        ClickIs = 0
                        UpdateGrph = True
                        DeepCommandManager.ResetAllCommand()
                        Dim frminsert As New FRM_ModSupport(DesignSections(nWall).Supports.GetUpperBound(0), Stage, nWall, False)
                        DrawRoutines123()
                        ' SEL_i is cleared after the strut is added; the other support tools leave
                        ' it set.
                        SEL_i = -1
                        UpdateTreeAll = True
                        UpdateTreeItem = 0
                        UpdateGenTreeNow = True
                    End If
                End If

            ElseIf DeepCommandManager.IsActive("PushAddRaker") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    Xcur = MX
                    Zcur = MY
                    ClickIs += 1
                    If ClickIs = 1 Then
                        SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, False, True, stage)
                        If SECXX >= 0 Then
                            ' The raker's head uses the wall's X plus W, with no PileOffset
                            ' adjustment.
                            If DesignSections(nWall).MyWall(SECXX).WallType <> 7 Then
                                PointSelectX(1) = DesignSections(nWall).MyWall(SECXX).X + DesignSections(nWall).MyWall(SECXX).W
                            Else
                                PointSelectX(1) = Xcur
                            End If
                            PointSelectY(1) = Zcur
                            SEL_i = SECXX
                            Exit Sub
                        Else
                            ClickIs = 0
                            Exit Sub
                        End If
                    End If

                    If ClickIs >= 2 Then
                        SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, True, False, stage)

                        ' The raker's second point must be off every wall and keeps its own
                        ' elevation, so rakers may slope.
                        If SECXX < 0 Then
                            PointSelectX(2) = Xcur
                            PointSelectY(2) = Zcur
                            Try
                                AddNewRaker(DesignSections(nWall).Supports, False, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2), 20.0#, Struts(0), nWall, SEL_i, Stage)
                            Catch ex16 As Exception
                            End Try
                            ClickIs = 0
                            UpdateGrph = True
                            DeepCommandManager.ResetAllCommand()

                            Dim FRMInsert As New FRM_ModSupport(DesignSections(nWall).Supports.GetUpperBound(0), Stage, nWall, False)
                            DrawRoutines123()
                            UpdateTreeAll = True
                            UpdateTreeItem = 0
                            UpdateGenTreeNow = True
                        End If
                    End If
                End If

            ElseIf DeepCommandManager.IsActive("PushAddSlab") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    Xcur = MX
                    Zcur = MY
                    ClickIs += 1
                    ' A slab's first click is handled like the strut's and needs no SEL_i.
                    If ClickIs = 1 Then
                        SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, False, True, stage)
                        If SECXX >= 0 Then
                            If DesignSections(nWall).MyWall(SECXX).WallType <> 7 Then
                                PointSelectX(1) = DesignSections(nWall).MyWall(SECXX).X + DesignSections(nWall).MyWall(SECXX).W
                                If DesignSections(nWall).MyWall(SECXX).UsePileOffset And (DesignSections(nWall).MyWall(SECXX).WallType = 0 Or DesignSections(nWall).MyWall(SECXX).WallType = 3) Then
                                    PointSelectX(1) += DesignSections(nWall).MyWall(SECXX).PileOffset
                                End If
                            Else
                                PointSelectX(1) = Xcur
                            End If
                            PointSelectY(1) = Zcur
                            Exit Sub
                        Else
                            ClickIs = 0
                            Exit Sub
                        End If
                    End If

                    If ClickIs >= 2 Then
                        SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, True, False, stage)
                        If SECXX < 0 Then
                            PointSelectX(2) = Xcur
                            ' The slab's second point must be off every wall and is forced to the
                            ' first elevation, so every slab is horizontal.
                            PointSelectY(2) = PointSelectY(1)
                            Try
                                AddNewFloorSlab(DesignSections(nWall).Supports, False, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2), 20.0#, Slabs(0), nWall, Stage)
                            Catch ex17 As Exception
                            End Try
                            ClickIs = 0
                            UpdateGrph = True
                            DeepCommandManager.ResetAllCommand()
                            Dim FRMInsert As New FRM_ModSupport(DesignSections(nWall).Supports.GetUpperBound(0), Stage, nWall, False)
                            DrawRoutines123()
                            UpdateTreeAll = True
                            UpdateTreeItem = 0
                            UpdateGenTreeNow = True
                        End If
                    End If
                End If


            ElseIf DeepCommandManager.IsActive("PushAddFixity") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    Xcur = MX
                    Zcur = MY
                    SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, False, True, stage)
                    If SECXX >= 0 Then
                        If DesignSections(nWall).MyWall(SECXX).WallType <> 7 Then
                            ' Fixities and springs need a single click on a wall and sit at the
                            ' wall's centre, X plus W/2, plus PileOffset for types 0 and 3. For
                            ' example, X 10 and W 0.6 give 10.3.
                            PointSelectX(1) = DesignSections(nWall).MyWall(SECXX).X + DesignSections(nWall).MyWall(SECXX).W / 2.0#
                            If DesignSections(nWall).MyWall(SECXX).UsePileOffset And (DesignSections(nWall).MyWall(SECXX).WallType = 0 Or DesignSections(nWall).MyWall(SECXX).WallType = 3) Then
                                PointSelectX(1) += DesignSections(nWall).MyWall(SECXX).PileOffset
                            End If
                        Else
                            PointSelectX(1) = Xcur
                        End If
                        PointSelectY(1) = Zcur
                        Try
                            AddNewFixity(DesignSections(nWall).Supports, False, PointSelectX(1), PointSelectY(1), nWall, Stage)
                        Catch ex18 As Exception
                        End Try
                        ClickIs = 0
                        UpdateGrph = True
                        DeepCommandManager.ResetAllCommand()
                        Dim FRMInsert As New FRM_ModSupport(DesignSections(nWall).Supports.GetUpperBound(0), Stage, nWall, False)
                        DrawRoutines123()
                        UpdateTreeAll = True
                        UpdateTreeItem = 0
                        UpdateGenTreeNow = True
                    End If
                End If

            ElseIf DeepCommandManager.IsActive("PushAddSpring") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    Xcur = MX
                    Zcur = MY
                    SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, False, True, stage)
                    If SECXX >= 0 Then
                        If DesignSections(nWall).MyWall(SECXX).WallType <> 7 Then
                            PointSelectX(1) = DesignSections(nWall).MyWall(SECXX).X + DesignSections(nWall).MyWall(SECXX).W / 2.0#
                            If DesignSections(nWall).MyWall(SECXX).UsePileOffset And (DesignSections(nWall).MyWall(SECXX).WallType = 0 Or DesignSections(nWall).MyWall(SECXX).WallType = 3) Then
                                PointSelectX(1) += DesignSections(nWall).MyWall(SECXX).PileOffset
                            End If
                        Else
                            PointSelectX(1) = Xcur
                        End If
                        PointSelectY(1) = Zcur
                        Try
                            ' A spring is added at the centre point with a starting stiffness
                            ' argument of 1000.0, and its support editor opens on the last
                            ' support.
                            AddNewSpring(DesignSections(nWall).Supports, False, PointSelectX(1), PointSelectY(1), 1000.0#, nWall, Stage)
                        Catch ex19 As Exception
                        End Try
                        ClickIs = 0
                        UpdateGrph = True
                        DeepCommandManager.ResetAllCommand()
                        Dim FRMInsert As New FRM_ModSupport(DesignSections(nWall).Supports.GetUpperBound(0), Stage, nWall, False)
                        UpdateTreeAll = True
                        calculated = True
                        UpdateGenTreeNow = True
                        DrawRoutines123()
                        ' Returning here skips the shared tail, so the box is not cleared and
                        ' ExamineAllLinks is not run for springs.
                        Exit Sub
                    End If
                End If

            ElseIf DeepCommandManager.IsActive("PushAddFooting") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                ' Footings ask TEXT_ToCoordinates for all three coordinates (True), and the Z
                ' value becomes the footing's y.
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, True)
                If isok2 Then
                    Xcur = MX
                    Zcur = MY
                    Try
                        ' Footings is a single shared array, not a field of the section.
                        ' GetUpperBound throws while it is Nothing, and the catch below then
                        ' starts it at index 0.
                        Section = Footings.GetUpperBound(0)
                        Section += 1
                        ReDim Preserve Footings(Section)
                        ' SFX is the Y_Surface value at the clicked X for this stage and wall 0.
                        ' It is passed to Default_Footing, after which y is overwritten with MZ.
                        SFX = Y_Surface(Stage, Xcur, DesignSections(nWall).Stages(Stage), DesignSections(nWall).MyWall(0))
                        Default_Footing(Xcur, SFX, Footings(Section), Section, Stage, DesignSections(nWall).Stages, DesignSections(nWall).MyInfo.UnitSystem, DesignSections(nWall).MyWall(0), LastSect)
                        Footings(Section).y = MZ
                    Catch ex21 As Exception
                        ' Any exception in the block above leads here. The array is reset to a
                        ' single slot at index 0, and the footing is built there again.
                        ReDim Preserve Footings(0)
                        Section = 0
                        SFX = Y_Surface(Stage, Xcur, DesignSections(nWall).Stages(Stage), DesignSections(nWall).MyWall(0))
                        Default_Footing(Xcur, SFX, Footings(Section), Section, Stage, DesignSections(nWall).Stages, DesignSections(nWall).MyInfo.UnitSystem, DesignSections(nWall).MyWall(0), LastSect)
                        Footings(Section).y = MZ

                    End Try

                    Try
                        ' The footing editor receives the new footing's index and the unit system;
                        ' tree item 7 is flagged for refresh.
                        Dim FormF As New FRM_Footing(0, Section, DesignSections(nWall).MyInfo.UnitSystem, stage, False, -1, -1, -1, nWall)
                    Catch ex1 As Exception

                    End Try
                    DeepCommandManager.ResetAllCommand()
                    UpdateTreeAll = False
                    UpdateTreeItem = 7
                    UpdateGenTreeNow = True
                End If
            ElseIf DeepCommandManager.IsActive("PushAddBuilding") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, True)
                If isok2 Then
                    Xcur = MX
                    Zcur = MY
                    Try
                        ' A building is added at the clicked X and Z. The handler returns whether
                        ' or not this throws, so the tail never runs for buildings.
                        AddNewBuilding(Xcur, MZ, nWall)
                        DeepCommandManager.ResetAllCommand()
                        UpdateTreeAll = False
                        UpdateTreeItem = 8
                        UpdateGenTreeNow = True
                    Catch ex1 As Exception
                        Exit Sub
                    End Try
                    Exit Sub
                End If

            ElseIf DeepCommandManager.IsActive("PushAddMoment") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    Xcur = MX
                    Zcur = MY
                    SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, False, True, stage)
                    ClickIs += 1
                    If ClickIs = 1 Then
                        ' A moment load needs a click on a wall. It is placed at that wall's X and
                        ' the clicked elevation.
                        SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, True, False, stage)
                        If SECXX >= 0 Then
                            PointSelectX(1) = DesignSections(nWall).MyWall(SECXX).X
                            PointSelectY(1) = Zcur
                            Try
                                ' Foundlen is the current upper bound of MomentLoads. If the array
                                ' is Nothing, the catch creates it with one moment named "Moment
                                ' 0" for this stage on the clicked wall.
                                Foundlen = DesignSections(nWall).MomentLoads.GetUpperBound(0)
                            Catch ex1 As Exception
                                ReDim Preserve DesignSections(nWall).MomentLoads(0)
                                Foundlen = 0
                                ReDim Preserve DesignSections(nWall).MomentLoads(0)
                                DesignSections(nWall).MomentLoads(0) = New MomentLoad("Moment " & CStr(Foundlen), stage, DesignSections(nWall).Stages.GetUpperBound(0), SECXX, PointSelectY(1), DesignSections(nWall).MyWall(SECXX))
                            End Try
                            Dim FRMMomentLoad As New FRM_MomentLoad(Foundlen, stage, nWall)
                            ClickIs = 0
                            UpdateGrph = True
                            ' If MomentLoads has grown past Foundlen once the moment editor
                            ' returns, the new last entry is tied to the clicked wall. For
                            ' example, with upper bound 1 before and 2 after, entry 2 gets the
                            ' wall index.
                            If DesignSections(nWall).MomentLoads.GetUpperBound(0) > Foundlen Then
                                Foundlen = CInt(DesignSections(nWall).MomentLoads.GetUpperBound(0))
                                DesignSections(nWall).MomentLoads(Foundlen).WallIndex = SECXX
                            End If
                            UpdateGenTreeNow = True
                            DeepCommandManager.ResetAllCommand()
                            Exit Sub
                        Else
                            Exit Sub
                        End If
                    End If
                End If

            ElseIf DeepCommandManager.IsActive("PushAddLeftWall") Or DeepCommandManager.IsActive("PushAddRightWall") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    ClickIs += 1
                    ' Wall element tools take two clicks: the first stores its point, and the
                    ' second builds the element.
                    If ClickIs = 1 Then
                        Xcur = MX
                        Zcur = MY
                        PointSelectX(1) = MX
                        PointSelectY(1) = MY
                        Exit Sub
                    End If
                End If

                ' This check sits outside the coordinate test, so it runs only once the second
                ' parsed point has raised ClickIs to 2 or more.
                If ClickIs >= 2 Then
                    Xcur = MX
                    Zcur = MY
                    PointSelectX(2) = MX
                    PointSelectY(2) = MY
                    nWINDEX = 0
                    If DeepCommandManager.IsActive("PushAddRightWall") Then
                        nWINDEX = 1
                    End If

                    Try
                        ' The element stands at the first click's X, and the second click's X is
                        ' ignored. The top is the higher of the two Ys and the bottom the lower:
                        ' Ys of -2 and 5 give a top of 5 and a bottom of -2. nWINDEX is 0 for the
                        ' left wall and 1 for the right wall.
                        AddNewWallElement(DesignSections(nWall), nWINDEX, Stage, PointSelectX(1), Math.Max(PointSelectY(1), PointSelectY(2)), Math.Min(PointSelectY(1), PointSelectY(2)))
                        LAYERTEMP = DesignSections(nWall).WallElements.GetUpperBound(0)
                        ' The quick wall editor opens on the last wall element, with the current
                        ' section index nSectionCur and the second click's Y.
                        Dim qinsert As New FRM_QuickWall(nSectionCur, LAYERTEMP, MY, True)
                    Catch ex32 As Exception
                    End Try

                    UpdateGrph = True
                    UpdateTreeAll = True
                    UpdateTreeItem = 0
                    UpdateGenTreeNow = True
                    ClickIs = 0
                    DrawRoutines123()
                    DeepCommandManager.ResetAllCommand()
                    Exit Sub
                End If

            ElseIf DeepCommandManager.IsActive("PushAddSoilNailGroup") Or DeepCommandManager.IsActive("PushAddSoilNail") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                ' Here the parse result is not checked, so the wall test runs on whatever MX and
                ' MY hold after the call. Points on a wall are refused with a message, and the
                ' counter stays as it is.
                TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                Xcur = MX
                Zcur = MY
                SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, False, True, stage)
                If SECXX < 0 Then
                    ' The first click stores the start point both in
                    ' PointSelectX(1)/PointSelectY(1) and in tempSoilNail.
                    If ClickIs < 1 Then
                        ClickIs = 1
                        PointSelectX(1) = Xcur
                        PointSelectY(1) = Zcur
                        tempSoilNail.X = Xcur
                        tempSoilNail.Z = PointSelectY(1)
                        Exit Sub
                    ElseIf ClickIs = 1 Then
                        PointSelectX(2) = Xcur
                        PointSelectY(2) = Zcur
                        ' A single nail runs from the first point to the second, and its editor opens.
                        If DeepCommandManager.IsActive("PushAddSoilNail") Then
                            AddSoilNail(DesignSections(nWall), stage, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2))
                            Dim FRMNail As New FRM_SoilNail(DesignSections(nWall).SoilNails.GetUpperBound(0), stage, nWall, True)
                            ClickIs = 0
                            UpdateGrph = True
                            DeepCommandManager.ResetAllCommand()
                            Exit Sub
                        End If
                        ' Default spacing is 1.8 in both directions, or 6.0 when the general unit
                        ' system is 1.
                        SFX2 = 1.8
                        SFY2 = 1.8
                        If MODprojectInfo.GeneralInfo.UnitSystem = 1 Then
                            SFX2 = 6.0#
                            SFY2 = 6.0#
                        End If
                        ' In group mode, GenerateNailGroup fills tempSoilsNails from the two
                        ' points and the spacing, and AddNailGroup appends them to the section's
                        ' soil nails.
                        tempSoilNail.GenerateNailGroup(DesignSections(nWall), tempSoilsNails, stage, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2), SFX2, SFY2)
                        tempSoilNail.AddNailGroup(DesignSections(nWall).SoilNails, tempSoilsNails)
                        ClickIs = 0
                        UpdateGrph = True
                        DeepCommandManager.ResetAllCommand()
                        Exit Sub
                    End If
                Else
                    MsgBox("Nail cannot be added on a wall", MsgBoxStyle.OkOnly, "Warning")
                    Exit Sub
                End If

            ElseIf DeepCommandManager.IsActive("PushAddSoilReinforcementGroup") Or DeepCommandManager.IsActive("PushAddSoilReinforcement") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                Xcur = MX
                Zcur = MY
                ' Reinforcements follow the nail steps, but the wall test uses the flags True,
                ' False, while nails use False, True.
                SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, True, False, stage)
                If SECXX < 0 Then
                    If ClickIs < 1 Then
                        ClickIs = 1
                        PointSelectX(1) = Xcur
                        PointSelectY(1) = Zcur
                        tempSoilR.X = Xcur
                        tempSoilR.Z = PointSelectY(1)
                        Exit Sub
                    ElseIf ClickIs = 1 Then
                        PointSelectX(2) = Xcur
                        PointSelectY(2) = Zcur
                        ' A single reinforcement runs from the first point to the second, and its
                        ' editor opens.
                        If DeepCommandManager.IsActive("PushAddSoilReinforcement") Then
                            ' A single reinforcement runs from the first point to the second, and
                            ' its editor opens on the last soil reinforcement.
                            AddSoilReinforcement(DesignSections(nWall), stage, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2))
                            Dim FRMReinf As New FRM_Soil_Reinforcement(DesignSections(nWall).SoilReinforcements.GetUpperBound(0), stage, nWall, True)
                            ClickIs = 0
                            UpdateGrph = True
                            DeepCommandManager.ResetAllCommand()
                            Exit Sub
                        End If
                        SFX2 = 1.8
                        SFY2 = 1.8
                        If MODprojectInfo.GeneralInfo.UnitSystem = 1 Then
                            SFX2 = 6.0#
                            SFY2 = 6.0#
                        End If
                        ' In group mode, reinforcements use the same default spacing rule as nails
                        ' and are appended through AddSoilReiforcementGroup.
                        tempSoilR.GenerateSoilReinforcementGroup(DesignSections(nWall), tempSoilRS, stage, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2), SFX2, SFY2)
                        tempSoilR.AddSoilReiforcementGroup(DesignSections(nWall).SoilReinforcements, tempSoilRS)
                        ClickIs = 0
                        UpdateGrph = True
                        DeepCommandManager.ResetAllCommand()
                        Exit Sub
                    Else

                    End If
                Else
                    MsgBox("Nail cannot be added on a wall", MsgBoxStyle.OkOnly, "Warning")
                    Exit Sub
                End If

            ' Redesign tools: the wall or support clicked is redesigned by the optimizers.
            ElseIf DeepCommandManager.IsActive("PushDesignWall") Or DeepCommandManager.IsActive("PushDesignSupport") Or DeepCommandManager.IsActive("PushAutoDesignGEO") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                If isok2 Then
                    Xcur = MX
                    Zcur = MY
                    If DeepCommandManager.IsActive("PushDesignWall") Then
                        ' Wall redesign needs a click on a wall, detected with both flags False.
                        SECXX = DetectWall(DesignSections(nWall), Xcur, Zcur, False, False, stage)
                        If SECXX >= 0 Then RedesignWallNew(SECXX, nWall, False, stage, DesignSections, True)
                    Else
                        ' Support tools find the support through DetectSupport, using the
                        ' section's GlobalXY and the clicked point.
                        SECXX = DetectSupport(DesignSections(nWall), DesignSections(nWall).GlobalXY, Xcur, Zcur)
                        If SECXX >= 0 And DeepCommandManager.IsActive("PushDesignSupport") Then RedesignSupport(DesignSections, nWall, SECXX, True)
                        If SECXX >= 0 And DeepCommandManager.IsActive("PushAutoDesignGEO") Then
                            ' GEO auto-design handles only supports of type 0. The two empty
                            ' arrays, declared with an upper bound of -1, are passed in. On
                            ' success, the new fixed length is shown rounded to 3 decimals with
                            ' the section's length unit.
                            If DesignSections(nWall).Supports(SECXX).Type = 0 Then
                                Dim RED_SP(-1), RED_DS(-1) As Integer
                                If Redesign_TiebackSupportGEO(SECXX, nWall, Tiebacks, Borings(DesignSections(nWall).BoringIndex), DesignSections(nWall).MyInfo, RED_SP, RED_DS, Soils, DesignSections, False) Then
                                    MsgBox("Fixed length of support " & SECXX & " redesigned: " & Math.Round(DesignSections(nWall).Supports(SECXX).Lfix, 3) & " " & DesignSections(nWall).MyInfo.UnitL, MsgBoxStyle.OkOnly, "DEEP: Tieback GEO Optimization")
                                End If
                            End If
                        End If
                    End If
                    ' Any hit, even a type other than 0 in GEO mode, clears the section's results
                    ' and ends the tool. A miss leaves the tool active for another click.
                    If SECXX >= 0 Then
                        ResetCalculatedDesignSection(DesignSections(nWall), False)
                        DeepCommandManager.ResetAllCommand()
                        UpdateGrph = True
                    End If
                End If
            ElseIf DeepCommandManager.IsActive("PushAddPrescribed") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                SECXX = DetectWall(DesignSections(nWall), MX, MY, False, True, stage)
                ' A prescribed condition sits on the centre line of the wall clicked, at the
                ' clicked elevation, as a displacement from this stage on.
                If isok2 And SECXX >= 0 Then
                    ' The new prescribed condition is the last entry of PrescribedLoads, and its
                    ' editor receives that index with the stage, wall index, elevation and
                    ' section.
                    MOD_PrescribedConditions.Add_PrescribedLoad(DesignSections(nWall).PrescribedLoads, 0, DesignSections(nWall).MyWall(SECXX).X + DesignSections(nWall).MyWall(SECXX).W / 2, 0, MY, SECXX, 1, stage, DesignSections(nWall).Stages.GetUpperBound(0))
                    Dim FRMPrescribed As New FRM_Prescribed(DesignSections(nWall).PrescribedLoads.GetUpperBound(0), stage, SECXX, MY, nWall)
                    UpdateGrph = True
                    DeepCommandManager.ResetAllCommand()
                End If

            ElseIf DeepCommandManager.IsActive("PushAddWaleBeam") Then
                myCommand = MTXT_Command.Text
                LineName = " "
                isok2 = TEXT_ToCoordinates(myCommand, MX, MY, MZ, LineName, False)
                ' The wale beam needs a click on a support, found through the current section's
                ' GlobalXY. It is added for that support at the clicked X, and its editor opens on
                ' the last wale beam.
                SECXX = DetectSupport(DesignSections(nWall), DesignSections(nSectionCur).GlobalXY, MX, MY)
                ' The wale beam goes on the support clicked.
                If isok2 And SECXX >= 0 Then
                    WaleBeam_AddNew(stage, SECXX, DesignSections(nWall), MX)
                    Dim FRMWale As New frm_Walebeam(DesignSections(nWall).WaleBeams(DesignSections(nWall).WaleBeams.GetUpperBound(0)), DesignSections(nWall).WaleBeams.GetUpperBound(0))
                    UpdateGrph = True
                    DeepCommandManager.ResetAllCommand()
                End If
            Else

            End If
            '-------------------------------------------------------------------------------------------------------
            If UpdateGrph Then MOD_DesignSections.ExamineAllLinks(nWall, DesignSections)
            ' Every Enter path that did not return earlier ends here. If UpdateGrph was set, the
            ' section's links are examined first; then the box is cleared and everything is
            ' redrawn.
            MTXT_Command.Text = ""
            DrawRoutines123()
            If calculated Then Me.ParentForm.Invalidate()
            '======================================================================================================
            '======================== Back Space Section ==========================================================
            '======================================================================================================
        Else
            ' Backspace rebuilds myCommand from the raw text minus its last character. One
            ' character gives "". An empty box gives -1, which matches neither branch and leaves
            ' myCommand as the empty text already read. Every key that does not return early then
            ' reaches UpdateCurrentCommand.
            If Key.KeyC = Windows.Forms.Keys.Back Then
                Try
                    myCommand = MTXT_Command.Text
                    LIMIT = myCommand.Length
                    LIMIT -= 1
                    If LIMIT > 0 Then
                        myCommand = myCommand.Substring(0, LIMIT)
                    ElseIf LIMIT = 0 Then
                        myCommand = ""
                    End If
                Catch ex2 As Exception
                End Try
            Else
            End If
        End If
        '=====================================================================================================
        UpdateCurrentCommand()


    End Sub


End Class
