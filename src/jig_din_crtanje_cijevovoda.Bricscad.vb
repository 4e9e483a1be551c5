' Draws the live preview for an interactive pipe-drawing drag in BricsCAD: a pipe segment between
' two shared points, optional length and profile labels along it, and a fitting symbol chosen by
' din_dinamicni_gumb. StartJig runs the editor's Drag with this jig, then sets the shared flags
' din_crtanje_ident and Sam_status from the result. WorldDraw is called back on each redraw and
' reads shared state: the two points, the palette controls on mypalleteWD and the text settings.
' When the palette's CheckBox1 is on, WorldDraw moves the second point onto one of four axes
' turned by the palette angle and writes it back to din_pt3_druga_t_crtanje before the labels and
' symbols use it. All geometry goes through the WorldDraw geometry interface, and the reused Line,
' Circle and DBText fields are never added to a drawing.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Bricscad.EditorInput
Imports Teigha.Colors
Imports Teigha.Runtime
Imports Teigha.GraphicsInterface
Imports Teigha.Geometry
#Region "jig_din_crtanje_cijevovoda"

''' <summary>
''' A DrawJig that draws its whole preview in WorldDraw, reusing the entity fields below on every
''' redraw instead of creating new objects each time.
''' </summary>
Public Class jig_din_crtanje_cijevovoda
    Inherits DrawJig

    ''' <summary>
    ''' Reference for the snapped length in WorldDraw: the absolute X and Y differences between the
    ''' first point and BasePt are what get divided by the cosine or sine of the axis angle.
    ''' </summary>
    Dim BasePt As Point3d
    ''' <summary>
    ''' Result of the drag, kept so StartJig can test its Status after Drag returns and hand it back
    ''' to the caller.
    ''' </summary>
    Dim myPR As PromptPointResult
    ''' <summary>
    ''' Preview pipe segment; its ends and colour are reset before each Draw, so this one object
    ''' serves every redraw and every sector block.
    ''' </summary>
    Dim myLine_p As New Line
    Dim CIR1 As New Circle
    ''' <summary>
    ''' Concentric preview circles for din_dinamicni_gumb 3, all centred on the second point on each
    ''' redraw; CIR_C1 on its own is also the single circle drawn for value 2.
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
    ''' Length label and profile label; position, alignment, size and text are all set again on
    ''' every redraw before they are drawn.
    ''' </summary>
    Dim ISSText1 As New DBText
    Dim ISSText2 As New DBText

    ''' <summary>
    ''' Runs the drag and returns its result. Drag blocks while the editor calls back into this jig,
    ''' so once it returns no further WorldDraw calls are due.
    ''' </summary>
    Public Function StartJig() As PromptPointResult
        Dim ed As Editor = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        myPR = CType(ed.Drag(Me), PromptPointResult)
        ' Drag has finished, so the preview-only entities are released here; they were drawn only
        ' through the geometry interface and never added to a database, so disposing them removes
        ' nothing from the drawing.
        For Each ent As Entity In New Entity() {myLine_p, CIR1, CIR_C1, CIR_C2, CIR_C3, CIR_C4, CIR_C5, CIR_C6, CIR_C7, CIR_C8, CIR_C9, ISSText1, ISSText2}
            ent.Dispose()
        Next

        ''''TOCKA U JIGU DELA------------------------------------------------------------------------------------------------------------------------------------
        Do While myPR.Status = PromptStatus.OK
            ' The first pass through the loop returns, so the loop acts as a single status test.
            ' With OK, both shared flags are set to 1 and the result is returned. Any other status
            ' (Cancel, Keyword, Error, None) skips the loop entirely.
            If myPR.Status = PromptStatus.OK Then
                din_crtanje_ident = 1
                Dim blokdin As Point3d = din_pt3_prva_t_crtanje


                Sam_status = 1
                Return myPR
            End If
        Loop
        ' Reached only when the drag did not end with OK. Both flags are cleared and
        ' EditorSample.OnPointMonitor is detached from the active editor's PointMonitor event; on
        ' the OK path that handler stays attached.
        din_crtanje_ident = 0
        Sam_status = 0
        RemoveHandler Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.PointMonitor, AddressOf EditorSample.OnPointMonitor
        Return myPR

    End Function

    ''' <summary>
    ''' Redraws the preview from shared state. Order matters: kut_rotacije is taken first, then the
    ''' second point may be snapped and written back, then the labels measure the possibly snapped
    ''' segment, and last the fitting symbols are placed from kut_rotacije and the second point.
    ''' </summary>
    Protected Overrides Function WorldDraw(ByVal draw As Teigha.GraphicsInterface.WorldDraw) As Boolean

        ' One colour index is used for the pipe line and for every preview circle.
        Dim boja_linije As Integer = int_boja_jiga_1_linija


        Dim kutcrtanje As Double

        Dim p1 As New Point2d(din_pt3_prva_t_crtanje.X, din_pt3_prva_t_crtanje.Y)
        Dim p2 As New Point2d
        p2 = New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)
        ' Direction from the first to the second point in the XY plane, as Vector2d.Angle gives
        ' it: from 0 up to a full turn, counter-clockwise from +X. It is stored in the shared
        ' kut_rotacije before any snap below, so the fitting symbols follow the cursor direction
        ' even when the drawn segment is snapped.
        kut_rotacije = p1.GetVectorTo(p2).Angle



        Dim cad_ocs As Double
        Dim NUD_LINIJE_1_OSNOVI As Double
        Dim razlika_od_glavne_linije As Double
        Dim Drugi_inic As Double
        Dim CAD_suk As Double

        Dim NUD_LINIJE_1_OSNOVI_COSINUS As Double
        Dim NUD_LINIJE_1_OSNOVI_SINUS_CIK As Double
        Dim NUD_LINIJE_3Sin As Double
        Dim NUD_LINIJE_3Cos As Double
        Dim NUD_LINIJE_3Rez As Double
        Dim cv_profil As Double

        ' The line, the labels and the fitting symbols for din_dinamicni_gumb 4 and above are
        ' drawn only while broj_crtanje_tocke is 1. The circles for values 2 and 3 further down
        ' are not gated by it.
        If broj_crtanje_tocke = 1 Then
            ' CheckBox1 turns on axis snapping. The segment is forced onto cad_ocs, cad_ocs +
            ' kut90, + kut180 or + kut270, whichever sector of half-width kut45 around them the
            ' cursor direction falls in.
            If mypalleteWD.CheckBox1.Checked = True Then
                'AKO NIJE OCS STANDARDNI
                CAD_suk = System.Convert.ToDouble(mypalleteWD.NumericUpDown1.Value)
                ' Folds the palette angle in degrees into the range 0 to under 90. Exact values
                ' 90, 180 and 270 become 0, and other values lose the largest multiple of 90 below
                ' them. Example: 120 becomes 30, then 30 × π / 180 ≈ 0.5236 rad. Values of 360 or
                ' more match no line and pass through unchanged.
                If CAD_suk < 90 Then CAD_suk = CAD_suk
                If CAD_suk = 90 Then CAD_suk = 0
                If CAD_suk > 90 And CAD_suk < 180 Then CAD_suk -= 90
                If CAD_suk = 180 Then CAD_suk = 0
                If CAD_suk > 180 And CAD_suk < 270 Then CAD_suk -= 180
                If CAD_suk = 270 Then CAD_suk = 0
                If CAD_suk > 270 And CAD_suk < 360 Then CAD_suk -= 270
                cad_ocs = CAD_suk * Math.PI / 180
                ' kutcrtanje keeps the folded axis angle, which every sector divides by through
                ' its cosine or sine.
                kutcrtanje = cad_ocs

                ' First sector: directions within kut45 either side of cad_ocs. The third term
                ' compares against kut360 + cad_ocs ± kut45 and catches directions on the far side
                ' of the wrap.
                If kut_rotacije >= cad_ocs And kut_rotacije <= cad_ocs + kut45 Or kut_rotacije <= cad_ocs And kut_rotacije >= cad_ocs - kut45 Or kut_rotacije >= kut360 + cad_ocs - kut45 And kut_rotacije <= kut360 + cad_ocs + kut45 Then
                    'prvi uvjet
                    NUD_LINIJE_1_OSNOVI = din_pt3_prva_t_crtanje.X - BasePt.X
                    Drugi_inic = din_pt3_prva_t_crtanje.Y - BasePt.Y
                    ' Absolute values, so only the size of each offset to BasePt counts, not which
                    ' side of the first point BasePt lies on.
                    If NUD_LINIJE_1_OSNOVI < 0 Then NUD_LINIJE_1_OSNOVI *= -1
                    If Drugi_inic < 0 Then Drugi_inic *= -1
                    razlika_od_glavne_linije = NUD_LINIJE_1_OSNOVI
                    ' Snap length is an axis-aligned offset divided by the cosine or sine of the
                    ' axis angle. The Ifs below run in order and each true one overwrites the
                    ' result, so the last matching test decides. Example: cad_ocs = 30° and |dx| =
                    ' 86.6 in the cosine form give 86.6 / 0.866 = 100.
                    NUD_LINIJE_1_OSNOVI_COSINUS = razlika_od_glavne_linije / Math.Cos(kutcrtanje)
                    If kut_rotacije >= kut45 Then
                        razlika_od_glavne_linije = Drugi_inic
                        NUD_LINIJE_1_OSNOVI_COSINUS = razlika_od_glavne_linije / Math.Sin(kutcrtanje)
                    End If
                    If kut_rotacije <= kut45 Then
                        razlika_od_glavne_linije = NUD_LINIJE_1_OSNOVI
                        NUD_LINIJE_1_OSNOVI_COSINUS = razlika_od_glavne_linije / Math.Cos(kutcrtanje)
                    End If
                    If kut_rotacije <= kut315 Then
                        razlika_od_glavne_linije = Drugi_inic
                        NUD_LINIJE_1_OSNOVI_COSINUS = razlika_od_glavne_linije / Math.Sin(kutcrtanje)
                    End If
                    If kut_rotacije >= kut315 Then
                        razlika_od_glavne_linije = NUD_LINIJE_1_OSNOVI
                        NUD_LINIJE_1_OSNOVI_COSINUS = razlika_od_glavne_linije / Math.Cos(kutcrtanje)
                    End If
                    ' Checked last, so whenever the axis angle is below kut45 the cosine form of
                    ' the X offset wins, whatever the earlier tests chose.
                    If kutcrtanje < kut45 Then
                        razlika_od_glavne_linije = NUD_LINIJE_1_OSNOVI
                        NUD_LINIJE_1_OSNOVI_COSINUS = razlika_od_glavne_linije / Math.Cos(kutcrtanje)
                    End If

                    Dim vbT As Point3d
                    ' The new second point lies on the cad_ocs axis from the first point. It is
                    ' written back to the shared din_pt3_druga_t_crtanje, so the label and symbol
                    ' code below measure from the snapped end.
                    vbT = PolarPoint(din_pt3_prva_t_crtanje, cad_ocs, NUD_LINIJE_1_OSNOVI_COSINUS)
                    din_pt3_druga_t_crtanje = vbT


                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = boja_linije
                    draw.Geometry.Draw(myLine_p)


                End If
                ' These are separate Ifs, not ElseIf. Neighbouring sectors share their boundary
                ' angles, so on a boundary two blocks run, and each one moves the second point and
                ' draws the line. With the wraps of the first and fourth sectors, every direction
                ' matches a sector.
                If kut_rotacije >= cad_ocs + kut90 And kut_rotacije <= kut90 + cad_ocs + kut45 Or kut_rotacije <= kut90 + cad_ocs And kut_rotacije >= kut90 + cad_ocs - kut45 Then
                    'drugi uvjet
                    NUD_LINIJE_3Sin = din_pt3_prva_t_crtanje.X - BasePt.X
                    NUD_LINIJE_3Cos = din_pt3_prva_t_crtanje.Y - BasePt.Y
                    If NUD_LINIJE_3Sin < 0 Then NUD_LINIJE_3Sin *= -1
                    If NUD_LINIJE_3Cos < 0 Then NUD_LINIJE_3Cos *= -1
                    NUD_LINIJE_1_OSNOVI_SINUS_CIK = NUD_LINIJE_3Sin
                    ' Second sector, around cad_ocs + kut90, uses the same scheme with its own
                    ' variables. Above kut135 the X offset is divided by the sine; at or below it
                    ' the Y offset is divided by the cosine. At exactly kut135 the later test
                    ' wins.
                    NUD_LINIJE_3Rez = NUD_LINIJE_1_OSNOVI_SINUS_CIK / Math.Cos(kutcrtanje)
                    If kut_rotacije >= kut135 Then
                        NUD_LINIJE_1_OSNOVI_SINUS_CIK = NUD_LINIJE_3Sin
                        NUD_LINIJE_3Rez = NUD_LINIJE_1_OSNOVI_SINUS_CIK / Math.Sin(kutcrtanje)
                    End If
                    If kut_rotacije <= kut135 Then
                        NUD_LINIJE_1_OSNOVI_SINUS_CIK = NUD_LINIJE_3Cos
                        NUD_LINIJE_3Rez = NUD_LINIJE_1_OSNOVI_SINUS_CIK / Math.Cos(kutcrtanje)
                    End If
                    Dim vbT2 As Point3d
                    vbT2 = PolarPoint(din_pt3_prva_t_crtanje, cad_ocs + kut90, NUD_LINIJE_3Rez)
                    din_pt3_druga_t_crtanje = vbT2

                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = boja_linije
                    draw.Geometry.Draw(myLine_p)

                End If

                ' Third sector, around cad_ocs + kut180. Above kut225 the Y offset is divided by
                ' the sine; at or below it the X offset is divided by the cosine, and the later
                ' test wins on equality.
                If kut_rotacije >= cad_ocs + kut180 And kut_rotacije <= kut180 + cad_ocs + kut45 Or kut_rotacije <= kut180 + cad_ocs And kut_rotacije >= kut180 + cad_ocs - kut45 Then
                    'treci uvjet
                    NUD_LINIJE_3Sin = din_pt3_prva_t_crtanje.X - BasePt.X
                    NUD_LINIJE_3Cos = din_pt3_prva_t_crtanje.Y - BasePt.Y
                    If NUD_LINIJE_3Sin < 0 Then NUD_LINIJE_3Sin *= -1
                    If NUD_LINIJE_3Cos < 0 Then NUD_LINIJE_3Cos *= -1
                    NUD_LINIJE_1_OSNOVI_SINUS_CIK = NUD_LINIJE_3Sin
                    NUD_LINIJE_3Rez = NUD_LINIJE_1_OSNOVI_SINUS_CIK / Math.Cos(kutcrtanje)
                    If kut_rotacije >= kut225 Then
                        NUD_LINIJE_1_OSNOVI_SINUS_CIK = NUD_LINIJE_3Cos
                        NUD_LINIJE_3Rez = NUD_LINIJE_1_OSNOVI_SINUS_CIK / Math.Sin(kutcrtanje)
                    End If
                    If kut_rotacije <= kut225 Then
                        NUD_LINIJE_1_OSNOVI_SINUS_CIK = NUD_LINIJE_3Sin
                        NUD_LINIJE_3Rez = NUD_LINIJE_1_OSNOVI_SINUS_CIK / Math.Cos(kutcrtanje)
                    End If

                    Dim vbT3 As Point3d
                    vbT3 = PolarPoint(din_pt3_prva_t_crtanje, cad_ocs + kut180, NUD_LINIJE_3Rez)
                    din_pt3_druga_t_crtanje = vbT3

                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = boja_linije
                    draw.Geometry.Draw(myLine_p)

                End If

                ' Fourth sector, around cad_ocs + kut270. The third term adds kut360 to the
                ' direction, so small angles just past zero still match when the sector's upper
                ' edge lies beyond the wrap.
                If kut_rotacije >= cad_ocs + kut270 And kut_rotacije <= kut270 + cad_ocs + kut45 Or kut_rotacije <= kut270 + cad_ocs And kut_rotacije >= kut270 + cad_ocs - kut45 Or kut_rotacije + kut360 >= kut270 + cad_ocs - kut45 And kut_rotacije + kut360 <= kut270 + cad_ocs + kut45 Then
                    'cetvrti uvjet
                    NUD_LINIJE_3Sin = din_pt3_prva_t_crtanje.X - BasePt.X
                    NUD_LINIJE_3Cos = din_pt3_prva_t_crtanje.Y - BasePt.Y
                    If NUD_LINIJE_3Sin < 0 Then NUD_LINIJE_3Sin *= -1
                    If NUD_LINIJE_3Cos < 0 Then NUD_LINIJE_3Cos *= -1
                    NUD_LINIJE_1_OSNOVI_SINUS_CIK = NUD_LINIJE_3Sin
                    NUD_LINIJE_3Rez = NUD_LINIJE_1_OSNOVI_SINUS_CIK / Math.Cos(kutcrtanje)
                    ' On the wrapped side (kut315 and above, or below kut180) the X offset is
                    ' divided by the sine. From kut180 to kut315 the Y offset is divided by the
                    ' cosine, and at exactly kut315 that second test wins.
                    If kut_rotacije >= kut315 Or kut_rotacije < kut180 Then
                        NUD_LINIJE_1_OSNOVI_SINUS_CIK = NUD_LINIJE_3Sin
                        NUD_LINIJE_3Rez = NUD_LINIJE_1_OSNOVI_SINUS_CIK / Math.Sin(kutcrtanje)
                    End If
                    If kut_rotacije <= kut315 And kut_rotacije >= kut180 Then
                        NUD_LINIJE_1_OSNOVI_SINUS_CIK = NUD_LINIJE_3Cos
                        NUD_LINIJE_3Rez = NUD_LINIJE_1_OSNOVI_SINUS_CIK / Math.Cos(kutcrtanje)
                    End If


                    Dim vbT4 As Point3d
                    vbT4 = PolarPoint(din_pt3_prva_t_crtanje, cad_ocs + kut270, NUD_LINIJE_3Rez)
                    din_pt3_druga_t_crtanje = vbT4

                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = boja_linije
                    draw.Geometry.Draw(myLine_p)
                End If


            Else
                'AKO NIE STANDARDNI OCS

                myLine_p.StartPoint = din_pt3_prva_t_crtanje
                ' Without snapping, the segment runs straight to the second point, which is left
                ' unchanged here.
                myLine_p.EndPoint = din_pt3_druga_t_crtanje
                myLine_p.ColorIndex = boja_linije
                draw.Geometry.Draw(myLine_p)
            End If

            'ovo je tekst na jigu
            If JIG_TEKSTA = 1 Then

                ' Profile suffix and size come from the checked radio button, and the shared
                ' CIJEV_SUFIKS_PROFILA is overwritten as a side effect. If none is checked,
                ' cv_profil keeps 0, the starting value of a Double local.
                If mypalleteWD.RadioButton1.Checked = True Then
                    CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_SAN
                    cv_profil = SAN_CUR_PROFIL
                End If
                If mypalleteWD.RadioButton2.Checked = True Then
                    CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_TEH
                    cv_profil = TEH_CUR_PROFIL
                End If
                If mypalleteWD.RadioButton3.Checked = True Then
                    CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_HID
                    cv_profil = HID_CUR_PROFIL
                End If


                Dim dist_x_dist2 As Double
                Dim dist_y_dist2 As Double
                Dim ICS_dist As Double
                Dim ICS_dist_zaokru As Double
                Dim ICS_dist_n_t_met_zaokru As Double

                ' Segment length by Pythagoras. ICS_dist_zaokru keeps it in drawing units to two
                ' decimals for finding the midpoint; the other value is divided by 100 before
                ' rounding and feeds the label. Example: (0,0) to (300,400) gives 500, so the
                ' midpoint is 250 along the segment and the label reads L=5m.
                dist_x_dist2 = (din_pt3_prva_t_crtanje.X - din_pt3_druga_t_crtanje.X) ^ 2
                dist_y_dist2 = (din_pt3_prva_t_crtanje.Y - din_pt3_druga_t_crtanje.Y) ^ 2

                ICS_dist = Math.Sqrt(dist_x_dist2 + dist_y_dist2)
                ICS_dist_zaokru = Math.Round(ICS_dist, 2)
                ICS_dist = ICS_dist / 100
                ICS_dist_n_t_met_zaokru = Math.Round(ICS_dist, 2)

                Dim kut1__ As Double
                Dim cad_tocka_ugao1 As New Point2d(din_pt3_prva_t_crtanje.X, din_pt3_prva_t_crtanje.Y)
                Dim cad_tocke_ugao2 As New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)
                ' Direction of the possibly snapped segment, recomputed because the second point
                ' may have moved since kut_rotacije was taken.
                kut1__ = cad_tocka_ugao1.GetVectorTo(cad_tocke_ugao2).Angle


                ' Directions within kut0005 of kut90 or kut270 are pushed forward by kut0005. Near
                ' kut90 they land above kut90 and take the Else layout; near kut270 they land
                ' above kut270 and take the first layout. Near-vertical segments therefore keep
                ' one label side instead of flipping with tiny cursor moves.
                If kut1__ < kut90 + kut0005 And kut1__ > kut90 - kut0005 Then
                    kut1__ += kut0005
                End If
                If kut1__ < kut270 + kut0005 And kut1__ > kut270 - kut0005 Then
                    kut1__ += kut0005
                End If

                Dim cad_stran_tocka_1__2 As Point3d

                ' Midpoint of the segment, measured with the rounded drawing-unit length; both
                ' labels are placed relative to it.
                cad_stran_tocka_1__2 = PolarPoint(din_pt3_prva_t_crtanje, kut1__, ICS_dist_zaokru / 2)

                ' And binds tighter than Or. The test therefore means: label length at least
                ' TEKST_MIN_DULJINA, and at least one of CheckBox2 (length label) or CheckBox3
                ' (profile label) on. Shorter segments get no text.
                If ICS_dist_n_t_met_zaokru >= TEKST_MIN_DULJINA And mypalleteWD.CheckBox2.Checked = True Or ICS_dist_n_t_met_zaokru >= TEKST_MIN_DULJINA And mypalleteWD.CheckBox3.Checked = True Then

                    Dim MTcmp As Integer
                    MTcmp = 2

                    ' Directions from 0 up to kut90, or from kut270 up, get text at the segment's
                    ' own angle. The 6.29 bound is above any value Vector2d.Angle returns, so it
                    ' excludes nothing. The Else branch handles all other directions.
                    If kut1__ >= 0 And kut1__ < kut90 Or kut1__ >= kut270 And kut1__ < 6.29 Then  ' pravilo za tekst cijevi
                        MTcmp = 1
                    End If

                    If kut1__ >= 0 And kut1__ < kut90 Or kut1__ >= kut270 And kut1__ < 6.29 Then  ' pravilo za tekst cijevi
                        Dim dist_l As Double = 1

                        'crtanje točke... desna
                        Dim cad_stran1d As Point3d
                        ' kut90 + kut1__ and -kut90 + kut1__ point to the two sides of the
                        ' segment. In this branch the length label goes on the first side and the
                        ' profile label on the second.
                        cad_stran1d = PolarPoint(cad_stran_tocka_1__2, kut90 + kut1__, dist_l) 'vodilica


                        Dim IC_Sp1 As Point3d
                        Dim cad_tocka_afd As Point3d

                        IC_Sp1 = PolarPoint(cad_stran_tocka_1__2, kut90 + kut1__, 4) 'IC_Sp1 TEKST tocka
                        ' The length label is centred and bottom-aligned on cad_stran1d, 1 unit
                        ' off the midpoint, so it sits over the middle of the segment. Position is
                        ' set 35 units back along the segment from IC_Sp1.
                        cad_tocka_afd = PolarPoint(IC_Sp1, kut0 + kut1__, -35)

                        'crtanje teksta
                        ISSText1.Position = cad_tocka_afd
                        ISSText1.HorizontalMode = TextHorizontalMode.TextCenter
                        ISSText1.VerticalMode = TextVerticalMode.TextBottom
                        ISSText1.AlignmentPoint = cad_stran1d
                        ISSText1.Rotation = kut1__
                        ' Height scales a base of 18 units by TEKST_VEL_TEKSTA; the width factor
                        ' is taken as is.
                        ISSText1.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText1.WidthFactor = TEKST_SIRINA_TEKSTA
                        ' Double.ToString follows the current culture, so the decimal separator in
                        ' the label depends on system settings.
                        ISSText1.TextString = "L=" + Math.Round(ICS_dist_n_t_met_zaokru, 2).ToString + "m"
                        ISSText1.ColorIndex = 4

                        'crtanje točke... lijeva
                        dist_l = 13
                        Dim cad_tocka_afl1 As Point3d
                        Dim IC_Spl As Point3d
                        Dim cad_stran1l As Point3d
                        Dim cad_tocka_afl2 As Point3d
                        ' Profile label on the opposite side: 13 units out from the midpoint, then
                        ' 18 units back along the segment (angle minus π) for its right/top
                        ' alignment point, so the text ends short of the midpoint.
                        IC_Spl = PolarPoint(cad_stran_tocka_1__2, -kut90 + kut1__, dist_l)
                        cad_tocka_afl1 = PolarPoint(IC_Spl, kut1__ - 3.14159265, 18)
                        cad_stran1l = PolarPoint(cad_stran_tocka_1__2, -kut90 + kut1__, 24)
                        cad_tocka_afl2 = PolarPoint(cad_stran1l, kut0 + kut1__, -20)

                        'crtanje teksta2
                        ISSText2.Position = cad_tocka_afl2
                        ISSText2.HorizontalMode = TextHorizontalMode.TextRight
                        ISSText2.VerticalMode = TextVerticalMode.TextTop
                        ISSText2.AlignmentPoint = cad_tocka_afl1
                        ISSText2.Rotation = kut1__
                        ISSText2.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText2.WidthFactor = TEKST_SIRINA_TEKSTA
                        ' The profile text is the chosen suffix followed by cv_profil as text; for
                        ' example, a size of 110 prints as 110 with no decimals.
                        ISSText2.TextString = CIJEV_SUFIKS_PROFILA + cv_profil.ToString
                        ISSText2.ColorIndex = 4


                        ' Both labels are rebuilt on every redraw but each is drawn only when its
                        ' own checkbox is on.
                        If mypalleteWD.CheckBox2.Checked = True Then

                            draw.Geometry.Draw(ISSText1)
                        End If

                        If mypalleteWD.CheckBox3.Checked = True Then

                            draw.Geometry.Draw(ISSText2)
                        End If

                    Else

                        Dim dist_l As Double = 1

                        'crtanje točke... DOLJE!!!!!
                        Dim cad_stran1d As Point3d
                        ' For other directions the perpendicular sides are swapped and both labels
                        ' are turned by kut1__ minus π. With the text turned half round it stays
                        ' readable, and each label keeps the same screen side as in the branch
                        ' above.
                        cad_stran1d = PolarPoint(cad_stran_tocka_1__2, -kut90 + kut1__, dist_l) 'vodilica


                        Dim IC_Sp1d As Point3d
                        Dim cad_tocka_afd As Point3d

                        IC_Sp1d = PolarPoint(cad_stran_tocka_1__2, -kut90 + kut1__, 4) 'IC_Sp1 TEKST tocka
                        cad_tocka_afd = PolarPoint(IC_Sp1d, kut0 + kut1__, 35)

                        'crtanje teksta
                        ISSText1.Position = cad_tocka_afd
                        ISSText1.HorizontalMode = TextHorizontalMode.TextCenter
                        ISSText1.VerticalMode = TextVerticalMode.TextBottom
                        ISSText1.AlignmentPoint = cad_stran1d
                        ISSText1.Rotation = kut1__ - 3.14159265 'BRIC kut
                        ISSText1.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText1.WidthFactor = TEKST_SIRINA_TEKSTA
                        ISSText1.TextString = "L=" + Math.Round(ICS_dist_n_t_met_zaokru, 2).ToString + "m"
                        ISSText1.ColorIndex = 4


                        'crtanje točke... ODOZGO!!!GORE!!!
                        dist_l = 13
                        Dim cad_tocka_afg As Point3d
                        Dim IC1_Spg As Point3d
                        Dim IC_Sp2d As Point3d
                        Dim cad_tocka_afd_cijev As Point3d

                        ' 1.57079633 is π/2 rounded. The point goes 13 units out on the profile
                        ' label's side, and its alignment point is then 18 units further along the
                        ' segment.
                        IC1_Spg = PolarPoint(cad_stran_tocka_1__2, 1.57079633 + kut1__, dist_l)
                        cad_tocka_afg = PolarPoint(IC1_Spg, kut1__, 18)
                        IC_Sp2d = PolarPoint(cad_stran_tocka_1__2, kut90 + kut1__, 24)
                        cad_tocka_afd_cijev = PolarPoint(IC_Sp2d, kut0 + kut1__, 20)

                        'crtanje teksta2
                        ISSText2.Position = cad_tocka_afd_cijev
                        ISSText2.HorizontalMode = TextHorizontalMode.TextRight
                        ISSText2.VerticalMode = TextVerticalMode.TextTop
                        ISSText2.AlignmentPoint = cad_tocka_afg
                        ISSText2.Rotation = kut1__ - 3.14159265 'BRIC kut
                        ISSText2.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText2.WidthFactor = TEKST_SIRINA_TEKSTA
                        ISSText2.TextString = CIJEV_SUFIKS_PROFILA + cv_profil.ToString
                        ISSText2.ColorIndex = 4


                        If mypalleteWD.CheckBox2.Checked = True Then
                            draw.Geometry.Draw(ISSText1)
                        End If

                        If mypalleteWD.CheckBox3.Checked = True Then
                            draw.Geometry.Draw(ISSText2)
                        End If

                    End If
                End If

            End If
        End If


        ' Fitting symbols are drawn only for din_crt_cijevi 1, 2 or 3. Each symbol is placed from
        ' the second point, or from the first for value 4, and is oriented by kut_rotacije, the
        ' pre-snap cursor direction.
        If din_crt_cijevi = 1 Or din_crt_cijevi = 2 Or din_crt_cijevi = 3 Then


            ' Value 2 draws one circle of radius velicina_vertikale on the second point; value 3
            ' adds eight concentric circles inside it.
            If din_dinamicni_gumb = 2 Then
                'CIRCLE
                CIR_C1.Center = din_pt3_druga_t_crtanje
                CIR_C1.Radius = velicina_vertikale
                CIR_C1.ColorIndex = boja_linije

                draw.Geometry.Draw(CIR_C1)


            End If


            If din_dinamicni_gumb = 3 Then

                CIR_C1.Center = din_pt3_druga_t_crtanje
                CIR_C1.Radius = velicina_vertikale
                CIR_C1.ColorIndex = boja_linije

                draw.Geometry.Draw(CIR_C1)

                CIR_C2.Center = din_pt3_druga_t_crtanje
                ' Radii are velicina_vertikale divided by 1.2, 1.4, 1.6, 1.8, 2, 3, 4 and 5. With
                ' velicina_vertikale = 12 the nine radii are 12, 10, 8.57, 7.5, 6.67, 6, 4, 3 and
                ' 2.4.
                CIR_C2.Radius = velicina_vertikale / 1.2
                CIR_C2.ColorIndex = boja_linije

                draw.Geometry.Draw(CIR_C2)

                CIR_C3.Center = din_pt3_druga_t_crtanje
                CIR_C3.Radius = velicina_vertikale / 1.4
                CIR_C3.ColorIndex = boja_linije

                draw.Geometry.Draw(CIR_C3)


                CIR_C4.Center = din_pt3_druga_t_crtanje
                CIR_C4.Radius = velicina_vertikale / 1.6
                CIR_C4.ColorIndex = boja_linije

                draw.Geometry.Draw(CIR_C4)

                CIR_C5.Center = din_pt3_druga_t_crtanje
                CIR_C5.Radius = velicina_vertikale / 1.8
                CIR_C5.ColorIndex = boja_linije

                draw.Geometry.Draw(CIR_C5)

                CIR_C6.Center = din_pt3_druga_t_crtanje
                CIR_C6.Radius = velicina_vertikale / 2
                CIR_C6.ColorIndex = boja_linije

                draw.Geometry.Draw(CIR_C6)

                CIR_C7.Center = din_pt3_druga_t_crtanje
                CIR_C7.Radius = velicina_vertikale / 3
                CIR_C7.ColorIndex = boja_linije

                draw.Geometry.Draw(CIR_C7)

                CIR_C8.Center = din_pt3_druga_t_crtanje
                CIR_C8.Radius = velicina_vertikale / 4
                CIR_C8.ColorIndex = boja_linije

                draw.Geometry.Draw(CIR_C8)

                CIR_C9.Center = din_pt3_druga_t_crtanje
                CIR_C9.Radius = velicina_vertikale / 5
                CIR_C9.ColorIndex = boja_linije

                draw.Geometry.Draw(CIR_C9)

            End If

            If broj_crtanje_tocke = 1 Then
                'ZASUN PREČAST
                If din_dinamicni_gumb = 4 Then
                    Dim Zasun1 As Point3d 'ucrtani trokut osnovni
                    Dim Zasun2 As Point3d 'trokut osnovni
                    Dim Zasun3 As Point3d
                    Dim Zasun4 As Point3d
                    Dim Zasun5 As Point3d

                    Dim Zasun6 As Point3d
                    Dim Zasun7 As Point3d
                    Dim Zasun8 As Point3d

                    ' Value 4 is the only symbol anchored at the first point. It draws a triangle
                    ' with its tip on that point and its base 8 units back, at half-width 6. A
                    ' channel of half-width 2 then runs from 8 to 20 units back and is closed at
                    ' the far end.
                    Zasun1 = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije - kut180, 8)

                    Zasun2 = PolarPoint(Zasun1, kut_rotacije + kut90, 6)
                    Zasun3 = PolarPoint(Zasun1, kut_rotacije - kut90, 6)

                    Zasun4 = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije - kut180, 20)


                    Zasun5 = PolarPoint(Zasun1, kut_rotacije + kut90, 2)
                    Zasun6 = PolarPoint(Zasun1, kut_rotacije - kut90, 2)

                    Zasun7 = PolarPoint(Zasun4, kut_rotacije + kut90, 2)
                    Zasun8 = PolarPoint(Zasun4, kut_rotacije - kut90, 2)

                    draw.Geometry.WorldLine(din_pt3_prva_t_crtanje, Zasun2)
                    draw.Geometry.WorldLine(din_pt3_prva_t_crtanje, Zasun3)
                    draw.Geometry.WorldLine(Zasun2, Zasun3)


                    draw.Geometry.WorldLine(Zasun5, Zasun7)
                    draw.Geometry.WorldLine(Zasun6, Zasun8)
                    draw.Geometry.WorldLine(Zasun7, Zasun8)

                End If


            End If
            'Graticula
            If broj_crtanje_tocke = 1 Then

                If din_dinamicni_gumb = 5 Then
                    Dim Gral1 As Point3d
                    Dim Gral2 As Point3d
                    Dim Gral3 As Point3d
                    Dim Gral4 As Point3d
                    Dim Gral5 As Point3d

                    Dim Gral6 As Point3d
                    Dim Gral7 As Point3d
                    Dim Gral8 As Point3d
                    Dim Gral9 As Point3d

                    ' Value 5 is built back from the second point. It has a radius-0.5 circle on
                    ' the point, a stem out to 2 units, and crossbars of half-length 3 at 2 and 10
                    ' units joined crosswise by two diagonals. Beyond the far bar are a 1.5-unit
                    ' stem and a second radius-0.5 circle centred 2 units out, which the stem just
                    ' touches.
                    Gral1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut180, 0.5)

                    Gral2 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut180, 2)
                    Gral3 = PolarPoint(Gral2, kut_rotacije - kut90, 3)
                    Gral4 = PolarPoint(Gral2, kut_rotacije - kut270, 3)

                    Gral5 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut180, 10)

                    Gral6 = PolarPoint(Gral5, kut_rotacije - kut90, 3)
                    Gral7 = PolarPoint(Gral5, kut_rotacije - kut270, 3)

                    Gral8 = PolarPoint(Gral5, kut_rotacije - kut180, 1.5)
                    Gral9 = PolarPoint(Gral5, kut_rotacije - kut180, 2)

                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)

                    draw.Geometry.WorldLine(Gral1, Gral2)
                    draw.Geometry.WorldLine(Gral3, Gral4)

                    draw.Geometry.WorldLine(Gral6, Gral7)

                    draw.Geometry.WorldLine(Gral3, Gral7)
                    draw.Geometry.WorldLine(Gral4, Gral6)

                    draw.Geometry.WorldLine(Gral5, Gral8)

                    draw.Geometry.Circle(Gral9, 0.5, Vector3d.ZAxis)




                End If


            End If

            If broj_crtanje_tocke = 1 Then
                'ZASUN LEPTIR
                If din_dinamicni_gumb = 6 Then
                    Dim Zasun1a As Point3d
                    Dim Zasun2a As Point3d
                    Dim Zasun3a As Point3d
                    Dim Zasun4a As Point3d
                    Dim Zasun5a As Point3d
                    Dim Zasun24a As Point3d

                    Dim Zasun6a As Point3d
                    Dim Zasun7a As Point3d
                    Dim Zasun8a As Point3d
                    Dim Zasun9a As Point3d

                    ' Value 6 runs forward from the second point as a rectangle 50 long and 14
                    ' wide centred on the segment line. A radius-7 circle sits at its middle, 25
                    ' units along, with six nested half-circles of radii 6 down to 1 on the kut90
                    ' side.
                    Zasun1a = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 50)
                    Zasun5a = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 25)

                    Zasun2a = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut90, 7)
                    Zasun3a = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut270, 7)

                    Zasun4a = PolarPoint(Zasun1a, kut_rotacije - kut90, 7)
                    Zasun24a = PolarPoint(Zasun1a, kut_rotacije - kut270, 7)

                    draw.Geometry.WorldLine(Zasun2a, Zasun3a)
                    draw.Geometry.WorldLine(Zasun4a, Zasun24a)
                    draw.Geometry.WorldLine(Zasun24a, Zasun3a)
                    draw.Geometry.WorldLine(Zasun2a, Zasun4a)


                    Zasun6a = PolarPoint(Zasun5a, kut_rotacije - kut180, 6)
                    Zasun7a = PolarPoint(Zasun5a, kut_rotacije - kut0, 6)
                    Zasun8a = PolarPoint(Zasun5a, kut_rotacije + kut90, 6)

                    draw.Geometry.WorldLine(Zasun6a, Zasun7a)
                    ' CircularArc with start, middle and end points: the middle point a quarter
                    ' turn round gives a half-circle through the two diametric ends.
                    draw.Geometry.CircularArc(Zasun6a, Zasun8a, Zasun7a, ArcType.ArcSimple)

                    Zasun9a = PolarPoint(Zasun5a, kut_rotacije - kut180, 5)
                    Dim Zasun10a As Point3d
                    Dim Zasun11a As Point3d
                    Zasun10a = PolarPoint(Zasun5a, kut_rotacije - kut0, 5)
                    Zasun11a = PolarPoint(Zasun5a, kut_rotacije + kut90, 5)

                    draw.Geometry.CircularArc(Zasun9a, Zasun11a, Zasun10a, ArcType.ArcSimple)

                    Dim Zasun12a As Point3d
                    Dim Zasun13a As Point3d
                    Dim Zasun14a As Point3d
                    Zasun12a = PolarPoint(Zasun5a, kut_rotacije - kut180, 4)
                    Zasun13a = PolarPoint(Zasun5a, kut_rotacije - kut0, 4)
                    Zasun14a = PolarPoint(Zasun5a, kut_rotacije + kut90, 4)

                    draw.Geometry.CircularArc(Zasun12a, Zasun14a, Zasun13a, ArcType.ArcSimple)

                    Dim Zasun15a As Point3d
                    Dim Zasun16a As Point3d
                    Dim Zasun17a As Point3d
                    Zasun15a = PolarPoint(Zasun5a, kut_rotacije - kut180, 3)
                    Zasun16a = PolarPoint(Zasun5a, kut_rotacije - kut0, 3)
                    Zasun17a = PolarPoint(Zasun5a, kut_rotacije + kut90, 3)

                    draw.Geometry.CircularArc(Zasun15a, Zasun17a, Zasun16a, ArcType.ArcSimple)

                    Dim Zasun18a As Point3d
                    Dim Zasun19a As Point3d
                    Dim Zasun20a As Point3d
                    Zasun18a = PolarPoint(Zasun5a, kut_rotacije - kut180, 2)
                    Zasun19a = PolarPoint(Zasun5a, kut_rotacije - kut0, 2)
                    Zasun20a = PolarPoint(Zasun5a, kut_rotacije + kut90, 2)

                    draw.Geometry.CircularArc(Zasun18a, Zasun20a, Zasun19a, ArcType.ArcSimple)

                    Dim Zasun21a As Point3d
                    Dim Zasun22a As Point3d
                    Dim Zasun23a As Point3d
                    Zasun21a = PolarPoint(Zasun5a, kut_rotacije - kut180, 1)
                    Zasun22a = PolarPoint(Zasun5a, kut_rotacije - kut0, 1)
                    Zasun23a = PolarPoint(Zasun5a, kut_rotacije + kut90, 1)

                    draw.Geometry.CircularArc(Zasun21a, Zasun23a, Zasun22a, ArcType.ArcSimple)

                    draw.Geometry.Circle(Zasun5a, 7, Vector3d.ZAxis)

                End If


            End If

            If broj_crtanje_tocke = 1 Then
                'ZASUN BRZI
                If din_dinamicni_gumb = 7 Then
                    Dim Zasun1a As Point3d
                    Dim Zasun2a As Point3d
                    Dim Zasun3a As Point3d
                    Dim Zasun4a As Point3d

                    ' Value 7: a 25-unit line forward from the second point, a crossbar 8 wide at
                    ' 18 units, and a radius-0.5 circle on the point.
                    Zasun1a = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 25)

                    Zasun2a = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 18)

                    Zasun3a = PolarPoint(Zasun2a, kut_rotacije - kut90, 4)
                    Zasun4a = PolarPoint(Zasun2a, kut_rotacije - kut270, 4)

                    draw.Geometry.WorldLine(Zasun1a, din_pt3_druga_t_crtanje)
                    draw.Geometry.WorldLine(Zasun3a, Zasun4a)

                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)

                End If

            End If

            If broj_crtanje_tocke = 1 Then
                'ZASUN ZA BRZO ZATVARANJE
                If din_dinamicni_gumb = 9 Then
                    Dim Zasun1a As Point3d
                    Dim Zasun2a As Point3d
                    Dim Zasun3a As Point3d
                    Dim Zasun4a As Point3d
                    Dim Zasun5a As Point3d

                    Dim Zasun6a As Point3d
                    Dim Zasun7a As Point3d
                    Dim Zasun8a As Point3d

                    ' Value 9: the forward line breaks between 16 and 20 units around a radius-2
                    ' circle centred at 18. The crossbar at 18 is drawn only outside that circle,
                    ' from 2 to 4 units on each side.
                    Zasun1a = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - 0, 25)

                    Zasun2a = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - 0, 18)

                    Zasun3a = PolarPoint(Zasun2a, kut_rotacije - kut90, 4)
                    Zasun4a = PolarPoint(Zasun2a, kut_rotacije - kut270, 4)

                    Zasun5a = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 20)
                    Zasun6a = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 16)

                    Zasun7a = PolarPoint(Zasun2a, kut_rotacije - kut90, 2)
                    Zasun8a = PolarPoint(Zasun2a, kut_rotacije - kut270, 2)
                    draw.Geometry.WorldLine(Zasun6a, din_pt3_druga_t_crtanje)

                    draw.Geometry.WorldLine(Zasun5a, Zasun1a)
                    draw.Geometry.WorldLine(Zasun7a, Zasun3a)
                    draw.Geometry.WorldLine(Zasun8a, Zasun4a)
                    draw.Geometry.Circle(Zasun2a, 2, Vector3d.ZAxis)


                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)

                End If

            End If

            If broj_crtanje_tocke = 1 Then
                'ZASUN KUGLIČASTA
                If din_dinamicni_gumb = 10 Then
                    Dim Zasun1a As Point3d
                    Dim Zasun2a As Point3d
                    Dim Zasun3a As Point3d
                    Dim Zasun4a As Point3d
                    Dim Zasun5a As Point3d

                    Dim Zasun6a As Point3d
                    Dim Zasun7a As Point3d
                    Dim Zasun8a As Point3d
                    Dim Zasun9a As Point3d

                    ' Value 10: a 25-unit forward line with an 8-wide crossbar at 7 units. From
                    ' the far end, a closed triangle and an open three-segment chain are laid out
                    ' with fixed angle offsets and lengths relative to kut_rotacije.
                    Zasun1a = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 25)

                    Zasun2a = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 7)

                    Zasun3a = PolarPoint(Zasun2a, kut_rotacije - kut270, 4)
                    Zasun4a = PolarPoint(Zasun2a, kut_rotacije - kut90, 4)

                    Zasun5a = PolarPoint(Zasun1a, kut_rotacije + 2.2340214426 - kut90, 8.0513)
                    Zasun6a = PolarPoint(Zasun1a, kut_rotacije + 0.90757121104 - kut90, 8.0513)
                    Zasun7a = PolarPoint(Zasun5a, kut_rotacije + 0.71558499332 - kut90, 11.48)
                    Zasun8a = PolarPoint(Zasun7a, kut_rotacije + 2.583087293 - kut90, 10.3)
                    Zasun9a = PolarPoint(Zasun8a, kut_rotacije + 0.92502450356 - kut90, 11.68)

                    draw.Geometry.WorldLine(Zasun1a, din_pt3_druga_t_crtanje)

                    draw.Geometry.WorldLine(Zasun3a, Zasun4a)
                    draw.Geometry.WorldLine(Zasun1a, Zasun5a)
                    draw.Geometry.WorldLine(Zasun1a, Zasun6a)
                    draw.Geometry.WorldLine(Zasun5a, Zasun6a)
                    draw.Geometry.WorldLine(Zasun5a, Zasun7a)
                    draw.Geometry.WorldLine(Zasun7a, Zasun8a)
                    draw.Geometry.WorldLine(Zasun8a, Zasun9a)

                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)

                End If
            End If

            If broj_crtanje_tocke = 1 Then
                'ZASUN DEĆPERLU-CRTEŽ
                If din_dinamicni_gumb = 13 Then
                    Dim Zasun1a As Point3d



                    ' Value 13 is centred on the second point itself, since the distance here is
                    ' 0. A chord 14 long through it is turned by kut45 from the segment direction,
                    ' with nested half-circles of radii 6 to 1 on one side and a radius-7 circle
                    ' around the whole symbol.
                    Zasun1a = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 0)

                    Dim Zasun1_2 As Point3d
                    Dim Zasun2_2 As Point3d
                    Dim Zasun3_2 As Point3d
                    Dim Zasun4_2 As Point3d

                    Dim Zasun1_3 As Point3d
                    Dim Zasun2_3 As Point3d
                    Dim Zasun3_3 As Point3d

                    Dim Zasun1_4 As Point3d
                    Dim Zasun2_4 As Point3d
                    Dim Zasun3_4 As Point3d

                    Dim Zasun1_5 As Point3d
                    Dim Zasun2_5 As Point3d
                    Dim Zasun3_5 As Point3d

                    Dim Zasun1_6 As Point3d
                    Dim Zasun2_6 As Point3d
                    Dim Zasun3_6 As Point3d

                    Zasun2_2 = PolarPoint(Zasun1a, kut_rotacije - kut180 - kut45, 7)
                    Zasun3_2 = PolarPoint(Zasun1a, kut_rotacije - kut0 - kut45, 7)

                    Zasun4_2 = PolarPoint(Zasun1a, kut_rotacije - kut0 - kut45, 7)

                    draw.Geometry.WorldLine(Zasun2_2, Zasun3_2)

                    'PODNOŽE
                    Zasun1_6 = PolarPoint(Zasun1a, kut_rotacije - kut180 - kut45, 6)
                    Zasun2_6 = PolarPoint(Zasun1a, kut_rotacije - kut0 - kut45, 6)
                    Zasun3_6 = PolarPoint(Zasun1a, kut_rotacije - kut90 - kut45, 6)


                    draw.Geometry.CircularArc(Zasun1_6, Zasun3_6, Zasun2_6, ArcType.ArcSimple)

                    Zasun1_2 = PolarPoint(Zasun1a, kut_rotacije - kut180 - kut45, 5)
                    Zasun2_2 = PolarPoint(Zasun1a, kut_rotacije - kut0 - kut45, 5)
                    Zasun3_2 = PolarPoint(Zasun1a, kut_rotacije - kut90 - kut45, 5)


                    draw.Geometry.CircularArc(Zasun1_2, Zasun3_2, Zasun2_2, ArcType.ArcSimple)

                    Zasun1_3 = PolarPoint(Zasun1a, kut_rotacije - kut180 - kut45, 4)
                    Zasun2_3 = PolarPoint(Zasun1a, kut_rotacije - kut0 - kut45, 4)
                    Zasun3_3 = PolarPoint(Zasun1a, kut_rotacije - kut90 - kut45, 4)


                    draw.Geometry.CircularArc(Zasun1_3, Zasun3_3, Zasun2_3, ArcType.ArcSimple)

                    Zasun1_4 = PolarPoint(Zasun1a, kut_rotacije - kut180 - kut45, 3)
                    Zasun2_4 = PolarPoint(Zasun1a, kut_rotacije - kut0 - kut45, 3)
                    Zasun3_4 = PolarPoint(Zasun1a, kut_rotacije - kut90 - kut45, 3)


                    draw.Geometry.CircularArc(Zasun1_4, Zasun3_4, Zasun2_4, ArcType.ArcSimple)

                    Zasun1_5 = PolarPoint(Zasun1a, kut_rotacije - kut180 - kut45, 2)
                    Zasun2_5 = PolarPoint(Zasun1a, kut_rotacije - kut0 - kut45, 2)
                    Zasun3_5 = PolarPoint(Zasun1a, kut_rotacije - kut90 - kut45, 2)

                    draw.Geometry.CircularArc(Zasun1_5, Zasun3_5, Zasun2_5, ArcType.ArcSimple)

                    Zasun1_6 = PolarPoint(Zasun1a, kut_rotacije - kut180 - kut45, 1)
                    Zasun2_6 = PolarPoint(Zasun1a, kut_rotacije - kut0 - kut45, 1)
                    Zasun3_6 = PolarPoint(Zasun1a, kut_rotacije - kut90 - kut45, 1)

                    draw.Geometry.CircularArc(Zasun1_6, Zasun3_6, Zasun2_6, ArcType.ArcSimple)

                    draw.Geometry.Circle(Zasun1a, 7, Vector3d.ZAxis)

                End If

            End If

        End If


        ' True reports that this call drew everything, so no per-viewport drawing follows.
        Return True
    End Function
End Class
#End Region
