''' <summary>
''' Crews of one activity group of the construction team (TEAM.Crews(nGEN): 0 wall, 1 excavation,
''' 2 supports). Each activity (sub crew) lists its crews with production, daily cost, material
''' cost and number of crews; crews can be taken from a crew database file (read by
''' Open_Default_Crew / Open_Default_ExcavationCrews) or removed. On OK the team is updated and the
''' caller passes the average crew costs to the unit costs (Pass_SelectedCrews_ToBasicCost).
''' </summary>
Public Class FRM_Crews

    Private nGEN As Integer
    Private nDES As Integer
    ''' <summary>
    ''' Working copy of TEAM.Crews(nGEN).SubCrews; written back only on OK.
    ''' </summary>
    Private SUBS() As SubCrew
    Private GetValsB As Boolean = False
    Private IsUpdating As Boolean = False
    Private DT_Database As DataTable
    ''' <summary>
    ''' The crew database file opened last, offered again the next time the form opens.
    ''' </summary>
    Private Shared LastDatabaseFile As String = ""

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)

    End Sub

    ''' <summary>
    ''' nGEN1 is the crew group of TEAM and nSUB the activity shown first; nSection the design
    ''' section whose unit system the database crews are converted to. The form is shown modally;
    ''' bOKPressed is True when New returns after OK.
    ''' </summary>
    Public Sub New(ByVal nGEN1 As Integer, ByVal nSUB As Integer, ByRef bOKPressed As Boolean, ByRef nSection As Integer)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        bOKPressed = False
        nGEN = nGEN1
        nDES = nSection

        Try
            CopySubCrews(TEAM.Crews(nGEN).SubCrews, SUBS)
        Catch ex As Exception
            MsgBox("The construction team has no crews for this activity.", MsgBoxStyle.OkOnly, "DEEP: Crews")
            Exit Sub
        End Try

        Select Case nGEN
            Case 0
                Me.Text = "Wall installation crews"
            Case 1
                Me.Text = "Excavation crews"
            Case 2
                Me.Text = "Support installation crews"
        End Select

        SetupDatabaseTable()

        IsUpdating = True
        CBX_SubCrew.Items.Clear()
        For i As Integer = 0 To SUBS.GetUpperBound(0)
            CBX_SubCrew.Items.Add(SubCrewName(nGEN, i))
        Next
        IsUpdating = False
        If nSUB >= 0 And nSUB <= SUBS.GetUpperBound(0) Then
            CBX_SubCrew.SelectedIndex = nSUB
        Else
            CBX_SubCrew.SelectedIndex = 0
        End If
        UpdateCrewList()

        If LastDatabaseFile <> "" AndAlso IO.File.Exists(LastDatabaseFile) Then OpenDatabase(LastDatabaseFile)

        ShowDialog()

        If GetValsB Then
            TEAM.Crews(nGEN).SubCrews = SUBS
            bOKPressed = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the sub crews with their own Crews and Ncrews arrays, so edits do not reach TEAM
    ''' before OK.
    ''' </summary>
    Private Sub CopySubCrews(ByRef S1() As SubCrew, ByRef S2() As SubCrew)
        Dim i As Integer
        ReDim S2(S1.GetUpperBound(0))
        For i = 0 To S1.GetUpperBound(0)
            S2(i) = S1(i)
            If S1(i).Crews IsNot Nothing Then S2(i).Crews = CType(S1(i).Crews.Clone, Crew())
            If S1(i).Ncrews IsNot Nothing Then S2(i).Ncrews = CType(S1(i).Ncrews.Clone, Integer())
        Next
    End Sub

    ''' <summary>
    ''' Activity names in the order SetDefaultConstructionTeam builds them (see SetDefaultCrew).
    ''' </summary>
    Private Function SubCrewName(ByVal G As Integer, ByVal S As Integer) As String
        Dim Names() As String = Nothing
        Select Case G
            Case CREW_TYPES.SOLDIER_PILE_WALL
                Names = {"Soldier piles: driven", "Soldier piles: drilled", "Sheet piles: driving", "Sheet piles: salvage",
                         "Secant piles", "Tangent piles", "Diaphragm wall: trench in soil", "Diaphragm wall: trench in rock"}
            Case CREW_TYPES.EXCAVATORS
                Names = {"Soil excavation", "Rock excavation", "Backfill", "Hauling"}
            Case CREW_TYPES.TIEBACKS
                Names = {"Tiebacks in soil", "Tiebacks in rock", "Struts and walers", "Concrete placement (slabs)"}
        End Select
        If Names IsNot Nothing AndAlso S <= Names.GetUpperBound(0) Then Return S & ": " & Names(S)
        Return S & ": Sub crew " & S
    End Function

#Region "Crews of the activity"
    Private Function CurrentSub() As Integer
        Return CBX_SubCrew.SelectedIndex
    End Function

    Private Sub UpdateCrewList()
        Dim nS As Integer = CurrentSub()
        IsUpdating = True
        DGV_Crews.Rows.Clear()
        If nS >= 0 Then
            Try
                If SUBS(nS).Crews IsNot Nothing Then
                    For i As Integer = 0 To SUBS(nS).Crews.GetUpperBound(0)
                        With SUBS(nS).Crews(i)
                            Dim nC As Integer = 0
                            Try
                                nC = SUBS(nS).Ncrews(i)
                            Catch ex As Exception
                            End Try
                            DGV_Crews.Rows.Add(.ID, .Name, .DES, .UN, .PROD, .INST, .MAT, nC)
                        End With
                    Next
                End If
            Catch ex As Exception
            End Try
        End If
        IsUpdating = False
        UpdateAverage()
    End Sub

    Private Sub UpdateAverage()
        Dim nS As Integer = CurrentSub()
        Try
            LAB_Average.Text = "Average unit cost of the activity: " & Math.Round(SubCrewAverageCost(SUBS(nS)), 3)
        Catch ex As Exception
            LAB_Average.Text = "Average unit cost of the activity: -"
        End Try
    End Sub

    Private Sub CBX_SubCrew_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_SubCrew.SelectedIndexChanged
        If IsUpdating Then Exit Sub
        UpdateCrewList()
    End Sub

    ''' <summary>
    ''' Production, daily cost and material cost must be positive numbers, the number of crews a
    ''' positive whole number.
    ''' </summary>
    Private Sub DGV_Crews_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGV_Crews.CellValidating
        If IsUpdating Then Exit Sub
        If e.ColumnIndex < COL_PROD.Index Then Exit Sub
        Dim S As String = CStr(e.FormattedValue)
        Dim Msg As String = ""
        If S.Length = 0 Then
            Msg = "This is a required field"
        ElseIf Not IsNumeric(S) Then
            Msg = "Enter a numeric value"
        ElseIf CDbl(S) < 0 Then
            Msg = "Enter a positive value"
        ElseIf e.ColumnIndex = COL_N.Index AndAlso CDbl(S) <> Math.Floor(CDbl(S)) Then
            Msg = "Enter a whole number"
        End If
        DGV_Crews.Rows(e.RowIndex).ErrorText = Msg
        If Msg <> "" Then e.Cancel = True
    End Sub

    Private Sub DGV_Crews_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV_Crews.CellEndEdit
        If IsUpdating Then Exit Sub
        Dim nS As Integer = CurrentSub()
        Dim i As Integer = e.RowIndex
        DGV_Crews.Rows(i).ErrorText = ""
        Try
            Dim V As Double = CDbl(DGV_Crews.Rows(i).Cells(e.ColumnIndex).Value)
            Select Case e.ColumnIndex
                Case COL_PROD.Index
                    SUBS(nS).Crews(i).PROD = V
                Case COL_INST.Index
                    SUBS(nS).Crews(i).INST = V
                Case COL_MAT.Index
                    SUBS(nS).Crews(i).MAT = V
                    SUBS(nS).Crews(i).HasMAT = (V > 0)
                Case COL_N.Index
                    SUBS(nS).Ncrews(i) = CInt(V)
            End Select
        Catch ex As Exception
        End Try
        UpdateAverage()
    End Sub

    ''' <summary>
    ''' An activity keeps at least one crew, because the cost and schedule routines read its first
    ''' crew.
    ''' </summary>
    Private Sub BTN_Remove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Remove.Click
        Dim nS As Integer = CurrentSub()
        If nS < 0 Or DGV_Crews.CurrentRow Is Nothing Then Exit Sub
        Dim k As Integer = DGV_Crews.CurrentRow.Index
        Dim UB As Integer = SUBS(nS).Crews.GetUpperBound(0)
        If UB < 1 Then
            MsgBox("An activity needs at least one crew.", MsgBoxStyle.OkOnly, "DEEP: Crews")
            Exit Sub
        End If
        For i As Integer = k To UB - 1
            SUBS(nS).Crews(i) = SUBS(nS).Crews(i + 1)
            SUBS(nS).Ncrews(i) = SUBS(nS).Ncrews(i + 1)
        Next
        ReDim Preserve SUBS(nS).Crews(UB - 1)
        ReDim Preserve SUBS(nS).Ncrews(UB - 1)
        UpdateCrewList()
    End Sub
#End Region

#Region "Crew database"
    ''' <summary>
    ''' Columns in the order Crews_ADD_WorkRow fills them: ID, Name, DES, UN, MAT, INST, PROD.
    ''' </summary>
    Private Sub SetupDatabaseTable()
        DT_Database = New DataTable("Crews")
        DT_Database.Columns.Add("ID", GetType(String))
        DT_Database.Columns.Add("Name", GetType(String))
        DT_Database.Columns.Add("Description", GetType(String))
        DT_Database.Columns.Add("Unit", GetType(String))
        DT_Database.Columns.Add("Material cost", GetType(Double))
        DT_Database.Columns.Add("Daily cost", GetType(Double))
        DT_Database.Columns.Add("Production", GetType(Double))
        DGR_Database.DataSource = DT_Database
    End Sub

    Private Sub OpenDatabase(ByVal FileName As String)
        Dim MyU As Integer = 1
        Try
            MyU = DesignSections(nDES).ProjectInfo.UnitSystem
        Catch ex As Exception
        End Try
        Try
            ' The database crews are in imperial units; for metric projects (2) they are converted
            ' while read.
            If nGEN = CREW_TYPES.EXCAVATORS Then
                Open_Default_ExcavationCrews(DT_Database, DGR_Database, FileName, DEEP_COST(0).CUR, MyU)
            Else
                Open_Default_Crew(DT_Database, DGR_Database, FileName, DEEP_COST(0).CUR, MyU)
            End If
            LastDatabaseFile = FileName
            GRB_Database.Text = "Crew database: " & IO.Path.GetFileName(FileName)
        Catch ex As Exception
            MsgBox("The crew database could not be read:" & vbCrLf & FileName, MsgBoxStyle.OkOnly, "DEEP: Crews")
        End Try
        Try
            FileSystem.FileClose(1)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTN_OpenDatabase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_OpenDatabase.Click
        Dim OFD As New OpenFileDialog
        OFD.Title = "Open crew database"
        OFD.Filter = "Crew database (*.txt)|*.txt|All files (*.*)|*.*"
        Try
            If LastDatabaseFile <> "" Then
                OFD.InitialDirectory = IO.Path.GetDirectoryName(LastDatabaseFile)
            Else
                OFD.InitialDirectory = ModMain.ParentDirectory & "TXTdata"
            End If
        Catch ex As Exception
        End Try
        If OFD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            OpenDatabase(OFD.FileName)
        End If
        OFD.Dispose()
    End Sub

    ''' <summary>
    ''' Adds the selected database crew to the activity as one crew, active in the stages the
    ''' activity is active.
    ''' </summary>
    Private Sub BTN_Add_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Add.Click, DGR_Database.DoubleClick
        Dim nS As Integer = CurrentSub()
        If nS < 0 Then Exit Sub
        Dim r As Integer = DGR_Database.CurrentRowIndex
        If r < 0 Or r >= DT_Database.Rows.Count Then
            MsgBox("Select a crew of the database first.", MsgBoxStyle.OkOnly, "DEEP: Crews")
            Exit Sub
        End If
        Dim Row As DataRow = DT_Database.Rows(r)
        Dim C As Crew
        C.ID = CStr(Row(0))
        C.Name = CStr(Row(1))
        C.DES = CStr(Row(2))
        C.UN = CStr(Row(3))
        C.MAT = CDbl(Row(4))
        C.INST = CDbl(Row(5))
        C.PROD = CDbl(Row(6))
        C.HasMAT = (C.MAT > 0)
        C.GenType = nGEN
        C.SubType = nS
        If SUBS(nS).IsActive IsNot Nothing Then
            C.IsActive = CType(SUBS(nS).IsActive.Clone, Boolean())
        End If

        Dim UB As Integer = -1
        If SUBS(nS).Crews IsNot Nothing Then UB = SUBS(nS).Crews.GetUpperBound(0)
        ReDim Preserve SUBS(nS).Crews(UB + 1)
        ReDim Preserve SUBS(nS).Ncrews(UB + 1)
        SUBS(nS).Crews(UB + 1) = C
        SUBS(nS).Ncrews(UB + 1) = 1
        UpdateCrewList()
    End Sub
#End Region

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        If Not DGV_Crews.EndEdit() Then Exit Sub
        GetValsB = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        DGV_Crews.CancelEdit()
        GetValsB = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
