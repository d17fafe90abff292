' Reads the first "name value" line of a soil parameter text, returning the value and passing the
' name back through the INP argument.
Partial Module MOD_ImportParatie

    ''' <summary>
    ''' tempIN must begin with the parameter name, one space, then the value ending in vbCrLf, and
    ''' only that first line is read; if either separator is missing, Substring throws, the Catch
    ''' block swallows it, and "~" is returned with INP left unchanged.
    ''' </summary>
    Function WINPARA_RET_msoilPARAM(ByRef tempIN As String, ByRef INP As String) As String
        Dim ret As String = "~"
        Try
            Dim k As Integer
            Dim l As Integer
            Dim par As String

            ' The name is everything before the first space, so text starting with a space yields
            ' an empty name.
            k = tempIN.IndexOf(" ")
            par = tempIN.Substring(0, k)
            k = k + 1
            ' For example, "SoilNote ""Clay""" & vbCrLf gives par "SoilNote" and a value of "Clay"
            ' with its quotes, which are removed below.
            l = tempIN.IndexOf(vbCrLf, k)
            ret = tempIN.Substring(k, l - k)

            Select Case par
                Case "IdxLC"
                Case "Id"
                Case "SoilNote"
                Case "GammaD"
                    l = tempIN.IndexOf(" ", k)
                Case "GammaP"
                    l = tempIN.IndexOf(" ", k)
                Case "GammaW"
                    l = tempIN.IndexOf(" ", k)
                Case "UH_Cohesion"
                Case "UH_Friction"
                Case "UH_Delta"
                Case "UH_Ka"
                Case "UH_Kp"
                Case "UH_Stifac"
                Case "UH_Permeability"
                Case "DH_Cohesion"
                Case "DH_Friction"
                Case "DH_Delta"
                Case "DH_Ka"
                Case "DH_Kp"
                Case "DK_Kp"
                Case "DH_Stifac"
                Case "DH_Permeability"
                Case "Note"
                Case "UH_UndCohesion"
                Case "UH_UndFriction"
                Case "UH_UndYoung"
                Case "UH_UndWinkler"
                Case "DH_UndCohesion"
                Case "DH_UndFriction"
                Case "DH_UndYoung"
                Case "DH_UndWinkler"
                Case "nUH_Behaviour"
                Case "nDH_Behaviour"

                Case "Phi_UH"
                Case "Delta_UH"
                Case "Beta_UH"
                Case "Kv_UH"
                Case "Kh_UH"
                Case "ah_UH"
                Case "FattImpo_UH"
                Case "CatSoil_UH"
                Case "FactorR_UH"
                Case "Disp_UH"
                Case "VonA_UH"

                Case "Phi_DH"
                Case "Delta_DH"
                Case "Beta_DH"
                Case "Kv_DH"
                Case "kh_DH"
                Case "ah_DH"
                Case "FattImpo_DH"
                Case "CatSoil_DH"
                Case "FactorR_DH"
                Case "Disp_DH"
                Case "VonA_DH"

            End Select
            ' Trim strips any run of double quotes from both ends only, so quotes inside the value
            ' stay.
            ret = ret.Trim(Chr(34))
            ' INP is written only after parsing succeeds, so a failed read keeps the caller's
            ' previous name.
            INP = par
        Catch ex As Exception
        End Try
        Return ret
    End Function


End Module
