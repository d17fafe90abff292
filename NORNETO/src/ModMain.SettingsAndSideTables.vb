Partial Module ModMain

    ''' <summary>
    ''' Groups of the model tree that Update_TreeALL can rebuild on its own (UpdateTreeItem
    ''' values, see Update_GenTree in ModMain.UpdateGeneralTree.vb).
    ''' </summary>
    Public Enum eTreeUpdate As Integer
        ''' <summary>
        ''' The values are explicit and not contiguous: they run 0 to 2 and then 18 to 21. An
        ''' integer must match one of these codes exactly to name a group, and renumbering a member
        ''' changes which group an existing integer selects.
        ''' </summary>
        General_DesignSections = 0
        General_Borings = 1
        General_Soils = 2
        General_AreaSurcharges = 18
        General_SurchargeGrid = 19
        General_PointLoads = 20
        General_Vehicles = 21
    End Enum

#Region "Program settings (TXTdata\Default.xml)"

    ''' <summary>
    ''' Reads the program settings file (DeepMainElegant.settingsPath, by default
    ''' TXTdata\Default.xml in the program folder): default company and engineer (copied into
    ''' the first design section), code mode, autosave, work directory, temporary-file
    ''' options and the host of the update list. With UpdateUnitsB the default unit system of the file is applied to the first
    ''' design section as well. Elements that are missing keep their current values; a missing
    ''' file changes nothing.
    ''' </summary>
    Public Sub ReadSettingsFromFile(ByRef UpdateUnitsB As Boolean)
        ' An empty or missing settings path falls back to the program folder. ParentDirectory is
        ' joined by plain concatenation, so it must end with a path separator for the fallback to
        ' reach the TXTdata folder.
        Dim FileName As String = DeepMainElegant.settingsPath
        If FileName Is Nothing OrElse FileName = "" Then FileName = ParentDirectory & "TXTdata\Default.xml"
        ' With no file, every setting and the first design section stay exactly as they were.
        If Not IO.File.Exists(FileName) Then Exit Sub

        ' XDocument.Load throws on malformed XML, and nothing here catches it, so a corrupt
        ' settings file raises to the caller before any setting is changed.
        Dim Root As XElement = XDocument.Load(FileName).Root
        If Root Is Nothing Then Exit Sub

        ' Each read passes the current value as the fallback. An absent element keeps that value,
        ' and so does an unparsable one for the Boolean and integer settings.
        DefaultCompany = SettingText(Root, "DefaultCompany", DefaultCompany)
        DefaultEngineer = SettingText(Root, "DefaultEngineer", DefaultEngineer)
        UseCodeMode = SettingBool(Root, "UseCodeMode", UseCodeMode)
        CodeModeIndex = SettingInt(Root, "CodeModeIndex", CodeModeIndex)
        ' Clamps the index to the code mode table. Example: 7 with an upper bound of 3 becomes 3,
        ' and -2 becomes 0. If the table is Nothing, the read value is kept unchecked.
        If GeneralCodeModes IsNot Nothing Then
            CodeModeIndex = Math.Max(0, Math.Min(CodeModeIndex, GeneralCodeModes.GetUpperBound(0)))
        End If
        AutoSave = SettingBool(Root, "AutoSave", AutoSave)
        ' AutoSaveTime is not range-checked, so zero or negative values from the file are kept.
        AutoSaveTime = SettingInt(Root, "AutoSaveTime", AutoSaveTime)
        UseWorkDirectory = SettingBool(Root, "UseWorkDirectory", UseWorkDirectory)
        WorkDirectory = SettingText(Root, "WorkDirectory", WorkDirectory)
        WriteTemporaryFilesInMyDocuments = SettingBool(Root, "WriteTemporaryFilesInMyDocuments", WriteTemporaryFilesInMyDocuments)
        UpdateServer = SettingText(Root, "UpdateServer", UpdateServer)

        ' Runs whether or not the file named a company or engineer, so the first design section
        ' always receives the current defaults. The Try hides the error when DesignSections has no
        ' element 0.
        Try
            DesignSections(0).MyInfo.Company = DefaultCompany
            DesignSections(0).MyInfo.Engineer = DefaultEngineer
            DesignSections(0).ProjectInfo.Company = DefaultCompany
            DesignSections(0).ProjectInfo.Engineer = DefaultEngineer
        Catch ex As Exception
        End Try

        ' Only 1 to 6 is applied. The fallback of 0 means an absent or unparsable UnitSystem
        ' leaves all three unit fields unchanged, and so does a value such as 7.
        If UpdateUnitsB Then
            Dim Unit As Integer = SettingInt(Root, "UnitSystem", 0)
            If Unit >= 1 And Unit <= 6 Then
                Try
                    DesignSections(0).MyInfo.UnitSystem = Unit
                    DesignSections(0).ProjectInfo.UnitSystem = Unit
                    GeneralInfo.UnitSystem = Unit
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    Private Function SettingText(ByVal Root As XElement, ByVal Name As String, ByVal CurrentValue As String) As String
        ' An element that is present but empty returns "", not the current value.
        Dim E As XElement = Root.Element(Name)
        If E Is Nothing Then Return CurrentValue
        Return E.Value
    End Function

    Private Function SettingBool(ByVal Root As XElement, ByVal Name As String, ByVal CurrentValue As Boolean) As Boolean
        Dim E As XElement = Root.Element(Name)
        Dim B As Boolean
        ' The text is trimmed, and Boolean.TryParse accepts only "True" or "False" in any letter
        ' case. Text such as "1" or "yes" keeps the current value.
        If E Is Nothing OrElse Not Boolean.TryParse(E.Value.Trim, B) Then Return CurrentValue
        Return B
    End Function

    Private Function SettingInt(ByVal Root As XElement, ByVal Name As String, ByVal CurrentValue As Integer) As Integer
        Dim E As XElement = Root.Element(Name)
        Dim I As Integer
        ' The invariant culture with NumberStyles.Integer allows surrounding white space and a
        ' leading sign. "3.0" or "1,000" fail and keep the current value.
        If E Is Nothing OrElse Not Integer.TryParse(E.Value.Trim, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, I) Then Return CurrentValue
        Return I
    End Function

    ''' <summary>
    ''' Writes the program settings file (the file ReadSettingsFromFile reads) from the current
    ''' settings, with UnitSystem as the default unit system of new projects.
    ''' </summary>
    Public Sub WriteSettingsToFile(ByVal UnitSystem As Integer)
        Dim FileName As String = DeepMainElegant.settingsPath
        If FileName Is Nothing OrElse FileName = "" Then FileName = ParentDirectory & "TXTdata\Default.xml"
        ' The element names must match the names ReadSettingsFromFile looks up. The Boolean values
        ' are written as "true"/"false", which TryParse reads back, and the integers as plain
        ' digits, so a write followed by a read round-trips.
        Dim Root As New XElement("Settings",
            New XElement("DefaultCompany", DefaultCompany),
            New XElement("DefaultEngineer", DefaultEngineer),
            New XElement("UnitSystem", UnitSystem),
            New XElement("UseCodeMode", UseCodeMode),
            New XElement("CodeModeIndex", CodeModeIndex),
            New XElement("AutoSave", AutoSave),
            New XElement("AutoSaveTime", AutoSaveTime),
            New XElement("UseWorkDirectory", UseWorkDirectory),
            New XElement("WorkDirectory", WorkDirectory),
            New XElement("WriteTemporaryFilesInMyDocuments", WriteTemporaryFilesInMyDocuments),
            New XElement("UpdateServer", UpdateServer))
        Dim Doc As New XDocument(New XDeclaration("1.0", "utf-8", Nothing), Root)
        ' Overwrites any existing file. Save throws if the folder does not exist.
        Doc.Save(FileName)
    End Sub

    ''' <summary>The default unit system of the program settings file (1 when it holds none).</summary>
    Public Function ReadSettingsUnitSystem() As Integer
        Dim FileName As String = DeepMainElegant.settingsPath
        If FileName Is Nothing OrElse FileName = "" Then FileName = ParentDirectory & "TXTdata\Default.xml"
        ' Returns 1 when the file or the element is missing or unparsable. Unlike
        ' ReadSettingsFromFile, it does not reject values outside 1 to 6.
        If Not IO.File.Exists(FileName) Then Return 1
        Return SettingInt(XDocument.Load(FileName).Root, "UnitSystem", 1)
    End Function

#End Region

#Region "Tables drawn beside the section (ShowInfoOnSide)"

    ''' <summary>
    ''' Table of the analysis assumptions of stage MyN beside the drawing: method, drainage,
    ''' driving and resisting pressures, wall friction, water and seismic settings (second wall
    ''' in its own column when used). UseColors paints the cells with BackColor.
    ''' </summary>
    Public Sub Draw_GeneralAssumptionTableOnSide(ByRef g As Graphics, ByRef MyN As Integer, ByRef DS As DesignSection, ByRef Xo As Integer, ByRef Yo As Integer,
                                                 ByRef TableWidth As Integer, ByRef FontSize As Integer, ByRef FontTitle As Font, ByRef FontCells As Font,
                                                 ByVal UseColors As Boolean, ByRef BackColor As Color, ByRef DSindex As Integer)
        ' A second column needs both the right-wall flag and a second wall entry. With the flag
        ' set but only one wall, a single column is drawn.
        Dim TwoWalls As Boolean = DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0
        Dim nCol As Integer = 1
        If TwoWalls Then nCol = 2
        Dim Rows As New List(Of String())
        ' The header has two or three cells, which fixes how many value cells the following rows
        ' may carry.
        Rows.Add(If(TwoWalls, New String() {"Assumption", "Wall 1", "Wall 2"}, New String() {"Assumption", "Value"}))
        Dim ST1 As Stage = DS.Stages(MyN)
        Dim ST2 As Stage = Nothing
        ' ST2 is read only for two walls. Each If(TwoWalls, ...) below evaluates its text function
        ' for ST2 only in that case.
        If TwoWalls Then ST2 = DS.StagesR(MyN)

        AddAssumptionRow(Rows, "Method", AnalysisText(ST1), If(TwoWalls, AnalysisText(ST2), Nothing))
        AddAssumptionRow(Rows, "Drainage", DrainageText(ST1), If(TwoWalls, DrainageText(ST2), Nothing))
        ' Whether the drive, resist and friction rows appear depends on wall 1's stage alone. Wall
        ' 2's UseConventional is not consulted.
        If ST1.UseConventional Then
            AddAssumptionRow(Rows, "Drive", DriveText(ST1), If(TwoWalls, DriveText(ST2), Nothing))
            AddAssumptionRow(Rows, "Resist", ResistText(ST1), If(TwoWalls, ResistText(ST2), Nothing))
            AddAssumptionRow(Rows, "Wall friction drive", If(ST1.UseWallFRA, "Coulomb", "None"), If(TwoWalls, If(ST2.UseWallFRA, "Coulomb", "None"), Nothing))
            AddAssumptionRow(Rows, "Wall friction resist", ResistFrictionText(ST1), If(TwoWalls, ResistFrictionText(ST2), Nothing))
        End If
        Try
            ' Shows only the first water entry, in one column. An out-of-range stage or a missing
            ' water entry drops the row instead of failing the table.
            AddAssumptionRow(Rows, "Water", WaterModeText(DS.Water(0).Mode(MyN)), Nothing)
        Catch ex As Exception
        End Try
        AddAssumptionRow(Rows, "Seismic", SeismicText(ST1), If(TwoWalls, SeismicText(ST2), Nothing))
        ' A bad code or case index drops this row through the empty Catch.
        If ST1.SoilCode_Use Then
            Try
                AddAssumptionRow(Rows, "Design code", MOD_SoilCodes.SoilCodes(ST1.SoilCode_Index).Name & " / " & MOD_SoilCodes.SoilCodes(ST1.SoilCode_Index).S(ST1.SoilCode_Case).Name, Nothing)
            Catch ex As Exception
            End Try
        End If

        ' T is indexed (column, row) with nCol+1 columns. Rows with fewer cells are padded with
        ' "". Example: in a two-wall table the Water row has two cells, so its Wall 2 cell is "".
        Dim T(nCol, Rows.Count - 1) As String
        For r As Integer = 0 To Rows.Count - 1
            For c As Integer = 0 To nCol
                ' Cells beyond a row's length are filled with "" so every slot in T holds a
                ' string.
                If c < Rows(r).Length Then T(c, r) = Rows(r)(c) Else T(c, r) = ""
            Next
        Next
        Dim Title As String = "Design section " & DSindex & ": " & DS.Name & ", stage " & MyN
        DrawTableGR(g, True, 0, Rows.Count - 2, 1, Xo, Yo, T, True, Title, FontSize, TableWidth, FontTitle, FontCells, UseColors, BackColor)
    End Sub

    ''' <summary>
    ''' Factors of the soil design code SC, case CodeCase, as a table beside the drawing.
    ''' </summary>
    Public Sub Draw_SoilCodeTableOnSide(ByRef g As Graphics, ByRef SC As General_SoilCode, ByRef CodeCase As Integer, ByRef Xo As Integer, ByRef Yo As Integer,
                                        ByVal TableWidth As Integer, ByRef FontSize As Integer, ByRef FontTitle As Font, ByRef FontCells As Font,
                                        ByVal UseColors As Boolean, ByRef BackColor As Color, ByRef DS As DesignSection)
        ' A code with no cases, or a case index outside 0 to the upper bound, draws nothing.
        If SC.S Is Nothing Then Exit Sub
        If CodeCase < 0 Or CodeCase > SC.S.GetUpperBound(0) Then Exit Sub
        Dim C As SoilCodeCase = SC.S(CodeCase)
        Dim Rows As New List(Of String())
        Rows.Add(New String() {"Factor", "Value"})
        Rows.Add(New String() {"Case", C.Name})
        ' CStr formats with the current culture, so the decimal separator follows the system
        ' settings.
        Rows.Add(New String() {"FS tan(Fr)", CStr(C.F_Fr)})
        Rows.Add(New String() {"FS c'", CStr(C.F_C)})
        Rows.Add(New String() {"FS Su", CStr(C.F_Su)})
        Rows.Add(New String() {"g stab", CStr(C.F_gSTAB)})
        Rows.Add(New String() {"g dstab", CStr(C.F_gDSTAB)})
        Rows.Add(New String() {"FS resist", CStr(C.F_RES)})
        Rows.Add(New String() {"FS drive earth", CStr(C.F_DriveEarth)})
        Rows.Add(New String() {"Loads temp.", CStr(C.F_LV)})
        Rows.Add(New String() {"Loads perm.", CStr(C.F_LP)})
        Rows.Add(New String() {"Loads EQ", CStr(C.F_EQ)})
        Rows.Add(New String() {"Water drive", CStr(C.F_WaterDR)})
        Rows.Add(New String() {"Water resist", CStr(C.F_WaterRES)})
        Rows.Add(New String() {"HYD g dstab", CStr(C.F_HYDgDST)})
        Rows.Add(New String() {"HYD g stab", CStr(C.F_HYDgSTAB)})
        Rows.Add(New String() {"Anchors perm.", CStr(C.F_ANCH_P)})
        Rows.Add(New String() {"Anchors temp.", CStr(C.F_ANCH_T)})
        ' Every row built above has exactly two cells, so two columns always suffice.
        Dim T(1, Rows.Count - 1) As String
        For r As Integer = 0 To Rows.Count - 1
            T(0, r) = Rows(r)(0)
            T(1, r) = Rows(r)(1)
        Next
        DrawTableGR(g, True, 0, Rows.Count - 2, 1, Xo, Yo, T, True, "Design code: " & SC.Name, FontSize, TableWidth, FontTitle, FontCells, UseColors, BackColor)
    End Sub

    ''' <summary>
    ''' The user design codes selected for the stage (UseCodes(i) True), first case of each, as
    ''' a table beside the drawing.
    ''' </summary>
    Public Sub Draw_UserSoilCodeTableOnSide(ByRef g As Graphics, ByRef UseCodes() As Boolean, ByRef U() As General_SoilCode, ByRef Xo As Integer, ByRef Yo As Integer,
                                            ByVal TableWidth As Integer, ByRef FontSize As Integer, ByRef FontTitle As Font, ByRef FontCells As Font,
                                            ByVal UseColors As Boolean, ByRef BackColor As Color, ByRef DS As DesignSection)
        ' Only indices present in both arrays are visited, so arrays of different lengths do not
        ' overrun either one.
        If U Is Nothing Or UseCodes Is Nothing Then Exit Sub
        Dim Rows As New List(Of String())
        Rows.Add(New String() {"Comb.", "Code", "FS tanFR", "FS c'", "FS Su", "x Perm.", "x Temp."})
        For i As Integer = 0 To Math.Min(U.GetUpperBound(0), UseCodes.GetUpperBound(0))
            If UseCodes(i) Then
                ' Only the first case of each selected code is tabulated.
                Dim C As SoilCodeCase = U(i).S(0)
                Rows.Add(New String() {CStr(i), U(i).Name, CStr(C.F_Fr), CStr(C.F_C), CStr(C.F_Su), CStr(C.F_LP), CStr(C.F_LV)})
            End If
        Next
        ' Every row, header included, has seven cells, matching the seven columns.
        Dim T(6, Rows.Count - 1) As String
        For r As Integer = 0 To Rows.Count - 1
            For c As Integer = 0 To 6
                T(c, r) = Rows(r)(c)
            Next
        Next
        DrawTableGR(g, True, 0, Rows.Count - 2, 1, Xo, Yo, T, True, "Multiple design codes", FontSize, TableWidth, FontTitle, FontCells, UseColors, BackColor)
    End Sub

    Private Sub AddAssumptionRow(ByRef Rows As List(Of String()), ByVal Name As String, ByVal V1 As String, ByVal V2 As String)
        ' Single-wall rows and rows that apply to wall 1 only get two cells. The missing third
        ' cell is padded when T is filled.
        If V2 Is Nothing Then
            Rows.Add(New String() {Name, V1})
        Else
            Rows.Add(New String() {Name, V1, V2})
        End If
    End Sub

    Private Function AnalysisText(ByRef ST As Stage) As String
        ' The combined case is tested first, since either single test below would otherwise claim
        ' it.
        If ST.UseConventional And ST.UseSprings Then Return "Classic + NL"
        If ST.UseSprings Then Return "Non-linear (springs)"
        If ST.UseConventional Then Return "Classic"
        Return "-"
    End Function

    Private Function DrainageText(ByRef ST As Stage) As String
        ' Any code outside 0 to 2 falls through to "-".
        Select Case ST.UndrainedAnalysis
            Case 0 : Return "Drained"
            Case 1 : Return "Undrained"
            Case 2 : Return "Soil data (Undr. par.)"
        End Select
        Return "-"
    End Function

    ' The last flag set wins, in the same order as Draw_ClassicalAssumptions.
    Private Function DriveText(ByRef ST As Stage) As String
        Dim Txt As String = "-"
        ' Example: with both Drive_Ka and Drive_Ko set, the text is "Ko".
        If ST.Drive_Ka Then Txt = "Ka"
        If ST.Drive_KaTrapezoid Then Txt = "Ka trapezoid"
        If ST.Drive_FHWA Then Txt = "FHWA"
        If ST.Drive_Ko Then Txt = "Ko"
        If ST.Drive_Peck Then Txt = "Peck 1969"
        If ST.Drive_TwoStep_Rect Then Txt = "2 step rect."
        If ST.Drive_Custom Then Txt = "User"
        Return Txt
    End Function

    Private Function ResistText(ByRef ST As Stage) As String
        Dim Txt As String = "-"
        ' Same last-wins precedence as DriveText. Example: Resist_Kp and Resist_KpMult both set
        ' with Resist_KpDIV 1.5 give "Kp/1.5".
        If ST.Resist_Ko Then Txt = "Ko"
        If ST.Resist_Ko_Custom Then Txt = "Ko x " & Math.Round(ST.Resist_Ko_M, 3)
        If ST.Resist_Kp Then Txt = "Kp"
        If ST.Resist_KpMult Then Txt = "Kp/" & Math.Round(ST.Resist_KpDIV, 3)
        Return Txt
    End Function

    Private Function ResistFrictionText(ByRef ST As Stage) As String
        ' With resisting wall friction off, the Caquot and Lancellotta flags are ignored. Caquot
        ' is checked before Lancellotta, so it wins when both are set.
        If Not ST.UseWallFRP Then Return "None"
        If ST.Resist_UseCaquot Then Return "Caquot"
        If ST.Resist_UseLancellotta Then Return "Lancellotta"
        Return "Coulomb"
    End Function

    ' Water(0).Mode codes of Update_CalcCommandNewDS options 13 to 16.
    Private Function WaterModeText(ByVal Mode As Integer) As String
        ' Mode 0 and any other unlisted code show "-".
        Select Case Mode
            Case 1 : Return "Driving only"
            Case 2 : Return "Resisting only"
            Case 3 : Return "Driving and resisting"
            Case 4 : Return "Ignored"
        End Select
        Return "-"
    End Function

    Private Function SeismicText(ByRef ST As Stage) As String
        ' Both accelerations are rounded to three decimals and shown as multiples of g.
        If Not ST.EQ_Use Then Return "No"
        Return "aX= " & Math.Round(ST.EQ_ax, 3) & "g, aZ= " & Math.Round(ST.EQ_ay, 3) & "g"
    End Function

#End Region

End Module
