' Drags a block reference during a BricsCAD entity jig, moving it to the stored mouse position on
' each update and, for one block mode, also rotating it by an angle taken from a palette control.
Imports System
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Teigha.Colors
Imports Teigha.GraphicsInterface

Imports DB = Teigha.Runtime
Imports App = Bricscad.ApplicationServices
Imports BrxApp = Bricscad.ApplicationServices.Application
Imports EdIn = Bricscad.EditorInput
Public Class Insert_Block2
    Inherits EdIn.EntityJig

    Sub New(ByVal ent As Entity)
        MyBase.New(ent)

    End Sub

    Public Property jiggedBlockReference() As BlockReference
        Get
            Return Entity
        End Get

        Set(ByVal value As BlockReference)

        End Set
    End Property

    Public Property currentPosition() As Point3d
        Get
            Return jiggedBlockReference.Position
        End Get

        Set(ByVal value As Point3d)

        End Set
    End Property

    Protected Overrides Function Update() As Boolean

        ' The palette angle in degrees is folded into the range below 90. For example, 135 becomes
        ' 45, which converts to about 0.785 rad. Exactly 90, 180 and 270 become 0.
        Dim Lkut As Double = Convert.ToDouble(mypalleteWD.NumericUpDown1.Value)
        If Lkut < 90 Then Lkut = Lkut
        If Lkut = 90 Then Lkut = 0
        If Lkut > 90 And Lkut < 180 Then Lkut = Lkut - 90
        If Lkut = 180 Then Lkut = 0
        If Lkut > 180 And Lkut < 270 Then Lkut = Lkut - 180
        If Lkut = 270 Then Lkut = 0
        If Lkut > 270 And Lkut < 360 Then Lkut = Lkut - 270
        Dim Lrot_prva As Double = Lkut * Math.PI / 180
        Dim LRot_mat As Double = Lrot_prva
        ' Adds FLIP_JIG_IB_ROTACIJA multiples of kut90 to the folded angle.
        Dim LrotC As Double = LRot_mat + FLIP_JIG_IB_ROTACIJA * kut90
        jiggedBlockReference.Position = lastmousePosition
        ' Only when int_I_BLOCK is 10 is the rotation applied; otherwise just the position follows
        ' the mouse.
        If int_I_BLOCK = 10 Then
            jiggedBlockReference.Rotation = LrotC
        End If

        Return True
    End Function
    Private lastmousePosition As Point3d = New Point3d
End Class
