Imports NORNETO.ModMain
Imports NORNETO.EF_FilesAndData
Imports System.IO.Path

Partial Module MOD_PARATIE

#Region "PARATIE Input Declarations"

    ''' <summary>
    ''' This must point inside PARATIE_FOLDER.
    ''' </summary>
    Public PARATIE_FileLocation As String = "C:\Program Files\PeldeRo\Paratie6.2\wgen.exe"
    Public PARATIE_FOLDER As String = "C:\Program Files\PeldeRo\Paratie6.2\"
    Public PARATIE_TemporaryDirectory As String
    Public PARATIE_DES As String = "parDS"

Public AskSimplifiedAgainB As Boolean = True
Public HaveAskedSimplifiedB As Boolean = False
'=========================================
Public OptionIgnoreParatieCommentsB As Boolean = False


#End Region


    ''' <summary> Performs MODEUS(1)'s PARATIE Structure Calculations </summary>
    ''' <remarks> SAMPLE SPREAD SHEET: PARATIE_PileData_FINAL</remarks>
    Public Sub CalculateImpactStressesForPARATIE(ByRef DS As MOD_DesignSections.DesignSection, _
                                            ByRef ImpactWindex1 As Integer(), ByRef Ztop As Double(), _
                                            ByRef Zbot As Double(), ByRef Pbot As Double(), ByRef UseIB As Boolean(), ByRef LoadWindex1 As Integer(), ByRef qBase() As Double, ByRef xBase() As Double, ByRef ImpactF() As Double, ByRef tempECHO As String, ByRef MySpaceS As String)

        Dim st As Integer
        Dim nImpact As Boolean
        Dim msg As String
        Dim UseMyW As Double
        ' Every output array is resized to one slot per stage (0 to nn), and ReDim drops any
        ' earlier contents. Stages where neither branch below runs keep the defaults: UseIB False,
        ' and Ztop, Zbot, Pbot, qBase and xBase all zero.
        Dim nn As Integer = DS.Stages.GetUpperBound(0)
        ReDim ImpactWindex1(nn)
        ReDim LoadWindex1(nn)
        ReDim Ztop(nn)
        ReDim Zbot(nn)
        ReDim Pbot(nn)
        ReDim UseIB(nn)
        ReDim qBase(nn)
        ReDim xBase(nn)


        ReDim ImpactF(nn)


        ' Both branches need ImpactF(st) > 0 and differ only in nImpact, so at most one of them
        ' runs for each stage.
        For st = 0 To DS.Stages.GetUpperBound(0)
            'default values
            ImpactWindex1(st) = -1
            LoadWindex1(st) = -1
            ImpactF(st) = 0

            'Initialize Variables
            nImpact = True
            msg = ""


            'SET IMPACT FACTOR, Find Active Wall (this wall starts with Apparent Active Earth Pressure (EPa) )
            ImpactF(st) = ModMain.SteppedWalls_ImpactFactor(st, DS.MyWall(0), DS.MyWall(1), DS.Stages(st), DS.StagesR(st), nImpact, msg, MySpaceS + vbTab)

            ';------------------------------------------------
            ';IF IMPACT CONDITIONS EXIST, CHANGE EPa TO EPt, and EXIT+CONDITIONS ONLY

            If nImpact And (ImpactF(st) > 0) Then
                ';set indices
                tempECHO += vbCrLf & MySpaceS & "* Stage " & st & ", stepped wall conditions encountered." & vbCrLf : tempECHO += msg
                ' Wall 0 is the impact wall and wall 1 carries the load. The second branch swaps
                ' these roles.
                ImpactWindex1(st) = 0
                LoadWindex1(st) = 1

                DS.StagesR(st).SpringIsCalculated = False
                UseMyW = 1

                'Impact Factor Varies between 0 and 1
                'Stress at Impact Height is Pressure MINUS CurrentImpactFactor*Pbot(Active)

                'IB Stresses are given by equation: -Iw*EPa(x) + ppu(x) + ppf(x), where the power pressure and arching effects
                'coorespond to the value at x=H, and the active stresses are computed based on the current impact percentage.
                'Find index for the excavation height
                DS.MyWall(0).iExc(st) = ModMain.Find_iExc(DS.MyWall(0), DS.Stages(st))

                'qAtImp = is the stress at the wall face at the impact elevation, where the current impact percentage is measured from the excavation elevation
                'BUT Ignores this percentage if it is past 100%
                Call ModMain.SetImpactStresses_MyWToW2(st, DS.MyWall(0), DS.MyWall(1), DS.Stages(st), -1, ImpactF(st), Ztop(st), Zbot(st), Pbot(st), qBase(st), xBase(st))
                'Pbot is automatically computed.
                ';Stress at Impact Elevation is given by the EPa(1-ImpactF) plus the value at the excavation (note that the
                'Active values decrease as excavation level increases, while the passive values increase).
                UseIB(st) = True

            End If
            ';------------------------------------------------
            ';IF NO IMPACT CONDITIONS EXIST BUT WALL X IS FLAGGED AS STEPPED,
            ';DISQUALIFY MY FROM CALCULATING STRESSES
            If Not nImpact And ImpactF(st) > 0 Then
                DS.Stages(st).SpringIsCalculated = False
                UseMyW = 0
                ' The roles are swapped here, so wall 1 is the impact wall and wall 0 carries the
                ' load.
                ImpactWindex1(st) = 1
                LoadWindex1(st) = 0
                '
                DS.MyWall(1).iExc(st) = ModMain.Find_iExc(DS.MyWall(1), DS.StagesR(st))
                ' Wall 1 and the StagesR stage are now passed in the first position. The results
                ' go into the same per-stage slots as in the first branch.
                Call ModMain.SetImpactStresses_MyWToW2(st, DS.MyWall(1), DS.MyWall(0), DS.StagesR(st), -1, ImpactF(st), Ztop(st), Zbot(st), Pbot(st), qBase(st), xBase(st))
                UseIB(st) = True
            End If

        Next st


    End Sub



End Module
