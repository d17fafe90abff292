Imports System.Xml

Partial Class FRM_Wall
    Inherits System.Windows.Forms.Form

    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        InitFormLocale()

        Dim nodeMain As XmlElement = AddControlFormToXml(Me, xDoc, node)

        Dim ToolMenuItm As ToolStripMenuItem
        For Each ToolMenuItm In Me.CNTM_AddRow.Items
            RecurseToolMenuItemItemXml(ToolMenuItm, xDoc, nodeMain)
        Next

    End Sub

    Public Sub New(ByVal RTonly, ByVal nWindex, ByRef UserPressedOKB)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        InitFormLocale()

        StageCur = DesignSections(nSectionCur).StageCur
        InitVals = True
        UpdateYieldStrengths()

        UpdateMyUnits(DesignSections(nSectionCur).MyInfo)

        UpdateMaterials1()

        UpdateEUdesignations(Show_EuropeanBeamDimensions)

        UpdateLaggingLists()


        UpdatePipeListFromDB("~", CBX_Pipe, DesignSections(nDesignSection).SizeStandard)


        Dim MyWTtmp As New WallTypeClass
        Call MyWTtmp.SetDefaultWallTypes(Wtypes1)

        GAL_SoldierPiles.ItemCategories(0).Caption = RB_SoldierPile.Text
        GAL_SoldierPiles.ItemCategories(1).Caption = RB_SheetPile.Text
        GAL_SoldierPiles.ItemCategories(2).Caption = RB_SecantPile.Text
        GAL_SoldierPiles.ItemCategories(3).Caption = RB_TangentPile.Text
        GAL_SoldierPiles.ItemCategories(4).Caption = RB_DiaphragmWall.Text
        GAL_SoldierPiles.ItemCategories(5).Caption = RB_SPTCWall.Text
        GAL_SoldierPiles.ItemCategories(6).Caption = RB_Custom.Text

        Dim MaxWindex As Integer


        Try

            MaxWindex = WallSections.GetUpperBound(0)
            ReDim MyW1(MaxWindex)
            ReDim InWindex(MaxWindex)

            Dim ii As Integer = 0
            For ii = 0 To MaxWindex


                ReDim MyW1(ii).Diaphragm(0)

                CopyWall(WallSections(ii), MyW1(ii), 0, True, False, False, False, False, DesignSections(0), False, 0, False, False, False, 0, False)
                InWindex(ii) = ii


            Next

        Catch eX1B As Exception
            If ShowDebugMsg Then
                MsgBox(eX1B.ToString, , "Error copying wall sections")
            End If
        End Try

        InitVals = True

        Try

            Dim ii As Integer = 0
            For ii = 0 To MaxWindex
                LST.Items.Add(MyW1(ii).Name)
            Next

        Catch eX2 As Exception


        End Try
        InitVals = True

        TXT_Dwall.Text = MyW1(nWindex).W

        Dim SavedS As Double
        Dim osAct As Double
        Dim SavedSpass As Double
        Dim SavedW As Double

        SavedS = MyW1(nWindex).S
        osAct = MyW1(nWindex).Sact
        SavedSpass = MyW1(nWindex).Spass
        SavedW = MyW1(nWindex).W

        nLST = nWindex

        LST.SelectedIndex = nLST

        Call UpdateShapeLists()


        InitVals = True

        Try


            CBX_SheetPile1.Text = MyW1(nWindex).Sheet.Designation
            CBX_SheetPile.Text = MyW1(nWindex).Sheet.Designation


        Catch XA001 As Exception

        End Try


        If Not Allow_RT_Wall Then
            RB_RT_Wall.Enabled = False
        End If
        If RTonly = True Then


            RB_SoldierPile.Enabled = False
            RB_Custom.Enabled = False
            RB_DiaphragmWall.Enabled = False
            RB_SecantPile.Enabled = False
            RB_TangentPile.Enabled = False
            RB_SheetPile.Enabled = False
            RB_RT_Wall.Checked = True

        Else

            RB_RT_Wall.Enabled = False

        End If

        TabPageConc.BackColor = Me.BackColor
        TabPage_Lag.BackColor = Me.BackColor
        TabPageGen.BackColor = Me.BackColor
        TabPageSheet.BackColor = Me.BackColor
        TabPageSP.BackColor = Me.BackColor
        TabPageDraw.BackColor = Me.BackColor
        TabPageMultipleReinforcement.BackColor = Me.BackColor

        Me.Height = BTNOk.Top + 55


        Me.Invalidate()
        PIC_Draw.Invalidate()


        MyW1(nWindex).Sact = osAct
        MyW1(nWindex).Spass = SavedSpass
        MyW1(nWindex).S = SavedS
        MyW1(nWindex).W = SavedW

        TXT_Sact.Text = MyW1(nWindex).Sact
        TXT_Spas.Text = MyW1(nWindex).Spass
        TXT_Dwall.Text = MyW1(nWindex).W
        TXT_Swall.Text = MyW1(nWindex).S

        If LangNumber = 1 Then
            Label48.Text = "Wel"
            Label82.Text = "Sezione"
            LAB_TopView.Text = "Pianta"

            LST_LagPosition.Items.Clear()
            LST_LagPosition.Items.AddRange(New Object() {"Sinistra, esterno", "Sinistra, interno alle flange", "Centro", "Destra, interno alle flange", "Destra, esterno"})
        End If

        InitVals = False
        Me.ShowDialog()
        If GetValues = True Then

            UserPressedOKB = True


            Dim w1index As Integer

            w1index = Math.Max(LST.SelectedIndex, 0)

            Call GetWall(MyW1(w1index), -1)


            Try

                ReDim Preserve WallSections(MyW1.GetUpperBound(0))


                Dim ii As Integer
                For ii = 0 To MyW1.GetUpperBound(0)

                    CopyWall(MyW1(ii), WallSections(ii), 0, True, False, False, False, False, DesignSections(0), False, 0, False, False, False, 0, False)

                Next

            Catch eX1 As Exception

            End Try


            Try

                Call Examine_WallSections(WallSections, DesignSections, InWindex)

            Catch eX1 As Exception

            End Try
            Call UpdateBitmapsNow(DesignSections, True, 0)

            Call ResetALLDesignSections(DesignSections)

        End If
        MyBase.Dispose()


    End Sub


#Region " Windows Form Designer generated code "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub


#End Region

End Class
