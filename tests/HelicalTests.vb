Public Class HelicalTests

    ' A helical anchor whose plates differ is written into the project text by
    ' HelicalAnchorsToString and read back by StringToHelicals with every plate (one plate per
    ' helix); an anchor of equal plates keeps its one plate.
    <Fact>
    Public Sub HelicalAnchors_RoundTripTheirPlates()
        TestProject.MainWindow(1)
        Dim H() As MOD_Helical.Helical_Anchor = {ModMain.HelicalAnchors(0), ModMain.HelicalAnchors(1)}
        H(0).UseDifferentPlates = True
        H(0).Nhelix = 3
        ReDim H(0).MyPlates(2)
        For k As Integer = 0 To 2
            H(0).MyPlates(k) = New MOD_Helical.Helical_Plate
            H(0).MyPlates(k).Dh = 8 + 2 * k
            H(0).MyPlates(k).S = 3
        Next
        H(1).UseDifferentPlates = False
        Dim Text As String = ""
        MOD_Helical.HelicalAnchorsToString(Text, H, "~", ModMain.MyVersion)

        Dim R() As MOD_Helical.Helical_Anchor = Nothing
        MOD_Helical.StringToHelicals(Text, R, 0, "~", ModMain.MyVersion)
        Assert.Equal(2, R.Length)
        Assert.Equal(New Double() {8, 10, 12}, R(0).MyPlates.Select(Function(P) P.Dh).ToArray())
        Assert.Single(R(1).MyPlates)
        Assert.Equal(H(1).MyPlates(0).Dh, R(1).MyPlates(0).Dh)
    End Sub

End Class
