''' <summary>
''' Handles beam load records: sets their main values, writes them as comma-separated text, reads
''' them back, and prints them as a table on a page. The text form holds Mx, My, P, T, Vx and Vy in
''' that order, and StringToBeamLoad reads the same order. MxDL and MyDL are not part of the text
''' form. The printed table shows P, Mx, My, MxDL and MyDL.
''' </summary>
Module MOD_Loads
    Public Structure BeamLoad
        Public P As Double
        Public Mx As Double
        Public My As Double
        Public MxDL As Double
        Public MyDL As Double
        Public Vx As Double
        Public Vy As Double
        Public T As Double
    End Structure
    ''' <summary>
    ''' Only these four fields are set; Vx, Vy, MxDL and MyDL keep their earlier values.
    ''' </summary>
    Public Sub ResetBeamLoads(ByRef MyL As BeamLoad, ByVal Mx As Double, ByVal My As Double, ByVal P As Double, ByVal T As Double)
        MyL.Mx = Mx
        MyL.My = My
        MyL.P = P
        MyL.T = T
    End Sub
    ''' <summary>
    ''' Adds to e rather than replacing it, e.g. Mx=1.5, My=0, P=10, T=0, Vx=2, Vy=0 appends
    ''' "1.5,0,10,0,2,0" and CRLF.
    ''' </summary>
    Public Sub BeamLoadToString(ByRef e As String, ByRef L As BeamLoad)
        e = e & L.Mx & "," & L.My & "," & L.P & "," & L.T & "," & L.Vx & "," & L.Vy
        e = e & vbCrLf
    End Sub
    ''' <summary>
    ''' Moves the cursor forward by the length of each parsed value's ToString text plus its
    ''' delimiter. Input must therefore be in the form BeamLoadToString writes. From nST=0,
    ''' "1.5,0,10,…" gives nS=4, then 6, then 9. The returned index is just past the CRLF, where the
    ''' next record starts.
    ''' </summary>
    Public Function StringToBeamLoad(ByRef e As String, ByVal nST As Integer, ByRef L As BeamLoad) As Integer
        Dim a As String
        Dim lc = e.Length - 1
        Dim nS As Integer = nST
        L.Mx = GetTextToChar(e, nS, lc, ",", True)
        a = L.Mx.ToString : nS += a.Length + 1
        L.My = GetTextToChar(e, nS, lc, ",", True)
        a = L.My.ToString : nS += a.Length + 1
        L.P = GetTextToChar(e, nS, lc, ",", True)
        a = L.P.ToString : nS += a.Length + 1
        L.T = GetTextToChar(e, nS, lc, ",", True)
        a = L.T.ToString : nS += a.Length + 1
        L.Vx = GetTextToChar(e, nS, lc, ",", True)
        a = L.Vx.ToString : nS += a.Length + 1
        L.Vy = GetTextToChar(e, nS, lc, vbCrLf, True)
        a = L.Vy.ToString : nS += a.Length + 2
        Return nS
    End Function
    ''' <summary>
    ''' Returns the bottom y of the table. With three loads and MyHDY=100, the title is drawn at
    ''' 100, the header spans 125–165, the cells span 165–225, and the result is 225.
    ''' </summary>
    Public Function PrintBeamLoadData(ByRef S() As BeamLoad, ByVal MyHDX As Integer, ByVal MyHDY As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs) As Integer

        Dim Mystr(,) As String
        Dim MyI() As Integer
        Dim i, j, k, e As Integer
        Dim eX, eY As Single
        Dim myfont As Font
        Dim pen As Pen
        Dim myMessage As String
        Dim mbrush As SolidBrush

        Dim ptF1 As New System.Drawing.PointF
        Dim ptF2 As New System.Drawing.PointF

        Dim FSize As Integer = 14

        myfont = New Font("Arial", FSize, FontStyle.Bold)
        pen = New Pen(Color.Black)
        mbrush = New SolidBrush(Color.Black)

        j = S.GetUpperBound(0)
        ' Row 0 of Mystr holds labels, row 1 holds units, and each later row holds one load; the
        ' unused column 0 keeps indices 1 to 5 in line with MyI.
        ReDim Preserve Mystr(5, j + 2)
        ReDim MyI(5)
        Mystr(1, 0) = "P axial"
        Mystr(2, 0) = "Mx"
        Mystr(3, 0) = "My"
        Mystr(4, 0) = "Dead Load Mx"
        Mystr(5, 0) = "Dead Load My"

        ' Unit labels are set only for unit systems 1 and 2.
        Select Case DesignSections(0).MyInfo.UnitSystem
            Case 1
                Mystr(1, 1) = "(kips)"
                Mystr(2, 1) = "(k-ft)"
                Mystr(3, 1) = "(k-ft)"
                Mystr(4, 1) = "(k-ft)"
                Mystr(5, 1) = "(k-ft)"
            Case 2
                Mystr(1, 1) = "(kN)"
                Mystr(2, 1) = "(kN-m)"
                Mystr(3, 1) = "(kN-m)"
                Mystr(4, 1) = "(kN-m)"
                Mystr(5, 1) = "(kN-m)"
        End Select

        For k = 2 To j + 2
            Mystr(1, k) = S(k - 2).P
            Mystr(2, k) = S(k - 2).Mx
            Mystr(3, k) = S(k - 2).My
            ' Only the dead-load moments are rounded to two decimals; the other values print at
            ' full precision.
            Mystr(4, k) = Math.Round(S(k - 2).MxDL, 2)
            Mystr(5, k) = Math.Round(S(k - 2).MyDL, 2)
        Next k

        MyI(1) = 80
        For i = 2 To 5
            MyI(i) = 80
        Next

        MyI(2) = 80

        myfont.Dispose()
        myfont = New Font("Times New Roman", 12, FontStyle.Underline)
        myMessage = "Table: Beam Loading Combination"


        ev.Graphics.DrawString(myMessage, myfont, mbrush, MyHDX, MyHDY)
        MyHDY = MyHDY + 25

        Dim x As Single = MyHDX
        Dim y, yy As Single
        Dim xx As Integer
        xx = MyHDX
        MyI(0) = 0
        For i = 1 To 5
            eX = MyI(i)
            eY = 40
            ' Adds the previous column's width, so the 80-wide columns touch: MyHDX, MyHDX+80,
            ' MyHDX+160 and so on.
            xx = xx + MyI(i - 1)
            x = xx
            y = MyHDY
            ev.Graphics.DrawRectangle(pen, x, y, eX, eY)
            myfont.Dispose()
            myfont = New Font("Times New Roman", 8, FontStyle.Italic)
            ' Centres the text roughly by moving left 2.5 units per character from the column
            ' midpoint.
            e = x + eX / 2 - Mystr(i, 0).Length * 2.5
            ev.Graphics.DrawString(Mystr(i, 0), myfont, mbrush, e, MyHDY + 10)

            myfont.Dispose()
            myfont = New Font("Times New Roman", 8, FontStyle.Regular)
            e = x + eX / 2 - Mystr(i, 1).Length * 2.5
            ev.Graphics.DrawString(Mystr(i, 1), myfont, mbrush, e, MyHDY + 25)
            yy = y + eY
            For k = 2 To j + 2
                ev.Graphics.DrawRectangle(pen, x, yy, eX, 20)
                e = x + eX / 2 - Mystr(i, k).Length * 3
                ev.Graphics.DrawString(Mystr(i, k), myfont, mbrush, e, yy + 5)
                yy = yy + 20
            Next

        Next

        myfont.Dispose()
        pen.Dispose()
        mbrush.Dispose()
        Return yy

    End Function
End Module
