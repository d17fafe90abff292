' Defines StructuralMaterial, the value record that the MOD_Materials routines fill, convert, save
' and compare. It also defines MaterialChange, which from stage ActStage on gives material
' MatIndex of type MatType the modulus Enew. MaterialChange's array routines work on a passed
' array rather than on the receiving instance, so any element such as M(0) can call them.
' Deletions go through DeleteChange, which shifts values down with CopyTo. MaterialE finds the
' modulus in effect at a stage from such an array.
Partial Module MOD_Materials
    ''' <summary>
    ''' Type is 0 for steel, 1 concrete, 2 rebar, 3 user-defined and 4 timber. Ft, Fut, Fta and TH
    ''' are parallel arrays indexed together and expected to share one upper bound.
    ''' </summary>
    Public Structure StructuralMaterial
        Dim Name As String
        Dim Type As Integer
        Dim Index As Integer
        Dim Fc As Double
        Dim FcTP As Double
        Dim Fb As Double
        Dim Fut() As Double
        Dim Ft() As Double
        Dim Fta() As Double
        Dim TH() As Double
        Dim Fv As Double
        Dim E As Double
        Dim EG As Double
        Dim v As Double
        Dim g As Double
        Dim kTemp As Double
    End Structure
    Public Class MaterialChange
        Public ID As String
        Public ActStage As Integer
        Public MatType As Integer
        Public MatIndex As Integer
        Public Enew As Double
        Public Sub New(ByVal MyID As String, ByVal MyN As Integer, ByVal TypeMat As Integer, ByVal IndexMat As Integer, ByVal Evalue As Double)
            ID = MyID
            ActStage = MyN
            MatType = TypeMat
            MatIndex = IndexMat
            Enew = Evalue
        End Sub
        ''' <summary>
        ''' MyID is an Integer here and is stored in the String ID by implicit conversion.
        ''' </summary>
        Sub SetValues(ByVal MyID As Integer, ByVal MyN As Integer, ByVal TypeMat As Integer, ByVal IndexMat As Integer, ByVal Evalue As Double)
            ID = MyID
            ActStage = MyN
            MatType = TypeMat
            MatIndex = IndexMat
            Enew = Evalue
        End Sub
        Public Sub CopyTo(ByRef M2 As MaterialChange)
            M2.ID = ID
            M2.ActStage = ActStage
            M2.MatIndex = MatIndex
            M2.MatType = MatType
            M2.Enew = Enew
        End Sub
        ''' <summary>
        ''' Returns True when this change sits on the removed stage MyN, so the caller can delete
        ''' it, and moves changes on later stages down by one.
        ''' </summary>
        Public Function DeleteStage(ByVal MyN) As Boolean
            Dim DelMe As Boolean = False
            Try
                If MyN = ActStage Then DelMe = True
                If MyN < ActStage Then ActStage -= 1
            Catch ex As Exception
            End Try
            Return DelMe
        End Function
        ''' <summary>
        ''' Copies the values of each entry after Ndel into the entry before it, then drops the last
        ''' slot; removing the only entry sets M to Nothing, and an Ndel past the end changes
        ''' nothing.
        ''' </summary>
        Public Function DeleteChange(ByRef M() As MaterialChange, ByVal Ndel As Integer)
            Try
                Dim i, k, temp As Integer
                Dim temp2 As Object
                temp = M.GetUpperBound(0)
                If Ndel < temp Then
                    For i = Ndel To temp - 1
                        M(i + 1).CopyTo(M(i))
                    Next
                    Ndel = temp
                End If
                If Ndel = temp And temp > 0 Then
                    ReDim Preserve M(Ndel - 1)
                ElseIf Ndel = 0 And temp = 0 Then
                    M = Nothing
                End If
            Catch ex As Exception
            End Try
        End Function
        ''' <summary>
        ''' Maps each change's old material index to its new position j, where MSindex, MCindex,
        ''' MRindex and MUindex hold old indexes per type 0 to 3. Unmapped changes and other types
        ''' are deleted. The backward scan means a deletion shifts only entries already handled.
        ''' MSindex = {0, 2} turns steel index 2 into 1 and deletes a change on steel 1.
        ''' </summary>
        Public Sub PassMaterialChanges_ToMaterialChanges(ByRef M() As MaterialChange, ByRef MSindex() As Integer, ByRef MCindex() As Integer, ByRef MRindex() As Integer, ByRef MUindex() As Integer)
            Dim i, N, j, dum As Integer
            N = -1
            Try
lb1:            For i = M.GetUpperBound(0) To 0 Step -1
                    Select Case M(i).MatType
                        Case 0
                            For j = 0 To MSindex.GetUpperBound(0)
                                If MSindex(j) = M(i).MatIndex Then
                                    M(i).MatIndex = j
                                    GoTo lb2
                                End If
                            Next
                        Case 1
                            For j = 0 To MCindex.GetUpperBound(0)
                                If MCindex(j) = M(i).MatIndex Then
                                    M(i).MatIndex = j
                                    GoTo lb2
                                End If
                            Next
                        Case 2
                            For j = 0 To MRindex.GetUpperBound(0)
                                If MRindex(j) = M(i).MatIndex Then
                                    M(i).MatIndex = j
                                    GoTo lb2
                                End If
                            Next
                        Case 3
                            For j = 0 To MUindex.GetUpperBound(0)
                                If MUindex(j) = M(i).MatIndex Then
                                    M(i).MatIndex = j
                                    GoTo lb2
                                End If
                            Next

                    End Select
                    dum = M(0).DeleteChange(M, i)
                    GoTo lb2
lb2:
                Next i
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Deletes every change whose stage exceeds Nmax, restarting after each deletion; when the
        ''' last one goes, M becomes Nothing and the catch ends the loop.
        ''' </summary>
        Public Sub ExamineMaxStage(ByRef Nmax As Integer, ByRef M() As MaterialChange)
            Try
lb1:            For k As Integer = 0 To M.GetUpperBound(0)
                    If M(k).ActStage > Nmax Then
                        DeleteChange(M, k)
                        GoTo lb1
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Of two changes sharing type, index and stage, the earlier is deleted and the later kept;
        ''' MaterialE likewise lets the later entry win on equal stages.
        ''' </summary>
        Public Sub RemoveRedundant(ByRef M() As MaterialChange)
            Dim m1, m2, k, dum, tmp As Integer
            Try
lb1:            tmp = M.GetUpperBound(0)
                If tmp <= 0 Then Exit Sub
                For k = 0 To tmp - 1
                    For m2 = k + 1 To tmp
                        If M(k).MatType = M(m2).MatType Then
                            If M(k).MatIndex = M(m2).MatIndex Then
                                If M(k).ActStage = M(m2).ActStage Then
                                    Try
                                        dum = M(k).DeleteChange(M, k)
                                    Catch ex As Exception

                                    End Try
                                    GoTo lb1
                                End If
                            End If
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try
        End Sub
        Public Function ToString(ByVal DIVS As String) As String
            If ID = "" Then ID = " "
            Dim TMP As String = ""
            TMP += ID & DIVS & ActStage & DIVS & MatType & DIVS & MatIndex & DIVS & Enew & vbCrLf
            Return TMP
        End Function
        Public Sub FromString(ByVal e As String, ByRef n As Integer, ByRef MyVER As Double, ByRef DIVS As String)
            Dim k As Integer = e.IndexOf(DIVS, n)
            Dim temp As String = e.Substring(n, k - n)
            ID = temp
            n += temp.Length + 1

            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            ActStage = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            MatType = temp
            n += temp.Length + 1
            k = e.IndexOf(DIVS, n)
            temp = e.Substring(n, k - n)
            MatIndex = temp
            n += temp.Length + 1

            k = e.IndexOf(vbCrLf, n)
            temp = e.Substring(n, k - n)
            Enew = temp
            n += temp.Length + 2
        End Sub
        Sub ModifyMyUnits(ByRef Utemp As UnitConversion, ByVal DoRound As Boolean)
            Enew *= Utemp.fc
            If DoRound Then Enew = Math.Round(Enew, Utemp.rE)
        End Sub
        ''' <summary>
        ''' Returns Ebase unless a change for (MatT, MatN) has ActStage at most MyN; the highest
        ''' such stage then wins. Changes at stage 2 (3000) and stage 5 (2500) give Ebase at stage
        ''' 1, 3000 at stage 4 and 2500 at stage 6.
        ''' </summary>
        Public Function MaterialE(ByRef MyN As Integer, ByRef Ebase As Double, ByRef MatT As Integer, ByRef MatN As Integer, ByVal M() As MaterialChange)
            Dim Evalue As Double
            Dim lastStage As Integer = -1
            Try
                Evalue = Ebase
                For i As Integer = 0 To M.GetUpperBound(0)
                    If MatT = M(i).MatType And MatN = M(i).MatIndex Then
                        If M(i).ActStage >= lastStage And M(i).ActStage <= MyN Then
                            Evalue = M(i).Enew
                            lastStage = M(i).ActStage
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
            Return Evalue
        End Function
    End Class
End Module
