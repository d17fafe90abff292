''' <summary>
''' MSE (mechanically stabilized earth) walls of a design section: a segmental block facing made
''' of rows of blocks, entered with the mouse (FormMainNew, command PushAddMSEWall) and drawn with
''' the section.
''' </summary>
Module MOD_MSE

    ''' <summary>
    ''' One facing block, a quadrilateral given by its corners X(0..3), Z(0..3) in model units
    ''' (bottom front, bottom back, top back, top front).
    ''' </summary>
    Public Class MSEblock
        Public X(3) As Double
        Public Z(3) As Double

        ''' <summary>
        ''' Adds the block outline to GRP in screen pixels of graph MyG.
        ''' </summary>
        Public Sub AddToPath(ByRef GRP As System.Drawing.Drawing2D.GraphicsPath, ByRef MyG As MODgraphs.GraphSetting, ByVal Xo As Integer, ByVal Zo As Integer, ByVal ScaleX As Double, ByVal ScaleY As Double)
            Dim P(3) As PointF
            Dim i As Integer
            For i = 0 To 3
                P(i).X = CSng(Xo + (X(i) - MyG.Xmin) * ScaleX)
                P(i).Y = CSng(Zo + (MyG.Ymax - Z(i)) * ScaleY)
            Next
            GRP.AddPolygon(P)
        End Sub
    End Class

    Public Class BlockRow
        Public Blocks() As MSEblock
    End Class

    Public Class MSEwall
        Public Name As String
        Public WallType As Integer                  '0 contiguous wall, 1 and 2 block walls
        Public MyBlockRows() As BlockRow
        Public IsActive() As Boolean                'per stage
        Public DetectPath As MOD_NewDrawingFunctions.DetectionPath

        ''' <summary>
        ''' Builds a block wall from the three points clicked by the user: X(0),Y(0) the toe of the
        ''' facing (bottom front corner), X(1),Y(1) the top of the facing, X(2),Y(2) the top back
        ''' corner of the lowest block (its offsets from the toe give the block depth and height).
        ''' The rows are stacked along the toe-top line, one block per row; the wall is active
        ''' from stage MyN on.
        ''' </summary>
        Public Sub GenerateBlockWallFromUserPoints(ByRef X() As Double, ByRef Y() As Double, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyN As Integer)
            Dim H As Double, Bd As Double, Hb As Double, Dir As Double, BatX As Double
            Dim nRows As Integer, i As Integer, nST As Integer

            H = Y(1) - Y(0)
            Bd = Math.Abs(X(2) - X(0))
            Hb = Math.Abs(Y(2) - Y(0))
            ' The back of the blocks is on the side of the third point.
            Dir = 1.0
            If X(2) < X(0) Then Dir = -1.0
            If Hb <= 0 Then Hb = Math.Abs(H)
            nRows = Math.Max(CInt(Math.Round(Math.Abs(H) / Hb)), 1)
            Hb = H / nRows
            ' Horizontal shift of each row along the facing batter.
            BatX = (X(1) - X(0)) / nRows

            ReDim MyBlockRows(nRows - 1)
            For i = 0 To nRows - 1
                MyBlockRows(i) = New BlockRow
                ReDim MyBlockRows(i).Blocks(0)
                MyBlockRows(i).Blocks(0) = New MSEblock
                With MyBlockRows(i).Blocks(0)
                    .X(0) = X(0) + BatX * i
                    .Z(0) = Y(0) + Hb * i
                    .X(1) = .X(0) + Dir * Bd
                    .Z(1) = .Z(0)
                    .X(3) = X(0) + BatX * (i + 1)
                    .Z(3) = Y(0) + Hb * (i + 1)
                    .X(2) = .X(3) + Dir * Bd
                    .Z(2) = .Z(3)
                End With
            Next

            nST = DS.Stages.GetUpperBound(0)
            ReDim IsActive(nST)
            For i = Math.Max(MyN, 0) To nST
                IsActive(i) = True
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Draws the blocks of the MSE walls of DS for stage MyN (inactive walls dashed, not filled).
    ''' </summary>
    Public Sub DrawMSEWalls(ByRef DS As MOD_DesignSections.DesignSection, ByRef MyN As Integer, ByRef g As Graphics, ByVal Xo As Integer, ByVal Yo As Integer,
                            ByRef MyG As MODgraphs.GraphSetting, ByVal MyI As MODprojectInfo.ProjectInformation,
                            ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef DrawSectionB As Boolean, ByRef MyFont As Font)
        Dim i, ii, jj As Integer
        Dim Active As Boolean
        If DS.MSEwalls Is Nothing Then Exit Sub
        For i = 0 To DS.MSEwalls.GetUpperBound(0)
            Try
                With DS.MSEwalls(i)
                    If .MyBlockRows Is Nothing Then Continue For
                    Active = True
                    If .IsActive IsNot Nothing Then Active = .IsActive(Math.Min(MyN, .IsActive.GetUpperBound(0)))
                    Dim MyB As New SolidBrush(Color.LightGray)
                    If ShowTransparentB Then MyB.Color = Color.FromArgb(TranLevel, MyB.Color.R, MyB.Color.G, MyB.Color.B)
                    Dim MyP As New Pen(Color.Black)
                    If Active = False Then
                        MyP.Color = Color.Gray
                        MyP.DashStyle = Drawing2D.DashStyle.Dash
                    End If
                    For ii = 0 To .MyBlockRows.GetUpperBound(0)
                        For jj = 0 To .MyBlockRows(ii).Blocks.GetUpperBound(0)
                            Dim path As New Drawing2D.GraphicsPath
                            .MyBlockRows(ii).Blocks(jj).AddToPath(path, MyG, Xo, Yo, MyG.ScaleX, MyG.ScaleY)
                            If Active Then g.FillPath(MyB, path)
                            g.DrawPath(MyP, path)
                        Next
                    Next
                End With
            Catch ex As Exception
            End Try
        Next
    End Sub

End Module
