' Module-wide arrays holding soil codes and code modes.
Imports System.Data.OleDb
Imports DevExpress.XtraReports.UI

Partial Module MOD_SoilCodes

    Public SoilCodes() As General_SoilCode
    Public UserSoilCodes() As General_SoilCode
    ''' <summary>
    ''' Upper bound 4 gives five elements, indexed 0 to 4.
    ''' </summary>
    Public GeneralCodeModes(4) As GeneralCodeMode

End Module
