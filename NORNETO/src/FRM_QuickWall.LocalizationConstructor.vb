Imports NORNETO.MOD_Constants
Imports NORNETO.MOD_Settings
Imports NORNETO.MOD_Project

Partial Public Class FRM_QuickWall
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts False, so a freshly opened form counts as unchanged.
    ''' </summary>
    Dim UserChangedVals As Boolean = False ' With = true the Slave/Master Button only appears if something was changed from the user !
    Dim OptionEditWallElementB As Boolean = False

    ' ************************************************************* 
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()

        ' **************************************************************************
        ' INSERT THIS LINE JUST AFTER "InitializeComponent()"
        ' **************************************************************************
        InitFormLocale()

        ' INSERT THIS LINE AT THE END OF CONSTRUCTOR OF EVERY FORM
        AddControlFormToXml(Me, xDoc, node)
        ' **************************************************************************

    End Sub ' New
    ' ************************************************************* 

End Class ' FRM_QuickWall
