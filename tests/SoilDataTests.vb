Public Class SoilDataTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' The soil editor opened on soil 2 shows that soil's friction angle; a new angle entered and
    ' confirmed with OK is written to that soil of the project, and only to it.
    <Fact>
    Public Sub OK_WritesFrictionAngleToSoil()
        ' A new US-unit project through the program's File > New, with its eight default soils.
        TestProject.MainWindow(1)
        Dim FR2 As Double = MODsoils.Soils(2).FR
        Dim FR3 As Double = MODsoils.Soils(3).FR
        Dim F As New SoilData(0, 2, False)
        Try
            F.Show()
            Assert.Equal(CStr(FR2), F.TXT_FR.Text)
            Assert.Equal(MODsoils.Soils(2).Name, F.TXT_Name.Text)
            F.TXT_FR.Text = CStr(FR2 + 3)
            F.BTNOk.PerformClick()
            Assert.True(F.GetValues)
        Finally
            F.Dispose()
        End Try
        Assert.Equal(FR2 + 3, MODsoils.Soils(2).FR)
        Assert.Equal(FR3, MODsoils.Soils(3).FR)
    End Sub

    ' File > New loads the default design codes. In the EC7-Greece set, the DA-3 combination
    ' (M2, F_Su 1.4) takes its skin friction factors for anchors and nails from its own F_Su,
    ' as every other combination does, not from combination 1 (F_Su 1).
    <Fact>
    Public Sub NewProject_GreekDA3_SkinFactorsFollowItsOwnSu()
        TestProject.MainWindow(2)
        Dim C As MOD_SoilCodes.SoilCodeCase = MOD_SoilCodes.SoilCodes(4).S(2)
        Assert.Equal("DA-3: A1-A2+M2+R1", C.Name)
        Assert.Equal(1.4, C.F_Su)
        Assert.Equal(1.4, C.F_Qskin)
        Assert.Equal(1.4, C.F_QskinNails)
        Assert.Equal(1.4, C.F_QskinNailsTests)
    End Sub
End Class
