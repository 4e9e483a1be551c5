' Shows a drag preview for placing one of several symbols. StartJig hands the jig to the editor's
' Drag call, which calls WorldDraw again and again, and on each call WorldDraw redraws the symbol
' chosen by int_I_BLOCK around the point tocka_ubacaja. Shape, size, rotation and colour all come
' from values not declared in this class, such as velicina_vertikale, FLIP_JIG_IB_ROTACIJA,
' FLIP_JIG_IB_boja and the angle box and radio buttons on mypalleteWD, so whatever changes them
' between redraws changes the preview. The thirteen entity fields are reusable drawing templates:
' WorldDraw resets their properties before each Draw call, and StartJig disposes of them once Drag
' returns. After the drag, StartJig writes the outcome to crt_ident and Sam_status and returns the
' prompt result to its caller.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.EditorInput
Imports Bricscad.Windows

''' <summary>
''' A DrawJig that draws only through WorldDraw. It adds no database entities itself and only
''' produces transient preview graphics while the drag runs.
''' </summary>
Public Class insertBlock
    Inherits Bricscad.EditorInput.DrawJig
    Private BasePt As Point3d
    ''' <summary>
    ''' Holds the result of the last Drag call. StartJig checks its status and returns it, so
    ''' callers read the picked point and status from here.
    ''' </summary>
    Private myPR As PromptPointResult
    ''' <summary>
    ''' Runs one drag of the preview and returns its result. crt_ident becomes 1 and Sam_status 1 on
    ''' success; on cancel or any other status crt_ident becomes 0 and Sam_status is left as it was.
    ''' </summary>
    Public Function StartJig() As PromptPointResult
        ' The jig always runs in the active document, so another open drawing gets no preview.
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ' Drag blocks until the user picks, cancels or otherwise ends the prompt, calling
        ' WorldDraw for each redraw in between. Its PromptResult is cast to PromptPointResult so
        ' the picked point stays reachable.
        myPR = CType(ed.Drag(Me), PromptPointResult)
        ' Drawing has finished, so every preview template is disposed in one pass. After this,
        ' WorldDraw must not run again on this instance, because it would set properties on
        ' disposed entities.
        For Each ent As Entity In New Entity() {myLine_p, CIR1, CIR_C1, CIR_C2, CIR_C3, CIR_C4, CIR_C5, CIR_C6, CIR_C7, CIR_C8, CIR_C9, ISSText1, ISSText2}
            ent.Dispose()
        Next

        ' The body runs at most once in effect: an OK status returns from inside, and any other
        ' status fails the loop test and falls through to the failure path below.
        Do

            ' Only an accepted point counts as success. Cancel, None or a keyword all go to the
            ' crt_ident = 0 path.
            If myPR.Status = PromptStatus.OK Then
                ' crt_ident = 1 tells code outside this class that a point was accepted. The
                ' failure path below sets it to 0, so it always reflects the latest drag.
                crt_ident = 1
                Dim tocka_p As Point3d = din_pt3_prva_t_crtanje
                ' Sam_status is set only on success, so a cancelled drag leaves its previous
                ' value.
                Sam_status = 1

                Return myPR
            End If

        Loop While myPR.Status = PromptStatus.OK

        ' Reached for every non-OK status. crt_ident is reset so callers do not act on an earlier
        ' successful drag.
        crt_ident = 0
        Return myPR
    End Function    Private myLine_p As New Line
    ''' <summary>
    ''' One Line, two plain circles, nine ring circles and two texts serve as templates. Each is
    ''' reconfigured and drawn again, several times within a single WorldDraw call, because Draw
    ''' renders the entity as it stands at that moment. This is why each block below sets Center,
    ''' Radius and ColorIndex before every Draw.
    ''' </summary>
    Private CIR1 As New Circle
    Private CIR_C1 As New Circle
    Private CIR_C2 As New Circle
    Private CIR_C3 As New Circle
    Private CIR_C4 As New Circle
    Private CIR_C5 As New Circle
    Private CIR_C6 As New Circle
    Private CIR_C7 As New Circle
    Private CIR_C8 As New Circle
    Private CIR_C9 As New Circle
    Private ISSText1 As New DBText
    Private ISSText2 As New DBText

    ''' <summary>
    ''' Redraws the whole preview from scratch on each call. The angle is read and normalised first,
    ''' then exactly one int_I_BLOCK branch matches, because the branches test for equality with
    ''' distinct values. An unknown int_I_BLOCK draws nothing but still returns True.
    ''' </summary>
    Protected Overrides Function WorldDraw(ByVal draw As Teigha.GraphicsInterface.WorldDraw) As Boolean

        Dim int_boja As Integer

        Dim retoki_iz_palete As Double
        ' The palette value is an angle in degrees. It is read again on every redraw, so turning
        ' the control during the drag rotates the preview live.
        retoki_iz_palete = mypalleteWD.NumericUpDown1.Value


        '#############################################################################################
        Dim kutz As Double
        Dim kutr As Double
        ' These steps fold the angle into [0, 90) by removing whole quarter turns. For example,
        ' 135 becomes 45, 200 becomes 20, and 90, 180 and 270 become 0. Values under 90 and values
        ' of 360 or more pass through unchanged. The quadrant itself is dropped, and only
        ' FLIP_JIG_IB_ROTACIJA adds quarter turns back later.
        If retoki_iz_palete < 90 Then
            retoki_iz_palete = retoki_iz_palete
        End If
        If retoki_iz_palete = 90 Then
            retoki_iz_palete = 0
        End If
        If retoki_iz_palete > 90 And retoki_iz_palete < 180 Then
            retoki_iz_palete = retoki_iz_palete - 90
        End If
        If retoki_iz_palete = 180 Then
            retoki_iz_palete = 0
        End If
        If retoki_iz_palete > 180 And retoki_iz_palete < 270 Then
            retoki_iz_palete = retoki_iz_palete - 180
        End If
        If retoki_iz_palete = 270 Then
            retoki_iz_palete = 0
        End If
        If retoki_iz_palete > 270 And retoki_iz_palete < 360 Then
            retoki_iz_palete = retoki_iz_palete - 270
        End If

        ' Degrees to radians. For example, 45 gives 45 × π / 180 ≈ 0.785. kutz is the base angle
        ' every rotated block builds on.
        kutr = ((retoki_iz_palete * System.Math.PI) / 180)
        kutz = kutr
        '###################

        'BOJE
        int_boja = 4

        ' Block 1 draws a single circle whose colour depends on the palette mode. With
        ' RadioButton1 or RadioButton2 checked, FLIP_JIG_IB_boja 0, 1 and 2 map to colour indexes
        ' 4, 40 and 1, and any other value keeps the default 4.
        If int_I_BLOCK = 1 Then

            ' Not an exclusive choice: RadioButton3 is tested afterwards, so if it is also checked
            ' it overrides the colour picked here.
            If mypalleteWD.RadioButton1.Checked = True Or mypalleteWD.RadioButton2.Checked = True Then

                If FLIP_JIG_IB_boja = 0 Then int_boja = 4
                If FLIP_JIG_IB_boja = 1 Then int_boja = 40
                If FLIP_JIG_IB_boja = 2 Then int_boja = 1
            End If

            If mypalleteWD.RadioButton3.Checked = True Then

                int_boja = 4

            End If


            ' No rotation is used, so the circle sits centred on the insertion point, with
            ' velicina_vertikale as its radius.
            CIR1.Center = tocka_ubacaja
            CIR1.Radius = velicina_vertikale
            CIR1.ColorIndex = int_boja
            draw.Geometry.Draw(CIR1)
        End If

        ' Block 2 uses the same colour rules as block 1 but draws nine concentric rings. Their
        ' radii are velicina_vertikale divided by 1, 1.2, 1.4, 1.6, 1.8, 2, 3, 4 and 5, so for a
        ' size of 10 they are 10, 8.33, 7.14, 6.25, 5.56, 5, 3.33, 2.5 and 2, a closely packed
        ' ring pattern.
        If int_I_BLOCK = 2 Then

            If mypalleteWD.RadioButton1.Checked = True Or mypalleteWD.RadioButton2.Checked = True Then

                If FLIP_JIG_IB_boja = 0 Then int_boja = 4
                If FLIP_JIG_IB_boja = 1 Then int_boja = 40
                If FLIP_JIG_IB_boja = 2 Then int_boja = 1
            End If

            If mypalleteWD.RadioButton3.Checked = True Then

                int_boja = 4

            End If


            ' Each ring set below repeats this pattern: the same point, a shrinking radius and one
            ' colour. Changing the divisors here changes only block 2, because blocks 3 and 4
            ' repeat their own copies.
            CIR_C1.Center = tocka_ubacaja
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = int_boja
            draw.Geometry.Draw(CIR_C1)

            CIR_C2.Center = tocka_ubacaja
            CIR_C2.Radius = velicina_vertikale / 1.2
            CIR_C2.ColorIndex = int_boja
            draw.Geometry.Draw(CIR_C2)

            CIR_C3.Center = tocka_ubacaja
            CIR_C3.Radius = velicina_vertikale / 1.4
            CIR_C3.ColorIndex = int_boja
            draw.Geometry.Draw(CIR_C3)

            CIR_C4.Center = tocka_ubacaja
            CIR_C4.Radius = velicina_vertikale / 1.6
            CIR_C4.ColorIndex = int_boja
            draw.Geometry.Draw(CIR_C4)

            CIR_C5.Center = tocka_ubacaja
            CIR_C5.Radius = velicina_vertikale / 1.8
            CIR_C5.ColorIndex = int_boja
            draw.Geometry.Draw(CIR_C5)

            CIR_C6.Center = tocka_ubacaja
            CIR_C6.Radius = velicina_vertikale / 2
            CIR_C6.ColorIndex = int_boja
            draw.Geometry.Draw(CIR_C6)

            CIR_C7.Center = tocka_ubacaja
            CIR_C7.Radius = velicina_vertikale / 3
            CIR_C7.ColorIndex = int_boja
            draw.Geometry.Draw(CIR_C7)

            CIR_C8.Center = tocka_ubacaja
            CIR_C8.Radius = velicina_vertikale / 4
            CIR_C8.ColorIndex = int_boja
            draw.Geometry.Draw(CIR_C8)

            CIR_C9.Center = tocka_ubacaja
            CIR_C9.Radius = velicina_vertikale / 5
            CIR_C9.ColorIndex = int_boja
            draw.Geometry.Draw(CIR_C9)

        End If


        Dim din_kut_sanitarija As Double
        Dim p1_1 As Point3d
        Dim p1_2 As Point3d
        Dim p1_3 As Point3d
        Dim p1_4 As Point3d
        Dim p1_5 As Point3d
        Dim p1_6 As Point3d
        Dim p1_7 As Point3d
        Dim p1_8 As Point3d
        Dim p1_9 As Point3d
        Dim p1_10 As Point3d
        Dim p1_11 As Point3d
        Dim p1_12 As Point3d
        Dim p1_13 As Point3d
        Dim p1_14 As Point3d
        Dim p1_15 As Point3d
        Dim p1_16 As Point3d
        Dim p1_17 As Point3d
        Dim p1_18 As Point3d
        Dim p1_19 As Point3d
        Dim p1_20 As Point3d
        Dim p1_21 As Point3d
        Dim p1_22 As Point3d
        Dim p1_23 As Point3d
        Dim p1_24 As Point3d
        Dim p1_25 As Point3d
        Dim p1_26 As Point3d
        Dim p1_27 As Point3d
        Dim p1_28 As Point3d
        Dim p1_29 As Point3d
        Dim p1_30 As Point3d
        Dim p1_31 As Point3d
        Dim p1_32 As Point3d
        Dim p1_33 As Point3d
        Dim p1_34 As Point3d
        Dim p1_35 As Point3d
        Dim p1_36 As Point3d
        Dim p1_37 As Point3d
        Dim p1_38 As Point3d
        Dim p1_39 As Point3d
        Dim p1_40 As Point3d
        Dim p1_41 As Point3d
        Dim p1_42 As Point3d
        Dim p1_43 As Point3d
        Dim p1_44 As Point3d
        Dim p1_45 As Point3d
        Dim p1_46 As Point3d
        Dim p1_47 As Point3d
        Dim p1_48 As Point3d
        Dim p1_49 As Point3d
        Dim p1_50 As Point3d
        Dim p1_51 As Point3d
        Dim p1_52 As Point3d
        Dim p1_53 As Point3d
        Dim p1_54 As Point3d
        Dim p1_55 As Point3d
        Dim p1_56 As Point3d
        Dim p1_57 As Point3d
        Dim p1_58 As Point3d
        Dim p1_59 As Point3d
        Dim p1_60 As Point3d
        Dim p1_61 As Point3d
        Dim p1_62 As Point3d
        Dim p1_63 As Point3d
        Dim p1_64 As Point3d
        Dim p1_65 As Point3d
        Dim p1_66 As Point3d
        Dim p1_67 As Point3d
        Dim p1_68 As Point3d
        Dim p1_69 As Point3d
        Dim p1_70 As Point3d
        Dim p1_71 As Point3d


        ' Block 3 draws two nine-ring sets, colour 4 and colour 1, on opposite sides of the
        ' insertion point, each 4.5 units away. Its rotation is driven by the palette angle and
        ' FLIP_JIG_IB_ROTACIJA.
        If int_I_BLOCK = 3 Then

            ' The rotated direction is the folded palette angle plus FLIP_JIG_IB_ROTACIJA
            ' multiples of kut90. For example, palette 135 and rotation 2 give π/4 + 2·kut90.
            ' Every rotated block below uses this same formula.
            din_kut_sanitarija = kutz + (FLIP_JIG_IB_ROTACIJA * kut90)

            ' The first ring set is centred at distance 4.5 from the insertion point along the
            ' rotated direction. Its fixed 4.5 does not scale with velicina_vertikale.
            p1_1 = PolarPoint(tocka_ubacaja, din_kut_sanitarija, 4.5)
            CIR_C1.Center = p1_1
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 4
            draw.Geometry.Draw(CIR_C1)

            CIR_C2.Center = p1_1
            CIR_C2.Radius = velicina_vertikale / 1.2
            CIR_C2.ColorIndex = 4
            draw.Geometry.Draw(CIR_C2)

            CIR_C3.Center = p1_1
            CIR_C3.Radius = velicina_vertikale / 1.4
            CIR_C3.ColorIndex = 4
            draw.Geometry.Draw(CIR_C3)

            CIR_C4.Center = p1_1
            CIR_C4.Radius = velicina_vertikale / 1.6
            CIR_C4.ColorIndex = 4
            draw.Geometry.Draw(CIR_C4)

            CIR_C5.Center = p1_1
            CIR_C5.Radius = velicina_vertikale / 1.8
            CIR_C5.ColorIndex = 4
            draw.Geometry.Draw(CIR_C5)

            CIR_C6.Center = p1_1
            CIR_C6.Radius = velicina_vertikale / 2
            CIR_C6.ColorIndex = 4
            draw.Geometry.Draw(CIR_C6)

            CIR_C7.Center = p1_1
            CIR_C7.Radius = velicina_vertikale / 3
            CIR_C7.ColorIndex = 4
            draw.Geometry.Draw(CIR_C7)

            CIR_C8.Center = p1_1
            CIR_C8.Radius = velicina_vertikale / 4
            CIR_C8.ColorIndex = 4
            draw.Geometry.Draw(CIR_C8)

            CIR_C9.Center = p1_1
            CIR_C9.Radius = velicina_vertikale / 5
            CIR_C9.ColorIndex = 4
            draw.Geometry.Draw(CIR_C9)

            '########################################################################################################
            p1_2 = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut180, 4.5)
            ' The second set uses the same distance along the direction kut180 further round, so
            ' the two sets sit on a line through the insertion point. Colour 1 tells this side
            ' apart from the colour 4 side.
            CIR_C1.Center = p1_2
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 1
            draw.Geometry.Draw(CIR_C1)

            CIR_C2.Center = p1_2
            CIR_C2.Radius = velicina_vertikale / 1.2
            CIR_C2.ColorIndex = 1
            draw.Geometry.Draw(CIR_C2)

            CIR_C3.Center = p1_2
            CIR_C3.Radius = velicina_vertikale / 1.4
            CIR_C3.ColorIndex = 1
            draw.Geometry.Draw(CIR_C3)

            CIR_C4.Center = p1_2
            CIR_C4.Radius = velicina_vertikale / 1.6
            CIR_C4.ColorIndex = 1
            draw.Geometry.Draw(CIR_C4)

            CIR_C5.Center = p1_2
            CIR_C5.Radius = velicina_vertikale / 1.8
            CIR_C5.ColorIndex = 1
            draw.Geometry.Draw(CIR_C5)

            CIR_C6.Center = p1_2
            CIR_C6.Radius = velicina_vertikale / 2
            CIR_C6.ColorIndex = 1
            draw.Geometry.Draw(CIR_C6)

            CIR_C7.Center = p1_2
            CIR_C7.Radius = velicina_vertikale / 3
            CIR_C7.ColorIndex = 1
            draw.Geometry.Draw(CIR_C7)

            CIR_C8.Center = p1_2
            CIR_C8.Radius = velicina_vertikale / 4
            CIR_C8.ColorIndex = 1
            draw.Geometry.Draw(CIR_C8)

            CIR_C9.Center = p1_2
            CIR_C9.Radius = velicina_vertikale / 5
            CIR_C9.ColorIndex = 1
            draw.Geometry.Draw(CIR_C9)




        End If
        ' Block 11 is block 3 reduced to the outer circle of each side: colour 4 along the rotated
        ' direction and colour 1 opposite, both 4.5 units out.
        If int_I_BLOCK = 11 Then

            din_kut_sanitarija = kutz + (FLIP_JIG_IB_ROTACIJA * kut90)

            p1_3 = PolarPoint(tocka_ubacaja, din_kut_sanitarija, 4.5)
            CIR_C1.Center = p1_3
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 4
            draw.Geometry.Draw(CIR_C1)

            '########################################################################################################
            p1_4 = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut180, 4.5)
            CIR_C1.Center = p1_4
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 1
            draw.Geometry.Draw(CIR_C1)
        End If
        ' Block 4 is block 3 plus a third nine-ring set in colour 40, centred on the insertion
        ' point between the two outer sets.
        If int_I_BLOCK = 4 Then


            din_kut_sanitarija = kutz + (FLIP_JIG_IB_ROTACIJA * kut90)
            p1_5 = PolarPoint(tocka_ubacaja, din_kut_sanitarija, 4.5)
            CIR_C1.Center = p1_5
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 4
            draw.Geometry.Draw(CIR_C1)

            CIR_C2.Center = p1_5
            CIR_C2.Radius = velicina_vertikale / 1.2
            CIR_C2.ColorIndex = 4
            draw.Geometry.Draw(CIR_C2)

            CIR_C3.Center = p1_5
            CIR_C3.Radius = velicina_vertikale / 1.4
            CIR_C3.ColorIndex = 4
            draw.Geometry.Draw(CIR_C3)

            CIR_C4.Center = p1_5
            CIR_C4.Radius = velicina_vertikale / 1.6
            CIR_C4.ColorIndex = 4
            draw.Geometry.Draw(CIR_C4)

            CIR_C5.Center = p1_5
            CIR_C5.Radius = velicina_vertikale / 1.8
            CIR_C5.ColorIndex = 4
            draw.Geometry.Draw(CIR_C5)

            CIR_C6.Center = p1_5
            CIR_C6.Radius = velicina_vertikale / 2
            CIR_C6.ColorIndex = 4
            draw.Geometry.Draw(CIR_C6)

            CIR_C7.Center = p1_5
            CIR_C7.Radius = velicina_vertikale / 3
            CIR_C7.ColorIndex = 4
            draw.Geometry.Draw(CIR_C7)

            CIR_C8.Center = p1_5
            CIR_C8.Radius = velicina_vertikale / 4
            CIR_C8.ColorIndex = 4
            draw.Geometry.Draw(CIR_C8)

            CIR_C9.Center = p1_5
            CIR_C9.Radius = velicina_vertikale / 5
            CIR_C9.ColorIndex = 4
            draw.Geometry.Draw(CIR_C9)

            '########################################################################################################
            p1_6 = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut180, 4.5)
            CIR_C1.Center = p1_6
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 1
            draw.Geometry.Draw(CIR_C1)

            CIR_C2.Center = p1_6
            CIR_C2.Radius = velicina_vertikale / 1.2
            CIR_C2.ColorIndex = 1
            draw.Geometry.Draw(CIR_C2)

            CIR_C3.Center = p1_6
            CIR_C3.Radius = velicina_vertikale / 1.4
            CIR_C3.ColorIndex = 1
            draw.Geometry.Draw(CIR_C3)

            CIR_C4.Center = p1_6
            CIR_C4.Radius = velicina_vertikale / 1.6
            CIR_C4.ColorIndex = 1
            draw.Geometry.Draw(CIR_C4)

            CIR_C5.Center = p1_6
            CIR_C5.Radius = velicina_vertikale / 1.8
            CIR_C5.ColorIndex = 1
            draw.Geometry.Draw(CIR_C5)

            CIR_C6.Center = p1_6
            CIR_C6.Radius = velicina_vertikale / 2
            CIR_C6.ColorIndex = 1
            draw.Geometry.Draw(CIR_C6)

            CIR_C7.Center = p1_6
            CIR_C7.Radius = velicina_vertikale / 3
            CIR_C7.ColorIndex = 1
            draw.Geometry.Draw(CIR_C7)

            CIR_C8.Center = p1_6
            CIR_C8.Radius = velicina_vertikale / 4
            CIR_C8.ColorIndex = 1
            draw.Geometry.Draw(CIR_C8)

            CIR_C9.Center = p1_6
            CIR_C9.Radius = velicina_vertikale / 5
            CIR_C9.ColorIndex = 1
            draw.Geometry.Draw(CIR_C9)

            '########################################################################################################
            CIR_C1.Center = tocka_ubacaja
            ' This third set is centred on the insertion point itself, so it does not move when
            ' FLIP_JIG_IB_ROTACIJA changes.
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 40
            draw.Geometry.Draw(CIR_C1)

            CIR_C2.Center = tocka_ubacaja
            CIR_C2.Radius = velicina_vertikale / 1.2
            CIR_C2.ColorIndex = 40
            draw.Geometry.Draw(CIR_C2)

            CIR_C3.Center = tocka_ubacaja
            CIR_C3.Radius = velicina_vertikale / 1.4
            CIR_C3.ColorIndex = 40
            draw.Geometry.Draw(CIR_C3)

            CIR_C4.Center = tocka_ubacaja
            CIR_C4.Radius = velicina_vertikale / 1.6
            CIR_C4.ColorIndex = 40
            draw.Geometry.Draw(CIR_C4)

            CIR_C5.Center = tocka_ubacaja
            CIR_C5.Radius = velicina_vertikale / 1.8
            CIR_C5.ColorIndex = 40
            draw.Geometry.Draw(CIR_C5)

            CIR_C6.Center = tocka_ubacaja
            CIR_C6.Radius = velicina_vertikale / 2
            CIR_C6.ColorIndex = 40
            draw.Geometry.Draw(CIR_C6)

            CIR_C7.Center = tocka_ubacaja
            CIR_C7.Radius = velicina_vertikale / 3
            CIR_C7.ColorIndex = 40
            draw.Geometry.Draw(CIR_C7)

            CIR_C8.Center = tocka_ubacaja
            CIR_C8.Radius = velicina_vertikale / 4
            CIR_C8.ColorIndex = 40
            draw.Geometry.Draw(CIR_C8)

            CIR_C9.Center = tocka_ubacaja
            CIR_C9.Radius = velicina_vertikale / 5
            CIR_C9.ColorIndex = 40
            draw.Geometry.Draw(CIR_C9)

        End If
        ' Block 12 is block 4 with single circles: colour 4 and colour 1 at 4.5 units on either
        ' side, and colour 40 at the insertion point.
        If int_I_BLOCK = 12 Then


            din_kut_sanitarija = kutz + (FLIP_JIG_IB_ROTACIJA * kut90)
            p1_7 = PolarPoint(tocka_ubacaja, din_kut_sanitarija, 4.5)
            CIR_C1.Center = p1_7
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 4
            draw.Geometry.Draw(CIR_C1)

            '########################################################################################################
            p1_8 = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut180, 4.5)
            CIR_C1.Center = p1_8
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 1
            draw.Geometry.Draw(CIR_C1)

            '########################################################################################################
            CIR_C1.Center = tocka_ubacaja
            ' The centre circle is drawn last, so where the circles overlap it is drawn over the
            ' other two.
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 40
            draw.Geometry.Draw(CIR_C1)

        End If
        ' Block 7 has no colour setting. It draws a line, six three-point arcs and an outer circle
        ' of radius 7, all built from the base point p1_19 and turned 45° worth of kut45 off the
        ' rotated direction.
        If int_I_BLOCK = 7 Then


            din_kut_sanitarija = kutz + (FLIP_JIG_IB_ROTACIJA * kut90)

            ' Distance 0 makes p1_19 the insertion point itself; the other points in this block
            ' are taken from p1_19.
            p1_19 = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut0, 0)

            ' The line ends lie at distance 7 in the directions angle − kut180 − kut45 and angle −
            ' kut45, so the line has the same reach as the radius of the outer circle drawn at the
            ' end of the block.
            p1_25 = PolarPoint(p1_19, din_kut_sanitarija - kut180 - kut45, 7)
            p1_26 = PolarPoint(p1_19, din_kut_sanitarija - kut0 - kut45, 7)

            p1_27 = PolarPoint(p1_19, din_kut_sanitarija - kut0 - kut45, 7)

            draw.Geometry.WorldLine(p1_25, p1_26)
            ' Each arc passes through three points at equal distance from p1_19: two ends on the
            ' line's directions and a middle point at angle − kut90 − kut45. The radii step down
            ' 6, 5, 4, 3, 2, 1, giving nested arcs on one side of the line.
            p1_28 = PolarPoint(p1_19, din_kut_sanitarija - kut180 - kut45, 6)
            p1_29 = PolarPoint(p1_19, din_kut_sanitarija - kut0 - kut45, 6)
            p1_30 = PolarPoint(p1_19, din_kut_sanitarija - kut90 - kut45, 6)
            ' This CircularArc overload takes start, a point on the arc, and end; ArcSimple draws
            ' only the curve, with no chord or sector lines.
            draw.Geometry.CircularArc(p1_28, p1_30, p1_29, Teigha.GraphicsInterface.ArcType.ArcSimple)

            p1_9 = PolarPoint(p1_19, din_kut_sanitarija - kut180 - kut45, 5)
            p1_10 = PolarPoint(p1_19, din_kut_sanitarija - kut0 - kut45, 5)
            p1_11 = PolarPoint(p1_19, din_kut_sanitarija - kut90 - kut45, 5)
            draw.Geometry.CircularArc(p1_9, p1_11, p1_10, Teigha.GraphicsInterface.ArcType.ArcSimple)

            p1_12 = PolarPoint(p1_19, din_kut_sanitarija - kut180 - kut45, 4)
            p1_13 = PolarPoint(p1_19, din_kut_sanitarija - kut0 - kut45, 4)
            p1_14 = PolarPoint(p1_19, din_kut_sanitarija - kut90 - kut45, 4)
            draw.Geometry.CircularArc(p1_12, p1_14, p1_13, Teigha.GraphicsInterface.ArcType.ArcSimple)


            p1_15 = PolarPoint(p1_19, din_kut_sanitarija - kut180 - kut45, 3)
            p1_16 = PolarPoint(p1_19, din_kut_sanitarija - kut0 - kut45, 3)
            p1_17 = PolarPoint(p1_19, din_kut_sanitarija - kut90 - kut45, 3)
            draw.Geometry.CircularArc(p1_15, p1_17, p1_16, Teigha.GraphicsInterface.ArcType.ArcSimple)

            p1_18 = PolarPoint(p1_19, din_kut_sanitarija - kut180 - kut45, 2)
            p1_20 = PolarPoint(p1_19, din_kut_sanitarija - kut0 - kut45, 2)
            p1_21 = PolarPoint(p1_19, din_kut_sanitarija - kut90 - kut45, 2)
            draw.Geometry.CircularArc(p1_18, p1_21, p1_20, Teigha.GraphicsInterface.ArcType.ArcSimple)

            p1_22 = PolarPoint(p1_19, din_kut_sanitarija - kut180 - kut45, 1)
            p1_23 = PolarPoint(p1_19, din_kut_sanitarija - kut0 - kut45, 1)
            p1_24 = PolarPoint(p1_19, din_kut_sanitarija - kut90 - kut45, 1)
            draw.Geometry.CircularArc(p1_22, p1_24, p1_23, Teigha.GraphicsInterface.ArcType.ArcSimple)
            ' The radius 7 circle encloses the line and all six arcs, whose largest radius is 6.
            draw.Geometry.Circle(p1_19, 7, Vector3d.ZAxis)
        End If

        ' Block 5 draws a triangle with its tip at the insertion point, and behind it a narrow
        ' open rectangle. Both point away from the insertion point along angle − kut180.
        If int_I_BLOCK = 5 Then


            din_kut_sanitarija = kutz + (FLIP_JIG_IB_ROTACIJA * kut90)
            ' p1_31 is the centre of the triangle's base, 8 units back from the tip. The base
            ' corners p1_32 and p1_33 are 6 units either side of it, along angle ± kut90.
            p1_31 = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut180, 8)

            p1_32 = PolarPoint(p1_31, din_kut_sanitarija + kut90, 6)
            p1_33 = PolarPoint(p1_31, din_kut_sanitarija - kut90, 6)

            ' p1_34 lies 20 units back. Lines through points 2 units either side of p1_31 and
            ' p1_34 give a 4-unit-wide strip running from the triangle's base to 20 units from the
            ' tip.
            p1_34 = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut180, 20)
            p1_35 = PolarPoint(p1_31, din_kut_sanitarija + kut90, 2)
            p1_36 = PolarPoint(p1_31, din_kut_sanitarija - kut90, 2)
            p1_37 = PolarPoint(p1_34, din_kut_sanitarija + kut90, 2)
            p1_38 = PolarPoint(p1_34, din_kut_sanitarija - kut90, 2)

            ' The three lines close the triangle: tip to each base corner, then corner to corner.
            draw.Geometry.WorldLine(tocka_ubacaja, p1_32)
            draw.Geometry.WorldLine(tocka_ubacaja, p1_33)
            draw.Geometry.WorldLine(p1_32, p1_33)

            ' Only the two long sides and the far end are drawn. The strip's near end falls on the
            ' triangle's base line, which is already drawn, since p1_35 and p1_36 lie between
            ' p1_32 and p1_33.
            draw.Geometry.WorldLine(p1_35, p1_37)
            draw.Geometry.WorldLine(p1_36, p1_38)
            draw.Geometry.WorldLine(p1_37, p1_38)

        End If

        ' Block 6 draws a small ring at the insertion point, a short stem, a bow-tie between two
        ' cross bars, and a stub ending in a second small ring. It runs away from the insertion
        ' point along angle − kut180.
        If int_I_BLOCK = 6 Then

            din_kut_sanitarija = kutz + (FLIP_JIG_IB_ROTACIJA * kut90)

            ' The stem starts at 0.5, the radius of the ring drawn at the insertion point, so it
            ' begins on the ring's edge and runs to 2.
            p1_39 = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut180, 0.5)

            p1_40 = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut180, 2)

            ' The cross bars lie 2 and 10 units out, each reaching 3 units either way along angle
            ' − kut90 and angle − kut270, so each is 6 units long.
            p1_41 = PolarPoint(p1_40, din_kut_sanitarija - kut90, 3)
            p1_42 = PolarPoint(p1_40, din_kut_sanitarija - kut270, 3)

            p1_43 = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut180, 10)
            p1_44 = PolarPoint(p1_43, din_kut_sanitarija - kut90, 3)
            p1_45 = PolarPoint(p1_43, din_kut_sanitarija - kut270, 3)

            ' The stub runs from p1_43 to 1.5 units further out, and the second ring is centred at
            ' 2 units with radius 0.5. Because 1.5 + 0.5 = 2, the stub ends exactly on that ring's
            ' edge.
            p1_46 = PolarPoint(p1_43, din_kut_sanitarija - kut180, 1.5)
            p1_47 = PolarPoint(p1_43, din_kut_sanitarija - kut180, 2)

            draw.Geometry.Circle(tocka_ubacaja, 0.5, Vector3d.ZAxis)

            draw.Geometry.WorldLine(p1_39, p1_40)
            draw.Geometry.WorldLine(p1_41, p1_42)
            draw.Geometry.WorldLine(p1_44, p1_45)

            ' These two diagonals join opposite ends of the cross bars and cross each other, which
            ' forms the bow-tie between the bars.
            draw.Geometry.WorldLine(p1_41, p1_45)
            draw.Geometry.WorldLine(p1_42, p1_44)


            draw.Geometry.WorldLine(p1_43, p1_46)
            draw.Geometry.Circle(p1_47, 0.5, Vector3d.ZAxis)

        End If

        ' Block 8 draws a 50 by 14 rectangle running from the insertion point along the rotated
        ' direction. Centred on its midpoint is a half-disc made of a diameter line and nested
        ' arcs, enclosed by a radius 7 circle.
        If int_I_BLOCK = 8 Then

            din_kut_sanitarija = kutz + (FLIP_JIG_IB_ROTACIJA * kut90)

            ' p1_48 is the far end of the rectangle's centre line, 50 units out. p1_59 is the
            ' midpoint at 25, and the half-disc is built around it.
            p1_48 = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut0, 50)

            p1_59 = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut0, 25)

            ' The corners are 7 units either side of each end, so the rectangle is 14 units wide.
            ' Its edges are drawn in the order near end, far end, and then the two long sides.
            p1_65 = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut90, 7)
            p1_66 = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut270, 7)

            p1_67 = PolarPoint(p1_48, din_kut_sanitarija - kut90, 7)
            p1_68 = PolarPoint(p1_48, din_kut_sanitarija - kut270, 7)

            draw.Geometry.WorldLine(p1_65, p1_66)
            draw.Geometry.WorldLine(p1_67, p1_68)
            draw.Geometry.WorldLine(p1_68, p1_66)
            draw.Geometry.WorldLine(p1_65, p1_67)

            ' The diameter runs 6 units each way from the midpoint along the centre line, and each
            ' arc's middle point is on the angle + kut90 side. The arcs are therefore half circles
            ' on one side only, unlike block 7, which uses angle − kut90 − kut45.
            p1_69 = PolarPoint(p1_59, din_kut_sanitarija - kut180, 6)
            p1_70 = PolarPoint(p1_59, din_kut_sanitarija - kut0, 6)

            p1_71 = PolarPoint(p1_59, din_kut_sanitarija + kut90, 6)


            draw.Geometry.WorldLine(p1_69, p1_70)

            draw.Geometry.CircularArc(p1_69, p1_71, p1_70, Teigha.GraphicsInterface.ArcType.ArcSimple)
            '          #################################
            p1_49 = PolarPoint(p1_59, din_kut_sanitarija - kut180, 5)
            ' Each following pair of ends and its middle point repeat the pattern at radius 5, 4,
            ' 3, 2 and 1, giving six nested half circles in all, counting the radius 6 one above.
            p1_50 = PolarPoint(p1_59, din_kut_sanitarija - kut0, 5)

            p1_51 = PolarPoint(p1_59, din_kut_sanitarija + kut90, 5)
            draw.Geometry.CircularArc(p1_49, p1_51, p1_50, Teigha.GraphicsInterface.ArcType.ArcSimple)
            '          #################################
            p1_52 = PolarPoint(p1_59, din_kut_sanitarija - kut180, 4)
            p1_53 = PolarPoint(p1_59, din_kut_sanitarija - kut0, 4)

            p1_54 = PolarPoint(p1_59, din_kut_sanitarija + kut90, 4)
            draw.Geometry.CircularArc(p1_52, p1_54, p1_53, Teigha.GraphicsInterface.ArcType.ArcSimple)
            '          #################################
            p1_55 = PolarPoint(p1_59, din_kut_sanitarija - kut180, 3)
            p1_56 = PolarPoint(p1_59, din_kut_sanitarija - kut0, 3)

            p1_57 = PolarPoint(p1_59, din_kut_sanitarija + kut90, 3)
            draw.Geometry.CircularArc(p1_55, p1_57, p1_56, Teigha.GraphicsInterface.ArcType.ArcSimple)

            '          #################################
            p1_58 = PolarPoint(p1_59, din_kut_sanitarija - kut180, 2)
            p1_60 = PolarPoint(p1_59, din_kut_sanitarija - kut0, 2)

            p1_61 = PolarPoint(p1_59, din_kut_sanitarija + kut90, 2)
            draw.Geometry.CircularArc(p1_58, p1_61, p1_60, Teigha.GraphicsInterface.ArcType.ArcSimple)
            '          #################################
            p1_62 = PolarPoint(p1_59, din_kut_sanitarija - kut180, 1)
            p1_63 = PolarPoint(p1_59, din_kut_sanitarija - kut0, 1)

            p1_64 = PolarPoint(p1_59, din_kut_sanitarija + kut90, 1)
            draw.Geometry.CircularArc(p1_62, p1_64, p1_63, Teigha.GraphicsInterface.ArcType.ArcSimple)
            '          #################################
            draw.Geometry.Circle(p1_59, 7, Vector3d.ZAxis)

        End If

        ' Block 9 draws a row of circles spaced 9 units apart inside a rectangle 8 units wide. Its
        ' length grows with BROJ_SANITARIJA_PUBLIC, so the preview matches that count.
        If int_I_BLOCK = 9 Then

            Dim primarna As Double
            Dim teh As Double

            din_kut_sanitarija = kutz + (FLIP_JIG_IB_ROTACIJA * kut90)

            ' Length = (2 + 2N) · 9 + 9, one 9-unit step past the last circle. For example, N = 3
            ' gives (2 + 6) · 9 + 9 = 81, while circles sit at 9, 18, 27, … 72.
            primarna = (2 + (BROJ_SANITARIJA_PUBLIC * 2)) * 9 + 9

            teh = 8

            ' The rectangle runs from the insertion point to p2_1 at length primarna, with sides 4
            ' units either side, along angle − kut90 and angle − kut270.
            Dim p2_1 As Point3d = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut0, primarna)
            Dim p2_3 As Point3d = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut90, 4)
            Dim p2_4 As Point3d = PolarPoint(tocka_ubacaja, din_kut_sanitarija - kut270, 4)

            Dim p2_5 As Point3d = PolarPoint(p2_1, din_kut_sanitarija - kut90, 4)
            Dim p2_6 As Point3d = PolarPoint(p2_1, din_kut_sanitarija - kut270, 4)

            draw.Geometry.WorldLine(p2_3, p2_4)
            draw.Geometry.WorldLine(p2_5, p2_6)
            draw.Geometry.WorldLine(p2_6, p2_4)
            draw.Geometry.WorldLine(p2_3, p2_5)

            ' The first two circles, at 9 and 18, swap colours 1 and 4 by rotation. With
            ' FLIP_JIG_IB_ROTACIJA 0 or 1 the one at 9 is colour 1; with any other value it is
            ' colour 4, and the one at 18 takes the other colour.
            Dim p2_7 As Point3d = PolarPoint(tocka_ubacaja, din_kut_sanitarija, 9)
            CIR_C1.Center = p2_7
            CIR_C1.Radius = velicina_vertikale
            If FLIP_JIG_IB_ROTACIJA = 0 Or FLIP_JIG_IB_ROTACIJA = 1 Then
                CIR_C1.ColorIndex = 1
            Else
                CIR_C1.ColorIndex = 4
            End If
            draw.Geometry.Draw(CIR_C1)


            Dim p2_86 As Point3d = PolarPoint(tocka_ubacaja, din_kut_sanitarija, 18)
            CIR_C2.Center = p2_86
            CIR_C2.Radius = velicina_vertikale
            If FLIP_JIG_IB_ROTACIJA = 0 Or FLIP_JIG_IB_ROTACIJA = 1 Then
                CIR_C2.ColorIndex = 4
            Else
                CIR_C2.ColorIndex = 1
            End If
            draw.Geometry.Draw(CIR_C2)

            Dim p2_8 As Point3d

            ' This adds 2N circles in colour 7, starting at 27 and spaced 9 apart. With N = 0 the
            ' range 0 To -1 is empty, leaving only the two coloured circles inside a 27-unit
            ' rectangle.
            For intp1 As Integer = 0 To (BROJ_SANITARIJA_PUBLIC * 2) - 1
                p2_8 = PolarPoint(tocka_ubacaja, din_kut_sanitarija, 27 + (intp1 * 9))

                CIR_C3.Center = p2_8
                CIR_C3.Radius = velicina_vertikale
                CIR_C3.ColorIndex = 7
                draw.Geometry.Draw(CIR_C3)

            Next

        End If

        ' Block 10 previews a text label at the insertion point. It also writes
        ' CIJEV_SUFIKS_PROFILA, a value outside this class, from the checked radio button, so that
        ' assignment happens on every redraw during the drag.
        If int_I_BLOCK = 10 Then

            Dim din_cijev_profil As Double

            ' The checks run in order, so if several buttons are checked the last matching one
            ' wins. If none is checked, CIJEV_SUFIKS_PROFILA keeps its previous value.
            If mypalleteWD.RadioButton1.Checked = True Then
                CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_SAN
                din_cijev_profil = SAN_CUR_PROFIL
            End If
            If mypalleteWD.RadioButton2.Checked = True Then
                CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_TEH
                din_cijev_profil = TEH_CUR_PROFIL
            End If
            If mypalleteWD.RadioButton3.Checked = True Then
                CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_HID
                din_cijev_profil = HID_CUR_PROFIL
            End If

            '########################################################################################################################
            Dim din_kut_CI As Double
            ' Same rotated direction as the other blocks. It decides both the text's rotation and
            ' whether the text is turned half a turn.
            din_kut_CI = kutz + (FLIP_JIG_IB_ROTACIJA * kut90)

            ' Directions within KUT0005 of kut90 or kut270 are moved forward by KUT0005. Just
            ' below kut90 this moves the text into the half-turned case, and just below kut270 it
            ' moves it into the upright case.
            If din_kut_CI < kut90 + KUT0005 And din_kut_CI > kut90 - KUT0005 Then din_kut_CI = din_kut_CI + KUT0005
            If din_kut_CI < kut270 + KUT0005 And din_kut_CI > kut270 - KUT0005 Then din_kut_CI = din_kut_CI + KUT0005

            Dim geom_tekst As Integer = 2
            If (din_kut_CI >= 0 And din_kut_CI < kut90) Or (din_kut_CI >= kut270 And din_kut_CI < 6.29) Then geom_tekst = 1

            ' Directions in [0, kut90) or [kut270, 6.29) keep their rotation, with 6.29 standing
            ' just above 2π. Any other direction, including values of 6.29 and above, is turned by
            ' about π so the text does not read upside down.
            If (din_kut_CI >= 0 And din_kut_CI < kut90) Or (din_kut_CI >= kut270 And din_kut_CI < 6.29) Then

                Dim uvecanje_pc As Double = 1


                ISSText1.Position = tocka_ubacaja
                ISSText1.HorizontalMode = TextHorizontalMode.TextLeft
                ISSText1.VerticalMode = TextVerticalMode.TextBottom
                ISSText1.AlignmentPoint = tocka_ubacaja
                ISSText1.Rotation = din_kut_CI
                ' Text height scales with TEKST_VEL_TEKSTA, 18 units per unit of that factor.
                ' Left-bottom alignment anchors the text's corner at the insertion point.
                ISSText1.Height = 18 * TEKST_VEL_TEKSTA
                ISSText1.WidthFactor = TEKST_SIRINA_TEKSTA
                ISSText1.TextString = "tekst"
                ISSText1.ColorIndex = 7
                draw.Geometry.Draw(ISSText1)


            Else


                ISSText1.Position = tocka_ubacaja
                ISSText1.HorizontalMode = TextHorizontalMode.TextLeft
                ISSText1.VerticalMode = TextVerticalMode.TextBottom
                ISSText1.AlignmentPoint = tocka_ubacaja
                ' Subtracting about π turns the text half a turn while keeping the same alignment
                ' point, so it still starts at the insertion point but runs the other way.
                ISSText1.Rotation = din_kut_CI - 3.14159265
                ISSText1.Height = 18 * TEKST_VEL_TEKSTA
                ISSText1.WidthFactor = TEKST_SIRINA_TEKSTA
                ISSText1.TextString = "tekst"
                ISSText1.ColorIndex = 7
                draw.Geometry.Draw(ISSText1)


            End If
        End If

        ' Returning True tells the graphics system that WorldDraw has drawn everything, so no
        ' per-viewport drawing pass follows.
        Return True
    End Function


End Class
