Public Class MainEventsTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' Runs the private handler Name of the window with the given sender and event arguments, as
    ' the control's event would.
    Private Shared Sub Raise(ByVal W As DeepMainElegant, ByVal Name As String, ByVal Sender As Object, ByVal E As EventArgs)
        GetType(DeepMainElegant).GetMethod(Name, TestProject.AllInstance).Invoke(W, New Object() {Sender, E})
    End Sub

    ' A result toggle switches its DrawMyResults slot (moments, 8; Global, 18, the
    ' slot of the critical slip surface the section view draws; Cost, 21, the cost estimate box,
    ' leaving 18 as it was), an analysis-option toggle writes
    ' its design-section flag (Auto_SoikKo_Paratie), and Enter in a number box stores the typed
    ' value (allowable long-term crack width).
    <Fact>
    Public Sub RibbonControls_WriteTheFlagOrFieldTheyShow()
        Dim W As DeepMainElegant = TestProject.MainWindow(1)
        Dim OldSlot As Boolean = ModMain.DrawMyResults(8), OldSlope As Boolean = ModMain.DrawMyResults(18)
        Dim OldCost As Boolean = ModMain.DrawMyResults(21)
        Try
            ModMain.DrawMyResults(8) = False
            W.RBTN_Results_WallM.Pressed = True
            Raise(W, "RBTN_Results_WallM_Click", W.RBTN_Results_WallM, EventArgs.Empty)
            Assert.True(ModMain.DrawMyResults(8))
            ModMain.DrawMyResults(18) = False
            W.RBTN_Results_Global.Pressed = True
            Raise(W, "RBTN_Results_Global_Click", W.RBTN_Results_Global, EventArgs.Empty)
            Assert.True(ModMain.DrawMyResults(18))
            ModMain.DrawMyResults(21) = False
            W.RBTN_Results_Cost.Pressed = True
            Raise(W, "RBTN_Results_Cost_Click", W.RBTN_Results_Cost, EventArgs.Empty)
            Assert.True(ModMain.DrawMyResults(21))
            W.RBTN_Results_Cost.Pressed = False
            Raise(W, "RBTN_Results_Cost_Click", W.RBTN_Results_Cost, EventArgs.Empty)
            Assert.False(ModMain.DrawMyResults(21))
            Assert.True(ModMain.DrawMyResults(18))

            ModMain.DesignSections(0).Auto_SoikKo_Paratie = False
            W.TOG_AdjustKoWithFR.Pressed = True
            Raise(W, "TOG_AdjustKoWithFR_Click", W.TOG_AdjustKoWithFR, EventArgs.Empty)
            Assert.True(ModMain.DesignSections(0).Auto_SoikKo_Paratie)

            ModMain.DesignSections(0).Crack_AllowWidth_LongTerm = 0.2
            W.TXT_CrackLongTerm.Text = "0.35"
            Raise(W, "TXT_CrackLongTerm_KeyDown", W.TXT_CrackLongTerm, New KeyEventArgs(Keys.Enter))
            Assert.Equal(0.35, ModMain.DesignSections(0).Crack_AllowWidth_LongTerm)
        Finally
            ModMain.DrawMyResults(8) = OldSlot
            ModMain.DrawMyResults(18) = OldSlope
            ModMain.DrawMyResults(21) = OldCost
        End Try
    End Sub

End Class
