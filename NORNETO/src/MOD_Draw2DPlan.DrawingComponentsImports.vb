Option Explicit On

Imports DEEPEX_CLOUD.Deepex_Cloud
Imports ModMain.General.DrawingComponents
Imports ModMain.General.DrawingComponents.BoundingBox
Imports ModMain.General.DrawingComponents.Geometry

Partial Module MOD_Draw2DPlan

End Module
