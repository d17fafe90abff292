''' <summary>
''' Checks that a cost table comes back field for field after it is written and read in two forms:
''' as a block inside the project text, and as a default table file whose rows already exist. The
''' constructor runs TestUi.Start, and xUnit builds a new instance for each test, so the UI setup is
''' done before every test. Each test fills a COST, writes it, reads it into a fresh COST, Currency
''' and unit integer, and then compares them.
''' </summary>
Public Class EnumsTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' A cost table written by Default_GeneralCost_To_String into the project text must come back
    ' field for field through GeneneralCost_From_String, the reader of the project file, with the
    ' read position ending where the written block ends, and through Save_Default_GeneralCost /
    ' Open_Default_GeneralCost, which keep the row names of the default table file.
    <Fact>
    Public Sub CostTable_RoundTripsThroughProjectTextAndDefaultTableFile()
        ' The array fields must be sized before they can be filled. ReDim takes upper bounds, so
        ' SP_INST, SHP_MAT, SHP_INST and SCP_INST get two slots each, RC and SC three, and
        ' Strand_MAT four.
        Dim C As New MOD_COST.COST
        ReDim C.C_WALL.SP_INST(1), C.C_WALL.SHP_MAT(1), C.C_WALL.SHP_INST(1), C.C_WALL.SCP_INST(1)
        ReDim C.C_TB.RC(2), C.C_TB.SC(2), C.C_TB.Strand_MAT(3)
        ' The asserts check the currency through the separate Currency argument, Cur, and not
        ' through R.CUR.
        C.CUR.DES = "EUR" : C.CUR.CONV = 0.85
        ' Each value is 1.5 above the one before it (1.25, 2.75, 4.25, …), so a field read into
        ' the wrong slot fails its own assert. All values are whole quarters, which have short
        ' exact decimal forms, so exact equality after the text round trip is a fair test.
        C.C_WALL.SP_INST(0) = 1.25
        C.C_WALL.SP_ST_D = 2.75
        C.C_WALL.SP_INST(1) = 4.25
        C.C_WALL.SHP_MAT(0) = 5.75
        C.C_WALL.SHP_INST(0) = 7.25
        C.C_WALL.SHP_ST_D = 8.75
        C.C_WALL.SHP_MAT(1) = 10.25
        C.C_WALL.SHP_INST(1) = 11.75
        C.C_WALL.SCP_INST(0) = 13.25
        C.C_WALL.SCP_ST_D = 14.75
        C.C_WALL.SCP_INST(1) = 16.25
        C.C_WALL.SW_Trench_SOIL = 17.75
        C.C_WALL.SW_ST_D = 19.25
        C.C_WALL.SW_Trench_ROCK = 20.75
        C.C_TB.grout_MAT = 22.25
        C.C_TB.grout_INST = 23.75
        C.C_TB.RC(1) = 25.25
        C.C_TB.ST_D = 26.75
        C.C_TB.RC(0) = 28.25
        C.C_TB.RC(2) = 29.75
        C.C_TB.SC(0) = 31.25
        C.C_TB.SC(1) = 32.75
        C.C_TB.SC(2) = 34.25
        C.C_TB.Strand_MAT(0) = 35.75
        C.C_TB.Strand_MAT(1) = 37.25
        C.C_TB.Strand_MAT(2) = 38.75
        C.C_TB.Strand_MAT(3) = 40.25
        C.C_STR.Steel_C_36 = 41.75
        C.C_STR.INST = 43.25
        C.C_STR.Steel_C_50 = 44.75
        C.C_SLB.C_MAT = 46.25
        C.C_SLB.C_INST = 47.75
        C.C_SLB.R_MAT = 49.25
        C.C_SLB.R_INST = 50.75
        C.C_WALE.Cost_MAT_36 = 52.25
        C.C_WALE.INST = 53.75
        C.C_WALE.Cost_MAT_50 = 55.25
        C.C_EXC.B_M = 56.75
        C.C_EXC.B_L = 58.25
        C.C_EXC.C_M = 59.75
        C.C_EXC.C_L = 61.25
        C.C_EXC.S_L = 62.75
        C.C_EXC.ST_D = 64.25
        C.C_EXC.R_L = 65.75
        C.C_EXC.H_E = 67.25
        C.C_WTR.Wells_MAT = 68.75
        C.C_WTR.Wells_INST = 70.25
        C.C_WTR.Wells_ST_D = 71.75
        C.C_WTR.Pumps_INST = 73.25
        C.C_WALL.SP_Lagging_M = 74.75
        C.C_WALL.SP_Lagging_I = 76.25
        C.C_WALL.SW_Tremie_MAT = 77.75
        C.C_WALL.SW_Tremie_INST = 79.25
        C.C_TB.Header = 80.75

        ' project text: appended after what is already there, read from that position
        Dim Head As String = "COST OPTIONS~" & vbCrLf
        Dim Text As String = Head
        ' The unit system 2 and the "~" separator go into the text. The later assert that U is 2
        ' shows the unit system travels with the block.
        MOD_COST.Default_GeneralCost_To_String(C, "", Text, 2, "~")
        ' Text after the block lets the test check that the reader stops exactly where the written
        ' block ends.
        Text &= "NEXT BLOCK" & vbCrLf
        Dim R As New MOD_COST.COST
        Dim Cur As New MOD_COST.Currency
        Dim U As Integer = 0
        ' The read position starts just after the header line. GeneneralCost_From_String must move
        ' it past everything it consumes.
        Dim n As Integer = Head.Length
        MOD_COST.GeneneralCost_From_String(R, Text, n, Cur, U, "~")
        ' If the reader consumed too little or too much, the rest of the text would not start at
        ' "NEXT BLOCK".
        Assert.Equal("NEXT BLOCK" & vbCrLf, Text.Substring(n))
        Assert.Equal("EUR", Cur.DES)
        ' The conversion factor is compared exactly, so its text form must parse back to the same
        ' double.
        Assert.Equal(0.85, Cur.CONV)
        Assert.Equal(2, U)
        Assert.Equal(C.C_WALL.SP_INST(0), R.C_WALL.SP_INST(0))
        Assert.Equal(C.C_WALL.SP_ST_D, R.C_WALL.SP_ST_D)
        Assert.Equal(C.C_WALL.SP_INST(1), R.C_WALL.SP_INST(1))
        Assert.Equal(C.C_WALL.SHP_MAT(0), R.C_WALL.SHP_MAT(0))
        Assert.Equal(C.C_WALL.SHP_INST(0), R.C_WALL.SHP_INST(0))
        Assert.Equal(C.C_WALL.SHP_ST_D, R.C_WALL.SHP_ST_D)
        Assert.Equal(C.C_WALL.SHP_MAT(1), R.C_WALL.SHP_MAT(1))
        Assert.Equal(C.C_WALL.SHP_INST(1), R.C_WALL.SHP_INST(1))
        Assert.Equal(C.C_WALL.SCP_INST(0), R.C_WALL.SCP_INST(0))
        Assert.Equal(C.C_WALL.SCP_ST_D, R.C_WALL.SCP_ST_D)
        Assert.Equal(C.C_WALL.SCP_INST(1), R.C_WALL.SCP_INST(1))
        Assert.Equal(C.C_WALL.SW_Trench_SOIL, R.C_WALL.SW_Trench_SOIL)
        Assert.Equal(C.C_WALL.SW_ST_D, R.C_WALL.SW_ST_D)
        Assert.Equal(C.C_WALL.SW_Trench_ROCK, R.C_WALL.SW_Trench_ROCK)
        Assert.Equal(C.C_TB.grout_MAT, R.C_TB.grout_MAT)
        Assert.Equal(C.C_TB.grout_INST, R.C_TB.grout_INST)
        Assert.Equal(C.C_TB.RC(1), R.C_TB.RC(1))
        Assert.Equal(C.C_TB.ST_D, R.C_TB.ST_D)
        Assert.Equal(C.C_TB.RC(0), R.C_TB.RC(0))
        Assert.Equal(C.C_TB.RC(2), R.C_TB.RC(2))
        Assert.Equal(C.C_TB.SC(0), R.C_TB.SC(0))
        Assert.Equal(C.C_TB.SC(1), R.C_TB.SC(1))
        Assert.Equal(C.C_TB.SC(2), R.C_TB.SC(2))
        Assert.Equal(C.C_TB.Strand_MAT(0), R.C_TB.Strand_MAT(0))
        Assert.Equal(C.C_TB.Strand_MAT(1), R.C_TB.Strand_MAT(1))
        Assert.Equal(C.C_TB.Strand_MAT(2), R.C_TB.Strand_MAT(2))
        Assert.Equal(C.C_TB.Strand_MAT(3), R.C_TB.Strand_MAT(3))
        Assert.Equal(C.C_STR.Steel_C_36, R.C_STR.Steel_C_36)
        Assert.Equal(C.C_STR.INST, R.C_STR.INST)
        Assert.Equal(C.C_STR.Steel_C_50, R.C_STR.Steel_C_50)
        Assert.Equal(C.C_SLB.C_MAT, R.C_SLB.C_MAT)
        Assert.Equal(C.C_SLB.C_INST, R.C_SLB.C_INST)
        Assert.Equal(C.C_SLB.R_MAT, R.C_SLB.R_MAT)
        Assert.Equal(C.C_SLB.R_INST, R.C_SLB.R_INST)
        Assert.Equal(C.C_WALE.Cost_MAT_36, R.C_WALE.Cost_MAT_36)
        Assert.Equal(C.C_WALE.INST, R.C_WALE.INST)
        Assert.Equal(C.C_WALE.Cost_MAT_50, R.C_WALE.Cost_MAT_50)
        Assert.Equal(C.C_EXC.B_M, R.C_EXC.B_M)
        Assert.Equal(C.C_EXC.B_L, R.C_EXC.B_L)
        Assert.Equal(C.C_EXC.C_M, R.C_EXC.C_M)
        Assert.Equal(C.C_EXC.C_L, R.C_EXC.C_L)
        Assert.Equal(C.C_EXC.S_L, R.C_EXC.S_L)
        Assert.Equal(C.C_EXC.ST_D, R.C_EXC.ST_D)
        Assert.Equal(C.C_EXC.R_L, R.C_EXC.R_L)
        Assert.Equal(C.C_EXC.H_E, R.C_EXC.H_E)
        Assert.Equal(C.C_WTR.Wells_MAT, R.C_WTR.Wells_MAT)
        Assert.Equal(C.C_WTR.Wells_INST, R.C_WTR.Wells_INST)
        Assert.Equal(C.C_WTR.Wells_ST_D, R.C_WTR.Wells_ST_D)
        Assert.Equal(C.C_WTR.Pumps_INST, R.C_WTR.Pumps_INST)
        Assert.Equal(C.C_WALL.SP_Lagging_M, R.C_WALL.SP_Lagging_M)
        Assert.Equal(C.C_WALL.SP_Lagging_I, R.C_WALL.SP_Lagging_I)
        Assert.Equal(C.C_WALL.SW_Tremie_MAT, R.C_WALL.SW_Tremie_MAT)
        Assert.Equal(C.C_WALL.SW_Tremie_INST, R.C_WALL.SW_Tremie_INST)
        Assert.Equal(C.C_TB.Header, R.C_TB.Header)

        ' default table file: the row names of the file already there are kept
        Dim F As String = System.IO.Path.GetTempFileName()
        Try
            Dim Template As New System.Text.StringBuilder
            ' Builds 37 rows (0 to 36). Each row has a name, three numbers, a unit and a note,
            ' split by "~" and ending with "~", so the test can tell whether the save keeps the
            ' row names.
            For i As Integer = 0 To 36
                Template.Append("Row " & i & "~0~0~0~unit " & i & "~note~" & vbCrLf)
            Next
            System.IO.File.WriteAllText(F, Template.ToString)
            ' The save is given unit system 1 and C.CUR. The reader below must return both through
            ' Cur and U.
            MOD_COST.Save_Default_GeneralCost(C, F, C.CUR, 1, "~")
            Dim Lines() As String = System.IO.File.ReadAllLines(F)
            ' Row 5 must still start with its own name and end with its own unit and note, so only
            ' the number fields between them may be rewritten.
            Assert.StartsWith("Row 5~", Lines(5))
            Assert.EndsWith("~unit 5~note~", Lines(5))
            R = New MOD_COST.COST
            Cur = New MOD_COST.Currency
            U = 0
            ' This reader takes no separator argument, so it has to read the file in the format
            ' the save wrote.
            MOD_COST.Open_Default_GeneralCost(R, F, Cur, U)
            Assert.Equal("EUR", Cur.DES)
            Assert.Equal(1, U)
            ' These spot checks cover upper array slots and the last field of the wall group. A
            ' row-to-field mapping that is shifted by one would change at least one of them.
            Assert.Equal(C.C_WALL.SP_INST(1), R.C_WALL.SP_INST(1))
            Assert.Equal(C.C_WALL.SHP_MAT(1), R.C_WALL.SHP_MAT(1))
            Assert.Equal(C.C_TB.SC(2), R.C_TB.SC(2))
            Assert.Equal(C.C_WALL.SW_Tremie_INST, R.C_WALL.SW_Tremie_INST)
        Finally
            System.IO.File.Delete(F)
        End Try
    End Sub

End Class
