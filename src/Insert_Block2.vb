' An AutoCAD entity jig that lets the user drag a block reference to an insertion point. Sampler
' asks for a point, stores it in the shared tocka_ubacaja and in lastmousePosition, and sets
' crt_ident to 0 on cancel or 1 on a move. Update then places the block at lastmousePosition and
' may rotate it using palette settings. When Sampler returns OK, AutoCAD calls Update afterwards,
' so Update always sees the point from the latest sample.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.VisualBasic.ApplicationServices

Public Class Insert_Block2
    Inherits EntityJig
    Dim lastmousePosition As New Point3d

    Public Sub New(ByVal ent As Entity)
        MyBase.New(ent)
    End Sub

    Public Property jiggedBlockReference() As BlockReference
        Get
            Return DirectCast(Entity, BlockReference)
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

    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus

        '-----------------------------------------PRVA TOČKA -------------------------

        Dim prOpts_I_BLOCK_tocka As New JigPromptPointOptions("Tocka ubacaja (ili pritisnite ESC) :")
        prOpts_I_BLOCK_tocka.UserInputControls = UserInputControls.Accept3dCoordinates

        Dim MemberPointRes_I_BLOCK_tocka As PromptPointResult = prompts.AcquirePoint(prOpts_I_BLOCK_tocka)
        If Not MemberPointRes_I_BLOCK_tocka.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            crt_ident = 0
            Return SamplerStatus.Cancel
        End If
        Dim tocka As New Point3d
        tocka = MemberPointRes_I_BLOCK_tocka.Value

        ' With CheckBox7 ticked the insertion point is flattened to Z = 0; otherwise the picked Z
        ' is kept.
        If mypalleteWD.CheckBox7.Checked = True Then

            tocka_ubacaja = (New Point3d(tocka.X, tocka.Y, 0))
        Else
            tocka_ubacaja = (New Point3d(tocka.X, tocka.Y, MemberPointRes_I_BLOCK_tocka.Value.Z))
        End If

        ' Moves smaller than 0.01 from the block's current position return NoChange, so the block
        ' is not redrawn.
        If tocka.IsEqualTo(currentPosition, New Tolerance(0.01, 0.01)) Then

            Return SamplerStatus.NoChange
        Else
            lastmousePosition = tocka_ubacaja

            crt_ident = 1

            Return SamplerStatus.OK
        End If

    End Function

    Protected Overrides Function Update() As Boolean

        ' The angle is reduced to a value below 90 degrees, e.g. 135 becomes 45 and 300 becomes
        ' 30. Values below 90 stay as they are, and so do values of 360 or more.
        Dim rot_I_BLOCK As Double = Convert.ToDouble(mypalleteWD.NumericUpDown1.Value)
        If rot_I_BLOCK < 90 Then rot_I_BLOCK = rot_I_BLOCK
        If rot_I_BLOCK = 90 Then rot_I_BLOCK = 0
        If rot_I_BLOCK > 90 And rot_I_BLOCK < 180 Then rot_I_BLOCK = rot_I_BLOCK - 90
        If rot_I_BLOCK = 180 Then rot_I_BLOCK = 0
        If rot_I_BLOCK > 180 And rot_I_BLOCK < 270 Then rot_I_BLOCK = rot_I_BLOCK - 180
        If rot_I_BLOCK = 270 Then rot_I_BLOCK = 0
        If rot_I_BLOCK > 270 And rot_I_BLOCK < 360 Then rot_I_BLOCK = rot_I_BLOCK - 270
        Dim rot_deg_I_BLOCK As Double = (rot_I_BLOCK) * Math.PI / 180 + (FLIP_JIG_IB_ROTACIJA * kut90)


        jiggedBlockReference.Position = lastmousePosition


        ' Rotation is applied only when int_I_BLOCK is 10; otherwise the block keeps its existing
        ' rotation.
        If int_I_BLOCK = 10 Then
            jiggedBlockReference.Rotation = rot_deg_I_BLOCK

        End If
        Return True
    End Function


End Class
