' Gathers helpers for cutting delimited text, turning separated number pairs or triples into
' coordinates, asking the user whether to accept a changed parameter, scaling a view extent about
' its centre, and starting analysis on a worker thread. The text readers move a ByRef cursor
' forward, so repeated calls walk through one string piece by piece. Apart from the IsCalculated
' flag cleared before the background run, the helpers share no state.
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MODprojectInfo
Imports WORD = Microsoft.Office.Interop.Word
Imports System.Threading
Partial Module ModMain
#Region "Constants"

#End Region
#Region "StringFunctions"

    ''' <summary>
    ''' Returns the text from Nstart up to MyChar, with or without that delimiter. For example,
    ''' "ab,cd" from 0 with "," excluded gives "ab" and, when asked, moves Nstart to 3. If MyChar is
    ''' not found, the result stays Nothing and Nstart does not move. A bad Nstart gives "".
    ''' </summary>
    Public Function GetTextToCharNew(ByRef MyS As String, ByRef Nstart As Integer, ByVal MyChar As String, ByVal ExcludeLastChar As Boolean, ByRef PassNnextToNstartB As Boolean) As String
        Dim Npos As Integer
        Try
            Npos = MyS.IndexOf(MyChar, Nstart)
            If Npos >= Nstart Then
                If ExcludeLastChar Then
                    GetTextToCharNew = MyS.Substring(Nstart, Npos - Nstart)
                Else
                    GetTextToCharNew = MyS.Substring(Nstart, Npos + 1 - Nstart)
                End If
            End If
            If PassNnextToNstartB AndAlso Npos >= 0 Then
                ' A CrLf delimiter is two characters long, so the cursor skips both of them.
                If MyChar = vbCrLf Then
                    Nstart = Npos + 2
                Else
                    Nstart = Npos + 1
                End If
            End If
        Catch ex As Exception
            GetTextToCharNew = ""
        End Try
    End Function
    ''' <summary>
    ''' Reads one CrLf-terminated line and moves the cursor past the line break. If no line break is
    ''' left, Substring gets a negative length and throws, so the result is "" and Nstart stays
    ''' where it was.
    ''' </summary>
    Public Function GetTextToCharNew(ByRef MyS As String, ByRef Nstart As Integer) As String
        Dim Npos As Integer
        Try
            Npos = MyS.IndexOf(vbCrLf, Nstart)
            GetTextToCharNew = MyS.Substring(Nstart, Npos - Nstart)
            Nstart += GetTextToCharNew.Length + 2
        Catch ex As Exception
            GetTextToCharNew = ""
        End Try
    End Function
    ''' <summary>
    ''' Same as the line reader, but for any delimiter. The cursor moves past a single character.
    ''' </summary>
    Public Function GetTextToCharNew(ByRef MyS As String, ByRef Nstart As Integer, ByRef MyChar As String, ByRef tempB As Boolean) As String
        Dim Npos As Integer
        Try
            Npos = MyS.IndexOf(MyChar, Nstart)
            GetTextToCharNew = MyS.Substring(Nstart, Npos - Nstart)
            Nstart += GetTextToCharNew.Length + 1
        Catch ex As Exception
            GetTextToCharNew = ""
        End Try
    End Function
#End Region

#Region "MathConverions"

    ''' <summary>
    ''' Parses "X Z", or "X Z Y" when is3D is set, using SPACEchar as the separator. "1.5 2" gives
    ''' X=1.5 and Z=2. If a separator is missing, Substring throws and the result is False. CDbl
    ''' follows the current culture.
    ''' </summary>
    Public Function TEXT_ToCoordinates(ByRef S As String, ByRef X As Double, ByRef Z As Double, ByRef Y As Double, _
                                       ByRef SPACEchar As String, ByVal is3D As Boolean, Optional ByRef UseCommaB As Boolean = True) As Boolean
        Dim Nspace1 As Integer
        Dim Nspace2 As Integer
        Dim StrLength As Integer
        Dim tempS As String
        TEXT_ToCoordinates = False
        Try
            Nspace1 = S.IndexOf(SPACEchar, 0)
            If Not is3D Then
                StrLength = S.Length
                tempS = S.Substring(0, Nspace1) : X = CDbl(tempS)
                tempS = S.Substring(Nspace1 + 1, StrLength - Nspace1 - 1) : Z = CDbl(tempS)
                TEXT_ToCoordinates = True
            Else
                Nspace2 = S.IndexOf(SPACEchar, Nspace1 + 1)
                StrLength = S.Length
                X = CDbl(S.Substring(0, Nspace1))
                Z = CDbl(S.Substring(Nspace1 + 1, Nspace2 - Nspace1 - 1))
                Y = CDbl(S.Substring(Nspace2 + 1, StrLength - Nspace2 - 1))
                TEXT_ToCoordinates = True
            End If
        Catch ex As Exception
        End Try
        ' A failed parse is retried once with a comma. Passing False stops any further retry.
        If Not TEXT_ToCoordinates And UseCommaB Then
            If SPACEchar <> "," Then TEXT_ToCoordinates = TEXT_ToCoordinates(S, X, Z, Y, ",", is3D, False)
        End If
    End Function
#End Region

#Region "Dialogs\InputForms"

    ''' <summary>
    ''' Keeps InitialVal unless the values differ and the user answers Yes.
    ''' </summary>
    Public Function TEXT_ReturnParameterWhenDifferent(ByRef InitialVal As Double, ByRef NewVal As Double, ByRef PARAM As String, ByRef UnitS As String) As Double
        Dim Answer As MsgBoxResult
        Dim msg As String
        Dim title As String
        TEXT_ReturnParameterWhenDifferent = InitialVal
        If NewVal = InitialVal Then Exit Function
        title = "DeepXcav: Warning"
        msg = "Initial value for " & PARAM & "= " & InitialVal & " " & UnitS & vbCrLf
        msg = msg & "New value for " & PARAM & "= " & NewVal & " " & UnitS & vbCrLf
        msg = msg & "Would you like to use the new value for " & PARAM & "?"

        Answer = MsgBox(msg, MsgBoxStyle.YesNo, title)
        If Answer = MsgBoxResult.Yes Then TEXT_ReturnParameterWhenDifferent = NewVal
    End Function

#End Region
    Public Sub Zoom_InOut(ByRef MyI As ProjectInformation, ByRef Z As Double, ByRef DS As DesignSection)
        '//Change view extent when mouse wheel is turning///
        Dim Xmin As Double
        Dim Xmax As Double
        Dim temp As Double
        Dim ZOOMfactor As Double

        ZOOMfactor = Z

        ' Each side moves away from the midpoint by ZOOMfactor. Left 0 and Right 10 with factor 2
        ' give a centre of 5 and a new range from -5 to 15. A factor below 1 zooms in.
        temp = 0.5 * (MyI.Left + MyI.Right)
        Xmin = temp - (temp - MyI.Left) * ZOOMfactor : Xmax = temp + (MyI.Right - temp) * ZOOMfactor
        DS.MyInfo.Left = Xmin : DS.MyInfo.Right = Xmax
        temp = 0.5 * (MyI.Top + MyI.Bottom)
        Xmin = temp - (temp - MyI.Bottom) * ZOOMfactor : Xmax = temp + (MyI.Top - temp) * ZOOMfactor
        MyI.Bottom = Xmin : MyI.Top = Xmax
    End Sub
    ''' <summary>
    ''' Returns at once without waiting, so IsCalculated stays False until CalculateAllT sets it.
    ''' </summary>
    Public Sub AnalyzeWithThreading()
        IsCalculated = False
        Dim newThreadingStart As ThreadStart = AddressOf ModMain.ThreadPanel.CalculateAllT

        Dim newthread As New Threading.Thread(newThreadingStart)

        newthread.Start()
    End Sub

End Module
