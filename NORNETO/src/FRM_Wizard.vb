' Holds a Windows form's per-instance state: one ModMain.Wall, an array of them, several Boolean
' flags, and integer indexes and counters, all private.
Imports System.Math
Imports DeepEx
Imports CBIOS4NET
Partial Public Class FRM_Wizard
    Inherits System.Windows.Forms.Form

    Private MyW1 As ModMain.Wall
    Private MyW11 As ModMain.Wall()
    Private InitVals, GetValues As Boolean
    Private MySPIndex, MyUnitSystem0 As Integer
    Private SheetPileChanged As Boolean
    Private GridsAreUpdatingB, FormIsUpdating As Boolean

    Private nSectionCur As Integer

    Private components As System.ComponentModel.IContainer

End Class
