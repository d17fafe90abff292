Partial Class FRM_Wall
    Inherits System.Windows.Forms.Form

    Friend WithEvents BrilavioGroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BrilavioGroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents BrilavioGroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents BrilavioGroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents BrilavioGroupBox5 As GroupBox
    Friend WithEvents BrilavioGroupBox6 As GroupBox
End Class
