' Rebuilds one Support record from a delimited text block by reading its fields in a fixed order
' from a start position and returning the position just past the last field read. Fields on a line
' are split by the caller's separator DIVS, and each line ends with vbCrLf. After each read the
' position moves by the field's text length plus the separator's length. MyVER is the file
' version: it decides which optional fields are present, and fields missing from older versions
' get defaults. A fixed-size header is followed by one group of per-stage values for each stage,
' then version-gated trailing lines.
Imports System.Data.OleDb
Imports System.Globalization.CultureInfo
Imports System.Math
Imports System.IO.StringReader
Imports System.Data.SqlClient
Imports CBIOS4NET
Imports System.Strings
Imports DEEPEX
Imports NORNETO.ModFLAC3D

Partial Module ModMain
    ''' <summary>
    ''' Parses S from e starting at nST and returns the index after the consumed text, so a caller
    ''' can parse consecutive records from one string. DIVS is the field separator and MyVER is the
    ''' version of the text being read.
    ''' </summary>
    Public Function StringToSupport(ByRef e As String, _
nST As Integer, _
ByRef S As Support, _
ByRef DIVS As String, _
ByRef MyVER As Double) As Integer
        ' index is the running read position in e; indexStr holds the text whose length decides
        ' how far to advance.
        Dim index As Integer
        Dim indexStr As String
        index = nST
        With S
            ' For typed fields the advance uses the ToString of the converted value, so the
            ' field's text in e must be the same length as that ToString. For example, Type "3"
            ' read at index 10 gives a next index of 10 + 1 + 1 = 12.
            .Type = GetTextToChar(e, index, e.Length - 1, DIVS, True)
            indexStr = .Type.ToString
            index = index + indexStr.Length + 1
            .Index = GetTextToChar(e, index, e.Length - 1, DIVS, True)
            indexStr = .Index.ToString
            index = index + indexStr.Length + 1
            ' The last field on a line is read up to vbCrLf, so the advance is length + 2 to skip
            ' both line-break characters.
            .WallIndex = GetTextToChar(e, index, e.Length - 1, vbCrLf, True)
            indexStr = .WallIndex.ToString
            index = index + indexStr.Length + 2
            indexStr = GetTextToChar(e, index, e.Length - 1, DIVS, True)
            ' Here the raw text is converted with CDbl, so the advance uses the original text
            ' length and not a reformatted number.
            .Angle = CDbl(indexStr)
            index = index + indexStr.Length + 1
            .S = GetTextToChar(e, index, e.Length - 1, DIVS, True)
            indexStr = .S.ToString
            index = index + indexStr.Length + 1
            .X = GetTextToChar(e, index, e.Length - 1, DIVS, True)
            indexStr = .X.ToString
            index = index + indexStr.Length + 1
            .Z = GetTextToChar(e, index, e.Length - 1, DIVS, True)
            indexStr = .Z.ToString
            index = index + indexStr.Length + 1
            .Lfix = GetTextToChar(e, index, e.Length - 1, DIVS, True)
            indexStr = .Lfix.ToString
            index = index + indexStr.Length + 1
            .Lfree = GetTextToChar(e, index, e.Length - 1, DIVS, True)
            indexStr = .Lfree.ToString
            index = index + indexStr.Length + 1
            .LuH = GetTextToChar(e, index, e.Length - 1, DIVS, True)
            indexStr = .LuH.ToString
            index = index + indexStr.Length + 1
            .LuV = GetTextToChar(e, index, e.Length - 1, DIVS, True)
            indexStr = .LuV.ToString
            index = index + indexStr.Length + 1
            ' UseCustomUnbraced closes the second line, hence the +2 advance below.
            .UseCustomUnbraced = GetTextToChar(e, index, e.Length - 1, vbCrLf, True)
            indexStr = .UseCustomUnbraced.ToString
            index = index + indexStr.Length + 2
            .EA = GetTextToChar(e, index, e.Length - 1, DIVS, True)
            indexStr = .EA.ToString
            index = index + indexStr.Length + 1
            .EI = GetTextToChar(e, index, e.Length - 1, DIVS, True)
            indexStr = .EI.ToString
            index = index + indexStr.Length + 1
            .Kx = GetTextToChar(e, index, e.Length - 1, vbCrLf, True)
            indexStr = .Kx.ToString
            index = index + indexStr.Length + 2
            ' Files of version 6.01 or later carry an extra wall line and a plane/spring line.
            ' Older files skip both, and these members keep whatever S already held.
            If MyVER >= 6.01 Then
                ' Re-reads WallIndex from the newer line, replacing the value taken from the first
                ' line.
                .WallIndex = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .WallIndex.ToString
                index = index + indexStr.Length + 1
                .WallIndexEnd = GetTextToChar(e, index, e.Length - 1, vbCrLf, True)
                indexStr = .WallIndexEnd.ToString
                index = index + indexStr.Length + 2
                indexStr = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                .AnglePlane = CDbl(indexStr)
                index = index + indexStr.Length + 1
                indexStr = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                .FSP_MAX = CDbl(indexStr)
                index = index + indexStr.Length + 1
                indexStr = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                .FSP_MIN = CDbl(indexStr)
                index = index + indexStr.Length + 1
                indexStr = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                .kROT = CDbl(indexStr)
                index = index + indexStr.Length + 1
                indexStr = GetTextToChar(e, index, e.Length - 1, vbCrLf, True)
                .kT = CDbl(indexStr)
                index = index + indexStr.Length + 2
            End If
            ' Material stiffness fields exist from version 8.088. Before that, material stiffness
            ' is off and the material defaults to an element material with index 0.
            If MyVER >= 8.088 Then
                indexStr = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                .UseMaterialStiff = CBool(indexStr)
                index = index + indexStr.Length + 1
                indexStr = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                .ELPL_stiff = CDbl(indexStr)
                index = index + indexStr.Length + 1
                indexStr = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                .MatType = CInt(indexStr)
                index = index + indexStr.Length + 1
                indexStr = GetTextToChar(e, index, e.Length - 1, vbCrLf, True)
                .MatIndex = CInt(indexStr)
                index = index + indexStr.Length + 2
            Else
                .UseMaterialStiff = False
                .ELPL_stiff = 0.0#
                .MatType = enumMatType.MaterialElement
                .MatIndex = 0
            End If
            Dim i As Integer
            ' i is the highest stage index. Every per-stage array is sized 0 To i, so i = 3 yields
            ' 4 stage entries.
            i = GetTextToChar(e, index, e.Length - 1, vbCrLf, True)
            indexStr = i.ToString
            index = index + indexStr.Length + 2
            ' ReDim Preserve keeps existing entries up to the new bound, and each one is then
            ' overwritten by the loop below.
            ReDim Preserve .AutoLength(0 To i)
            ReDim Preserve .Fx(0 To i)
            ReDim Preserve .Prestress(0 To i)
            ReDim Preserve .IsActive(0 To i)
            ReDim Preserve .IsFixedatEnd(0 To i)
            ReDim Preserve .IsFixedatWall(0 To i)
            ReDim Preserve .IsPrestressed(0 To i)
            ReDim Preserve .Pall(0 To i)
            ReDim Preserve .PallGEO(0 To i)
            ReDim Preserve .PallSTR(0 To i)
            ReDim Preserve .Prestress(0 To i)
            ReDim Preserve .Pult(0 To i)
            ReDim Preserve .PultGEO(0 To i)
            ReDim Preserve .PultSTR(0 To i)
            ReDim Preserve .ResultsExist(0 To i)
            ReDim Preserve .wL(0 To i)
            ReDim Preserve .StressCheck(0 To i)
            ReDim Preserve .ThermalE(0 To i)
            ReDim Preserve .TreatSlabAsPlug(0 To i)
            ' One line per stage, fields in a fixed order. ThermalE and TreatSlabAsPlug appear
            ' only in newer versions, and StressCheck always ends the line.
            For j As Integer = 0 To i
                .AutoLength(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .AutoLength(j).ToString
                index = index + indexStr.Length + 1
                .Fx(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .Fx(j).ToString
                index = index + indexStr.Length + 1
                .Prestress(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .Prestress(j).ToString
                index = index + indexStr.Length + 1
                .IsActive(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .IsActive(j).ToString
                index = index + indexStr.Length + 1
                .IsFixedatEnd(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .IsFixedatEnd(j).ToString
                index = index + indexStr.Length + 1
                .IsFixedatWall(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .IsFixedatWall(j).ToString
                index = index + indexStr.Length + 1
                .IsPrestressed(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .IsPrestressed(j).ToString
                index = index + indexStr.Length + 1
                .Pall(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .Pall(j).ToString
                index = index + indexStr.Length + 1
                .PallGEO(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .PallGEO(j).ToString
                index = index + indexStr.Length + 1
                .PallSTR(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .PallSTR(j).ToString
                index = index + indexStr.Length + 1
                .Prestress(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .Prestress(j).ToString
                index = index + indexStr.Length + 1
                .Pult(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .Pult(j).ToString
                index = index + indexStr.Length + 1
                .PultGEO(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .PultGEO(j).ToString
                index = index + indexStr.Length + 1
                .PultSTR(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .PultSTR(j).ToString
                index = index + indexStr.Length + 1
                .wL(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .wL(j).ToString
                index = index + indexStr.Length + 1
                .ResultsExist(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                indexStr = .ResultsExist(j).ToString
                index = index + indexStr.Length + 1
                ' ThermalE is present from version 8.132. Older stages get 0.
                If MyVER >= 8.132 Then
                    indexStr = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                    .ThermalE(j) = CDbl(indexStr)
                    index = index + indexStr.Length + 1
                Else
                    .ThermalE(j) = 0.0#
                End If
                ' TreatSlabAsPlug is present from version 8.185. Older stages get False.
                If MyVER >= 8.185 Then
                    .TreatSlabAsPlug(j) = GetTextToChar(e, index, e.Length - 1, DIVS, True)
                    indexStr = .TreatSlabAsPlug(j).ToString
                    index = index + indexStr.Length + 1
                Else
                    .TreatSlabAsPlug(j) = False
                End If
                .StressCheck(j) = GetTextToChar(e, index, e.Length - 1, vbCrLf, True)
                indexStr = .StressCheck(j).ToString
                index = index + indexStr.Length + 2
            Next j
            ' Each trailing property is on its own line, read up to vbCrLf. For example, MyVER 8.1
            ' reads Rfix, UseElastoPlastic and IsPermanent, then defaults MomentEffective to 100
            ' and AllowTension to False.
            If MyVER >= 8.087 Then
                indexStr = GetTextToChar(e, index, e.Length - 1, vbCrLf, True)
                .Rfix = CDbl(indexStr)
                index = index + indexStr.Length + 2
            Else
                ' Default Rfix of 50 when the file predates the field.
                .Rfix = 50.0#
            End If
            If MyVER >= 8.091 Then
                indexStr = GetTextToChar(e, index, e.Length - 1, vbCrLf, True)
                .UseElastoPlastic = CBool(indexStr)
                index = index + indexStr.Length + 2
            Else
                ' For older files, a joint with positive ELPL_stiff is treated as elastoplastic.
                ' Any other support keeps the UseElastoPlastic value S already had.
                If .Type = enumMatSupportType.isJoint Then
                    If .ELPL_stiff > 0.0# Then
                        .UseElastoPlastic = True
                    End If
                End If
            End If
            If MyVER >= 8.094 Then
                indexStr = GetTextToChar(e, index, e.Length - 1, vbCrLf, True)
                .IsPermanent = CBool(indexStr)
                index = index + indexStr.Length + 2
            Else
                ' For files older than 8.094, anchors count as permanent and all other types as
                ' not permanent.
                If .Type <> enumMatSupportType.isAnchor Then
                    .IsPermanent = False
                Else
                    .IsPermanent = True
                End If
            End If
            If MyVER >= 8.131 Then
                indexStr = GetTextToChar(e, index, e.Length - 1, vbCrLf, True)
                .MomentEffective = CDbl(indexStr)
                index = index + indexStr.Length + 2
            Else
                ' Files before 8.131 get a MomentEffective of 100.
                .MomentEffective = 100.0#
            End If
            ' No else branch: files before 8.146 leave IsHelicalAnchor unchanged.
            If MyVER >= 8.146 Then
                indexStr = GetTextToChar(e, index, e.Length - 1, vbCrLf, True)
                .IsHelicalAnchor = CBool(indexStr)
                index = index + indexStr.Length + 2
            End If
            If MyVER >= 8.168 Then
                indexStr = GetTextToChar(e, index, e.Length - 1, vbCrLf, True)
                .AllowTension = CBool(indexStr)
                index = index + indexStr.Length + 2
            Else
                .AllowTension = False
            End If
            ' Wale beam indices are stored only after version 8.179. Otherwise -1 marks no wale
            ' beam.
            If MyVER <= 8.179 Then
                .WaleBeamIndex = -1
                .WaleBeamIndexEnd = -1
            Else
                ' No explicit advance of index follows these two calls, so the positions of any
                ' fields after them depend on the call moving index itself.
                .WaleBeamIndex = GetTextToCharNew(e, index, DIVS)
                .WaleBeamIndexEnd = GetTextToCharNew(e, index, vbCrLf)
            End If
            ' IsSlave is read from version 8.183 and defaults to False before that.
            If MyVER >= 8.183 Then
                .IsSlave = GetTextToCharNew(e, index, vbCrLf)
            Else
                .IsSlave = False
            End If
        End With
        ' Returns the position after the last field consumed; what it points to depends on which
        ' version-gated blocks ran.
        Return index
    End Function

End Module
