''' <summary>
''' Slots of DrawMyResults that switch on the groundwater result shadings of a stage sketch
''' (the flow-net results drawn in FormMainNew.DrawProject.vb: 11 total head, 12 pore pressure, 14
''' gradients, 15 to 17 the factors of safety). Listed in the order of the shading graphs 0 to 5
''' of SubReport.shadingGraphs.
''' </summary>
Public Enum HydResult As Integer
    Grunsudbaerevne_ = 11
    Vandret_FL_Online = 12
    Charts = 14
    OptimeringAfGraensepaalWP = 15
    PoreTryks_Online = 16
    VertikalAflastning_Online = 17
End Enum
