' Declares drawing entry points for soil clusters, walls and tiebacks. Their bodies are empty, so
' each call returns without drawing anything.
Option Explicit On


Imports DEEPEX_CLOUD.Deepex_Cloud
Imports ModMain.General.DrawingComponents
Imports ModMain.General.DrawingComponents.Geometry

Module Mod_DrawDEEP

    Public Sub DrawSoilCluster()
    End Sub
    Public Sub DrawWall(ByVal target As Object, ByVal MyG As MODgraphs.GraphSetting, ByVal MyWall As ModMain.Wall)
    End Sub
    Public Sub DrawTieback(ByVal target As Object, ByVal MyG As MODgraphs.GraphSetting)
    End Sub

End Module
