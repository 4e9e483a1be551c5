' Previews a pipe segment in AutoCAD while the user picks its second point, and returns the pick
' result. StartJig runs Editor.Drag on this DrawJig. Drag keeps calling Sampler to read the cursor
' and WorldDraw to paint the preview. Sampler writes the cursor into BasePt and into the shared
' din_pt3_druga_t_crtanje. WorldDraw combines that point with din_pt3_prva_t_crtanje and the
' controls on mypalleteWD to draw a plain or snapped line, length and profile labels, and one of
' several fitting symbols. The entity fields are reused on every frame and disposed as soon as
' Drag returns.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
''' <summary>
''' Each instance serves one Drag only, because StartJig disposes every entity field once the drag
''' is over.
''' </summary>
Public Class jig_din_crtanje_cijevovoda
    Inherits DrawJig

    ''' <summary>
    ''' Holds the last cursor point Sampler accepted, and WorldDraw measures its dx and dy from it.
    ''' It starts at the default origin, so a first cursor within 0.01 of the origin is reported as
    ''' NoChange.
    ''' </summary>
    Dim BasePt As Point3d
    ''' <summary>
    ''' Keeps the Drag result so StartJig can still test its Status after the entities have been
    ''' disposed.
    ''' </summary>
    Dim myPR As Autodesk.AutoCAD.EditorInput.PromptPointResult
    ''' <summary>
    ''' A single Line object is reused for every preview segment. Each frame rewrites its end points
    ''' and color before drawing it, and it is never added to a database.
    ''' </summary>
    Dim myLine_p As New Autodesk.AutoCAD.DatabaseServices.Line
    Dim CIR1 As New Autodesk.AutoCAD.DatabaseServices.Circle
    ''' <summary>
    ''' CIR_C1 to CIR_C9 are the rings drawn at the end point when din_dinamicni_gumb is 2 or 3.
    ''' Their centers and radii are reset on every frame from the shared end point and
    ''' velicina_vertikale.
    ''' </summary>
    Dim CIR_C1 As New Autodesk.AutoCAD.DatabaseServices.Circle
    Dim CIR_C2 As New Autodesk.AutoCAD.DatabaseServices.Circle
    Dim CIR_C3 As New Autodesk.AutoCAD.DatabaseServices.Circle
    Dim CIR_C4 As New Autodesk.AutoCAD.DatabaseServices.Circle
    Dim CIR_C5 As New Autodesk.AutoCAD.DatabaseServices.Circle
    Dim CIR_C6 As New Autodesk.AutoCAD.DatabaseServices.Circle
    Dim CIR_C7 As New Autodesk.AutoCAD.DatabaseServices.Circle
    Dim CIR_C8 As New Autodesk.AutoCAD.DatabaseServices.Circle
    Dim CIR_C9 As New Autodesk.AutoCAD.DatabaseServices.Circle
    ''' <summary>
    ''' ISSText1 carries the "L=" length label and ISSText2 the profile label. Both are rebuilt on
    ''' every frame in WorldDraw and shown only as transient graphics.
    ''' </summary>
    Dim ISSText1 As New Autodesk.AutoCAD.DatabaseServices.DBText
    Dim ISSText2 As New Autodesk.AutoCAD.DatabaseServices.DBText
    ''' <summary>
    ''' Returns the PromptPointResult of the drag. Its Value is the raw cursor point. When snapping
    ''' is on, din_pt3_druga_t_crtanje instead holds the snapped point that the last WorldDraw left
    ''' there, so the two can differ.
    ''' </summary>
    Public Function StartJig() As Autodesk.AutoCAD.EditorInput.PromptPointResult
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim pr As Autodesk.AutoCAD.EditorInput.Editor = acDoc.Editor
        ' Drag blocks until the user picks, cancels or ends input, calling Sampler and then
        ' WorldDraw for each cursor move in between.
        myPR = pr.Drag(Me)
        ' These entities were only passed to transient drawing, so they are disposed right after
        ' Drag. After this they cannot serve a second drag on this instance.
        For Each ent As Autodesk.AutoCAD.DatabaseServices.Entity In New Autodesk.AutoCAD.DatabaseServices.Entity() {myLine_p, CIR1, CIR_C1, CIR_C2, CIR_C3, CIR_C4, CIR_C5, CIR_C6, CIR_C7, CIR_C8, CIR_C9, ISSText1, ISSText2}
            ent.Dispose()
        Next
        ' The loop body returns on its first pass, so it acts as an If. On OK both shared flags
        ' become 1, and the method returns before the point-monitor handler is touched.
        Do While myPR.Status = PromptStatus.OK
            din_crtanje_ident = 1
            Sam_status = 1
            Return myPR
        Loop
        ' Any other status clears both flags and detaches EditorSample.OnPointMonitor from the
        ' active editor's PointMonitor event. Only a finished pick leaves that handler attached.
        din_crtanje_ident = 0
        Sam_status = 0
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.PointMonitor, AddressOf EditorSample.OnPointMonitor

        Return myPR
    End Function

    ''' <summary>
    ''' Acquires one point per cursor move. It returns NoChange when the point has not moved, so no
    ''' redraw is requested.
    ''' </summary>
    Protected Overrides Function Sampler(ByVal prompts As Autodesk.AutoCAD.EditorInput.JigPrompts) As Autodesk.AutoCAD.EditorInput.SamplerStatus
        Dim myPJ_2 As New Autodesk.AutoCAD.EditorInput.JigPromptPointOptions("Oznaci tocku :")
        ' Accept3dCoordinates lets a typed point carry a Z value. NoZeroResponseAccepted refuses a
        ' zero-length answer.
        myPJ_2.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.NoZeroResponseAccepted
        Dim resHatch As PromptPointResult = prompts.AcquirePoint(myPJ_2)
        ' Both tolerance values are 0.01. For example, moving from (10,10,0) to (10.005,10,0)
        ' counts as the same point and gives NoChange.
        If (resHatch.Value.IsEqualTo(BasePt, New Tolerance(0.01, 0.01))) Then
            Return SamplerStatus.NoChange
        Else
            BasePt = resHatch.Value
            ' Z is first forced to 0, and the next line restores the acquired Z when CheckBox7 is
            ' unchecked. A pick at (5,8,3) becomes (5,8,0) with CheckBox7 checked and stays
            ' (5,8,3) otherwise.
            BasePt = New Point3d(BasePt.X, BasePt.Y, 0)
            If mypalleteWD.CheckBox7.Checked = False Then BasePt = New Point3d(BasePt.X, BasePt.Y, resHatch.Value.Z)
            ' Publishes the cursor for WorldDraw, which derives the segment angle from
            ' din_pt3_druga_t_crtanje rather than from BasePt.
            din_pt3_druga_t_crtanje = BasePt
        End If
        Return SamplerStatus.OK
    End Function

    ''' <summary>
    ''' Paints the preview for the current cursor and always returns True. Entity fields are drawn
    ''' through draw.Geometry.Draw. The fitting symbols are drawn straight from WorldLine, Circle
    ''' and CircularArc primitives.
    ''' </summary>
    Protected Overrides Function WorldDraw(ByVal draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean
        ' This color goes only to the line and the rings. The WorldLine, Circle and CircularArc
        ' symbols further down are not given it.
        Dim i_boja__jiga As Integer = int_boja_jiga_1_linija

        ' Gives the plan direction from the first point to the current end, taken from
        ' Vector2d.Angle, so it lies in [0, 2π) and ignores Z. It is computed once per frame, and
        ' the sector tests below keep using it even after a sector has rewritten
        ' din_pt3_druga_t_crtanje.
        kut_rotacije = New Point2d(din_pt3_prva_t_crtanje.X, din_pt3_prva_t_crtanje.Y).GetVectorTo(New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)).Angle
        ' The line, the snapping and the labels appear only while broj_crtanje_tocke is 1.
        If broj_crtanje_tocke = 1 Then
            '     **********************************************************************************************                                                                                   
            If mypalleteWD.CheckBox1.Checked = True Then '-----------------------------------pomocne linije                                    
                ' The palette angle, in degrees, is folded below 90 by removing whole quarter
                ' turns. For example, 120 gives 30, 200 gives 20, 300 gives 30, and 90, 180 and
                ' 270 give 0. Values under 90 are kept, and 360 or more pass through unchanged.
                Dim kut_rotacije_plo As Double = Convert.ToDouble(mypalleteWD.NumericUpDown1.Value)
                If kut_rotacije_plo = 90 Then kut_rotacije_plo = 0
                If kut_rotacije_plo > 90 And kut_rotacije_plo < 180 Then kut_rotacije_plo = kut_rotacije_plo - 90
                If kut_rotacije_plo = 180 Then kut_rotacije_plo = 0
                If kut_rotacije_plo > 180 And kut_rotacije_plo < 270 Then kut_rotacije_plo = kut_rotacije_plo - 180
                If kut_rotacije_plo = 270 Then kut_rotacije_plo = 0
                If kut_rotacije_plo > 270 And kut_rotacije_plo < 360 Then kut_rotacije_plo = kut_rotacije_plo - 270
                ' Converts degrees to radians, so a folded 30 becomes about 0.5236.
                ' kut_rotacije_local keeps the same value for the Cos and Sin divisors below.
                Dim plo_kut_rotacije As Double = kut_rotacije_plo * Math.PI / 180
                Dim kut_rotacije_local As Double = plo_kut_rotacije

                ' This is the first sector: kut_rotacije within kut45 of the base angle on either
                ' side. The third clause catches directions just under a full turn that come back
                ' near the base angle after wrapping through kut360.
                If kut_rotacije >= plo_kut_rotacije And kut_rotacije <= plo_kut_rotacije + kut45 Or
                       kut_rotacije <= plo_kut_rotacije And kut_rotacije >= plo_kut_rotacije - kut45 Or
                       kut_rotacije >= kut360 + plo_kut_rotacije - kut45 And kut_rotacije <= kut360 + plo_kut_rotacije + kut45 Then
                    ' dx and dy are the absolute plan offsets between the first point and the
                    ' cursor. The snapped length divides one of them by the cosine or sine of the
                    ' base angle.
                    Dim dx As Double = din_pt3_prva_t_crtanje.X - BasePt.X
                    Dim dy As Double = din_pt3_prva_t_crtanje.Y - BasePt.Y
                    If dx < 0 Then dx = dx * (-1)
                    If dy < 0 Then dy = dy * (-1)
                    ' Each later If overrides the earlier ones. The net result is dx / Cos(base)
                    ' when the base angle is below kut45 or kut_rotacije is at least kut315, and
                    ' dy / Sin(base) otherwise. With base 0 and a cursor offset of (100, 30), the
                    ' length is 100 along the base direction.
                    Dim hip As Double = dx / Math.Cos(kut_rotacije_local)
                    If kut_rotacije >= kut45 Then hip = dy / Math.Sin(kut_rotacije_local)
                    If kut_rotacije <= kut45 Then hip = dx / Math.Cos(kut_rotacije_local)
                    If kut_rotacije <= kut315 Then hip = dy / Math.Sin(kut_rotacije_local)
                    If kut_rotacije >= kut315 Then hip = dx / Math.Cos(kut_rotacije_local)
                    If plo_kut_rotacije < kut45 Then hip = dx / Math.Cos(kut_rotacije_local)
                    ' The snapped end replaces the shared second point. The labels, the rings and
                    ' the fittings below are therefore placed at the snapped end, not at the
                    ' cursor.
                    din_pt3_druga_t_crtanje = PolarPoint(din_pt3_prva_t_crtanje, plo_kut_rotacije, hip)
                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = i_boja__jiga
                    draw.Geometry.Draw(myLine_p)

                End If

                ' Snap sector around the base direction plus kut90. With the wraps of the first
                ' and fourth sectors, every direction falls in a sector.
                If kut_rotacije >= plo_kut_rotacije + kut90 And kut_rotacije <= kut90 + plo_kut_rotacije + kut45 Or
kut_rotacije <= kut90 + plo_kut_rotacije And kut_rotacije >= kut90 + plo_kut_rotacije - kut45 Then

                    ' The later If wins here too. The length is dy / Cos(base) while kut_rotacije
                    ' is at most kut135, and dx / Sin(base) above it. With base 0 in the first
                    ' case, a dy of 100 gives a length of 100 in the direction base plus kut90.
                    Dim dx As Double = din_pt3_prva_t_crtanje.X - BasePt.X
                    Dim dy As Double = din_pt3_prva_t_crtanje.Y - BasePt.Y
                    If dx < 0 Then dx = dx * (-1)
                    If dy < 0 Then dy = dy * (-1)
                    Dim hip_left As Double = dx / Math.Cos(kut_rotacije_local)
                    If kut_rotacije >= kut135 Then hip_left = dx / Math.Sin(kut_rotacije_local)
                    If kut_rotacije <= kut135 Then hip_left = dy / Math.Cos(kut_rotacije_local)

                    din_pt3_druga_t_crtanje = PolarPoint(din_pt3_prva_t_crtanje, plo_kut_rotacije + kut90, hip_left)
                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = i_boja__jiga
                    draw.Geometry.Draw(myLine_p)
                End If
                If kut_rotacije >= plo_kut_rotacije + kut180 And kut_rotacije <= kut180 + plo_kut_rotacije + kut45 Or
kut_rotacije <= kut180 + plo_kut_rotacije And kut_rotacije >= kut180 + plo_kut_rotacije - kut45 Then

                    ' This is the third sector, around base plus kut180. The length is dx /
                    ' Cos(base) up to and including kut225, and dy / Sin(base) beyond it. With
                    ' base 0 in the first case, the length is just dx, for example 80 for a cursor
                    ' 80 units away in X.
                    Dim dx As Double = din_pt3_prva_t_crtanje.X - BasePt.X
                    Dim dy As Double = din_pt3_prva_t_crtanje.Y - BasePt.Y
                    If dx < 0 Then dx = dx * (-1)
                    If dy < 0 Then dy = dy * (-1)
                    Dim hip_top As Double = dx / Math.Cos(kut_rotacije_local)
                    If kut_rotacije >= kut225 Then hip_top = dy / Math.Sin(kut_rotacije_local)
                    If kut_rotacije <= kut225 Then hip_top = dx / Math.Cos(kut_rotacije_local)

                    din_pt3_druga_t_crtanje = PolarPoint(din_pt3_prva_t_crtanje, plo_kut_rotacije + kut180, hip_top)
                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = i_boja__jiga
                    draw.Geometry.Draw(myLine_p)
                End If

                ' This is the fourth sector, around base plus kut270. Its third clause catches
                ' small kut_rotacije values that the sector's upper edge reaches only after
                ' wrapping past kut360.
                If kut_rotacije >= plo_kut_rotacije + kut270 And kut_rotacije <= kut270 + plo_kut_rotacije + kut45 Or
 kut_rotacije <= kut270 + plo_kut_rotacije And kut_rotacije >= kut270 + plo_kut_rotacije - kut45 Or
 kut_rotacije <= kut270 + plo_kut_rotacije + kut45 - kut360 Then

                    ' The length is dy / Cos(base) when kut_rotacije lies from kut180 through
                    ' kut315, and dx / Sin(base) otherwise. A direction that passes more than one
                    ' sector test draws one line per sector, and the last of them leaves its end
                    ' in din_pt3_druga_t_crtanje.
                    Dim dx As Double = din_pt3_prva_t_crtanje.X - BasePt.X
                    Dim dy As Double = din_pt3_prva_t_crtanje.Y - BasePt.Y
                    If dx < 0 Then dx = dx * (-1)
                    If dy < 0 Then dy = dy * (-1)
                    Dim hip_right As Double = dx / Math.Cos(kut_rotacije_local)
                    If kut_rotacije >= kut315 Or kut_rotacije < kut180 Then hip_right = dx / Math.Sin(kut_rotacije_local)
                    If kut_rotacije <= kut315 And kut_rotacije >= kut180 Then hip_right = dy / Math.Cos(kut_rotacije_local)
                    din_pt3_druga_t_crtanje = PolarPoint(din_pt3_prva_t_crtanje, plo_kut_rotacije + kut270, hip_right)
                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = i_boja__jiga
                    draw.Geometry.Draw(myLine_p)
                End If
            Else
                ' Without snapping, the preview is simply the segment from the first point to the
                ' cursor.
                myLine_p.StartPoint = din_pt3_prva_t_crtanje
                myLine_p.EndPoint = din_pt3_druga_t_crtanje

                myLine_p.ColorIndex = i_boja__jiga
                draw.Geometry.Draw(myLine_p)
            End If
            ' crtanje teksta
            If JIG_TEKSTA = 1 Then
                ' The checked radio button chooses both the suffix, which is written into the
                ' shared CIJEV_SUFIKS_PROFILA, and the profile number. With none checked, pr_tekst
                ' stays 0 and the suffix keeps its previous value.
                Dim pr_tekst As Double
                If mypalleteWD.RadioButton1.Checked = True Then
                    CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_SAN
                    pr_tekst = SAN_CUR_PROFIL
                End If
                If mypalleteWD.RadioButton2.Checked = True Then
                    CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_TEH
                    pr_tekst = TEH_CUR_PROFIL
                End If
                If mypalleteWD.RadioButton3.Checked = True Then
                    CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_HID
                    pr_tekst = HID_CUR_PROFIL
                End If
                ' This is the plan length, ignoring Z. The label divides it by 100 and rounds to
                ' two places. For example, a segment from (0,0) to (345.678,0) gives 345.68 and
                ' the text L=3.46m.
                Dim px As Double = Math.Pow(din_pt3_prva_t_crtanje.X - din_pt3_druga_t_crtanje.X, 2.0)
                Dim py As Double = Math.Pow(din_pt3_prva_t_crtanje.Y - din_pt3_druga_t_crtanje.Y, 2.0)
                Dim spline_duljina As Double = Math.Sqrt(px + py)
                Dim spline_duljina_dva_dec As Double = Math.Round(spline_duljina, 2)
                Dim spline_duljina_dva_dec_M As Double = Math.Round(spline_duljina / 100, 2)
                Dim spline_tlocrtni_kut_dix As Double
                Dim p1 As New Autodesk.AutoCAD.Geometry.Point2d(
                        din_pt3_prva_t_crtanje.X, din_pt3_prva_t_crtanje.Y)
                Dim p2 As New Autodesk.AutoCAD.Geometry.Point2d(
                        din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)
                ' The angle is read again from the current, possibly snapped, points.
                spline_tlocrtni_kut_dix = p1.GetVectorTo(p2).Angle
                ' An angle within KUT0005 of kut90 or kut270 is raised by KUT0005, which lifts it
                ' strictly above that value. Just under kut90 it therefore moves into the flipped
                ' branch below, and just under kut270 into the unflipped one.
                If spline_tlocrtni_kut_dix < (kut90 + KUT0005) And spline_tlocrtni_kut_dix > (kut90 - KUT0005) Then spline_tlocrtni_kut_dix = spline_tlocrtni_kut_dix + KUT0005
                If spline_tlocrtni_kut_dix < (kut270 + KUT0005) And spline_tlocrtni_kut_dix > (kut270 - KUT0005) Then spline_tlocrtni_kut_dix = spline_tlocrtni_kut_dix + KUT0005
                '**************************************  tekst centar  ********************
                Dim spline_tlocrtna_t_za_tekst As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(din_pt3_prva_t_crtanje, spline_tlocrtni_kut_dix, spline_duljina_dva_dec / 2)
                '****************************   tekst    ORIENTACIJA   prema strani tla  *****************
                If spline_duljina_dva_dec_M >= TEKST_MIN_DULJINA And mypalleteWD.CheckBox2.Checked = True Or
                   spline_duljina_dva_dec_M >= TEKST_MIN_DULJINA And mypalleteWD.CheckBox3.Checked = True Then
                    ' Labels are built only when the length in hundreds reaches TEKST_MIN_DULJINA
                    ' and CheckBox2 or CheckBox3 is on. They are placed around the midpoint, which
                    ' lies half the rounded length from the first point along the label angle.
                    ' This branch takes angles in [0, kut90) and [kut270, 6.29) and sets each text
                    ' rotation equal to the line angle.
                    If spline_tlocrtni_kut_dix >= 0 And spline_tlocrtni_kut_dix < kut90 Or
                   spline_tlocrtni_kut_dix >= kut270 And spline_tlocrtni_kut_dix < 6.29 Then
                        ' The length label's alignment point is 1 unit to the kut90 side of the
                        ' midpoint, and the text is centred and bottom-aligned on it. Its Position
                        ' is 4 units to that side and 35 back along the line.
                        Dim udalj_duz_mm As Double = 1
                        Dim pop_ugaone_tocke As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(spline_tlocrtna_t_za_tekst, kut90 + spline_tlocrtni_kut_dix, udalj_duz_mm)
                        Dim ugaona_tocka As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(PolarPoint(spline_tlocrtna_t_za_tekst, kut90 + spline_tlocrtni_kut_dix, 4), kut0 + spline_tlocrtni_kut_dix, (-35))
                        ISSText1.Position = ugaona_tocka
                        ISSText1.HorizontalMode = TextHorizontalMode.TextCenter
                        ISSText1.VerticalMode = TextVerticalMode.TextBottom
                        ISSText1.AlignmentPoint = pop_ugaone_tocke
                        ISSText1.Rotation = spline_tlocrtni_kut_dix
                        ' The height scales a base of 18 by TEKST_VEL_TEKSTA, so a factor of 0.5
                        ' gives 9. The width factor comes straight from TEKST_SIRINA_TEKSTA.
                        ISSText1.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText1.WidthFactor = TEKST_SIRINA_TEKSTA
                        ISSText1.TextString = "L=" + Math.Round((spline_duljina_dva_dec_M), 2).ToString + "m"
                        ' Color index 4 is fixed for both labels and does not follow i_boja__jiga.
                        ISSText1.ColorIndex = 4
                        ' The profile label goes on the opposite side of the line. Its alignment
                        ' point is 13 units toward -kut90 from the midpoint and then 18 back along
                        ' the line. It is right- and top-aligned, so the text ends at that point.
                        Dim udalj_duz_mm_dva As Double = 13
                        Dim pop_ugaone_tocke_dva As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(spline_tlocrtna_t_za_tekst, (-(kut90)) + spline_tlocrtni_kut_dix, udalj_duz_mm_dva)
                        Dim ugaona_tocka1_dva As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(pop_ugaone_tocke_dva, spline_tlocrtni_kut_dix - 3.14159265, 18)
                        Dim pop_ugaone_tocke1_dva As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(spline_tlocrtna_t_za_tekst, (-(kut90)) + spline_tlocrtni_kut_dix, 24)
                        Dim ugaona_tocka_dva As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(pop_ugaone_tocke1_dva, kut0 + spline_tlocrtni_kut_dix, (-20))
                        ISSText2.Position = ugaona_tocka_dva
                        ISSText2.HorizontalMode = TextHorizontalMode.TextRight
                        ISSText2.VerticalMode = TextVerticalMode.TextTop
                        ISSText2.AlignmentPoint = ugaona_tocka1_dva
                        ISSText2.Rotation = spline_tlocrtni_kut_dix
                        ISSText2.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText2.WidthFactor = TEKST_SIRINA_TEKSTA
                        ' Joins the suffix and the profile number. The number is written with its
                        ' default ToString, so 0 appears when no radio button is checked.
                        ISSText2.TextString = CIJEV_SUFIKS_PROFILA & pr_tekst.ToString
                        ISSText2.ColorIndex = 4
                        ' CheckBox2 shows the length label and CheckBox3 the profile label. Either
                        ' one can be on alone, and both labels are fully built in any case.
                        If mypalleteWD.CheckBox2.Checked = True Then draw.Geometry.Draw(ISSText1)
                        If mypalleteWD.CheckBox3.Checked = True Then draw.Geometry.Draw(ISSText2)
                    Else
                        ' Angles from kut90 up to kut270 land here. Every perpendicular and
                        ' along-line offset is mirrored, and both rotations become the line angle
                        ' minus 3.14159265.
                        Dim udalj_duz_mm As Double = 1

                        Dim pop_ugaone_tocke As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(spline_tlocrtna_t_za_tekst, (-(kut90)) + spline_tlocrtni_kut_dix, udalj_duz_mm)
                        Dim ugaona_tocka_lijeva_dva As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(PolarPoint(spline_tlocrtna_t_za_tekst, (-(kut90)) + spline_tlocrtni_kut_dix, 4), kut0 + spline_tlocrtni_kut_dix, 35.0#)
                        ISSText1.Position = ugaona_tocka_lijeva_dva

                        ISSText1.HorizontalMode = TextHorizontalMode.TextCenter
                        ISSText1.VerticalMode = TextVerticalMode.TextBottom
                        ISSText1.AlignmentPoint = pop_ugaone_tocke
                        ISSText1.Rotation = spline_tlocrtni_kut_dix - 3.14159265
                        ISSText1.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText1.WidthFactor = TEKST_SIRINA_TEKSTA
                        ISSText1.TextString = "L=" + Math.Round((spline_duljina_dva_dec_M), 2).ToString + "m"
                        ISSText1.ColorIndex = 4
                        Dim udalj_duz_mm_dva As Double = 13

                        ' The profile label's alignment point is 13 units off the midpoint at
                        ' angle 1.57079633 plus the line angle, then 18 forward along the line.
                        ' Its Position is 24 units toward kut90 and 20 forward.
                        Dim pop_ugaone_tocke_dva As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(spline_tlocrtna_t_za_tekst, 1.57079633 + spline_tlocrtni_kut_dix, udalj_duz_mm_dva)
                        Dim ugaona_tocka1_dva As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(pop_ugaone_tocke_dva, spline_tlocrtni_kut_dix, 18)
                        Dim pop_ugaone_tocke1_dva As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(spline_tlocrtna_t_za_tekst, kut90 + spline_tlocrtni_kut_dix, 24)
                        Dim ugaona_tocka_desna_dva As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(pop_ugaone_tocke1_dva, kut0 + spline_tlocrtni_kut_dix, 20)
                        ISSText2.Position = ugaona_tocka_desna_dva
                        ISSText2.HorizontalMode = TextHorizontalMode.TextRight
                        ISSText2.VerticalMode = TextVerticalMode.TextTop
                        ISSText2.AlignmentPoint = ugaona_tocka1_dva
                        ISSText2.Rotation = spline_tlocrtni_kut_dix - 3.14159265
                        ISSText2.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText2.WidthFactor = TEKST_SIRINA_TEKSTA
                        ISSText2.TextString = CIJEV_SUFIKS_PROFILA & pr_tekst.ToString
                        ISSText2.ColorIndex = 4
                        ' The same two check boxes control which mirrored label is drawn.
                        If mypalleteWD.CheckBox2.Checked = True Then draw.Geometry.Draw(ISSText1)
                        If mypalleteWD.CheckBox3.Checked = True Then draw.Geometry.Draw(ISSText2)
                    End If
                End If
            End If
        End If
        '*****************************   Dinamički elementi      *******************************
        If din_crt_cijevi = 1 Or din_crt_cijevi = 2 Or din_crt_cijevi = 3 Then
            '    ********************************************************************************************************************************
            If din_dinamicni_gumb = 2 Then '---------------------------------------------------------------------- Kružnica standardna
                ' Mode 2 draws one ring of radius velicina_vertikale around the current end point.
                CIR_C1.Center = din_pt3_druga_t_crtanje
                CIR_C1.Radius = velicina_vertikale
                CIR_C1.ColorIndex = i_boja__jiga
                draw.Geometry.Draw(CIR_C1)
            End If
            '    ********************************************************************************************************************************
            If din_dinamicni_gumb = 3 Then '---------------------------------------------------------------------- Kružnica sa ucicima
                ' Mode 3 draws nine concentric rings at the end point with radii
                ' velicina_vertikale divided by 1, 1.2, 1.4, 1.6, 1.8, 2, 3, 4 and 5. For a value
                ' of 10 the radii are 10, 8.33, 7.14, 6.25, 5.56, 5, 3.33, 2.5 and 2.
                CIR_C1.Center = din_pt3_druga_t_crtanje
                CIR_C1.Radius = velicina_vertikale
                CIR_C1.ColorIndex = i_boja__jiga
                draw.Geometry.Draw(CIR_C1)
                ' crtanje krugova ' kružnice
                CIR_C2.Center = din_pt3_druga_t_crtanje
                CIR_C2.Radius = velicina_vertikale / 1.2
                CIR_C2.ColorIndex = i_boja__jiga
                draw.Geometry.Draw(CIR_C2)
                CIR_C3.Center = din_pt3_druga_t_crtanje
                CIR_C3.Radius = velicina_vertikale / 1.4
                CIR_C3.ColorIndex = i_boja__jiga
                draw.Geometry.Draw(CIR_C3)
                CIR_C4.Center = din_pt3_druga_t_crtanje
                CIR_C4.Radius = velicina_vertikale / 1.6
                CIR_C4.ColorIndex = i_boja__jiga
                draw.Geometry.Draw(CIR_C4)
                CIR_C5.Center = din_pt3_druga_t_crtanje
                CIR_C5.Radius = velicina_vertikale / 1.8
                CIR_C5.ColorIndex = i_boja__jiga
                draw.Geometry.Draw(CIR_C5)
                CIR_C6.Center = din_pt3_druga_t_crtanje
                CIR_C6.Radius = velicina_vertikale / 2
                CIR_C6.ColorIndex = i_boja__jiga
                draw.Geometry.Draw(CIR_C6)
                CIR_C7.Center = din_pt3_druga_t_crtanje
                CIR_C7.Radius = velicina_vertikale / 3
                CIR_C7.ColorIndex = i_boja__jiga
                draw.Geometry.Draw(CIR_C7)
                CIR_C8.Center = din_pt3_druga_t_crtanje
                CIR_C8.Radius = velicina_vertikale / 4
                CIR_C8.ColorIndex = i_boja__jiga
                draw.Geometry.Draw(CIR_C8)
                CIR_C9.Center = din_pt3_druga_t_crtanje
                CIR_C9.Radius = velicina_vertikale / 5
                CIR_C9.ColorIndex = i_boja__jiga
                draw.Geometry.Draw(CIR_C9)
            End If
            '    ********************************************************************************************************************************
            If broj_crtanje_tocke = 1 Then
                If din_dinamicni_gumb = 4 Then   ' Dinamicka prirubnica 
                    Dim P3DPT1 As Point3d = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije - kut180, 8)
                    Dim P3DPT3 As Point3d = PolarPoint(P3DPT1, kut_rotacije + kut90, 6)
                    Dim P3DPT11 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut90, 6)
                    '  Mala prirubnica  

                    Dim P3DPT2S As Point3d = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije - kut180, 20)
                    Dim P3DPT3S As Point3d = PolarPoint(P3DPT1, kut_rotacije + kut90, 2)
                    Dim P3DPT11S As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut90, 2)
                    Dim P3DPT22S As Point3d = PolarPoint(P3DPT2S, kut_rotacije + kut90, 2)
                    Dim P3DPT33S As Point3d = PolarPoint(P3DPT2S, kut_rotacije - kut90, 2)
                    draw.Geometry.WorldLine(din_pt3_prva_t_crtanje, P3DPT3)  ' linija 7 desno
                    draw.Geometry.WorldLine(din_pt3_prva_t_crtanje, P3DPT11)  ' linija 9   lijevo 
                    draw.Geometry.WorldLine(P3DPT3, P3DPT11) ' linija 1 vertikalna 
                    draw.Geometry.WorldLine(P3DPT3S, P3DPT22S)
                    draw.Geometry.WorldLine(P3DPT11S, P3DPT33S)
                    draw.Geometry.WorldLine(P3DPT22S, P3DPT33S)
                End If
                If din_dinamicni_gumb = 5 Then   ' Dinamicka orijentacija
                    ' Mode 5 draws a 0.5 circle at the end point and a short line from 0.5 to 2
                    ' along kut_rotacije - kut180. It adds crossbars 3 units either side at
                    ' distances 2 and 10, joined by crossing diagonals, then a tail from 10 to
                    ' 11.5 and a second 0.5 circle at 12.
                    Dim P3DPT1 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut180, 0.5)
                    Dim P3DPT22 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut180, 2)
                    Dim P3DPT33 As Point3d = PolarPoint(P3DPT22, kut_rotacije - kut90, 3)
                    Dim P3DPT44 As Point3d = PolarPoint(P3DPT22, kut_rotacije - kut270, 3)
                    Dim P3DPT111 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut180, 10)
                    Dim P3DPT333 As Point3d = PolarPoint(P3DPT111, kut_rotacije - kut90, 3)
                    Dim P3DPT444 As Point3d = PolarPoint(P3DPT111, kut_rotacije - kut270, 3)
                    Dim P3DPT5 As Point3d = PolarPoint(P3DPT111, kut_rotacije - kut180, 1.5)
                    Dim P3DPT555 As Point3d = PolarPoint(P3DPT111, kut_rotacije - kut180, 2)
                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)
                    draw.Geometry.WorldLine(P3DPT1, P3DPT22)
                    draw.Geometry.WorldLine(P3DPT33, P3DPT44)
                    draw.Geometry.WorldLine(P3DPT333, P3DPT444)
                    draw.Geometry.WorldLine(P3DPT33, P3DPT444)
                    draw.Geometry.WorldLine(P3DPT44, P3DPT333)
                    draw.Geometry.WorldLine(P3DPT111, P3DPT5)
                    draw.Geometry.Circle(P3DPT555, 0.5, Vector3d.ZAxis)
                End If
                If din_dinamicni_gumb = 6 Then   ' Dinamički obni zasun 
                    ' Mode 6 draws a rectangle from the end point to 50 along kut_rotacije, 7
                    ' units either side. At 25 along it adds a radius-7 circle and a diameter line
                    ' of half-length 6. It also draws three-point arcs of radii 6 down to 1, each
                    ' running through the kut90 side.
                    Dim P3DPT1 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 50) ' vanjski najdalji okrugli zasun
                    Dim P3DPT11 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 25) '  središnji manji okrugli zasun
                    Dim P3DPT2 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut90, 7)
                    Dim P3DPT22 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut270, 7)
                    Dim P3DPT3 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut90, 7)
                    Dim P3DPT33 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut270, 7)
                    draw.Geometry.WorldLine(P3DPT2, P3DPT22)

                    draw.Geometry.WorldLine(P3DPT3, P3DPT33)
                    draw.Geometry.WorldLine(P3DPT33, P3DPT22)
                    draw.Geometry.WorldLine(P3DPT2, P3DPT3)
                    Dim P3DPT4 As Point3d = PolarPoint(P3DPT11, kut_rotacije - kut180, 6) 'manji okrugli
                    Dim P3DPT44 As Point3d = PolarPoint(P3DPT11, kut_rotacije - kut0, 6)  '  središnji manji okrugli
                    Dim P3DPT444 As Point3d = PolarPoint(P3DPT11, kut_rotacije + kut90, 6)  '  središnji manji okrugli
                    draw.Geometry.WorldLine(P3DPT4, P3DPT44)
                    draw.Geometry.CircularArc(P3DPT4, P3DPT444, P3DPT44, ArcType.ArcSimple)

                    Dim P3DPT5 As Point3d = PolarPoint(P3DPT11, kut_rotacije - kut180, 5)
                    Dim P3DPT55 As Point3d = PolarPoint(P3DPT11, kut_rotacije - kut0, 5)
                    Dim P3DPT555 As Point3d = PolarPoint(P3DPT11, kut_rotacije + kut90, 5)
                    draw.Geometry.CircularArc(P3DPT5, P3DPT555, P3DPT55, ArcType.ArcSimple)

                    Dim P3DPT6 As Point3d = PolarPoint(P3DPT11, kut_rotacije - kut180, 4) 'manji okrugli
                    Dim P3DPT66 As Point3d = PolarPoint(P3DPT11, kut_rotacije - kut0, 4)  '  središnji manji okrugli
                    Dim P3DPT666 As Point3d = PolarPoint(P3DPT11, kut_rotacije + kut90, 4)  '  središnji manji okrugli
                    draw.Geometry.CircularArc(P3DPT6, P3DPT666, P3DPT66, ArcType.ArcSimple)

                    Dim P3DPT7 As Point3d = PolarPoint(P3DPT11, kut_rotacije - kut180, 3)
                    Dim P3DPT77 As Point3d = PolarPoint(P3DPT11, kut_rotacije - kut0, 3)
                    Dim P3DPT777 As Point3d = PolarPoint(P3DPT11, kut_rotacije + kut90, 3)
                    draw.Geometry.CircularArc(P3DPT7, P3DPT777, P3DPT77, ArcType.ArcSimple)

                    Dim P3DPT8 As Point3d = PolarPoint(P3DPT11, kut_rotacije - kut180, 2)
                    Dim P3DPT88 As Point3d = PolarPoint(P3DPT11, kut_rotacije - kut0, 2)
                    Dim P3DPT888 As Point3d = PolarPoint(P3DPT11, kut_rotacije + kut90, 2)
                    draw.Geometry.CircularArc(P3DPT8, P3DPT888, P3DPT88, ArcType.ArcSimple)

                    Dim P3DPT9 As Point3d = PolarPoint(P3DPT11, kut_rotacije - kut180, 1)
                    Dim P3DPT99 As Point3d = PolarPoint(P3DPT11, kut_rotacije - kut0, 1)
                    Dim P3DPT999 As Point3d = PolarPoint(P3DPT11, kut_rotacije + kut90, 1)
                    draw.Geometry.CircularArc(P3DPT9, P3DPT999, P3DPT99, ArcType.ArcSimple)
                    draw.Geometry.Circle(P3DPT11, 7, Vector3d.ZAxis)

                End If

                If din_dinamicni_gumb = 7 Then   ' Dinamički Loptasti ventil
                    ' Mode 7 draws a stem of 25 from the end point along kut_rotacije, a crossbar
                    ' 4 units either side at 18, and a 0.5 circle at the end point.
                    Dim P3DPT1 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 25) ' vanjski najdalji okrugli zasun

                    Dim P3DPT33 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 18)
                    Dim P3DPT3 As Point3d = PolarPoint(P3DPT33, kut_rotacije - kut90, 4)
                    Dim P3DPT333 As Point3d = PolarPoint(P3DPT33, kut_rotacije - kut270, 4)

                    draw.Geometry.WorldLine(P3DPT1, din_pt3_druga_t_crtanje)
                    draw.Geometry.WorldLine(P3DPT3, P3DPT333)
                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)
                End If
                If din_dinamicni_gumb = 9 Then   ' Dinamički Leptir ventil
                    ' Mode 9 matches mode 7 except that the stem is split into 0 to 16 and 20 to
                    ' 25 around a radius-2 circle at 18. The crossbar keeps only its parts from 2
                    ' to 4 on each side.
                    Dim P3DPT1 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - 0, 25) ' vanjski najdalji okrugli zasun

                    Dim P3DPT33 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - 0, 18)
                    Dim P3DPT3 As Point3d = PolarPoint(P3DPT33, kut_rotacije - kut90, 4)
                    Dim P3DPT333 As Point3d = PolarPoint(P3DPT33, kut_rotacije - kut270, 4)
                    Dim P3DPT1111 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 20)
                    Dim P3DPT11111 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 16)
                    Dim P3DPT3K As Point3d = PolarPoint(P3DPT33, kut_rotacije - kut90, 2)
                    Dim P3DPT3333 As Point3d = PolarPoint(P3DPT33, kut_rotacije - kut270, 2)
                    draw.Geometry.WorldLine(P3DPT11111, din_pt3_druga_t_crtanje)
                    draw.Geometry.WorldLine(P3DPT1111, P3DPT1)
                    draw.Geometry.WorldLine(P3DPT3K, P3DPT3)
                    draw.Geometry.WorldLine(P3DPT3333, P3DPT333)
                    draw.Geometry.Circle(P3DPT33, 2, Vector3d.ZAxis)
                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)
                End If
                If din_dinamicni_gumb = 10 Then   ' kuglasti ventil
                    ' Mode 10 draws a stem of 25 and a crossbar 4 units either side at 7. The rest
                    ' of the outline starts at the stem's tip and uses fixed angle offsets added
                    ' to kut_rotacije - kut90 with fixed lengths.
                    Dim P3DPT1 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 25)
                    Dim P3DPT11 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 7)
                    Dim P3DPT111 As Point3d = PolarPoint(P3DPT11, kut_rotacije - kut270, 4)
                    Dim P3DPT0 As Point3d = PolarPoint(P3DPT11, kut_rotacije - kut90, 4)

                    Dim P3DPT01 As Point3d = PolarPoint(P3DPT1, kut_rotacije + 2.2340214426 - kut90, 8.0513)
                    Dim P3DPT02 As Point3d = PolarPoint(P3DPT1, kut_rotacije + 0.90757121104 - kut90, 8.0513)
                    Dim P3DPT031 As Point3d = PolarPoint(P3DPT01, kut_rotacije + 0.71558499332 - kut90, 11.48)
                    Dim P3DPT032 As Point3d = PolarPoint(P3DPT031, kut_rotacije + 2.583087293 - kut90, 10.3)
                    Dim P3DPT0321 As Point3d = PolarPoint(P3DPT032, kut_rotacije + 0.92502450356 - kut90, 11.68)

                    draw.Geometry.WorldLine(P3DPT1, din_pt3_druga_t_crtanje)
                    draw.Geometry.WorldLine(P3DPT111, P3DPT0)
                    draw.Geometry.WorldLine(P3DPT1, P3DPT01)
                    draw.Geometry.WorldLine(P3DPT1, P3DPT02)
                    draw.Geometry.WorldLine(P3DPT01, P3DPT02)
                    draw.Geometry.WorldLine(P3DPT01, P3DPT031)
                    draw.Geometry.WorldLine(P3DPT031, P3DPT032)

                    draw.Geometry.WorldLine(P3DPT032, P3DPT0321)
                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)
                End If
                If din_dinamicni_gumb = 13 Then
                    ' Mode 13 is centred on the end point, since the distance is 0. It draws a
                    ' radius-7 circle, a line through the center, and three-point arcs of radii 6
                    ' down to 1. The line and arcs are laid out like mode 6 but turned by kut45.
                    Dim P3DPT1 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 0)
                    Dim P3DPT11 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut180 - kut45, 7)
                    Dim P3DPT2 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut0 - kut45, 7)
                    Dim P3DPT22 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut0 - kut45, 7)

                    draw.Geometry.WorldLine(P3DPT11, P3DPT2)
                    Dim P3DPT3 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut180 - kut45, 6)
                    Dim P3DPT33 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut0 - kut45, 6)
                    Dim P3DPT333 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut90 - kut45, 6)
                    draw.Geometry.CircularArc(P3DPT3, P3DPT333, P3DPT33, ArcType.ArcSimple)
                    Dim P3DPT4 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut180 - kut45, 5)
                    Dim P3DPT44 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut0 - kut45, 5)
                    Dim P3DPT444 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut90 - kut45, 5)
                    draw.Geometry.CircularArc(P3DPT4, P3DPT444, P3DPT44, ArcType.ArcSimple)
                    Dim P3DPT5 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut180 - kut45, 4)
                    Dim P3DPT55 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut0 - kut45, 4)
                    Dim P3DPT555 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut90 - kut45, 4)
                    draw.Geometry.CircularArc(P3DPT5, P3DPT555, P3DPT55, ArcType.ArcSimple)
                    Dim P3DPT6 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut180 - kut45, 3)
                    Dim P3DPT66 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut0 - kut45, 3)
                    Dim P3DPT666 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut90 - kut45, 3)
                    draw.Geometry.CircularArc(P3DPT6, P3DPT666, P3DPT66, ArcType.ArcSimple)

                    Dim P3DPT7 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut180 - kut45, 2)
                    Dim P3DPT77 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut0 - kut45, 2)
                    Dim P3DPT777 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut90 - kut45, 2)
                    draw.Geometry.CircularArc(P3DPT7, P3DPT777, P3DPT77, ArcType.ArcSimple)
                    Dim P3DPT8 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut180 - kut45, 1)
                    Dim P3DPT88 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut0 - kut45, 1)
                    Dim P3DPT888 As Point3d = PolarPoint(P3DPT1, kut_rotacije - kut90 - kut45, 1)
                    draw.Geometry.CircularArc(P3DPT8, P3DPT888, P3DPT88, ArcType.ArcSimple)
                    draw.Geometry.Circle(P3DPT1, 7, Vector3d.ZAxis)
                End If

            End If
        End If

        ' Returning True reports that this frame was drawn here.
        Return True
    End Function


End Class
