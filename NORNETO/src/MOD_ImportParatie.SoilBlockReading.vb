' Reads soil records from an array of text lines into an array of WINPARA_mSOIL records, then
' drops records that never received a marking property. Each line goes to WINPARA_RET_msoilPARAM,
' which returns the value and supplies the key through k_par. An "Id" key appends a new record
' after whatever WC already holds, and later keys write into that latest record. Keys that store
' data set IsUsed. The second pass removes every record still unmarked, including records WC held
' before the call, and each pass stops silently on any exception.
Imports NORNETO.ETK
Imports NORNETO.INP_WINPARA


Partial Module MOD_ImportParatie

    ''' <summary>
    ''' WC is both input and output: existing records stay ahead of the appended ones, unmarked ones
    ''' may be removed, and the array can come back as Nothing; iST is stamped on every record
    ''' created here.
    ''' </summary>
    Sub WINPARA_SetMSOIL(ByRef AO As Object, ByRef WC() As WINPARA_mSOIL, ByRef iST As Integer, ByRef W_INDEX As Integer, ByVal nST As Integer, ByVal MyUnitSystem As Integer)
        Dim iSEC, nSEC, nRIGA As Integer
        Dim ID_TXT As String
        Dim k_par As String = " "
        Dim val_par As String
        Dim prmdb As Integer
        ' Reset to False at each Id and set True by the data keys, then copied into the current
        ' record's IsUsed.
        Dim PRM_DBUSED As Boolean = False
        Try
            ' prmdb is the index of the record being filled; starting at the current upper bound
            ' makes the first Id append at the end. When WC is Nothing, GetUpperBound throws and
            ' -1 makes the first Id create element 0.
            prmdb = WC.GetUpperBound(0)
        Catch ex As Exception
            prmdb = -1
        End Try

        Try
            ' Any exception inside this loop abandons the remaining lines but keeps what was
            ' already stored. Examples are a property key arriving before the first Id while WC is
            ' empty, or a value that cannot be assigned to its field.
            nSEC = AO.getUpperbound(0)
            For iSEC = 0 To nSEC
                ' Reset on each line so that, if the helper leaves k_par unchanged, the single
                ' space matches no Case and the line is skipped instead of reusing the previous
                ' key.
                k_par = " "
                ID_TXT = AO(iSEC).ToString & vbCrLf
                val_par = WINPARA_RET_msoilPARAM(ID_TXT, k_par)

                Select Case k_par
                    Case "IdxLC"
                        val_par = val_par
                    ' ReDim Preserve grows the array by one while keeping earlier records. If WC
                    ' held 2 records (upper bound 1), the first Id resizes it to upper bound 2 and
                    ' fills index 2. IsUsed is not written here, so the new record keeps its
                    ' default until a marking key arrives.
                    Case "Id"
                        val_par = val_par
                        prmdb = prmdb + 1
                        ReDim Preserve WC(prmdb)
                        WC(prmdb).Id = val_par
                        WC(prmdb).iSTEP = iST
                        PRM_DBUSED = False
                    ' SoilNote is stored without marking the record, so a record with only Id and
                    ' SoilNote is still removed by the cleanup pass.
                    Case "SoilNote"
                        val_par = val_par
                        WC(prmdb).SoilNote = val_par
                    Case "GammaD"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).GammaD = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "GammaP"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).GammaP = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "GammaW"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).GammaW = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "UH_Cohesion"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).UH_Cohesion = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "UH_Friction"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).UH_Friction = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "UH_Delta"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).UH_Delta = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "UH_Ka"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).UH_Ka = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "UH_Kp"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).UH_Kp = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "UH_Stifac"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).UH_Stifac = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "UH_Permeability"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).UH_Permeability = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "DH_Cohesion"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).DH_Cohesion = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "DH_Friction"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).DH_Friction = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "DH_Delta"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).DH_Delta = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "DH_Ka"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).DH_Ka = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    ' Both the DK_Kp and DH_Kp keys store into the same DK_Kp field, so whichever
                    ' appears later in AO wins.
                    Case "DK_Kp"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).DK_Kp = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "DH_Kp"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).DK_Kp = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "DH_Stifac"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).DH_Stifac = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "DH_Permeability"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).DH_Permeability = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "Note"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).Note = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "UH_UndCohesion"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).UH_UndCohesion = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "UH_UndFriction"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).UH_UndFriction = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "UH_UndYoung"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).UH_UndYoung = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "UH_UndWinkler"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).UH_UndWinkler = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "DH_UndCohesion"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).DH_UndCohesion = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "DH_UndFriction"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).DH_UndFriction = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "DH_UndYoung"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).DH_UndYoung = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "DH_UndWinkler"
                        val_par = val_par
                        PRM_DBUSED = True
                        WC(prmdb).DH_UndWinkler = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    ' A value of "-1" leaves nUH_Behaviour untouched and does not mark the record;
                    ' nDH_Behaviour below follows the same rule.
                    Case "nUH_Behaviour"
                        val_par = val_par
                        If val_par = "-1" Then Exit Select
                        PRM_DBUSED = True
                        WC(prmdb).nUH_Behaviour = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    Case "nDH_Behaviour"
                        val_par = val_par
                        If val_par = "-1" Then Exit Select
                        PRM_DBUSED = True
                        WC(prmdb).nDH_Behaviour = val_par
                        WC(prmdb).IsUsed = PRM_DBUSED
                    ' Keys from here down are recognised but their values are discarded. Keys not
                    ' listed at all fall through the Select in the same way.
                    Case "Phi_UH"
                        val_par = val_par
                    Case "Delta_UH"
                    Case "Beta_UH"
                    Case "Kv_UH"
                    Case "Kh_UH"
                    Case "ah_UH"
                    Case "FattImpo_UH"
                        val_par = val_par
                    Case "CatSoil_UH"
                        val_par = val_par
                    Case "FactorR_UH"
                        val_par = val_par
                    Case "Disp_UH"
                        val_par = val_par
                    Case "VonA_UH"
                        val_par = val_par
                    Case "Phi_DH"
                        val_par = val_par
                    Case "Delta_DH"
                        val_par = val_par
                    Case "Beta_DH"
                        val_par = val_par
                    Case "Kv_DH"
                        val_par = val_par
                    Case "kh_DH"
                        val_par = val_par
                    Case "ah_DH"
                        val_par = val_par
                    Case "FattImpo_DH"
                        val_par = val_par
                    Case "CatSoil_DH"
                        val_par = val_par
                    Case "FactorR_DH"
                        val_par = val_par
                    Case "Disp_DH"
                        val_par = val_par
                    Case "VonA_DH"
                        val_par = val_par

                End Select
            Next
        Catch ex As Exception
        End Try

        ' Cleanup pass: compacts WC so that only records with IsUsed True remain, keeping their
        ' order.
        Try
' A For bound is evaluated only once, so after a shift changes the array's length, the scan
' restarts here from index 0 with a fresh upper bound.
RICOMINCIA:
            nSEC = WC.GetUpperBound(0)
            For iSEC = 0 To nSEC
                If Not WC(iSEC).IsUsed Then
                    ' An unmarked last record is cut off by shrinking the array; the loop then
                    ' ends, because this was its final index.
                    If iSEC = nSEC And nSEC > 0 Then
                        ReDim Preserve WC(nSEC - 1)
                    ElseIf iSEC = nSEC And nSEC = 0 Then
                        ' The only record is unmarked, so WC becomes Nothing, and callers must
                        ' handle a missing array.
                        WC = Nothing
                    Else
                        ' Shift every later record one slot left over the unmarked one, then drop
                        ' the duplicated tail. For [A used, B unused, C used], nSEC is 2: at iSEC
                        ' 1, C moves to index 1, the array becomes [A, C], and the restarted scan
                        ' finds nothing more to remove.
                        For nRIGA = iSEC To nSEC - 1
                            WC(nRIGA) = WC(nRIGA + 1)
                        Next
                        ReDim Preserve WC(nSEC - 1)
                        GoTo RICOMINCIA
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

End Module
