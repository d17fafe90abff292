Public Class CptTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' The import folder holds two raw CPT files (3 and 2 one-metre samples) and one with a
    ' line that is not a number. The CPT button converts them through geologismiki.dll and keeps
    ' the two logs (the refused file gives none); "CPT to borings" adds two borings at the wall,
    ' their layers from the wall top down, and one soil per sample, all listed in the model tree;
    ' they come back after Save and Open.
    <Fact>
    Public Sub ImportCpt_TwoFilesAndARefusedOne_GivesTwoLogsAndTwoBoringsKeptInTheProject()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        Dim Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "CptTests")
        Dim F As String = IO.Path.GetTempPath().TrimEnd("/"c, "\"c) & "\CptTests.TR3D"
        If IO.Directory.Exists(Folder) Then IO.Directory.Delete(Folder, True)
        IO.Directory.CreateDirectory(Folder)
        IO.File.WriteAllText(IO.Path.Combine(Folder, "a.cpt"), "0.5 1.2 20" & vbLf & "1.5 0.8 40" & vbLf & "2.5 0.6 35" & vbLf)
        IO.File.WriteAllText(IO.Path.Combine(Folder, "b.cpt"), "0.2 8 40" & vbLf & "1.4 10 50" & vbLf)
        IO.File.WriteAllText(IO.Path.Combine(Folder, "c.cpt"), "0.5 8 40" & vbLf & "1.0 ten 50" & vbLf)
        MOD_ImportCPT.ImportCPTdirectory = Folder
        MOD_ImportCPT.CPTlogs = Nothing
        Dim NB As Integer = ModBorings.Borings.GetUpperBound(0)
        Dim NS As Integer = MODsoils.Soils.GetUpperBound(0)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Try
            TestUi.Press(W.BTN_CPT)
            Assert.Equal({3, 2}, MOD_ImportCPT.CPTlogs.Select(Function(C) C.Number_of_Samples).ToArray())
            SyncLock TestUi.Messages
                Assert.Contains(TestUi.Messages, Function(M) M.Contains("CPT-1, Points: 3") AndAlso M.Contains("CPT-2, Points: 2"))
            End SyncLock

            TestUi.Press(W.BTN_ExtractCPTtoBorings)
            Assert.Equal(NB + 2, ModBorings.Nborings)
            Assert.Equal(NS + 5, MODsoils.Nsoils)
            Assert.Equal(DS.MyWall(0).X, ModBorings.Borings(NB + 1).X, 6)
            Assert.Equal(DS.MyWall(0).Top - 1.0, ModBorings.Borings(NB + 1).EL(2), 6)
            Assert.True(MODsoils.Soils(NS + 1).IsClay)
            Assert.True(MODsoils.Soils(NS + 4).IsSand)
            Assert.Equal({NB + 2, NS + 5}, {W.TREE_ALL.Nodes(2).Nodes.Count, W.TREE_ALL.Nodes(1).Nodes.Count})

            ModMain.MyProjectFilename = F
            W.SaveProject()
            TestProject.NewProject(2)
            W.OpenAFile(F)
            Assert.Equal(NB + 2, ModBorings.Nborings)
            Assert.Equal(2, ModBorings.Borings(NB + 2).Nlayers)
            Assert.Equal(MODsoils.Soils(NS + 5).Name, ModBorings.Borings(NB + 2).LayerName(2))
            Assert.Equal(NS + 5, MODsoils.Nsoils)
        Finally
            Try : IO.File.Delete(F) : Catch : End Try
        End Try
    End Sub

    ' The output file of an earlier import (one log of one sample) is left where the next import
    ' writes it and cannot be written (immutable): the export fails and that earlier file is not
    ' imported as the new logs.
    <Fact>
    Public Sub ImportCpt_ExportFails_EarlierOutputNotImported()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        Dim Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "CptTestsStale")
        Dim Out As String = IO.Path.Combine(Folder, "temporary")
        If IO.Directory.Exists(Folder) Then IO.Directory.Delete(Folder, True)
        IO.Directory.CreateDirectory(Folder)
        IO.File.WriteAllText(IO.Path.Combine(Folder, "a.cpt"), "0.5 1.2 20" & vbLf & "1.5 0.8 40" & vbLf & "2.5 0.6 35" & vbLf)
        IO.File.WriteAllText(Out, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf & "<CPT_Logs><CPT_Log File=""old"">" &
            "<Number_of_Samples>1</Number_of_Samples><Test_Depth>1</Test_Depth><GWT>0</GWT><Units>SI</Units>" &
            "<Sample><StartDepth>0</StartDepth><EndDepth>1</EndDepth><MeanGamma>18</MeanGamma><StdDevGamma>0</StdDevGamma></Sample>" &
            "</CPT_Log></CPT_Logs>" & vbLf)
        MOD_ImportCPT.ImportCPTdirectory = Folder
        MOD_ImportCPT.CPTlogs = Nothing
        Try
            Process.Start("chattr", "+i " & Out).WaitForExit()
            TestUi.Press(W.BTN_CPT)
            Assert.True(MOD_ImportCPT.CPTlogs Is Nothing OrElse MOD_ImportCPT.CPTlogs(0).Number_of_Samples = 3)
        Finally
            Process.Start("chattr", "-i " & Out).WaitForExit()
            Try : IO.Directory.Delete(Folder, True) : Catch : End Try
        End Try
    End Sub

    ' One SI log sample with Es 10 and standard deviation 2: a soil made one standard deviation
    ' down (TempM 1) gets E lowered to 8/10 of the mean soil's E, both converted alike.
    <Fact>
    Public Sub GenerateSoils_OneStandardDeviationDown_LowersEByTheConvertedDeviation()
        TestProject.MainWindow(2)
        Dim Log As New MOD_ImportCPT.CPTlog(1)
        Log.Samples = {New MOD_ImportCPT.CPTlogPoint With {.EndDepth = 1, .MeanEs = 10, .StdDevEs = 2, .MeanGamma = 18, .MeanPhi = 30, .SBTnDescription = "Sand"}}
        Dim Logs() As MOD_ImportCPT.CPTlog = {Log}
        Dim E(1) As Double
        For k As Integer = 0 To 1
            Dim B(0) As ModBorings.Boring, S(0) As MODsoils.Soil
            Dim I0 As Integer = 0, I1 As Integer = 0, H As Double = 0, DoRound As Boolean = False, TempM As Double = k
            Call New MOD_ImportCPT.ImportCPT().GenerateSoilsFromCPT(B, S, Logs, I0, I1, H, DoRound, TempM)
            E(k) = S(1).E
        Next
        Assert.Equal(0.8 * E(0), E(1), 6)
    End Sub

    ' The CPT XML file is closed once ReadXMLcpt has read it (one log of one sample) and once it
    ' failed on a sample count that is not a number: the file can then be opened alone, as the
    ' next import's export does.
    <Fact>
    Public Sub ReadXmlCpt_ReadOrFailed_FileIsClosed()
        TestProject.MainWindow(2)
        Dim F As String = IO.Path.Combine(IO.Path.GetTempPath(), "CptTestsRead.xml")
        Dim Imp As New MOD_ImportCPT.ImportCPT()
        Try
            For Each N As String In {"1", "one"}
                IO.File.WriteAllText(F, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf & "<CPT_Logs><CPT_Log File=""a"">" &
                    "<Number_of_Samples>" & N & "</Number_of_Samples><Test_Depth>1</Test_Depth><GWT>0</GWT><Units>SI</Units>" &
                    "<Sample><StartDepth>0</StartDepth><EndDepth>1</EndDepth><MeanGamma>18</MeanGamma><StdDevGamma>0</StdDevGamma></Sample>" &
                    "</CPT_Log></CPT_Logs>" & vbLf)
                Dim Logs() As MOD_ImportCPT.CPTlog = Nothing
                If N = "1" Then
                    Imp.ReadXMLcpt(F, Logs, True)
                    Assert.Single(Logs)
                Else
                    Assert.ThrowsAny(Of Exception)(Sub() Imp.ReadXMLcpt(F, Logs, True))
                End If
                Using S As New IO.FileStream(F, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                End Using
            Next
        Finally
            Try : IO.File.Delete(F) : Catch : End Try
        End Try
    End Sub

End Class
