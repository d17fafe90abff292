''' <summary>
''' Edits a custom pressure profile, as pairs of elevation and pressure, for one stage of a design
''' section, on either the left-wall stages (Stages) or the right-wall stages (StagesR). The second
''' constructor resolves the parent section, loads the stage's UPRESSL and UPRESSR arrays into
''' SLDATA and SRDATA, which are bound to the grids DGR and DGR2, and then blocks in ShowDialog. The
''' OK button only sets GetValues. After the dialog closes, the constructor calls GetCalcData to
''' read both grids back, sort them by falling elevation and copy them into each stage of the chosen
''' range, then calls ExamineAllLinks.
''' </summary>
Public Class FRM_CustomUpress

    ''' <summary>
    ''' Backs grid DGR with the UPRESSL points of the edited stage: column 0 holds elevation and
    ''' column 1 holds pressure, both Double with default 0.
    ''' </summary>
    Private SLDATA As New DataTable
    ''' <summary>
    ''' Backs grid DGR2 with the UPRESSR points, in the same two-column layout as SLDATA.
    ''' </summary>
    Private SRDATA As New DataTable

    ''' <summary>
    ''' Set only by the OK handler. The constructor writes grid data back to the stages only when
    ''' this is True after ShowDialog returns, so Cancel, or declining the reset prompt, leaves the
    ''' stages untouched.
    ''' </summary>
    Private GetValues As Boolean = False
    Private MyCellX As Integer
    Private MyCellY As Integer
    ''' <summary>
    ''' Index of the stage whose profile seeds both grids; it is also the only stage written when
    ''' the this-stage option is chosen.
    ''' </summary>
    Private MyN1 As Integer
    ''' <summary>
    ''' Upper bound of the section's Stages array. It is the last stage when all stages are chosen
    ''' and the initial To value.
    ''' </summary>
    Private nST As Integer
    ''' <summary>
    ''' Index of the design section being edited, after GetMyDSparent has mapped the passed index to
    ''' its parent section.
    ''' </summary>
    Private nSectionCur As Integer

#Region "My Code for Initialization"
    ''' <summary>
    ''' Builds the form and passes it, with the XML document and element, to AddControlFormToXml,
    ''' without loading stage data or showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)
    End Sub
    ''' <summary>
    ''' The whole edit, from loading to writing back, happens inside this constructor, which returns
    ''' only after the modal dialog closes.
    ''' </summary>
    Public Sub New(ByRef n1 As Integer, _
                             ByVal IsRightWall1 As Boolean, _
                             ByVal nSectionCur1 As Integer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        nSectionCur = nSectionCur1
        ' Every later access to DesignSections uses this resolved index, so it must be set before
        ' the stage count and grids are read.
        nSectionCur = GetMyDSparent(DesignSections, nSectionCur)
        If IsRightWall1 Then Text = Text & ": Right wall"
        Try
            MyN1 = n1
            nST = DesignSections(nSectionCur).Stages.GetUpperBound(0)
            TXT_Pr2.Text = nST
            ' With more than one stage, From starts at 1. For example, nST = 4 gives From 1 and To
            ' 4, while nST = 1 gives From 0 and To 1.
            If nST > 1 Then
                TXT_Pr1.Text = 1
            Else
                TXT_Pr1.Text = 0
            End If
            InitializeSLDATA(IsRightWall1)
        Catch ex As Exception
            MsgBox(ex.ToString, , "DEEP: ERROR")
        End Try

        ' Blocks until the OK or Cancel handler hides the form.
        Me.ShowDialog()

        If GetValues Then
            Try
                GetCalcData(MyN1, IsRightWall1)
            Catch ex As Exception
                MsgBox(ex.ToString, , "DEEP: ERROR")
            End Try
            ' Runs after the write-back, and also when GetCalcData failed part way, because its
            ' error is caught above. It is skipped only when GetValues is False.
            ExamineAllLinks(nSectionCur, DesignSections)
        End If

    End Sub
    ''' <summary>
    ''' Builds the column schema of both tables, binds them to DGR and DGR2, and fills them from the
    ''' stage's UPRESSL and UPRESSR arrays, taken from Stages for the left wall or StagesR for the
    ''' right wall. Column headers follow UnitSystem: 1 gives feet and ksf, and 2 or more gives
    ''' metres and the UnitS label.
    ''' </summary>
    Private Sub InitializeSLDATA(ByVal IsRightWall As Boolean)
        Dim j As Integer
        Dim nL As Integer
        Dim column1, column2 As DataColumn

        'DataGrid initialization

        SLDATA.BeginLoadData()

        column1 = New DataColumn
        column2 = New DataColumn

        If MODprojectInfo.GeneralInfo.UnitSystem = 1 Then
            column1.ColumnName = "Z (ft)"
            column2.ColumnName = "U Press. (ksf)"
        End If
        If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then
            column1.ColumnName = "Z (m)"
            column2.ColumnName = "U Press. (" & MODprojectInfo.GeneralInfo.UnitS & ")"
        End If

        column1.DataType = System.Type.GetType("System.Double", True)
        column2.DataType = System.Type.GetType("System.Double", True)
        column1.DefaultValue = 0
        column2.DefaultValue = 0

        SLDATA.Columns.Add(column1)
        SLDATA.Columns.Add(column2)

        DGR.DataSource = SLDATA

        If Not IsRightWall Then
            Try
                ' An empty array has upper bound -1 and is seeded with two points, the wall top
                ' and the top minus its length L, with pressures left at 0. For example, Top 10
                ' and L 15 give elevations 10 and -5.
                nL = DesignSections(nSectionCur).Stages(MyN1).UPRESSL.Y.GetUpperBound(0)
                If nL < 0 Then
                    ReDim DesignSections(nSectionCur).Stages(MyN1).UPRESSL.Y(1)
                    ReDim DesignSections(nSectionCur).Stages(MyN1).UPRESSL.P(1)
                    DesignSections(nSectionCur).Stages(MyN1).UPRESSL.Y(0) = DesignSections(nSectionCur).MyWall(0).Top
                    DesignSections(nSectionCur).Stages(MyN1).UPRESSL.Y(1) = DesignSections(nSectionCur).MyWall(0).Top - DesignSections(nSectionCur).MyWall(0).L
                End If
            Catch ex As Exception
            End Try
            ' Each stored point becomes one grid row in array order. An error stops the fill at
            ' that point without being reported.
            Try
                For j = 0 To DesignSections(nSectionCur).Stages(MyN1).UPRESSL.Y.GetUpperBound(0)
                    AddSLtableRow(DesignSections(nSectionCur).Stages(MyN1).UPRESSL.Y(j), _
                                  DesignSections(nSectionCur).Stages(MyN1).UPRESSL.P(j))
                Next j

            Catch ex As Exception
            End Try
        Else
            Try
                ' Same seeding as the left-wall branch, but on StagesR and wall 1.
                nL = DesignSections(nSectionCur).StagesR(MyN1).UPRESSL.Y.GetUpperBound(0)
                If nL < 0 Then
                    ReDim DesignSections(nSectionCur).StagesR(MyN1).UPRESSL.Y(1)
                    ReDim DesignSections(nSectionCur).StagesR(MyN1).UPRESSL.P(1)
                    DesignSections(nSectionCur).StagesR(MyN1).UPRESSL.Y(0) = DesignSections(nSectionCur).MyWall(1).Top
                    DesignSections(nSectionCur).StagesR(MyN1).UPRESSL.Y(1) = DesignSections(nSectionCur).MyWall(1).Top - DesignSections(nSectionCur).MyWall(1).L
                End If
            Catch ex As Exception
            End Try
            Try
                For j = 0 To DesignSections(nSectionCur).StagesR(MyN1).UPRESSL.Y.GetUpperBound(0)
                    AddSLtableRow(DesignSections(nSectionCur).StagesR(MyN1).UPRESSL.Y(j), _
                                  DesignSections(nSectionCur).StagesR(MyN1).UPRESSL.P(j))
                Next j

            Catch ex As Exception
            End Try
        End If

        SLDATA.EndLoadData()
        DGR.Select(0)
        ' Resets the tracked grid cell to the first cell.
        MyCellX = 0
        MyCellY = 0

        'DataGrid initialization for right side water pressures

        column1 = New DataColumn
        column2 = New DataColumn

        If MODprojectInfo.GeneralInfo.UnitSystem = 1 Then
            column1.ColumnName = "Elev. (ft)"
            column2.ColumnName = "U Press. (ksf)"
        End If
        If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then
            column1.ColumnName = "Elev. (m)"
            column2.ColumnName = "U Press. (" & MODprojectInfo.GeneralInfo.UnitS & ")"
        End If

        column1.DataType = System.Type.GetType("System.Double", True)
        column2.DataType = System.Type.GetType("System.Double", True)
        column1.DefaultValue = 0
        column2.DefaultValue = 0

        SRDATA.Columns.Add(column1)
        SRDATA.Columns.Add(column2)

        DGR2.DataSource = SRDATA
        If Not IsRightWall Then
            Try
                ' UPRESSR is seeded and loaded in the same way as UPRESSL above, from wall 0 for
                ' the left wall and wall 1 for the right wall.
                nL = DesignSections(nSectionCur).Stages(MyN1).UPRESSR.Y.GetUpperBound(0)
                If nL < 0 Then
                    ReDim DesignSections(nSectionCur).Stages(MyN1).UPRESSR.Y(1)
                    ReDim DesignSections(nSectionCur).Stages(MyN1).UPRESSR.P(1)
                    DesignSections(nSectionCur).Stages(MyN1).UPRESSR.Y(0) = DesignSections(nSectionCur).MyWall(0).Top
                    DesignSections(nSectionCur).Stages(MyN1).UPRESSR.Y(1) = DesignSections(nSectionCur).MyWall(0).Top - DesignSections(nSectionCur).MyWall(0).L
                End If
            Catch ex As Exception
            End Try
            Try
                For j = 0 To DesignSections(nSectionCur).Stages(MyN1).UPRESSR.Y.GetUpperBound(0)
                    AddSRtableRow(DesignSections(nSectionCur).Stages(MyN1).UPRESSR.Y(j), _
                                  DesignSections(nSectionCur).Stages(MyN1).UPRESSR.P(j))
                Next j

            Catch ex As Exception
            End Try
        Else
            Try
                nL = DesignSections(nSectionCur).StagesR(MyN1).UPRESSR.Y.GetUpperBound(0)
                If nL < 0 Then
                    ReDim DesignSections(nSectionCur).StagesR(MyN1).UPRESSR.Y(1)
                    ReDim DesignSections(nSectionCur).StagesR(MyN1).UPRESSR.P(1)
                    DesignSections(nSectionCur).StagesR(MyN1).UPRESSR.Y(0) = DesignSections(nSectionCur).MyWall(1).Top
                    DesignSections(nSectionCur).StagesR(MyN1).UPRESSR.Y(1) = DesignSections(nSectionCur).MyWall(1).Top - DesignSections(nSectionCur).MyWall(1).L
                End If
            Catch ex As Exception
            End Try
            Try
                For j = 0 To DesignSections(nSectionCur).StagesR(MyN1).UPRESSR.Y.GetUpperBound(0)
                    AddSRtableRow(DesignSections(nSectionCur).StagesR(MyN1).UPRESSR.Y(j), _
                                  DesignSections(nSectionCur).StagesR(MyN1).UPRESSR.P(j))
                Next j

            Catch ex As Exception
            End Try
        End If
        SLDATA.EndLoadData()
        DGR.Select(0)

    End Sub
    ''' <summary>
    ''' Appends one point to SLDATA and calls AcceptChanges, so the table holds it as an unchanged
    ''' row. GetCalcData later reads the values through DGR, not through row state.
    ''' </summary>
    Private Sub AddSLtableRow(ByVal Y As Double, ByVal P As Double)

        Dim splrow As DataRow

        splrow = SLDATA.NewRow()

        Try
        Catch ex As Exception
        End Try
        splrow.Item(0) = Y
        splrow.Item(1) = P

        SLDATA.Rows.Add(splrow)
        SLDATA.AcceptChanges()

    End Sub
    ''' <summary>
    ''' Same as AddSLtableRow, but for SRDATA, which DGR2 shows.
    ''' </summary>
    Private Sub AddSRtableRow(ByVal Y As Double, ByVal P As Double)

        Dim srrow As DataRow

        srrow = SRDATA.NewRow()

        Try
        Catch ex As Exception

        End Try
        srrow.Item(0) = Y
        srrow.Item(1) = P

        SRDATA.Rows.Add(srrow)
        SRDATA.AcceptChanges()

    End Sub

#End Region

#Region "My Code for Buttons"
    ''' <summary>
    ''' Decides whether the edit is applied. When results are already calculated, OK in the prompt
    ''' clears the global IsCalculated flag and each stage's flag in this section before GetValues
    ''' is set. Cancel in the prompt sets GetValues to False, yet the dialog still closes. Bitmaps
    ''' are refreshed in both cases.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim i, j As Integer
        Dim sMSG As String

        If IsCalculated Then
            sMSG = "This action will reset calculated results." & vbCrLf
            sMSG = sMSG & "Do you want to proceed?"
            Beep()
            i = MsgBox(sMSG, MsgBoxStyle.OkCancel, "DEEP WARNING")
            If i = MsgBoxResult.Ok Then
                IsCalculated = False
                For j = 0 To DesignSections(nSectionCur).Stages.GetUpperBound(0)
                    DesignSections(nSectionCur).Stages(j).IsCalculated = False
                Next
                GetValues = True
            Else
                GetValues = False
            End If
        Else
            GetValues = True
        End If
        Call UpdateBitmapsNow(DesignSections, False, nSectionCur)
        ' Setting DialogResult and hiding the form end ShowDialog and return control to the constructor.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()

    End Sub
    ''' <summary>
    ''' Closes without setting GetValues, so the constructor skips the write-back.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNCancel.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()

    End Sub
#End Region

#Region "My Code for Validation"
    ''' <summary>
    ''' An empty field throws. The text is converted to Double without rounding, and zero passes.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        'if a required field is missing then throw an exception
        If (sender.Text.Length = 0) Then
            Throw New Exception("This is a required field")
        End If

        Dim Result As Double
        Dim txt As String
        Dim bIsNumeric As Boolean

        txt = sender.Text
        bIsNumeric = IsNumeric(txt)

        'validate whether or not the user entered a number    

        If Not (bIsNumeric) Then
            Throw New Exception("Enter a numeric value")
        End If

        ' Always True here, because non-numeric text has already thrown, so the conversion to
        ' Double below only sees numeric text.
        If bIsNumeric Then
            ' Retrieve the value.
            Result = sender.Text
            'validate that the number is positive (non-negative)
            If Result < 0 Then
                Throw New Exception("Enter a positive value")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unlike ValidatePositiveNumber, an empty field is filled with 0 instead of failing, and any
    ''' numeric value passes, including a negative one.
    ''' </summary>
    Private Sub ValidateNumber(ByVal sender As Object)
        Dim txt As String
        Dim bIsNumeric As Boolean

        'if a required field is missing then set it to zero
        If (sender.Text.Length = 0) Then
            sender.Text = "0"
            Exit Sub
        End If


        txt = sender.Text
        bIsNumeric = IsNumeric(txt)

        'validate that the user entered a number
        If Not (bIsNumeric) Then
            Throw New Exception("Enter a numeric value")
        End If

    End Sub
#End Region


    '-----------------------------------------------------------------------------------------
    Private Sub TXT_Pr1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Pr1.Validated
        'clear the error message on the Validated event
        ErrorProvider1.SetError(sender, "")
    End Sub
    '-----------------------------------------------------------------------------------------
    Private Sub TXT_Pr1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Pr1.Validating
        ' Cancel the event and select the text to be corrected by the user.
        Try
            '  This code does validation for required fields
            ValidatePositiveNumber(sender)
            'validate the number is positive
            Dim Result As Integer = sender.Text

            'validate the number is in range
            'format the number nicely in the textbox
            sender.Text = Result

            ' The upper limit is the smaller of TXT_Pr2 and Nstages, so From cannot exceed To.
            Dim Result1 As Integer = TXT_Pr2.Text
            Result1 = System.Math.Min(Result1, DesignSections(nSectionCur).Nstages)
            Dim Result0 As Integer = 0
            Dim sMSG As String
            ' For example, with TXT_Pr2 at 3 and Nstages at 5, the allowed range is 0 to 3. The
            ' text was converted to Integer above, which rounds a decimal entry, and written back
            ' into the box. A non-numeric TXT_Pr2 makes its conversion throw, and that error is
            ' also shown on this box.
            If Result < Result0 Or Result > Result1 Then
                sMSG = "Enter a stage between " & Result0 & " and " & Result1
                Throw New Exception(sMSG)
            End If
        Catch ex As Exception
            ' Cancel the event and select the text to be corrected by the user.
            e.Cancel = True

            'set the ErrorProvider error with the text to display. 
            ErrorProvider1.SetError(sender, ex.Message)

        End Try

    End Sub
    '-----------------------------------------------------------------------------------------
    Private Sub TXT_Pr2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Pr2.Validated
        'clear the error message on the Validated event
        ErrorProvider1.SetError(sender, "")

    End Sub
    '-----------------------------------------------------------------------------------------
    Private Sub TXT_Pr2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Pr2.Validating
        ' Cancel the event and select the text to be corrected by the user.
        Try
            '  This code does validation for required fields
            ValidatePositiveNumber(sender)
            'validate the number is positive
            Dim Result As Integer = sender.Text

            'validate the number is in range
            'format the number nicely in the textbox
            sender.Text = Result

            ' To may range from From up to Nstages. A negative From is raised to 0 for this check,
            ' so From 2 with Nstages 5 allows 2 to 5.
            Dim Result1 As Integer = DesignSections(nSectionCur).Nstages
            ' Non-numeric text in TXT_Pr1 makes this conversion throw, and the error is shown on
            ' this box.
            Dim Result0 As Integer = TXT_Pr1.Text
            Result0 = System.Math.Max(0, Result0)
            Dim sMSG As String
            If Result < Result0 Or Result > Result1 Then
                sMSG = "Enter a stage between " & Result0 & " and " & Result1
                Throw New Exception(sMSG)
            End If
        Catch ex As Exception
            ' Cancel the event and select the text to be corrected by the user.
            e.Cancel = True

            'set the ErrorProvider error with the text to display. 
            ErrorProvider1.SetError(sender, ex.Message)

        End Try

    End Sub
    '-----------------------------------------------------------------------------------------

    Private Sub GetCalcData(ByVal MyN As Integer, ByVal IsRightWall As Boolean)
        ' Reads both grids back, drops rows with an empty cell, sorts each profile by descending
        ' elevation, and copies both profiles into each stage from StageFr to StageTo, replacing
        ' the previous arrays.
        Dim nYL, nYR As Integer
        Dim NrowL, NrowR As Integer
        Dim k, m As Integer
        Dim jj As Integer
        Dim StageFr, StageTo As Integer
        Dim i1, i2, j As Integer
        Dim YL(), YR() As Double
        Dim YLo, YRo As Double
        Dim PL(), PR() As Double
        Dim PLo, PRo As Double
        Dim i0 As Integer

        ' i0 selects wall 0 or wall 1 for the fallback profile used when a grid has no usable
        ' rows.
        i0 = 0
        If IsRightWall Then i0 = 1

        ' If no option is checked, the range stays 0 to 0, the Integer defaults. The From and To
        ' values come from the validated boxes, and CInt rounds any decimal text.
        If RB_PrestALL.Checked Then
            StageFr = 0
            StageTo = nST
        End If
        If RB_PrestThisStage.Checked Then
            StageFr = MyN
            StageTo = MyN
        End If
        If RB_PrestFromTo.Checked Then
            StageFr = CInt(TXT_Pr1.Text)
            StageTo = CInt(TXT_Pr2.Text)

        End If

        NrowL = SLDATA.Rows.Count - 1
        j = -1
        ' This counts the rows whose Z and pressure cells convert to a String; an empty cell holds
        ' DBNull and throws. The count sets the array size, and only those rows are then read.
        For jj = 0 To NrowL
            Dim str As String
            Try
                str = DGR.Item(jj, 0)
                str = DGR.Item(jj, 1)
                j = j + 1
            Catch ex As Exception
            End Try
        Next jj
        ' NrowL becomes the upper bound of the arrays, so a grid with 3 usable rows gives 2, and
        ' -1 means no usable rows.
        NrowL = j
        'User may clear out the grid or make it too short
        'Protect against that
        If NrowL = -1 Then
            ' Fallback of two points at wall top and wall bottom with zero pressure, the same as
            ' the seeding in InitializeSLDATA.
            ReDim YL(1), PL(1)
            NrowL = 1
            YL(0) = DesignSections(nSectionCur).MyWall(i0).Top
            YL(1) = DesignSections(nSectionCur).MyWall(i0).Top - DesignSections(nSectionCur).MyWall(i0).L
        Else
            ReDim YL(NrowL), PL(NrowL)
            k = 0
            ' k advances only on rows whose two cells convert, so the arrays are filled without
            ' gaps in grid order.
            For jj = 0 To SLDATA.Rows.Count - 1
                Try
                    YL(k) = DGR.Item(jj, 0)
                    PL(k) = DGR.Item(jj, 1)
                    k = k + 1
                Catch ex As Exception
                End Try
            Next
            ' Exchange sort into descending elevation that swaps each pressure with its elevation,
            ' so pairs stay together. For example, Y = 5, 10, 0 becomes 10, 5, 0.
            For k = 0 To NrowL - 1
                For m = k + 1 To NrowL
                    If YL(k) < YL(m) Then
                        YLo = YL(k)
                        PLo = PL(k)
                        YL(k) = YL(m)
                        PL(k) = PL(m)
                        YL(m) = YLo
                        PL(m) = PLo
                    End If
                Next
            Next
        End If

        ' The right grid is counted, read and sorted exactly like the left one, but through DGR2
        ' and SRDATA.
        NrowR = SRDATA.Rows.Count - 1
        j = -1
        For jj = 0 To NrowR
            Dim str As String
            Try
                str = DGR2.Item(jj, 0)
                str = DGR2.Item(jj, 1)
                j = j + 1
            Catch ex As Exception
            End Try
        Next jj
        NrowR = j
        'User may clear out the grid or make it too short
        'Protect against that
        If NrowR = -1 Then
            ReDim YR(1), PR(1)
            NrowR = 1
            YR(0) = DesignSections(nSectionCur).MyWall(i0).Top
            YR(1) = DesignSections(nSectionCur).MyWall(i0).Top - DesignSections(nSectionCur).MyWall(i0).L
        Else
            ReDim YR(NrowR), PR(NrowR)
            k = 0
            For jj = 0 To SRDATA.Rows.Count - 1
                Try
                    YR(k) = DGR2.Item(jj, 0)
                    PR(k) = DGR2.Item(jj, 1)
                    k = k + 1
                Catch ex As Exception
                End Try
            Next
            For k = 0 To NrowR - 1
                For m = k + 1 To NrowR
                    If YR(k) < YR(m) Then
                        YRo = YR(k)
                        PRo = PR(k)
                        YR(k) = YR(m)
                        PR(k) = PR(m)
                        YR(m) = YRo
                        PR(m) = PRo
                    End If
                Next
            Next
        End If

        ' Both profiles go to each stage of the range. ReDim Preserve resizes each array to the
        ' new row count, and the loops then overwrite every element, so a shorter or longer list
        ' fully replaces the old one.
        If Not IsRightWall Then
            For jj = StageFr To StageTo
                ReDim Preserve DesignSections(nSectionCur).Stages(jj).UPRESSL.Y(NrowL)
                ReDim Preserve DesignSections(nSectionCur).Stages(jj).UPRESSL.P(NrowL)
                ReDim Preserve DesignSections(nSectionCur).Stages(jj).UPRESSR.Y(NrowR)
                ReDim Preserve DesignSections(nSectionCur).Stages(jj).UPRESSR.P(NrowR)
                For i1 = 0 To NrowL
                    DesignSections(nSectionCur).Stages(jj).UPRESSL.Y(i1) = YL(i1)
                    DesignSections(nSectionCur).Stages(jj).UPRESSL.P(i1) = PL(i1)
                Next
                For i2 = 0 To NrowR
                    DesignSections(nSectionCur).Stages(jj).UPRESSR.Y(i2) = YR(i2)
                    DesignSections(nSectionCur).Stages(jj).UPRESSR.P(i2) = PR(i2)
                Next
            Next
        Else

            ' Same copy as the left-wall branch, into StagesR for the right wall.
            For jj = StageFr To StageTo
                ReDim Preserve DesignSections(nSectionCur).StagesR(jj).UPRESSL.Y(NrowL)
                ReDim Preserve DesignSections(nSectionCur).StagesR(jj).UPRESSL.P(NrowL)
                ReDim Preserve DesignSections(nSectionCur).StagesR(jj).UPRESSR.Y(NrowR)
                ReDim Preserve DesignSections(nSectionCur).StagesR(jj).UPRESSR.P(NrowR)
                For i1 = 0 To NrowL
                    DesignSections(nSectionCur).StagesR(jj).UPRESSL.Y(i1) = YL(i1)
                    DesignSections(nSectionCur).StagesR(jj).UPRESSL.P(i1) = PL(i1)
                Next
                For i2 = 0 To NrowR
                    DesignSections(nSectionCur).StagesR(jj).UPRESSR.Y(i2) = YR(i2)
                    DesignSections(nSectionCur).StagesR(jj).UPRESSR.P(i2) = PR(i2)
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Passes the form to MOD_Localization.InitFormLocale. The constructors call it before
    ''' appending the right-wall suffix to the title.
    ''' </summary>
    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
