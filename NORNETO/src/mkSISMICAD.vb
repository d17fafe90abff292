''' <summary>
''' Unit systems as ProjectInformation.UnitSystem codes (1 = US/English, 2 = metric), reached as
''' mkSISMICAD.MAIN.UNIT_SYSTEM (ModMain.MomentEnvelopeDeflections.vb).
''' </summary>
Friend NotInheritable Class mkSISMICAD

    Public NotInheritable Class MAIN
        Public Enum UNIT_SYSTEM
            US = 1
            SI = 2
        End Enum
    End Class

End Class
