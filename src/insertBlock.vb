' Shows a live preview of one of several plan symbols while the user picks an insertion point in
' the active AutoCAD drawing. It is built as a DrawJig: StartJig hands the jig to Editor.Drag, and
' Drag then keeps calling Sampler to read the cursor and WorldDraw to paint the symbol. Sampler
' stores each accepted point in the shared variable tocka_ubacaja and WorldDraw reads it back, so
' within each cycle Sampler must run first. WorldDraw chooses the symbol from int_I_BLOCK and
' takes size, rotation, flip and colour settings from shared variables and from the controls on
' mypalleteWD. No entity is added to the database; after the drag StartJig returns the result and
' sets the shared flags crt_ident and Sam_status.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.GraphicsInterface
''' <summary>
''' The entity fields are never added to a database; they serve only as drawables that WorldDraw
''' moves, recolours and passes to draw.Geometry.Draw on each pass.
''' </summary>
Public Class insertBlock
    Inherits DrawJig

#Region "Definiraj varijable"
    ''' <summary>
    ''' Last accepted cursor point. As a Point3d it starts at the origin, so a first cursor sample
    ''' within 0.01 of (0,0,0) is reported as NoChange.
    ''' </summary>
    Dim BasePt As Point3d 'BasePt je tocka od koje crtam jig
    ''' <summary>
    ''' Keeps the result of Editor.Drag so StartJig can test its Status and return it to the caller.
    ''' </summary>
    Dim myPR As PromptPointResult 'jig
    Dim myLine_p As New Line
    ''' <summary>
    ''' Used only for the single circle of symbol 1.
    ''' </summary>
    Dim CIR1 As New Circle
    ''' <summary>
    ''' CIR_C1 to CIR_C9 are one set of nine concentric circles. Symbols 3 and 4 move the same nine
    ''' objects to a new centre and draw them again, because each Draw call paints the entity as it
    ''' stands at that moment.
    ''' </summary>
    Dim CIR_C1 As New Circle
    Dim CIR_C2 As New Circle
    Dim CIR_C3 As New Circle
    Dim CIR_C4 As New Circle
    Dim CIR_C5 As New Circle
    Dim CIR_C6 As New Circle
    Dim CIR_C7 As New Circle
    Dim CIR_C8 As New Circle
    Dim CIR_C9 As New Circle
    ''' <summary>
    ''' Carries the rotated label of symbol 10.
    ''' </summary>
    Dim ISSText1 As New DBText
    Dim ISSText2 As New DBText

#End Region

    ''' <summary>
    ''' Runs the whole drag and returns the Editor's PromptPointResult unchanged. The point the
    ''' caller gets is the Drag result, while tocka_ubacaja holds the last point Sampler accepted.
    ''' </summary>
    Public Function StartJig() As PromptPointResult 'obavezna funkcija jiga
        Dim myEd As Editor '(MDI objekt)
        ' The jig always works on the document that is active at the moment of the call.
        myEd = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

        ' Drag blocks until the user picks a point, cancels or gives an empty response (allowed by
        ' NullResponseAccepted in Sampler). Meanwhile AutoCAD alternates calls to Sampler and
        ' WorldDraw.
        myPR = myEd.Drag(Me)
        ' After Drag returns, no further WorldDraw calls come, so the temporary entities are
        ' disposed here. They are created only with the instance, so each drag needs a new
        ' insertBlock.
        For Each ent As Entity In New Entity() {myLine_p, CIR1, CIR_C1, CIR_C2, CIR_C3, CIR_C4, CIR_C5, CIR_C6, CIR_C7, CIR_C8, CIR_C9, ISSText1, ISSText2}
            ent.Dispose()
        Next

        ' The body always returns, so this runs at most once and acts as an If on Status being OK.
        Do While myPR.Status = PromptStatus.OK

            ' crt_ident = 1 and Sam_status = 1 tell the shared code that follows the jig that a
            ' point was picked.
            crt_ident = 1 'Programski simuliraj left_down klik, speedfix

            din_pt3_prva_t_crtanje = din_pt3_prva_t_crtanje

            Sam_status = 1

            Return myPR

        Loop

        ' Reached on cancel, an empty response or any other non-OK status. Only crt_ident is
        ' reset; Sam_status keeps whatever value it had.
        crt_ident = 0

        Return myPR

    End Function

    ''' <summary>
    ''' AutoCAD calls this for each cursor movement. It decides whether the preview must be redrawn
    ''' and publishes the new insertion point.
    ''' </summary>
    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus 'obvezna funkcija jiga
        Dim objPrPtOpt As JigPromptPointOptions
        objPrPtOpt = New JigPromptPointOptions("Oznaci tocku :")
        ' NullResponseAccepted lets an empty Enter end the drag without a point.
        ' Accept3dCoordinates lets a typed point keep its own Z.
        objPrPtOpt.UserInputControls = UserInputControls.NullResponseAccepted Or UserInputControls.Accept3dCoordinates

        Dim ptMy As PromptPointResult = prompts.AcquirePoint(objPrPtOpt)

        ' Both tolerance values are 0.01, so moves shorter than about 0.01 drawing units skip the
        ' redraw. The raw sample, Z included, is compared with BasePt after the Z rule below has
        ' been applied. For example, with CheckBox7 checked and a sampled Z of 5, BasePt has Z 0,
        ' so this test never matches.
        If ptMy.Value.IsEqualTo(BasePt, New Tolerance(10 ^ -2, 10 ^
                            -2)) Then 'znaci da ja malo iz maknuo ruku (dao sam "malu tolerancicju")
            ' NoChange keeps the previous preview, and WorldDraw is not called for this sample.
            Return SamplerStatus.NoChange 'vrati se nazad u WorldDraw
        End If

        BasePt = ptMy.Value 'ucitaj tocku iz varijable ptMy u BasePt


        ' Z is first forced to 0 and restored from the sample only when CheckBox7 is unchecked. A
        ' checked CheckBox7 therefore keeps every preview and insertion point on the Z = 0 plane.
        ' For example, a sample of (10, 5, 3) becomes (10, 5, 0) when the box is checked and stays
        ' (10, 5, 3) when it is not.
        BasePt = New Point3d(BasePt.X, BasePt.Y, 0.0) '0 je Z

        If mypalleteWD.CheckBox7.Checked = False Then
            BasePt = New Point3d(BasePt.X, BasePt.Y,
                        ptMy.Value.Z) 'ovako je z visina dobra ako ostanes u sojStilVisine, ali default brici bi se uvijek dizao na z=0 sto ne bi htio
        End If

        ' WorldDraw positions every symbol from tocka_ubacaja, so it must be set before OK is
        ' returned.
        tocka_ubacaja = BasePt

        Return SamplerStatus.OK 'javi jig mysamplerfunction da si podatak iscitao te sad moze crtat, a zatim WorldDraw
    End Function

    ''' <summary>
    ''' Paints the symbol chosen by int_I_BLOCK at tocka_ubacaja. Each symbol is its own If block,
    ''' so a value matching none of them draws nothing. The same entity fields are reused from block
    ''' to block.
    ''' </summary>
    Protected Overrides Function WorldDraw(ByVal draw As WorldDraw) As Boolean 'obvezna funkcija jiga

        Dim kut_ubacavanja_gr As Double

        ' NumericUpDown1 gives the palette angle in degrees. The If chain below strips whole
        ' quarter turns and keeps only the remainder. Whole quarter steps are added back later as
        ' FLIP_JIG_IB_ROTACIJA times kut90.
        kut_ubacavanja_gr = mypalleteWD.NumericUpDown1.Value

        If kut_ubacavanja_gr < 90.0# Then 'tooooo tired to explain wtf is this, but it works
            kut_ubacavanja_gr = kut_ubacavanja_gr
        End If

        ' Worked values: 90, 180 and 270 become 0; 135 becomes 45; 200 becomes 20; 300 becomes 30.
        ' Each reduction leaves a value below 90, so no later test fires a second time. Values of
        ' 360 and above, and negative values, pass through unchanged.
        If kut_ubacavanja_gr = 90.0# Then
            kut_ubacavanja_gr = 0.0#
        End If

        If kut_ubacavanja_gr > 90.0# And kut_ubacavanja_gr < 180.0# Then
            kut_ubacavanja_gr = kut_ubacavanja_gr - 90.0#
        End If

        If kut_ubacavanja_gr = 180.0# Then
            kut_ubacavanja_gr = 0.0#
        End If

        If kut_ubacavanja_gr > 180.0# And kut_ubacavanja_gr < 270.0# Then
            kut_ubacavanja_gr = kut_ubacavanja_gr - 180.0#
        End If

        If kut_ubacavanja_gr = 270.0# Then
            kut_ubacavanja_gr = 0.0#
        End If

        If kut_ubacavanja_gr > 270.0# And kut_ubacavanja_gr < 360.0# Then
            kut_ubacavanja_gr = kut_ubacavanja_gr - 270.0#
        End If

        Dim kut_ubacavanja_rad As Double
        ' Colour index for symbols 1 and 2. It stays 4 when FLIP_JIG_IB_boja is outside 0 to 2.
        Dim flag_rotacija_insert_simbola_boja As Integer = 4
        ' Only symbol 10 uses this, as its text rotation.
        Dim kut_simbol_hid_ips_13 As Double

        ' Degrees to radians; 45 gives about 0.7854.
        kut_ubacavanja_rad = kut_ubacavanja_gr * Math.PI / 180

        ' Symbol 1 draws one circle and does not use the angle or FLIP_JIG_IB_ROTACIJA.
        If int_I_BLOCK = 1 Then 'krug

            ' With RadioButton1 or RadioButton2 checked, FLIP_JIG_IB_boja picks the colour: 0
            ' gives index 4, 1 gives 40 and 2 gives 1. RadioButton3 is tested afterwards and, when
            ' checked, sets 4 whatever FLIP_JIG_IB_boja holds.
            If mypalleteWD.RadioButton1.Checked = True Or mypalleteWD.RadioButton2.Checked = True Then

                If FLIP_JIG_IB_boja = 0 Then

                    flag_rotacija_insert_simbola_boja = 4

                End If

                If FLIP_JIG_IB_boja = 1 Then

                    flag_rotacija_insert_simbola_boja = 40

                End If

                If FLIP_JIG_IB_boja = 2 Then

                    flag_rotacija_insert_simbola_boja = 1

                End If
            End If

            If mypalleteWD.RadioButton3.Checked = True Then

                flag_rotacija_insert_simbola_boja = 4

            End If

            ' The radius is velicina_vertikale, the base radius that every circle symbol starts
            ' from.
            CIR1.Center = tocka_ubacaja
            CIR1.Radius = velicina_vertikale
            CIR1.ColorIndex = flag_rotacija_insert_simbola_boja
            draw.Geometry.Draw(CIR1)

        End If

        ' Symbol 2 follows the same colour rule as symbol 1 and also ignores the angle.
        If int_I_BLOCK = 2 Then 'krizic

            If mypalleteWD.RadioButton1.Checked = True Or mypalleteWD.RadioButton2.Checked = True Then

                If FLIP_JIG_IB_boja = 0 Then

                    flag_rotacija_insert_simbola_boja = 4

                End If

                If FLIP_JIG_IB_boja = 1 Then

                    flag_rotacija_insert_simbola_boja = 40

                End If

                If FLIP_JIG_IB_boja = 2 Then

                    flag_rotacija_insert_simbola_boja = 1

                End If
            End If

            If mypalleteWD.RadioButton3.Checked = True Then

                flag_rotacija_insert_simbola_boja = 4

            End If

            ' Nine concentric circles with radii velicina_vertikale divided by 1, 1.2, 1.4, 1.6,
            ' 1.8, 2, 3, 4 and 5. For velicina_vertikale = 2 that gives 2, 1.67, 1.43, 1.25, 1.11,
            ' 1.0, 0.67, 0.5 and 0.4, packing the disc with rings.
            CIR_C1.Center = tocka_ubacaja
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = flag_rotacija_insert_simbola_boja
            draw.Geometry.Draw(CIR_C1)

            CIR_C2.Center = tocka_ubacaja
            CIR_C2.Radius = velicina_vertikale / 1.2
            CIR_C2.ColorIndex = flag_rotacija_insert_simbola_boja
            draw.Geometry.Draw(CIR_C2)

            CIR_C3.Center = tocka_ubacaja
            CIR_C3.Radius = velicina_vertikale / 1.4
            CIR_C3.ColorIndex = flag_rotacija_insert_simbola_boja
            draw.Geometry.Draw(CIR_C3)

            CIR_C4.Center = tocka_ubacaja
            CIR_C4.Radius = velicina_vertikale / 1.6
            CIR_C4.ColorIndex = flag_rotacija_insert_simbola_boja
            draw.Geometry.Draw(CIR_C4)

            CIR_C5.Center = tocka_ubacaja
            CIR_C5.Radius = velicina_vertikale / 1.8
            CIR_C5.ColorIndex = flag_rotacija_insert_simbola_boja
            draw.Geometry.Draw(CIR_C5)

            CIR_C6.Center = tocka_ubacaja
            CIR_C6.Radius = velicina_vertikale / 2.0
            CIR_C6.ColorIndex = flag_rotacija_insert_simbola_boja
            draw.Geometry.Draw(CIR_C6)

            CIR_C7.Center = tocka_ubacaja
            CIR_C7.Radius = velicina_vertikale / 3.0
            CIR_C7.ColorIndex = flag_rotacija_insert_simbola_boja
            draw.Geometry.Draw(CIR_C7)

            CIR_C8.Center = tocka_ubacaja
            CIR_C8.Radius = velicina_vertikale / 4.0
            CIR_C8.ColorIndex = flag_rotacija_insert_simbola_boja
            draw.Geometry.Draw(CIR_C8)

            CIR_C9.Center = tocka_ubacaja
            CIR_C9.Radius = velicina_vertikale / 5.0
            CIR_C9.ColorIndex = flag_rotacija_insert_simbola_boja
            draw.Geometry.Draw(CIR_C9)

        End If

        ' Symbols 3, 11, 4 and 12 share one layout. One mark sits 4.5 from the insertion point
        ' along the rotated angle and a second 4.5 along the angle minus kut180. Symbols 4 and 12
        ' add a third mark on the insertion point itself.
        If int_I_BLOCK = 3 Then 'dvostruka crvena kruznica

            ' FLIP_JIG_IB_ROTACIJA adds whole multiples of kut90 to the folded angle. Every
            ' rotated symbol repeats this step, and only one block matches int_I_BLOCK per call,
            ' so the offset is added once.
            kut_ubacavanja_rad = kut_ubacavanja_rad + FLIP_JIG_IB_ROTACIJA * kut90

            Dim dve_prazne_od_obicne As Point3d
            Dim dve_krizic_od_obicne As Point3d

            ' The mark on the angle side is drawn as the nine-ring set in colour 4.
            dve_prazne_od_obicne = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad, 4.5)

            CIR_C1.Center = dve_prazne_od_obicne
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 4
            draw.Geometry.Draw(CIR_C1)

            CIR_C2.Center = dve_prazne_od_obicne
            CIR_C2.Radius = velicina_vertikale / 1.2
            CIR_C2.ColorIndex = 4
            draw.Geometry.Draw(CIR_C2)

            CIR_C3.Center = dve_prazne_od_obicne
            CIR_C3.Radius = velicina_vertikale / 1.4
            CIR_C3.ColorIndex = 4
            draw.Geometry.Draw(CIR_C3)

            CIR_C4.Center = dve_prazne_od_obicne
            CIR_C4.Radius = velicina_vertikale / 1.6
            CIR_C4.ColorIndex = 4
            draw.Geometry.Draw(CIR_C4)

            CIR_C5.Center = dve_prazne_od_obicne
            CIR_C5.Radius = velicina_vertikale / 1.8
            CIR_C5.ColorIndex = 4
            draw.Geometry.Draw(CIR_C5)

            CIR_C6.Center = dve_prazne_od_obicne
            CIR_C6.Radius = velicina_vertikale / 2.0
            CIR_C6.ColorIndex = 4
            draw.Geometry.Draw(CIR_C6)

            CIR_C7.Center = dve_prazne_od_obicne
            CIR_C7.Radius = velicina_vertikale / 3.0
            CIR_C7.ColorIndex = 4
            draw.Geometry.Draw(CIR_C7)

            CIR_C8.Center = dve_prazne_od_obicne
            CIR_C8.Radius = velicina_vertikale / 4.0
            CIR_C8.ColorIndex = 4
            draw.Geometry.Draw(CIR_C8)

            CIR_C9.Center = dve_prazne_od_obicne
            CIR_C9.Radius = velicina_vertikale / 5.0
            CIR_C9.ColorIndex = 4
            draw.Geometry.Draw(CIR_C9)


            ' The same nine objects are moved to the opposite point and drawn again in colour 1.
            ' The earlier rings are kept because each Draw call has already painted them.
            dve_krizic_od_obicne = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut180, 4.5)

            CIR_C1.Center = dve_krizic_od_obicne
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 1
            draw.Geometry.Draw(CIR_C1)

            CIR_C2.Center = dve_krizic_od_obicne
            CIR_C2.Radius = velicina_vertikale / 1.2
            CIR_C2.ColorIndex = 1
            draw.Geometry.Draw(CIR_C2)

            CIR_C3.Center = dve_krizic_od_obicne
            CIR_C3.Radius = velicina_vertikale / 1.4
            CIR_C3.ColorIndex = 1
            draw.Geometry.Draw(CIR_C3)

            CIR_C4.Center = dve_krizic_od_obicne
            CIR_C4.Radius = velicina_vertikale / 1.6
            CIR_C4.ColorIndex = 1
            draw.Geometry.Draw(CIR_C4)

            CIR_C5.Center = dve_krizic_od_obicne
            CIR_C5.Radius = velicina_vertikale / 1.8
            CIR_C5.ColorIndex = 1
            draw.Geometry.Draw(CIR_C5)

            CIR_C6.Center = dve_krizic_od_obicne
            CIR_C6.Radius = velicina_vertikale / 2.0
            CIR_C6.ColorIndex = 1
            draw.Geometry.Draw(CIR_C6)

            CIR_C7.Center = dve_krizic_od_obicne
            CIR_C7.Radius = velicina_vertikale / 3.0
            CIR_C7.ColorIndex = 1
            draw.Geometry.Draw(CIR_C7)

            CIR_C8.Center = dve_krizic_od_obicne
            CIR_C8.Radius = velicina_vertikale / 4.0
            CIR_C8.ColorIndex = 1
            draw.Geometry.Draw(CIR_C8)

            CIR_C9.Center = dve_krizic_od_obicne
            CIR_C9.Radius = velicina_vertikale / 5.0
            CIR_C9.ColorIndex = 1
            draw.Geometry.Draw(CIR_C9)

        End If

        ' Single-circle form of symbol 3: one circle of radius velicina_vertikale on each side,
        ' colour 4 along the angle and colour 1 opposite.
        If int_I_BLOCK = 11 Then 'pola puna dole

            kut_ubacavanja_rad = kut_ubacavanja_rad + FLIP_JIG_IB_ROTACIJA * kut90

            Dim pola_puna_dole As Point3d

            pola_puna_dole = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad, 4.5)

            CIR_C1.Center = pola_puna_dole
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 4
            draw.Geometry.Draw(CIR_C1)

            Dim pola_prazna_dole As Point3d

            pola_prazna_dole = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut180, 4.5)

            CIR_C1.Center = pola_prazna_dole
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 1
            draw.Geometry.Draw(CIR_C1)

        End If

        ' Symbol 3 plus a third ring set in colour 40 on the insertion point, drawn last with the
        ' same nine objects.
        If int_I_BLOCK = 4 Then

            kut_ubacavanja_rad = kut_ubacavanja_rad + FLIP_JIG_IB_ROTACIJA * kut90

            Dim dve_prazne_lijevo As Point3d
            Dim dve_lijevo As Point3d

            dve_prazne_lijevo = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad, 4.5)

            CIR_C1.Center = dve_prazne_lijevo
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 4
            draw.Geometry.Draw(CIR_C1)

            CIR_C2.Center = dve_prazne_lijevo
            CIR_C2.Radius = velicina_vertikale / 1.2
            CIR_C2.ColorIndex = 4
            draw.Geometry.Draw(CIR_C2)

            CIR_C3.Center = dve_prazne_lijevo
            CIR_C3.Radius = velicina_vertikale / 1.4
            CIR_C3.ColorIndex = 4
            draw.Geometry.Draw(CIR_C3)

            CIR_C4.Center = dve_prazne_lijevo
            CIR_C4.Radius = velicina_vertikale / 1.6
            CIR_C4.ColorIndex = 4
            draw.Geometry.Draw(CIR_C4)

            CIR_C5.Center = dve_prazne_lijevo
            CIR_C5.Radius = velicina_vertikale / 1.8
            CIR_C5.ColorIndex = 4
            draw.Geometry.Draw(CIR_C5)

            CIR_C6.Center = dve_prazne_lijevo
            CIR_C6.Radius = velicina_vertikale / 2.0
            CIR_C6.ColorIndex = 4
            draw.Geometry.Draw(CIR_C6)

            CIR_C7.Center = dve_prazne_lijevo
            CIR_C7.Radius = velicina_vertikale / 3.0
            CIR_C7.ColorIndex = 4
            draw.Geometry.Draw(CIR_C7)

            CIR_C8.Center = dve_prazne_lijevo
            CIR_C8.Radius = velicina_vertikale / 4.0
            CIR_C8.ColorIndex = 4
            draw.Geometry.Draw(CIR_C8)

            CIR_C9.Center = dve_prazne_lijevo
            CIR_C9.Radius = velicina_vertikale / 5.0
            CIR_C9.ColorIndex = 4
            draw.Geometry.Draw(CIR_C9)

            dve_lijevo = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut180, 4.5)

            CIR_C1.Center = dve_lijevo
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 1
            draw.Geometry.Draw(CIR_C1)

            CIR_C2.Center = dve_lijevo
            CIR_C2.Radius = velicina_vertikale / 1.2
            CIR_C2.ColorIndex = 1
            draw.Geometry.Draw(CIR_C2)

            CIR_C3.Center = dve_lijevo
            CIR_C3.Radius = velicina_vertikale / 1.4
            CIR_C3.ColorIndex = 1
            draw.Geometry.Draw(CIR_C3)

            CIR_C4.Center = dve_lijevo
            CIR_C4.Radius = velicina_vertikale / 1.6
            CIR_C4.ColorIndex = 1
            draw.Geometry.Draw(CIR_C4)

            CIR_C5.Center = dve_lijevo
            CIR_C5.Radius = velicina_vertikale / 1.8
            CIR_C5.ColorIndex = 1
            draw.Geometry.Draw(CIR_C5)

            CIR_C6.Center = dve_lijevo
            CIR_C6.Radius = velicina_vertikale / 2.0
            CIR_C6.ColorIndex = 1
            draw.Geometry.Draw(CIR_C6)

            CIR_C7.Center = dve_lijevo
            CIR_C7.Radius = velicina_vertikale / 3.0
            CIR_C7.ColorIndex = 1
            draw.Geometry.Draw(CIR_C7)

            CIR_C8.Center = dve_lijevo
            CIR_C8.Radius = velicina_vertikale / 4.0
            CIR_C8.ColorIndex = 1
            draw.Geometry.Draw(CIR_C8)

            CIR_C9.Center = dve_lijevo
            CIR_C9.Radius = velicina_vertikale / 5.0
            CIR_C9.ColorIndex = 1
            draw.Geometry.Draw(CIR_C9)

            CIR_C1.Center = tocka_ubacaja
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
            CIR_C6.Radius = velicina_vertikale / 2.0
            CIR_C6.ColorIndex = 40
            draw.Geometry.Draw(CIR_C6)

            CIR_C7.Center = tocka_ubacaja
            CIR_C7.Radius = velicina_vertikale / 3.0
            CIR_C7.ColorIndex = 40
            draw.Geometry.Draw(CIR_C7)

            CIR_C8.Center = tocka_ubacaja
            CIR_C8.Radius = velicina_vertikale / 4.0
            CIR_C8.ColorIndex = 40
            draw.Geometry.Draw(CIR_C8)

            CIR_C9.Center = tocka_ubacaja
            CIR_C9.Radius = velicina_vertikale / 5.0
            CIR_C9.ColorIndex = 40
            draw.Geometry.Draw(CIR_C9)

        End If

        ' Single-circle form of symbol 4: circles in colours 4, 1 and 40 on the angle side, the
        ' opposite side and the insertion point.
        If int_I_BLOCK = 12 Then 'dvostruki znak lijevo i prazan desno

            kut_ubacavanja_rad = kut_ubacavanja_rad + FLIP_JIG_IB_ROTACIJA * kut90

            Dim pola_prazna_prazno As Point3d
            Dim pola_prazna_dve As Point3d

            pola_prazna_prazno = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad, 4.5)

            CIR_C1.Center = pola_prazna_prazno
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 4
            draw.Geometry.Draw(CIR_C1)

            pola_prazna_dve = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut180, 4.5)

            CIR_C1.Center = pola_prazna_dve
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 1
            draw.Geometry.Draw(CIR_C1)

            CIR_C1.Center = tocka_ubacaja
            CIR_C1.Radius = velicina_vertikale
            CIR_C1.ColorIndex = 40
            draw.Geometry.Draw(CIR_C1)

        End If

        ' Symbol 7 is built around a circle of radius 7 on the insertion point. A straight line
        ' joins the two points 7 away at kut180 + kut45 and at kut45 behind the angle. Six
        ' three-point arcs of radius 6 down to 1 run between the same two directions, through a
        ' middle point at kut90 + kut45, so they stack on one side of that line.
        If int_I_BLOCK = 7 Then 'telefon

            kut_ubacavanja_rad = kut_ubacavanja_rad + FLIP_JIG_IB_ROTACIJA * kut90

            Dim tocka_ubacaja_lok As Point3d
            Dim ugao_telefonski_lok As Point3d
            Dim ugao_telefonski_slusalica_lok As Point3d
            Dim ugao_telefonski_slusalica_dno_lok As Point3d
            Dim ugao_telefonski_slusalica_dno_lok_dno As Point3d
            Dim ugao_telefonski_dobavi_dolje_dolje As Point3d
            Dim ugao_telefonski_dobavi_gore_dno_lok As Point3d
            Dim ugao_telefonski_dobavi_dolje_dno_lok As Point3d
            Dim ugao_telefonski_dobavi_dolje_gore_dno_lok As Point3d

            ' A distance of 0 leaves this local centre on the insertion point; every part of the
            ' symbol is measured from it.
            tocka_ubacaja_lok = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut0, 0.0)

            ugao_telefonski_lok = PolarPoint(tocka_ubacaja_lok, kut_ubacavanja_rad - kut180 - kut45, 7.0)
            ugao_telefonski_slusalica_lok = PolarPoint(tocka_ubacaja_lok, kut_ubacavanja_rad - kut0 - kut45, 7.0)
            ugao_telefonski_slusalica_dno_lok_dno = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut0 - kut45, 7.0)

            ' This line ends on the outer circle drawn at the end of the block, since both of its
            ' points are 7 from the centre.
            draw.Geometry.WorldLine(ugao_telefonski_lok, ugao_telefonski_slusalica_lok)

            ugao_telefonski_dobavi_dolje_dolje = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut180 - kut45, 6.0)
            ugao_telefonski_slusalica_dno_lok = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut0 - kut45, 6.0)
            ugao_telefonski_dobavi_gore_dno_lok = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut90 - kut45, 6.0)

            ' ArcType.ArcSimple draws only the arc through the three points, without closing it to
            ' the centre or with a chord.
            draw.Geometry.CircularArc(ugao_telefonski_dobavi_dolje_dolje, ugao_telefonski_dobavi_gore_dno_lok,
                    ugao_telefonski_slusalica_dno_lok, ArcType.ArcSimple)

            ugao_telefonski_dobavi_dolje_dno_lok = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut180 - kut45, 5.0)
            ugao_telefonski_slusalica_dno_lok_dno = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut0 - kut45, 5.0)
            ugao_telefonski_dobavi_dolje_gore_dno_lok = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut90 - kut45, 5.0)

            draw.Geometry.CircularArc(ugao_telefonski_dobavi_dolje_dno_lok,
                    ugao_telefonski_dobavi_dolje_gore_dno_lok, ugao_telefonski_slusalica_dno_lok_dno, ArcType.ArcSimple)

            Dim ugao_telefonski_dobavi_dolje_d_d10_L As Point3d
            Dim ugao_telefonski_slusalica_dno_lok10_d_d10_L As Point3d
            Dim ugao_telefonski_dobavi_dolje_gore_dno_lok10_d_d10_L As Point3d

            ugao_telefonski_dobavi_dolje_d_d10_L = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut180 - kut45, 4.0)
            ugao_telefonski_slusalica_dno_lok10_d_d10_L = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut0 - kut45, 4.0)
            ugao_telefonski_dobavi_dolje_gore_dno_lok10_d_d10_L = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut90 - kut45, 4.0)

            draw.Geometry.CircularArc(ugao_telefonski_dobavi_dolje_d_d10_L,
                    ugao_telefonski_dobavi_dolje_gore_dno_lok10_d_d10_L, ugao_telefonski_slusalica_dno_lok10_d_d10_L,
                    ArcType.ArcSimple)

            Dim ugao_telefonski_dobavi_dolje_d_d10_L15 As Point3d
            Dim ugao_telefonski_slusalica_dno_lok15_d_d10_L15 As Point3d
            Dim ugao_telefonski_dobavi_dolje_gore_dno_lok15_d_d10_L15 As Point3d

            ugao_telefonski_dobavi_dolje_d_d10_L15 = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut180 - kut45, 3.0)
            ugao_telefonski_slusalica_dno_lok15_d_d10_L15 = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut0 - kut45, 3.0)
            ugao_telefonski_dobavi_dolje_gore_dno_lok15_d_d10_L15 = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut90 - kut45,
                        3.0)

            draw.Geometry.CircularArc(ugao_telefonski_dobavi_dolje_d_d10_L15,
                    ugao_telefonski_dobavi_dolje_gore_dno_lok15_d_d10_L15,
                    ugao_telefonski_slusalica_dno_lok15_d_d10_L15, ArcType.ArcSimple)

            Dim ugao_telefonski_dobavi_dolje_d_d10_L20 As Point3d
            Dim ugao_telefonski_slusalica_dno_lok20_d_d10_L20 As Point3d
            Dim ugao_telefonski_dobavi_dolje_gore_dno_lok20_d_d10_L20 As Point3d

            ugao_telefonski_dobavi_dolje_d_d10_L20 = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut180 - kut45, 2.0)
            ugao_telefonski_slusalica_dno_lok20_d_d10_L20 = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut0 - kut45, 2.0)
            ugao_telefonski_dobavi_dolje_gore_dno_lok20_d_d10_L20 = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut90 - kut45,
                        2.0)

            draw.Geometry.CircularArc(ugao_telefonski_dobavi_dolje_d_d10_L20,
                    ugao_telefonski_dobavi_dolje_gore_dno_lok20_d_d10_L20,
                    ugao_telefonski_slusalica_dno_lok20_d_d10_L20, ArcType.ArcSimple)

            Dim ugao_telefonski_dobavi_dolje_d_d10_L25 As Point3d
            Dim ugao_telefonski_slusalica_dno_lok25_d_d10_L25 As Point3d
            Dim ugao_telefonski_dobavi_dolje_gore_dno_lok25_d_d10_L25 As Point3d

            ugao_telefonski_dobavi_dolje_d_d10_L25 = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut180 - kut45, 1.0)
            ugao_telefonski_slusalica_dno_lok25_d_d10_L25 = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut0 - kut45, 1.0)
            ugao_telefonski_dobavi_dolje_gore_dno_lok25_d_d10_L25 = PolarPoint(tocka_ubacaja_lok,
                        kut_ubacavanja_rad - kut90 - kut45,
                        1.0)

            draw.Geometry.CircularArc(ugao_telefonski_dobavi_dolje_d_d10_L25,
                    ugao_telefonski_dobavi_dolje_gore_dno_lok25_d_d10_L25,
                    ugao_telefonski_slusalica_dno_lok25_d_d10_L25, ArcType.ArcSimple)

            ' The outer circle of radius 7 is drawn last. Its normal is Vector3d.ZAxis, so it lies
            ' parallel to the XY plane through the insertion point.
            draw.Geometry.Circle(tocka_ubacaja_lok, 7.0, Vector3d.ZAxis)

        End If

        ' Symbol 5 has two parts. A triangle has its tip on the insertion point and a base 12 wide
        ' (6 each side) at 8 along the angle minus kut180. A stem 4 wide (2 each side) runs from
        ' that base out to 20. The stem has no line at 8, because the triangle's base closes it
        ' there.
        If int_I_BLOCK = 5 Then 'RO HLK, switch i temperature kontrola

            kut_ubacavanja_rad = kut_ubacavanja_rad + FLIP_JIG_IB_ROTACIJA * kut90

            Dim tocka_ubacaja8L_L8 As Point3d
            Dim tocka_ubacaja8L_l6d As Point3d
            Dim tocka_ubacaja8L_l6g As Point3d

            tocka_ubacaja8L_L8 = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut180, 8.0)
            tocka_ubacaja8L_l6d = PolarPoint(tocka_ubacaja8L_L8, kut_ubacavanja_rad + kut90, 6.0)
            tocka_ubacaja8L_l6g = PolarPoint(tocka_ubacaja8L_L8, kut_ubacavanja_rad - kut90, 6.0)

            Dim tocka_ubacaja20L_L20 As Point3d

            tocka_ubacaja20L_L20 = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut180, 20.0)

            Dim tocka_ubacaja8L_l6d_2d As Point3d
            Dim tocka_ubacaja8L_l6g_2d As Point3d
            Dim tocka_ubacaja20L_L20d_2d As Point3d
            Dim tocka_ubacaja20L_L20g_2d As Point3d

            tocka_ubacaja8L_l6d_2d = PolarPoint(tocka_ubacaja8L_L8, kut_ubacavanja_rad + kut90, 2.0)
            tocka_ubacaja8L_l6g_2d = PolarPoint(tocka_ubacaja8L_L8, kut_ubacavanja_rad - kut90, 2.0)
            tocka_ubacaja20L_L20d_2d = PolarPoint(tocka_ubacaja20L_L20, kut_ubacavanja_rad + kut90, 2.0)
            tocka_ubacaja20L_L20g_2d = PolarPoint(tocka_ubacaja20L_L20, kut_ubacavanja_rad - kut90, 2.0)

            draw.Geometry.WorldLine(tocka_ubacaja, tocka_ubacaja8L_l6d)
            draw.Geometry.WorldLine(tocka_ubacaja, tocka_ubacaja8L_l6g)
            draw.Geometry.WorldLine(tocka_ubacaja8L_l6d, tocka_ubacaja8L_l6g)

            draw.Geometry.WorldLine(tocka_ubacaja8L_l6d_2d, tocka_ubacaja20L_L20d_2d)
            draw.Geometry.WorldLine(tocka_ubacaja8L_l6g_2d, tocka_ubacaja20L_L20g_2d)
            draw.Geometry.WorldLine(tocka_ubacaja20L_L20d_2d, tocka_ubacaja20L_L20g_2d)

        End If

        If int_I_BLOCK = 6 Then 'snt

            kut_ubacavanja_rad = kut_ubacavanja_rad + FLIP_JIG_IB_ROTACIJA * kut90

            Dim dno_sns_snt_krug As Point3d
            Dim tocka_snt_kratki_rt As Point3d
            Dim tocka_snt_kratki3_rt As Point3d
            Dim tocka_snt_kratki3_gore As Point3d
            Dim tocka_snt_duzi10_rt As Point3d
            Dim tocka_snt_duzi_rt_gore As Point3d
            Dim tocka_snt_duzi_rt_dolje As Point3d
            Dim tocka_snt_duzi_maly1_rt As Point3d
            Dim tocka_snt_duzi_maly2_rt As Point3d

            dno_sns_snt_krug = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut180, 0.5)

            tocka_snt_kratki_rt = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut180, 2.0)
            tocka_snt_kratki3_rt = PolarPoint(tocka_snt_kratki_rt, kut_ubacavanja_rad - kut90, 3.0)
            tocka_snt_kratki3_gore = PolarPoint(tocka_snt_kratki_rt, kut_ubacavanja_rad - kut270, 3.0)

            tocka_snt_duzi10_rt = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut180, 10.0)
            tocka_snt_duzi_rt_gore = PolarPoint(tocka_snt_duzi10_rt, kut_ubacavanja_rad - kut90, 3.0)
            tocka_snt_duzi_rt_dolje = PolarPoint(tocka_snt_duzi10_rt, kut_ubacavanja_rad - kut270, 3.0)
            tocka_snt_duzi_maly1_rt = PolarPoint(tocka_snt_duzi10_rt, kut_ubacavanja_rad - kut180, 1.5)
            tocka_snt_duzi_maly2_rt = PolarPoint(tocka_snt_duzi10_rt, kut_ubacavanja_rad - kut180, 2.0)

            draw.Geometry.Circle(tocka_ubacaja, 0.5, Vector3d.ZAxis)

            draw.Geometry.WorldLine(dno_sns_snt_krug, tocka_snt_kratki_rt)
            draw.Geometry.WorldLine(tocka_snt_kratki3_rt, tocka_snt_kratki3_gore)
            draw.Geometry.WorldLine(tocka_snt_duzi_rt_gore, tocka_snt_duzi_rt_dolje)
            draw.Geometry.WorldLine(tocka_snt_kratki3_rt, tocka_snt_duzi_rt_dolje)
            draw.Geometry.WorldLine(tocka_snt_kratki3_gore, tocka_snt_duzi_rt_gore)
            draw.Geometry.WorldLine(tocka_snt_duzi10_rt, tocka_snt_duzi_maly1_rt)

            draw.Geometry.Circle(tocka_snt_duzi_maly2_rt, 0.5, Vector3d.ZAxis)

        End If

        ' Symbol 8 has an outline from the insertion point to 50 along the angle, 7 to each side
        ' (50 by 14). A circle of radius 7 is centred 25 along, the same size as the outline's
        ' half-width. Inside it, a line runs from 6 before to 6 after the centre, and six arcs of
        ' radius 6 down to 1 pass through the point on the kut90 side, filling that half.
        If int_I_BLOCK = 8 Then 'mcp

            kut_ubacavanja_rad = kut_ubacavanja_rad + FLIP_JIG_IB_ROTACIJA * kut90

            Dim vanjski_okvir_vis50 As Point3d
            Dim centar_mcp_vis25 As Point3d
            Dim pomocna_mcp_lR_V7 As Point3d
            Dim pomocna_mcp_lR_V1 As Point3d

            vanjski_okvir_vis50 = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut0, 50.0)
            centar_mcp_vis25 = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut0, 25.0)
            pomocna_mcp_lR_V7 = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut90, 7.0)
            pomocna_mcp_lR_V1 = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut270, 7.0)

            Dim pomocna_mcp_lR_V7_o As Point3d
            Dim pomocna_mcp_lR_V1_o As Point3d

            pomocna_mcp_lR_V7_o = PolarPoint(vanjski_okvir_vis50, kut_ubacavanja_rad - kut90, 7.0)
            pomocna_mcp_lR_V1_o = PolarPoint(vanjski_okvir_vis50, kut_ubacavanja_rad - kut270, 7.0)

            draw.Geometry.WorldLine(pomocna_mcp_lR_V7, pomocna_mcp_lR_V1)
            draw.Geometry.WorldLine(pomocna_mcp_lR_V7_o, pomocna_mcp_lR_V1_o)
            draw.Geometry.WorldLine(pomocna_mcp_lR_V1_o, pomocna_mcp_lR_V1)
            draw.Geometry.WorldLine(pomocna_mcp_lR_V7, pomocna_mcp_lR_V7_o)

            Dim pomocna_mcp6_12d As Point3d
            Dim pomocna_mcp6_12dd As Point3d
            Dim pomocna_mcp6_12dr As Point3d

            pomocna_mcp6_12d = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad - kut180, 6.0)
            pomocna_mcp6_12dd = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad - kut0, 6.0)
            pomocna_mcp6_12dr = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad + kut90, 6.0)

            draw.Geometry.WorldLine(pomocna_mcp6_12d, pomocna_mcp6_12dd)
            draw.Geometry.CircularArc(pomocna_mcp6_12d, pomocna_mcp6_12dr, pomocna_mcp6_12dd, ArcType.ArcSimple)

            Dim pomocna_mcp_5_11 As Point3d
            Dim pomocna_mcp_5_11d As Point3d
            Dim pomocna_mcp_5_11dr As Point3d

            pomocna_mcp_5_11 = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad - kut180, 5.0)
            pomocna_mcp_5_11d = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad - kut0, 5.0)
            pomocna_mcp_5_11dr = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad + kut90, 5.0)

            draw.Geometry.CircularArc(pomocna_mcp_5_11, pomocna_mcp_5_11dr, pomocna_mcp_5_11d, ArcType.ArcSimple)

            Dim pomocna_mcp_4_10 As Point3d
            Dim pomocna_mcp_4_10d As Point3d
            Dim pomocna_mcp_4_10dr As Point3d

            pomocna_mcp_4_10 = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad - kut180, 4.0)
            pomocna_mcp_4_10d = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad - kut0, 4.0)
            pomocna_mcp_4_10dr = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad + kut90, 4.0)

            draw.Geometry.CircularArc(pomocna_mcp_4_10, pomocna_mcp_4_10dr, pomocna_mcp_4_10d, ArcType.ArcSimple)

            Dim pomocna_mcp3_9 As Point3d
            Dim pomocna_mcp3_9d As Point3d
            Dim pomocna_mcp3_9dr As Point3d

            pomocna_mcp3_9 = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad - kut180, 3.0)
            pomocna_mcp3_9d = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad - kut0, 3.0)
            pomocna_mcp3_9dr = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad + kut90, 3.0)

            draw.Geometry.CircularArc(pomocna_mcp3_9, pomocna_mcp3_9dr, pomocna_mcp3_9d, ArcType.ArcSimple)

            Dim pomocna_mcp2_8 As Point3d
            Dim pomocna_mcp2_8d As Point3d
            Dim pomocna_mcp2_8r As Point3d

            pomocna_mcp2_8 = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad - kut180, 2.0)
            pomocna_mcp2_8d = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad - kut0, 2.0)
            pomocna_mcp2_8r = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad + kut90, 2.0)

            draw.Geometry.CircularArc(pomocna_mcp2_8, pomocna_mcp2_8r, pomocna_mcp2_8d, ArcType.ArcSimple)

            Dim pomocna_mcp_1_7 As Point3d
            Dim pomocna_mcp_1_7d As Point3d
            Dim pomocna_mcp_1_7dr As Point3d

            pomocna_mcp_1_7 = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad - kut180, 1.0)
            pomocna_mcp_1_7d = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad - kut0, 1.0)
            pomocna_mcp_1_7dr = PolarPoint(centar_mcp_vis25, kut_ubacavanja_rad + kut90, 1.0)

            draw.Geometry.CircularArc(pomocna_mcp_1_7, pomocna_mcp_1_7dr, pomocna_mcp_1_7d, ArcType.ArcSimple)

            draw.Geometry.Circle(centar_mcp_vis25, 7.0, Vector3d.ZAxis)

        End If

        ' Symbol 9's outline grows with BROJ_SANITARIJA_PUBLIC (N): its length is (2 + 2N) × 9 +
        ' 9, so N = 2 gives 63 and N = 0 gives 27. It is 8 wide, 4 each side.
        If int_I_BLOCK = 9 Then 'javni sanitarni

            kut_ubacavanja_rad = kut_ubacavanja_rad + FLIP_JIG_IB_ROTACIJA * kut90

            Const ukupno_9 As Integer = 9

            Dim vanjski_okvir_vis27 As Point3d
            Dim pomocna_javna_lR_V4 As Point3d
            Dim pomocna_javna_lR_V1 As Point3d
            Dim pomocna_javna_lR_V4_o As Point3d
            Dim pomocna_javna_lR_V1_o As Point3d
            Dim pomocna_javna_jeden_9 As Point3d
            Dim pomocna_javna_tri_27 As Point3d
            Dim pomocna_javna_cetiri_36 As Point3d

            vanjski_okvir_vis27 = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut0, (2 + BROJ_SANITARIJA_PUBLIC * 2) * ukupno_9 + ukupno_9)

            pomocna_javna_lR_V4 = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut90, 4.0)
            pomocna_javna_lR_V1 = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad - kut270, 4.0)
            pomocna_javna_lR_V4_o = PolarPoint(vanjski_okvir_vis27, kut_ubacavanja_rad - kut90, 4.0)
            pomocna_javna_lR_V1_o = PolarPoint(vanjski_okvir_vis27, kut_ubacavanja_rad - kut270, 4.0)

            draw.Geometry.WorldLine(pomocna_javna_lR_V4, pomocna_javna_lR_V1)
            draw.Geometry.WorldLine(pomocna_javna_lR_V4_o, pomocna_javna_lR_V1_o)
            draw.Geometry.WorldLine(pomocna_javna_lR_V1_o, pomocna_javna_lR_V1)
            draw.Geometry.WorldLine(pomocna_javna_lR_V4, pomocna_javna_lR_V4_o)

            ' Two coloured circles sit at 9 and 18 along the angle. For FLIP_JIG_IB_ROTACIJA 0 or
            ' 1 they are colour 1 then colour 4; for any other value the two colours swap.
            pomocna_javna_jeden_9 = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad, ukupno_9)

            CIR_C1.Center = pomocna_javna_jeden_9
            CIR_C1.Radius = velicina_vertikale
            If FLIP_JIG_IB_ROTACIJA = 0 Or FLIP_JIG_IB_ROTACIJA = 1 Then
                CIR_C1.ColorIndex = 1
            Else
                CIR_C1.ColorIndex = 4
            End If
            draw.Geometry.Draw(CIR_C1)

            pomocna_javna_tri_27 = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad, ukupno_9 * 2)

            CIR_C2.Center = pomocna_javna_tri_27
            CIR_C2.Radius = velicina_vertikale
            If FLIP_JIG_IB_ROTACIJA = 0 Or FLIP_JIG_IB_ROTACIJA = 1 Then
                CIR_C2.ColorIndex = 4
            Else
                CIR_C2.ColorIndex = 1
            End If
            draw.Geometry.Draw(CIR_C2)

            Dim pomocnajavnaud As Integer

            ' 2N circles in colour 7 follow, 9 apart from 27. For N = 2 they land at 27, 36, 45
            ' and 54. In general the last sits at 18 + 18N, leaving 9 to the outline's end at 27 +
            ' 18N, the same margin as before the first circle. With N = 0 the range 0 To -1 is
            ' empty, so only the two coloured circles are drawn.
            For pomocnajavnaud = 0 To BROJ_SANITARIJA_PUBLIC * 2 - 1
                pomocna_javna_cetiri_36 = PolarPoint(tocka_ubacaja, kut_ubacavanja_rad, 3 * ukupno_9 + pomocnajavnaud * ukupno_9)

                CIR_C3.Center = pomocna_javna_cetiri_36
                CIR_C3.Radius = velicina_vertikale
                CIR_C3.ColorIndex = 7
                draw.Geometry.Draw(CIR_C3)

            Next pomocnajavnaud

        End If

        ' Symbol 10 previews a text label. The checked radio button also copies its profile suffix
        ' into the shared CIJEV_SUFIKS_PROFILA, so that value changes while the drag is running.
        ' With no button checked it is left as it was.
        If int_I_BLOCK = 10 Then 'ISSUEEEEEEEEEE

            If mypalleteWD.RadioButton1.Checked = True Then

                CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_SAN
                SAN_CUR_PROFIL = SAN_CUR_PROFIL

            End If

            If mypalleteWD.RadioButton2.Checked = True Then

                CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_TEH
                TEH_CUR_PROFIL = TEH_CUR_PROFIL

            End If

            If mypalleteWD.RadioButton3.Checked = True Then

                CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_HID
                HID_CUR_PROFIL = HID_CUR_PROFIL

            End If

            ' Here the sum goes into kut_simbol_hid_ips_13, and kut_ubacavanja_rad itself is not
            ' changed.
            kut_simbol_hid_ips_13 = kut_ubacavanja_rad + FLIP_JIG_IB_ROTACIJA * kut90

            ' An angle within kut0005 of kut90, or of kut270, is moved on by kut0005. Both are the
            ' range boundaries tested below, so this decides which branch such an angle takes.
            If kut_simbol_hid_ips_13 < kut90 + kut0005 And kut_simbol_hid_ips_13 > kut90 - kut0005 Then
                kut_simbol_hid_ips_13 = kut_simbol_hid_ips_13 + kut0005
            End If

            If kut_simbol_hid_ips_13 < kut270 + kut0005 And kut_simbol_hid_ips_13 > kut270 - kut0005 Then
                kut_simbol_hid_ips_13 = kut_simbol_hid_ips_13 + kut0005
            End If

            ' In VB And binds tighter than Or, so this reads as (0 ≤ angle < kut90) or (kut270 ≤
            ' angle < 6.29). Any other angle, negatives and values of 6.29 or more included, goes
            ' to the Else.
            If kut_simbol_hid_ips_13 >= 0.0# And kut_simbol_hid_ips_13 <
                        kut90 Or kut_simbol_hid_ips_13 >= kut270 And kut_simbol_hid_ips_13 < 6.29 Then
                ' Position and AlignmentPoint are both the insertion point, with left/bottom
                ' alignment. The height is 18 × TEKST_VEL_TEKSTA (0.5 would give 9), the width
                ' factor is TEKST_SIRINA_TEKSTA, and the text is the fixed string "tekst" in
                ' colour 7.
                ISSText1.Position = tocka_ubacaja
                ISSText1.HorizontalMode = TextHorizontalMode.TextLeft
                ISSText1.VerticalMode = TextVerticalMode.TextBottom
                ISSText1.AlignmentPoint = tocka_ubacaja
                ISSText1.Rotation = kut_simbol_hid_ips_13
                ISSText1.Height = 18.0 * TEKST_VEL_TEKSTA
                ISSText1.WidthFactor = TEKST_SIRINA_TEKSTA
                ISSText1.TextString = "tekst"
                ISSText1.ColorIndex = 7
                draw.Geometry.Draw(ISSText1)
            Else
                ISSText1.Position = tocka_ubacaja
                ISSText1.HorizontalMode = TextHorizontalMode.TextLeft
                ISSText1.VerticalMode = TextVerticalMode.TextBottom
                ISSText1.AlignmentPoint = tocka_ubacaja
                ' Half a turn (3.14159265) is taken off the rotation, so 2.0 becomes about −1.14
                ' and the text is turned round. All other text settings match the first branch.
                ISSText1.Rotation = kut_simbol_hid_ips_13 - 3.14159265
                ISSText1.Height = 18.0 * TEKST_VEL_TEKSTA
                ISSText1.WidthFactor = TEKST_SIRINA_TEKSTA
                ISSText1.TextString = "tekst"
                ISSText1.ColorIndex = 7
                draw.Geometry.Draw(ISSText1)
            End If

        End If

        ' Returning True tells AutoCAD this pass is complete, so ViewportDraw is not called.
        Return True

    End Function

End Class
