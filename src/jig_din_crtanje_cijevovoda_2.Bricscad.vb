' Previews, while the user drags, a segment between two shared points. The preview also shows a
' companion line offset 9 units, cross-shaped connector marks, optional length and profile labels,
' and one of several end symbols chosen by din_dinamicni_gumb. StartJig hands the jig to
' Editor.Drag, which calls WorldDraw on each redraw; WorldDraw reads din_pt3_prva_t_crtanje,
' din_pt3_druga_t_crtanje and the palette controls, and with CheckBox1 on it moves the second
' point onto one of four directions set by the palette angle. WorldDraw also stores kut_rotacije,
' pt_prva, pt_druga and pt_V_TOCKA_1/2 in shared variables, and the circle sets read back the
' pt_V_TOCKA values stored there. After Drag returns, StartJig disposes the preview entities and
' sets the shared flags to 1 on a picked point or to 0 otherwise, detaching the point monitor only
' in the second case.
Imports Bricscad.ApplicationServices
Imports Bricscad.Windows
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.GraphicsInterface
Imports System
Imports System.Math
Imports System.Windows.Forms
Imports Bricscad.EditorInput
Imports Teigha.Colors

''' <summary>
''' DrawJig subclass whose WorldDraw builds the whole preview from shared module-level values and
''' palette controls, redrawing everything on each call rather than keeping state between frames in
''' its own fields.
''' </summary>
Public Class jig_din_crtanje_cijevovoda_2
    Inherits DrawJig

    ''' <summary>
    ''' Read only by the snapping branches of WorldDraw, as the reference point from which the first
    ''' point's X and Y distances are measured.
    ''' </summary>
    Dim BasePt As Point3d
    ''' <summary>
    ''' Holds the result of Drag; StartJig both tests it and returns it to its caller.
    ''' </summary>
    Dim myPR As PromptPointResult

    ''' <summary>
    ''' The preview entities are created once per jig instance. Each WorldDraw call reassigns their
    ''' points, radius and colour before drawing them, so a redraw allocates no new entities.
    ''' </summary>
    Dim myLine1 As New Line
    Dim myLine1_1 As New Line
    Dim myLine2 As New Line
    Dim myLine3 As New Line
    Dim myLine4 As New Line
    Dim myLine5 As New Line
    Dim myLine6 As New Line
    Dim myLine6_1 As New Line
    Dim myLine_p As New Line
    Dim myLine_c As New Line

    ''' <summary>
    ''' CIR1 and CIR2 are radius-1 markers: CIR1 sits at the second point in colour 4, and CIR2 sits
    ''' where the colour-1 marks start.
    ''' </summary>
    Dim CIR1 As New Circle
    Dim CIR2 As New Circle
    Dim CIR3 As New Circle

    ''' <summary>
    ''' Both concentric ring sets of din_dinamicni_gumb 3 use these nine circles. Each is drawn
    ''' around pt_V_TOCKA_1, then recentred and redrawn around pt_V_TOCKA_2. Each Draw call takes
    ''' the entity as it is at that moment, so the recentring does not move the first set.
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
    ''' ISSText1 carries the length label, and ISSText2 and ISSText3 carry the profile label. The
    ''' two profile texts are drawn in colours 4 and 1, the same colours as the main line and its
    ''' companion.
    ''' </summary>
    Dim ISSText1 As New DBText
    Dim ISSText2 As New DBText
    Dim ISSText3 As New DBText

    ''' <summary>
    ''' Runs the drag and then settles the shared flags. A picked point returns at once with the
    ''' flags at 1. Any other status resets the flags, detaches the point monitor, calls
    ''' ispravi_kraj_dvije_linije and disables a palette button before returning the same result.
    ''' </summary>
    Public Function StartJig() As PromptPointResult

        Dim ed As Editor = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        ' Drag blocks while the user moves the cursor, calling WorldDraw for each redraw. It
        ' returns once a point is picked or the prompt ends some other way.
        myPR = ed.Drag(Me)
        ' Once Drag has returned, the preview entities are no longer drawn, so all twenty-five are
        ' disposed before the result is handled.
        For Each ent As Entity In New Entity() {myLine1, myLine1_1, myLine2, myLine3, myLine4, myLine5, myLine6, myLine6_1, myLine_p, myLine_c, CIR1, CIR2, CIR3, CIR_C1, CIR_C2, CIR_C3, CIR_C4, CIR_C5, CIR_C6, CIR_C7, CIR_C8, CIR_C9, ISSText1, ISSText2, ISSText3}
            ent.Dispose()
        Next

        ' On OK the first pass returns. On any other status the loop condition is false
        ' immediately, so the body runs once and control falls through to the cancel path below.
        Do

            If myPR.Status = PromptStatus.OK Then

                ' A picked point sets both shared flags to 1 and returns without detaching the
                ' point monitor or touching the palette button.
                din_crtanje_ident = 1  'vraćam korisnikovu croco vrijednost
                Dim TEMP_PT4 As Point3d = din_pt3_prva_t_crtanje
                Sam_status = 1
                Return myPR

            End If

        Loop While myPR.Status = PromptStatus.OK

        ' Cancel, keyword or error results reset both shared flags to 0.
        din_crtanje_ident = 0 'vraćam korisnikovu croco vrijednost

        Sam_status = 0

        ' Within this method the handler is removed only on this path; after a successful pick it
        ' stays attached.
        RemoveHandler Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.PointMonitor, AddressOf EditorSample_2.OnPointMonitor
        ispravi_kraj_dvije_linije()

        ' In this method Button27 is disabled only when the drag ends without a picked point.
        mypalleteWD.Button27.Enabled = False

        Return myPR


    End Function

    ''' <summary>
    ''' Redraws the preview in two stages selected by broj_crtanje_tocke. Stage 0 draws markers at
    ''' the second point, rotated by the palette angle. Stage 1 draws the segment, its companion
    ''' line, the connector marks and optional labels. When din_crt_cijevi is 1, 2 or 3, the symbol
    ''' for din_dinamicni_gumb is added on top. Besides drawing, the method writes kut_rotacije,
    ''' pt_prva, pt_druga, pt_V_TOCKA_1/2 and, when snapping, din_pt3_druga_t_crtanje.
    ''' </summary>
    Protected Overrides Function WorldDraw(ByVal draw As WorldDraw) As Boolean


        ' dTheta and dRadius both hold the folded palette angle in radians. dRadius is used as an
        ' angle, added to the KUT offsets, and never as a length.
        Dim dTheta As Double
        Dim dRadius As Double
        Dim dTheta_deg As Double

        ' These are reused scratch values. In the snapping branches they hold absolute offsets and
        ' the computed length. In the label block kkk_2 is the direction, kkk_3 the scaled length
        ' and kkk_5 the number printed.
        Dim kkk_1 As Double
        Dim kkk_2 As Double
        Dim kkk_3 As Double
        Dim kkk_4 As Double
        Dim kkk_5 As Double

        Dim kkkint_5 As Integer

        '-----------------------

        Dim VEC1_U_2D As Point2d
        Dim VEC2_U_2D As Point2d
        Dim kkk21 As Double
        Dim kkkint_6 As Double
        Dim kkk6_1 As Double
        Dim kkk7_1 As Double

        Dim pan1 As Double
        Dim pan2 As Double
        Dim toleranca_sire_osi As Double
        Dim kkk25 As Double

        Dim kkk22 As Double

        '------------
        Dim kkk26 As Point3d
        Dim kkk27 As Point3d
        Dim kkk28 As Point3d
        Dim kkk29 As Point3d
        Dim kkk30 As Point3d
        Dim kkk31 As Point3d
        Dim kkk32 As Point3d
        Dim kkk33 As Point3d
        Dim kkk34 As Point3d
        Dim kkk35 As Point3d
        Dim kkk36 As Point3d
        Dim kkk37 As Point3d
        Dim kkk38 As Point3d
        Dim kkk39 As Point3d
        Dim kkk42 As Point3d

        Dim VEC1_U_2D_P As Point2d
        Dim VEC2_U_2D_P As Point2d
        '-----------------------
        Dim pt_p_pr_vert_1_1 As Point3d
        Dim pt_p_pr_vert_1_2 As Point3d
        Dim pt_p_pr_vert_1_3 As Point3d
        Dim pt_p_pr_vert_1_4 As Point3d
        Dim pt_p_pr_vert_1_1_2 As Point3d
        Dim pt_p_pr_vert_1_1_3 As Point3d
        Dim pt_p_pr_vert_1_1_4 As Point3d
        Dim pt_p_pr_vert_1_1_5 As Point3d
        Dim pt_p_pr_vert_1_1_6 As Point3d

        Dim pt_p_pr_vert_2_1_1 As Point3d
        Dim pt_p_pr_vert_2_2_1 As Point3d
        Dim pt_p_pr_vert_2_1 As Point3d
        Dim pt_p_pr_vert_2_2 As Point3d
        Dim pt_p_pr_vert_2_1_2 As Point3d
        Dim pt_p_pr_vert_2_2_2 As Point3d
        Dim pt_p_pr_vert_2_1_3 As Point3d
        Dim pt_p_pr_vert_2_2_3 As Point3d

        Dim pt_p_pr_vert_2_7_8 As Point3d
        Dim pt_p_pr_vert_2_5_1 As Point3d
        Dim pt_p_pr_vert_2_6_1 As Point3d
        Dim pt_p_pr_vert_2_7 As Point3d
        Dim pt_p_pr_vert_2_5 As Point3d
        Dim pt_p_pr_vert_2_6 As Point3d
        Dim pt_p_pr_vert_2_8 As Point3d
        Dim pt_p_pr_vert_2_5_2 As Point3d
        Dim pt_p_pr_vert_2_6_2 As Point3d
        Dim pt_p_pr_vert_2_9 As Point3d
        Dim pt_p_pr_vert_2_5_3 As Point3d
        Dim pt_p_pr_vert_2_6_3 As Point3d

        Dim kkk29_T_pt1 As Point2d
        Dim kkk29_T_pt2 As Point2d


        'CRTANJE LINIJA  U SMJERU PITANJA TEKST

        Dim pt_P1_TMP As Point2d ' prva točka
        Dim pt_P2_TMP As Point2d ' druga točka

        ' Only X and Y are used, so the direction is measured in the XY plane. Vector2d.Angle
        ' returns a value from 0 up to, but not including, 2π, measured anticlockwise from +X.
        pt_P1_TMP = New Point2d(din_pt3_prva_t_crtanje.X, din_pt3_prva_t_crtanje.Y)
        pt_P2_TMP = New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)

        ' kut_rotacije is shared state that is recomputed at the start of every frame. The
        ' snapping branches move din_pt3_druga_t_crtanje only after this line, so kut_rotacije
        ' always reflects the direction before snapping.
        kut_rotacije = pt_P1_TMP.GetVectorTo(pt_P2_TMP).Angle

        ' First stage: only the rotated marker crosses around the second point are shown; no
        ' segment is drawn yet.
        If broj_crtanje_tocke = 0 Then

            ' The palette angle is folded into the range below 90 degrees. 135 becomes 45 and 300
            ' becomes 30. Exact multiples of 90, and anything from 360 up, become 0. A value below
            ' 90, including a negative one, passes unchanged, and 359.5 becomes 89.5.
            dTheta_deg = System.Convert.ToDouble(mypalleteWD.NumericUpDown1.Value)

            If dTheta_deg < 90 Then
                dTheta_deg = dTheta_deg + 0
            End If

            If dTheta_deg = 90 Then
                dTheta_deg = 0
            End If

            If dTheta_deg > 90 And dTheta_deg < 180 Then
                dTheta_deg = dTheta_deg - 90
            End If

            If dTheta_deg = 180 Then
                dTheta_deg = 0
            End If

            If dTheta_deg > 180 And dTheta_deg < 270 Then
                dTheta_deg = dTheta_deg - 180
            End If

            If dTheta_deg = 270 Then
                dTheta_deg = 0
            End If

            If dTheta_deg > 270 And dTheta_deg < 360 Then
                dTheta_deg = dTheta_deg - 270
            End If

            If dTheta_deg >= 360 Then
                dTheta_deg = 0
            End If

            ' Degrees to radians; for example, 30 degrees gives 0.5236.
            dTheta = dTheta_deg * Math.PI / 180
            dRadius = dTheta

            'KRUG--KONEKTORA
            myLine1.StartPoint = din_pt3_druga_t_crtanje
            ' Four 20-unit lines from the second point, at dRadius plus KUT90, KUT0, KUT270 and
            ' KUT180, form a colour-4 cross that turns with the palette angle.
            myLine1.EndPoint = PolarPoint(myLine1.StartPoint, dRadius + KUT90, 20)
            myLine1.ColorIndex = 4
            draw.Geometry.Draw(myLine1)

            myLine2.StartPoint = din_pt3_druga_t_crtanje
            myLine2.EndPoint = PolarPoint(myLine2.StartPoint, dRadius + KUT0, 20)
            myLine2.ColorIndex = 4
            draw.Geometry.Draw(myLine2)

            myLine3.StartPoint = din_pt3_druga_t_crtanje
            myLine3.EndPoint = PolarPoint(myLine3.StartPoint, dRadius + KUT270, 20)
            myLine3.ColorIndex = 4
            draw.Geometry.Draw(myLine3)


            myLine1_1.StartPoint = din_pt3_druga_t_crtanje
            myLine1_1.EndPoint = PolarPoint(myLine1_1.StartPoint, dRadius + KUT180, 20)
            myLine1_1.ColorIndex = 4
            draw.Geometry.Draw(myLine1_1)


            CIR1.Center = din_pt3_druga_t_crtanje
            CIR1.Radius = 1
            CIR1.ColorIndex = 4
            draw.Geometry.Draw(CIR1)


            '-------------------

            Dim kkk As Point3d

            ' kkk2 is reached by two 9-unit steps, along dRadius+KUT180 and then dRadius+KUT270,
            ' so the colour-1 cross sits diagonally off the second point in the cross's own frame.
            kkk = PolarPoint(din_pt3_druga_t_crtanje, dRadius + KUT180, 9)
            Dim kkk2 As Point3d
            kkk2 = PolarPoint(kkk, dRadius + KUT270, 9)

            'KONEKTOR U KUTU 1
            myLine4.StartPoint = PolarPoint(kkk2, dRadius + KUT180, 0)
            myLine4.EndPoint = PolarPoint(myLine4.StartPoint, dRadius + KUT90, 20)
            myLine4.ColorIndex = 1
            draw.Geometry.Draw(myLine4)

            'KONEKTOR U KUTU 2
            myLine5.StartPoint = PolarPoint(kkk2, dRadius + KUT180, 0)
            myLine5.EndPoint = PolarPoint(myLine5.StartPoint, dRadius + KUT0, 20)
            myLine5.ColorIndex = 1
            draw.Geometry.Draw(myLine5)

            'KONEKTOR U KUTU 3
            myLine6.StartPoint = PolarPoint(kkk2, dRadius + KUT180, 0)
            myLine6.EndPoint = PolarPoint(myLine6.StartPoint, dRadius + KUT270, 20)
            myLine6.ColorIndex = 1
            draw.Geometry.Draw(myLine6)

            'KONEKTOR U KUTU 4
            myLine6_1.StartPoint = PolarPoint(kkk2, dRadius + KUT180, 0)
            myLine6_1.EndPoint = PolarPoint(myLine6_1.StartPoint, dRadius + KUT180, 20)
            myLine6_1.ColorIndex = 1
            draw.Geometry.Draw(myLine6_1)

            CIR2.Center = myLine6.StartPoint
            CIR2.Radius = 1
            CIR2.ColorIndex = 1
            draw.Geometry.Draw(CIR2)
            ' The colour is reset only after Draw, so this frame shows CIR2 in colour 1, and the
            ' entity keeps colour 7 until its next assignment.
            CIR2.ColorIndex = 7

        End If



        '################################################################################################################################################################
        '################################################################################################################################################################

        If broj_crtanje_tocke = 1 Then

            ' With CheckBox1 checked, the segment is forced onto one of four directions spaced by
            ' KUT90 from the palette angle. The shared second point is overwritten with the
            ' snapped result.
            If mypalleteWD.CheckBox1.Checked = True Then

                ' The same folding as in the first stage: the palette angle is reduced below 90
                ' degrees and converted to radians.
                dTheta_deg = System.Convert.ToDouble(mypalleteWD.NumericUpDown1.Value)

                If dTheta_deg < 90 Then
                    dTheta_deg = dTheta_deg + 0
                End If

                If dTheta_deg = 90 Then
                    dTheta_deg = 0
                End If

                If dTheta_deg > 90 And dTheta_deg < 180 Then
                    dTheta_deg = dTheta_deg - 90
                End If

                If dTheta_deg = 180 Then
                    dTheta_deg = 0
                End If

                If dTheta_deg > 180 And dTheta_deg < 270 Then
                    dTheta_deg = dTheta_deg - 180
                End If

                If dTheta_deg = 270 Then
                    dTheta_deg = 0
                End If

                If dTheta_deg > 270 And dTheta_deg < 360 Then
                    dTheta_deg = dTheta_deg - 270
                End If

                If dTheta_deg >= 360 Then
                    dTheta_deg = 0
                End If

                dTheta = dTheta_deg * Math.PI / 180
                dRadius = dTheta


                'presljakavanje točaka kouedga touke na drugu točku prvog crtanja prva točka prvog crtanja------------------------------------------ 

                If kut_rotacije >= dRadius And kut_rotacije <= dRadius + KUT45 Or kut_rotacije <= dRadius And kut_rotacije >= dRadius - KUT45 Or kut_rotacije >= KUT360 + dRadius - KUT45 And kut_rotacije <= KUT360 + dRadius + KUT45 Then

                    ' The lengths come from the first point's offsets from BasePt, not from the
                    ' cursor, made absolute. A first point at (130, 40) against BasePt at (100,
                    ' 60) gives kkk_1 = 30 and kkk_2 = 20.
                    kkk_1 = din_pt3_prva_t_crtanje.X - BasePt.X
                    kkk_2 = din_pt3_prva_t_crtanje.Y - BasePt.Y
                    If kkk_1 < 0 Then kkk_1 = kkk_1 * -1
                    If kkk_2 < 0 Then kkk_2 = kkk_2 * -1

                    kkk_3 = kkk_1
                    kkk_5 = kkk_3 / Math.Cos(dRadius)

                    ' The last true assignment wins. One of the two KUT315 tests always holds, so
                    ' the KUT45 pair never decides, and a dRadius below KUT45 forces the cosine
                    ' form. The result is kkk_1/cos(dRadius) when dRadius is below KUT45 or
                    ' kut_rotacije is at least KUT315, and kkk_2/sin(dRadius) otherwise. For
                    ' example, kkk_1 = 30 with dRadius = 0.5236 gives 30/0.866 = 34.64.
                    If kut_rotacije >= KUT45 Then kkk_3 = kkk_2 : kkk_5 = kkk_3 / Math.Sin(dRadius)
                    If kut_rotacije <= KUT45 Then kkk_3 = kkk_1 : kkk_5 = kkk_3 / Math.Cos(dRadius)

                    If kut_rotacije <= KUT315 Then kkk_3 = kkk_2 : kkk_5 = kkk_3 / Math.Sin(dRadius)
                    If kut_rotacije >= KUT315 Then kkk_3 = kkk_1 : kkk_5 = kkk_3 / Math.Cos(dRadius)

                    If dRadius < KUT45 Then kkk_3 = kkk_1 : kkk_5 = kkk_3 / Math.Cos(dRadius)

                    ' The second point is replaced by the point kkk_5 units along dRadius from the
                    ' first point. Everything drawn afterwards, and any later reader of the shared
                    ' point, sees the snapped position.
                    din_pt3_druga_t_crtanje = PolarPoint(din_pt3_prva_t_crtanje, dRadius, kkk_5)
                    ' pt_prva and pt_druga are the ends of the companion line, each 9 units from
                    ' its main-line end on the kut_rotacije-KUT90 side. The offset therefore
                    ' follows the cursor direction rather than the snapped one.
                    pt_prva = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije - KUT90, 9)
                    pt_druga = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - KUT90, 9)

                    ' pt_V_TOCKA_1 and pt_V_TOCKA_2 are the centres later used by the circle sets
                    ' for buttons 2 and 3. For button 3 without flip, both centres move 4.5 along
                    ' kut_rotacije. With FLIP_JIG, the first moves 4.5 sideways, halfway toward
                    ' the companion line, and the second lies 9 beyond it along
                    ' kut_rotacije-KUT180.
                    If din_dinamicni_gumb = 3 Then
                        If FLIP_JIG = 0 Then
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije, 4.5)
                        Else
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - KUT90, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_V_TOCKA_1, kut_rotacije - KUT180, 9)
                        End If

                    End If

                    ' For buttons 8, 11 and 12 only pt_V_TOCKA_1 is set, halfway between the main
                    ' end and the companion end; pt_V_TOCKA_2 keeps its earlier value.
                    If din_dinamicni_gumb = 8 Or din_dinamicni_gumb = 11 Or din_dinamicni_gumb = 12 Then

                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - KUT90, 4.5)

                    End If

                    ' For button 2 the centres come from PolarPoint on the two line ends with
                    ' distance 0.
                    If din_dinamicni_gumb = 2 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije, 0)
                        pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije, 0)
                    End If

                    ' The main line is drawn in colour 4, from the first point to the snapped
                    ' second point, and the companion line in colour 1.
                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)

                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

                    'KRUG--KONEKTORA
                    myLine1.StartPoint = din_pt3_druga_t_crtanje
                    myLine1.EndPoint = PolarPoint(myLine1.StartPoint, kut_rotacije + KUT90, 20)
                    myLine1.ColorIndex = 4
                    draw.Geometry.Draw(myLine1)

                    myLine2.StartPoint = din_pt3_druga_t_crtanje
                    myLine2.EndPoint = PolarPoint(myLine2.StartPoint, kut_rotacije + KUT0, 20)
                    myLine2.ColorIndex = 4
                    draw.Geometry.Draw(myLine2)

                    myLine3.StartPoint = din_pt3_druga_t_crtanje
                    myLine3.EndPoint = PolarPoint(myLine3.StartPoint, kut_rotacije + KUT270, 20)
                    myLine3.ColorIndex = 4
                    draw.Geometry.Draw(myLine3)


                    CIR1.Center = din_pt3_druga_t_crtanje
                    CIR1.Radius = 1
                    CIR1.ColorIndex = 4
                    draw.Geometry.Draw(CIR1)


                    'KONEKTOR U KUTU 1
                    myLine4.StartPoint = PolarPoint(pt_druga, kut_rotacije + KUT180, 9)
                    myLine4.EndPoint = PolarPoint(myLine4.StartPoint, kut_rotacije + KUT90, 20)
                    myLine4.ColorIndex = 1
                    draw.Geometry.Draw(myLine4)

                    'KONEKTOR U KUTU 2
                    myLine5.StartPoint = PolarPoint(pt_druga, kut_rotacije + KUT180, 9)
                    myLine5.EndPoint = PolarPoint(myLine5.StartPoint, kut_rotacije + KUT0, 20)
                    myLine5.ColorIndex = 1
                    draw.Geometry.Draw(myLine5)

                    'KONEKTOR U KUTU 3
                    myLine6.StartPoint = PolarPoint(pt_druga, kut_rotacije + KUT180, 9)
                    myLine6.EndPoint = PolarPoint(myLine6.StartPoint, kut_rotacije + KUT270, 20)
                    myLine6.ColorIndex = 1
                    draw.Geometry.Draw(myLine6)

                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)
                    CIR2.ColorIndex = 7

                End If

                ' Second sector: within KUT45 either side of dRadius+KUT90.
                If kut_rotacije >= dRadius + KUT90 And kut_rotacije <= KUT90 + dRadius + KUT45 Or kut_rotacije <= KUT90 + dRadius And kut_rotacije >= KUT90 + dRadius - KUT45 Then

                    kkk_1 = din_pt3_prva_t_crtanje.X - BasePt.X
                    kkk_2 = din_pt3_prva_t_crtanje.Y - BasePt.Y
                    If kkk_1 < 0 Then kkk_1 = kkk_1 * -1
                    If kkk_2 < 0 Then kkk_2 = kkk_2 * -1

                    ' Here a kut_rotacije of at least KUT135 gives kkk_1/sin(dRadius), and
                    ' anything else gives kkk_2/cos(dRadius). At exactly KUT135 the later cosine
                    ' form wins. The point is then placed along dRadius+KUT90.
                    kkk_4 = kkk_1
                    kkk_5 = kkk_4 / Math.Cos(dRadius)

                    If kut_rotacije >= KUT135 Then kkk_4 = kkk_1 : kkk_5 = kkk_4 / Math.Sin(dRadius)
                    If kut_rotacije <= KUT135 Then kkk_4 = kkk_2 : kkk_5 = kkk_4 / Math.Cos(dRadius)

                    din_pt3_druga_t_crtanje = PolarPoint(din_pt3_prva_t_crtanje, dRadius + KUT90, kkk_5)
                    ' In this sector and the third, the companion is offset on the
                    ' kut_rotacije+KUT90 side.
                    pt_prva = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije + KUT90, 9)
                    pt_druga = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + KUT90, 9)

                    ' The centres play the same roles as in the first sector. The along-line shift
                    ' here goes toward kut_rotacije-KUT180, and the flipped shift toward
                    ' kut_rotacije+KUT90.
                    If din_dinamicni_gumb = 3 Then
                        If FLIP_JIG = 0 Then
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - KUT180, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije - KUT180, 4.5)
                        Else
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + KUT90, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_V_TOCKA_1, kut_rotacije - KUT180, 9)
                        End If

                    End If


                    If din_dinamicni_gumb = 8 Or din_dinamicni_gumb = 11 Or din_dinamicni_gumb = 12 Then

                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + KUT90, 4.5)

                    End If

                    If din_dinamicni_gumb = 2 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - KUT180, 0)
                        pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije - KUT180, 0)
                    End If

                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)

                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

                    'KRUG--KONEKTORA
                    myLine1.StartPoint = din_pt3_druga_t_crtanje
                    myLine1.EndPoint = PolarPoint(myLine1.StartPoint, kut_rotacije + KUT90, 20)
                    myLine1.ColorIndex = 4
                    draw.Geometry.Draw(myLine1)

                    myLine2.StartPoint = din_pt3_druga_t_crtanje
                    myLine2.EndPoint = PolarPoint(myLine2.StartPoint, kut_rotacije + KUT0, 20)
                    myLine2.ColorIndex = 4
                    draw.Geometry.Draw(myLine2)

                    myLine3.StartPoint = din_pt3_druga_t_crtanje
                    myLine3.EndPoint = PolarPoint(myLine3.StartPoint, kut_rotacije + KUT270, 20)
                    myLine3.ColorIndex = 4
                    draw.Geometry.Draw(myLine3)


                    CIR1.Center = din_pt3_druga_t_crtanje
                    CIR1.Radius = 1
                    CIR1.ColorIndex = 4
                    draw.Geometry.Draw(CIR1)


                    'KONEKTOR U KUTU 1
                    myLine4.StartPoint = PolarPoint(pt_druga, kut_rotacije + KUT180, 9)
                    myLine4.EndPoint = PolarPoint(myLine4.StartPoint, kut_rotacije + KUT90, 20)
                    myLine4.ColorIndex = 1
                    draw.Geometry.Draw(myLine4)

                    'KONEKTOR U KUTU 2
                    myLine5.StartPoint = PolarPoint(pt_druga, kut_rotacije + KUT180, 9)
                    myLine5.EndPoint = PolarPoint(myLine5.StartPoint, kut_rotacije + KUT0, 20)
                    myLine5.ColorIndex = 1
                    draw.Geometry.Draw(myLine5)

                    'KONEKTOR U KUTU 3
                    myLine6.StartPoint = PolarPoint(pt_druga, kut_rotacije + KUT180, 9)
                    myLine6.EndPoint = PolarPoint(myLine6.StartPoint, kut_rotacije + KUT270, 20)
                    myLine6.ColorIndex = 1
                    draw.Geometry.Draw(myLine6)

                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)
                    CIR2.ColorIndex = 7

                End If


                ' Third sector, around dRadius+KUT180. A kut_rotacije from KUT225 up gives
                ' kkk_2/sin(dRadius), and below that kkk_1/cos(dRadius). On a tie the cosine form
                ' wins again.
                If kut_rotacije >= dRadius + KUT180 And kut_rotacije <= KUT180 + dRadius + KUT45 Or kut_rotacije <= KUT180 + dRadius And kut_rotacije >= KUT180 + dRadius - KUT45 Then

                    kkk_1 = din_pt3_prva_t_crtanje.X - BasePt.X
                    kkk_2 = din_pt3_prva_t_crtanje.Y - BasePt.Y
                    If kkk_1 < 0 Then kkk_1 = kkk_1 * -1
                    If kkk_2 < 0 Then kkk_2 = kkk_2 * -1

                    kkk_4 = kkk_1
                    kkk_5 = kkk_4 / Math.Cos(dRadius)

                    If kut_rotacije >= KUT225 Then kkk_4 = kkk_2 : kkk_5 = kkk_4 / Math.Sin(dRadius)
                    If kut_rotacije <= KUT225 Then kkk_4 = kkk_1 : kkk_5 = kkk_4 / Math.Cos(dRadius)

                    din_pt3_druga_t_crtanje = PolarPoint(din_pt3_prva_t_crtanje, dRadius + KUT180, kkk_5)
                    pt_prva = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije + KUT90, 9)
                    pt_druga = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + KUT90, 9)

                    If din_dinamicni_gumb = 3 Then
                        If FLIP_JIG = 0 Then
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + KUT180, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije + KUT180, 4.5)
                        Else
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + KUT90, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_V_TOCKA_1, kut_rotacije, 9)
                        End If

                    End If

                    If din_dinamicni_gumb = 8 Or din_dinamicni_gumb = 11 Or din_dinamicni_gumb = 12 Then

                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + KUT90, 4.5)

                    End If

                    If din_dinamicni_gumb = 2 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + KUT180, 0)
                        pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije + KUT180, 0)
                    End If

                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)

                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

                    'KRUG--KONEKTORA
                    myLine1.StartPoint = din_pt3_druga_t_crtanje
                    myLine1.EndPoint = PolarPoint(myLine1.StartPoint, kut_rotacije + KUT90, 20)
                    myLine1.ColorIndex = 4
                    draw.Geometry.Draw(myLine1)

                    myLine2.StartPoint = din_pt3_druga_t_crtanje
                    myLine2.EndPoint = PolarPoint(myLine2.StartPoint, kut_rotacije + KUT0, 20)
                    myLine2.ColorIndex = 4
                    draw.Geometry.Draw(myLine2)

                    myLine3.StartPoint = din_pt3_druga_t_crtanje
                    myLine3.EndPoint = PolarPoint(myLine3.StartPoint, kut_rotacije + KUT270, 20)
                    myLine3.ColorIndex = 4
                    draw.Geometry.Draw(myLine3)


                    CIR1.Center = din_pt3_druga_t_crtanje
                    CIR1.Radius = 1
                    CIR1.ColorIndex = 4
                    draw.Geometry.Draw(CIR1)


                    'KONEKTOR U KUTU 1
                    myLine4.StartPoint = PolarPoint(pt_druga, kut_rotacije + KUT0, 9)
                    myLine4.EndPoint = PolarPoint(myLine4.StartPoint, kut_rotacije + KUT90, 20)
                    myLine4.ColorIndex = 1
                    draw.Geometry.Draw(myLine4)

                    'KONEKTOR U KUTU 2
                    myLine5.StartPoint = PolarPoint(pt_druga, kut_rotacije + KUT0, 9)
                    myLine5.EndPoint = PolarPoint(myLine5.StartPoint, kut_rotacije + KUT0, 20)
                    myLine5.ColorIndex = 1
                    draw.Geometry.Draw(myLine5)

                    'KONEKTOR U KUTU 3
                    myLine6.StartPoint = PolarPoint(pt_druga, kut_rotacije + KUT0, 9)
                    myLine6.EndPoint = PolarPoint(myLine6.StartPoint, kut_rotacije + KUT270, 20)
                    myLine6.ColorIndex = 1
                    draw.Geometry.Draw(myLine6)

                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)
                    CIR2.ColorIndex = 7

                End If

                ' Fourth sector, around dRadius+270. Its part past 2π is taken by the last test,
                ' as directions from 0 up to dRadius-45.
                If kut_rotacije >= dRadius + KUT270 And kut_rotacije <= KUT270 + dRadius + KUT45 Or kut_rotacije <= KUT270 + dRadius And kut_rotacije >= KUT270 + dRadius - KUT45 Or kut_rotacije <= dRadius - KUT45 Then

                    kkk_1 = din_pt3_prva_t_crtanje.X - BasePt.X
                    kkk_2 = din_pt3_prva_t_crtanje.Y - BasePt.Y
                    If kkk_1 < 0 Then kkk_1 = kkk_1 * -1
                    If kkk_2 < 0 Then kkk_2 = kkk_2 * -1

                    ' Here a kut_rotacije from KUT315 up, or below KUT180, gives
                    ' kkk_1/sin(dRadius); from KUT180 to KUT315 it gives kkk_2/cos(dRadius). At
                    ' exactly KUT315 both tests hold and the later cosine form wins. The point
                    ' goes along dRadius+KUT270.
                    kkk_3 = kkk_1
                    kkk_5 = kkk_3 / Math.Cos(dRadius)

                    If kut_rotacije >= KUT315 Or kut_rotacije < KUT180 Then kkk_3 = kkk_1 : kkk_5 = kkk_3 / Math.Sin(dRadius)
                    If kut_rotacije <= KUT315 And kut_rotacije >= KUT180 Then kkk_3 = kkk_2 : kkk_5 = kkk_3 / Math.Cos(dRadius)


                    din_pt3_druga_t_crtanje = PolarPoint(din_pt3_prva_t_crtanje, dRadius + KUT270, kkk_5)
                    ' As in the first sector, the companion is offset on the kut_rotacije-KUT90
                    ' side.
                    pt_prva = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije - KUT90, 9)
                    pt_druga = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - KUT90, 9)

                    If din_dinamicni_gumb = 3 Then
                        If FLIP_JIG = 0 Then
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije, 4.5)
                        Else
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - KUT90, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_V_TOCKA_1, kut_rotacije, 9)
                        End If

                    End If

                    If din_dinamicni_gumb = 8 Or din_dinamicni_gumb = 11 Or din_dinamicni_gumb = 12 Then

                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - KUT90, 4.5)

                    End If

                    If din_dinamicni_gumb = 2 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije, 0)
                        pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije, 0)
                    End If

                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje

                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)

                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

                    'KRUG--KONEKTORA
                    myLine1.StartPoint = din_pt3_druga_t_crtanje
                    myLine1.EndPoint = PolarPoint(myLine1.StartPoint, kut_rotacije + KUT90, 20)
                    myLine1.ColorIndex = 4
                    draw.Geometry.Draw(myLine1)

                    myLine2.StartPoint = din_pt3_druga_t_crtanje
                    myLine2.EndPoint = PolarPoint(myLine2.StartPoint, kut_rotacije + KUT0, 20)
                    myLine2.ColorIndex = 4
                    draw.Geometry.Draw(myLine2)

                    myLine3.StartPoint = din_pt3_druga_t_crtanje
                    myLine3.EndPoint = PolarPoint(myLine3.StartPoint, kut_rotacije + KUT270, 20)
                    myLine3.ColorIndex = 4
                    draw.Geometry.Draw(myLine3)


                    CIR1.Center = din_pt3_druga_t_crtanje
                    CIR1.Radius = 1
                    CIR1.ColorIndex = 4
                    draw.Geometry.Draw(CIR1)


                    'KONEKTOR U KUTU 1
                    myLine4.StartPoint = PolarPoint(pt_druga, kut_rotacije + KUT0, 9)
                    myLine4.EndPoint = PolarPoint(myLine4.StartPoint, kut_rotacije + KUT90, 20)
                    myLine4.ColorIndex = 1
                    draw.Geometry.Draw(myLine4)

                    'KONEKTOR U KUTU 2
                    myLine5.StartPoint = PolarPoint(pt_druga, kut_rotacije + KUT0, 9)
                    myLine5.EndPoint = PolarPoint(myLine5.StartPoint, kut_rotacije + KUT0, 20)
                    myLine5.ColorIndex = 1
                    draw.Geometry.Draw(myLine5)

                    'KONEKTOR U KUTU 3
                    myLine6.StartPoint = PolarPoint(pt_druga, kut_rotacije + KUT0, 9)
                    myLine6.EndPoint = PolarPoint(myLine6.StartPoint, kut_rotacije + KUT270, 20)
                    myLine6.ColorIndex = 1
                    draw.Geometry.Draw(myLine6)

                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)
                    CIR2.ColorIndex = 7

                End If
            Else

                ' Without snapping the second point is left as it is. Only the side of the
                ' companion line and the mark directions are derived from the segment's direction.
                VEC1_U_2D = New Point2d(din_pt3_prva_t_crtanje.X, din_pt3_prva_t_crtanje.Y)
                VEC2_U_2D = New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)
                kkk21 = VEC1_U_2D.GetVectorTo(VEC2_U_2D).Angle

                ' A direction within KUT0005 of KUT90 or KUT270 is pushed up by KUT0005, so it
                ' lands strictly above that bound. Jitter around vertical therefore cannot flip
                ' the half chosen below. The shifted angle also feeds the offsets, so the marks
                ' tilt by that small amount.
                If kkk21 < KUT90 + KUT0005 And kkk21 > KUT90 - KUT0005 Then
                    kkk21 = kkk21 + KUT0005
                End If

                If kkk21 < KUT270 + KUT0005 And kkk21 > KUT270 - KUT0005 Then
                    kkk21 = kkk21 + KUT0005

                End If

                kkkint_5 = 2
                If kkk21 >= 0 And kkk21 < KUT90 Or kkk21 >= KUT270 And kkk21 < 6.29 Then kkkint_5 = 1
                kkk6_1 = KUT90 + kkk21 : kkk7_1 = kkk21

                ' The right half runs from 0 to below KUT90 and from KUT270 up; 6.29 only bounds
                ' the range above 2π. The right half pairs offset kkk21-KUT90 with mark angle
                ' kkk21-KUT180, and the left half uses kkk21+KUT90 and kkk21. A segment and its
                ' reverse fall in opposite halves and get the same offset and mark angles, so the
                ' companion stays on the same side.
                If kkk21 >= 0 And kkk21 < KUT90 Or kkk21 >= KUT270 And kkk21 < 6.29 Then
                    kkk6_1 = -KUT90 + kkk21 : kkk7_1 = kkk21 - KUT180
                Else
                    kkk6_1 = KUT90 + kkk21 : kkk7_1 = kkk21

                End If

                ' The companion's ends lie 9 units along kkk6_1 from each end of the main line.
                pt_prva = PolarPoint(din_pt3_prva_t_crtanje, kkk6_1, 9)
                pt_druga = PolarPoint(din_pt3_druga_t_crtanje, kkk6_1, 9)

                ' These set the same circle-set centres as in the snapping branch, but measured
                ' from kkk7_1.
                If din_dinamicni_gumb = 3 Then
                    If FLIP_JIG = 0 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kkk7_1, 4.5)
                        pt_V_TOCKA_2 = PolarPoint(pt_druga, kkk7_1, 4.5)
                    Else
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kkk7_1 + KUT90, 4.5)
                        pt_V_TOCKA_2 = PolarPoint(pt_V_TOCKA_1, kkk7_1, 9)
                    End If

                    '-----------------

                End If

                If din_dinamicni_gumb = 8 Or din_dinamicni_gumb = 11 Or din_dinamicni_gumb = 12 Then

                    pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kkk7_1 + KUT90, 4.5)

                End If

                If din_dinamicni_gumb = 2 Then
                    pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kkk7_1, 0)
                    pt_V_TOCKA_2 = PolarPoint(pt_druga, kkk7_1, 0)
                End If

                ' The two FLIP_JIG variants differ only in where the colour-1 marks start. Without
                ' flip they start 9 units from pt_druga along kkk7_1; with flip, along
                ' kkk7_1+KUT180. The connector cross here uses KUT180 where the snapping branches
                ' use KUT0.
                If FLIP_JIG = 0 Then

                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)

                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

                    'KRUG--KONEKTORA
                    myLine1.StartPoint = din_pt3_druga_t_crtanje
                    myLine1.EndPoint = PolarPoint(myLine1.StartPoint, kkk7_1 + KUT90, 20)
                    myLine1.ColorIndex = 4
                    draw.Geometry.Draw(myLine1)

                    myLine2.StartPoint = din_pt3_druga_t_crtanje
                    myLine2.EndPoint = PolarPoint(myLine2.StartPoint, kkk7_1 + KUT180, 20)
                    myLine2.ColorIndex = 4
                    draw.Geometry.Draw(myLine2)

                    myLine3.StartPoint = din_pt3_druga_t_crtanje
                    myLine3.EndPoint = PolarPoint(myLine3.StartPoint, kkk7_1 + KUT270, 20)
                    myLine3.ColorIndex = 4
                    draw.Geometry.Draw(myLine3)


                    CIR1.Center = din_pt3_druga_t_crtanje
                    CIR1.Radius = 1
                    CIR1.ColorIndex = 4
                    draw.Geometry.Draw(CIR1)


                    'KONEKTOR U KUTU 1
                    myLine4.StartPoint = PolarPoint(pt_druga, kkk7_1 + KUT0, 9)
                    myLine4.EndPoint = PolarPoint(myLine4.StartPoint, kkk7_1 + KUT90, 20)
                    myLine4.ColorIndex = 1
                    draw.Geometry.Draw(myLine4)

                    'KONEKTOR U KUTU 2
                    myLine5.StartPoint = PolarPoint(pt_druga, kkk7_1 + KUT0, 9)
                    myLine5.EndPoint = PolarPoint(myLine5.StartPoint, kkk7_1 + KUT180, 20)
                    myLine5.ColorIndex = 1
                    draw.Geometry.Draw(myLine5)

                    'KONEKTOR U KUTU 3
                    myLine6.StartPoint = PolarPoint(pt_druga, kkk7_1 + KUT0, 9)
                    myLine6.EndPoint = PolarPoint(myLine6.StartPoint, kkk7_1 + KUT270, 20)
                    myLine6.ColorIndex = 1
                    draw.Geometry.Draw(myLine6)

                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)
                    CIR2.ColorIndex = 7

                Else

                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)

                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

                    'KRUG--KONEKTORA
                    myLine1.StartPoint = din_pt3_druga_t_crtanje
                    myLine1.EndPoint = PolarPoint(myLine1.StartPoint, kkk7_1 + KUT90, 20)
                    myLine1.ColorIndex = 4
                    draw.Geometry.Draw(myLine1)

                    myLine2.StartPoint = din_pt3_druga_t_crtanje
                    myLine2.EndPoint = PolarPoint(myLine2.StartPoint, kkk7_1 + KUT180, 20)
                    myLine2.ColorIndex = 4
                    draw.Geometry.Draw(myLine2)

                    myLine3.StartPoint = din_pt3_druga_t_crtanje
                    myLine3.EndPoint = PolarPoint(myLine3.StartPoint, kkk7_1 + KUT270, 20)
                    myLine3.ColorIndex = 4
                    draw.Geometry.Draw(myLine3)


                    CIR1.Center = din_pt3_druga_t_crtanje
                    CIR1.Radius = 1
                    CIR1.ColorIndex = 4
                    draw.Geometry.Draw(CIR1)


                    'KONEKTOR U KUTU 1
                    myLine4.StartPoint = PolarPoint(pt_druga, kkk7_1 + KUT180, 9)
                    myLine4.EndPoint = PolarPoint(myLine4.StartPoint, kkk7_1 + KUT90, 20)
                    myLine4.ColorIndex = 1
                    draw.Geometry.Draw(myLine4)

                    'KONEKTOR U KUTU 2
                    myLine5.StartPoint = PolarPoint(pt_druga, kkk7_1 + KUT180, 9)
                    myLine5.EndPoint = PolarPoint(myLine5.StartPoint, kkk7_1 + KUT180, 20)
                    myLine5.ColorIndex = 1
                    draw.Geometry.Draw(myLine5)

                    'KONEKTOR U KUTU 3
                    myLine6.StartPoint = PolarPoint(pt_druga, kkk7_1 + KUT180, 9)
                    myLine6.EndPoint = PolarPoint(myLine6.StartPoint, kkk7_1 + KUT270, 20)
                    myLine6.ColorIndex = 1
                    draw.Geometry.Draw(myLine6)

                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)
                    CIR2.ColorIndex = 7

                End If

            End If

            '_______________________________________________________________________________________________________________________________

            If JIG_TEKSTA = 1 Then ' ukljuceno crtanje tekstova

                If mypalleteWD.RadioButton1.Checked = True Then
                    CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_SAN
                    kkkint_6 = SAN_CUR_PROFIL
                End If

                If mypalleteWD.RadioButton2.Checked = True Then
                    CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_TEH
                    kkkint_6 = TEH_CUR_PROFIL
                End If

                ' kkk25 is the segment length rounded to 2 places, and kkk_3 is the length divided
                ' by 100 and rounded again. A length of 250.456 gives kkk25 = 250.46 and kkk_3 =
                ' 2.5, shown as L=2.5m.
                pan1 = Math.Pow((din_pt3_prva_t_crtanje.X - din_pt3_druga_t_crtanje.X), 2)
                pan2 = Math.Pow((din_pt3_prva_t_crtanje.Y - din_pt3_druga_t_crtanje.Y), 2)

                toleranca_sire_osi = Math.Sqrt(pan1 + pan2)

                kkk25 = Math.Round(toleranca_sire_osi, 2)
                toleranca_sire_osi = toleranca_sire_osi / 100
                kkk_3 = Math.Round(toleranca_sire_osi, 2)

                VEC1_U_2D_P = New Point2d(din_pt3_prva_t_crtanje.X, din_pt3_prva_t_crtanje.Y)
                VEC2_U_2D_P = New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)

                kkk_2 = VEC1_U_2D_P.GetVectorTo(VEC2_U_2D_P).Angle


                ' The same vertical nudge as in the free branch keeps near-vertical segments in
                ' one half of the test below.
                If kkk_2 < KUT90 + KUT0005 And kkk_2 > KUT90 - KUT0005 Then kkk_2 = kkk_2 + KUT0005
                If kkk_2 < KUT270 + KUT0005 And kkk_2 > KUT270 - KUT0005 Then kkk_2 = kkk_2 + KUT0005

                ' kkk26 is the midpoint of the segment. It is taken from the rounded length, so it
                ' can sit up to 0.005 off the exact middle.
                kkk26 = PolarPoint(din_pt3_prva_t_crtanje, kkk_2, kkk25 / 2)

                '----------------------------------------------------gornja strana-------------------------------------------------------------

                If kkk_3 >= TEKST_MIN_DULJINA And mypalleteWD.CheckBox2.Checked = True Or kkk_3 >= TEKST_MIN_DULJINA And mypalleteWD.CheckBox3.Checked = True Then

                    kkkint_5 = 2
                    If kkk_2 >= 0 And kkk_2 < KUT90 Or kkk_2 >= KUT270 And kkk_2 < 6.29 Then kkkint_5 = 1

                    ' For right-half directions the text runs along kkk_2. For the left half every
                    ' rotation is kkk_2 minus π, so each label's baseline direction lands back in
                    ' the right half.
                    If kkk_2 >= 0 And kkk_2 < KUT90 Or kkk_2 >= KUT270 And kkk_2 < 6.29 Then
                        kkk_4 = 1
                        ' ISSText1 is anchored 1 unit off the midpoint on the text's upper side,
                        ' centred and bottom-aligned, so it clears the line. Position is set as
                        ' well, but with these justifications the AlignmentPoint is the anchor.
                        kkk27 = PolarPoint(kkk26, KUT90 + kkk_2, kkk_4)
                        kkk28 = PolarPoint(kkk26, KUT90 + kkk_2, 4)
                        kkk29 = PolarPoint(kkk28, KUT0 + kkk_2, -35)

                        ISSText1.Position = kkk29
                        ISSText1.HorizontalMode = TextHorizontalMode.TextCenter
                        ISSText1.VerticalMode = TextVerticalMode.TextBottom
                        ISSText1.AlignmentPoint = kkk27
                        ISSText1.Rotation = kkk_2

                        ' The height scales 18 by TEKST_VEL_TEKSTA; for example, 0.5 gives 9.
                        ISSText1.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText1.WidthFactor = TEKST_SIRINA_TEKSTA

                        kkk_5 = Math.Round(kkk_3, 2)

                        ' Double.ToString follows the current culture, so the decimal separator
                        ' may print as a comma.
                        ISSText1.TextString = "L=" & kkk_5.ToString & "m"

                        ISSText1.ColorIndex = 4

                        '   '-------

                        kkk_4 = 13
                        ' Both profile labels sit 13 units off the midpoint on the side opposite
                        ' the length label. ISSText2 is right-justified 18 units behind the
                        ' midpoint and ISSText3 left-justified 18 units ahead, leaving a 36-unit
                        ' gap centred on the midpoint.
                        kkk32 = PolarPoint(kkk26, -KUT90 + kkk_2, kkk_4)
                        kkk31 = PolarPoint(kkk32, kkk_2 - 3.14159265, 18)
                        kkk33 = PolarPoint(kkk26, -KUT90 + kkk_2, 30)
                        kkk30 = PolarPoint(kkk33, KUT0 + kkk_2, -35)

                        ISSText2.Position = kkk30
                        ISSText2.HorizontalMode = TextHorizontalMode.TextRight
                        ISSText2.VerticalMode = TextVerticalMode.TextTop
                        ISSText2.AlignmentPoint = kkk31
                        ISSText2.Rotation = kkk_2
                        ISSText2.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText2.WidthFactor = TEKST_SIRINA_TEKSTA
                        ' kkkint_6 is declared Double, so a fractional profile value would print
                        ' with its decimals.
                        ISSText2.TextString = CIJEV_SUFIKS_PROFILA & kkkint_6.ToString
                        ISSText2.ColorIndex = 4

                        '      '--------------------------------

                        kkk_4 = 13
                        kkk34 = PolarPoint(kkk26, -KUT90 + kkk_2, kkk_4)
                        kkk42 = PolarPoint(kkk32, kkk_2, 18)
                        kkk38 = PolarPoint(kkk26, -KUT90 + kkk_2, 30)
                        kkk35 = PolarPoint(kkk38, KUT0 + kkk_2, 5)

                        ISSText3.Position = kkk35
                        ISSText3.HorizontalMode = TextHorizontalMode.TextLeft

                        ISSText3.VerticalMode = TextVerticalMode.TextTop

                        ISSText3.AlignmentPoint = kkk42
                        ISSText3.Rotation = kkk_2

                        ISSText3.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText3.WidthFactor = TEKST_SIRINA_TEKSTA
                        ISSText3.TextString = CIJEV_SUFIKS_PROFILA & kkkint_6.ToString
                        ISSText3.ColorIndex = 1


                        ' All three texts are set up even when only one checkbox is on; each Draw
                        ' is gated by its own checkbox.
                        If mypalleteWD.CheckBox2.Checked = True Then draw.Geometry.Draw(ISSText1)
                        If mypalleteWD.CheckBox3.Checked = True Then
                            draw.Geometry.Draw(ISSText2)
                            draw.Geometry.Draw(ISSText3)

                        End If


                    Else

                        ' Left half: the length label goes to the kkk_2-KUT90 side and the profile
                        ' labels to the kkk_2+KUT90 side. After the π rotation these are the
                        ' text's upper and lower sides, as in the right half.
                        kkk_4 = 1
                        kkk27 = PolarPoint(kkk26, -KUT90 + kkk_2, kkk_4)
                        kkk28 = PolarPoint(kkk26, -KUT90 + kkk_2, 4)
                        kkk29 = PolarPoint(kkk28, KUT0 + kkk_2, 35)
                        ISSText1.Position = kkk29
                        ISSText1.HorizontalMode = TextHorizontalMode.TextCenter
                        ISSText1.VerticalMode = TextVerticalMode.TextBottom
                        ISSText1.AlignmentPoint = kkk27
                        ' 3.14159265 is π to eight places, used here and below to turn the text
                        ' half a revolution.
                        ISSText1.Rotation = kkk_2 - 3.14159265

                        ISSText1.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText1.WidthFactor = TEKST_SIRINA_TEKSTA
                        kkk_5 = Math.Round(kkk_3, 2)
                        ISSText1.TextString = "L=" & kkk_5.ToString & "m"
                        ISSText1.ColorIndex = 4

                        '------------------------------------------------

                        kkk_4 = 13
                        ' 1.57079633 is π/2 to eight places. ISSText2 is now placed 18 units
                        ' forward along kkk_2 and ISSText3 18 units back, mirroring the right half
                        ' so the two keep their arrangement in reading order.
                        kkk32 = PolarPoint(kkk26, 1.57079633 + kkk_2, kkk_4)
                        kkk31 = PolarPoint(kkk32, kkk_2, 18)
                        kkk36 = PolarPoint(kkk26, KUT90 + kkk_2, 30)
                        kkk33 = PolarPoint(kkk36, KUT0 + kkk_2, 35)

                        ISSText2.Position = kkk33
                        ISSText2.HorizontalMode = TextHorizontalMode.TextRight
                        ISSText2.VerticalMode = TextVerticalMode.TextTop
                        ISSText2.AlignmentPoint = kkk31
                        ISSText2.Rotation = kkk_2 - 3.14159265

                        ISSText2.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText2.WidthFactor = TEKST_SIRINA_TEKSTA
                        ISSText2.TextString = CIJEV_SUFIKS_PROFILA & kkkint_6.ToString
                        ISSText2.ColorIndex = 4

                        '---------------

                        kkk_4 = 13
                        kkk37 = PolarPoint(kkk26, 1.57079633 + kkk_2, kkk_4)
                        kkk34 = PolarPoint(kkk37, kkk_2 - 3.14159265, 18)
                        kkk39 = PolarPoint(kkk26, KUT90 + kkk_2, 30)
                        kkk38 = PolarPoint(kkk39, KUT0 + kkk_2, -5)

                        ISSText3.Position = kkk38
                        ISSText3.HorizontalMode = TextHorizontalMode.TextLeft
                        ISSText3.VerticalMode = TextVerticalMode.TextTop
                        ISSText3.AlignmentPoint = kkk34
                        ISSText3.Rotation = kkk_2 - 3.14159265

                        ISSText3.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText3.WidthFactor = TEKST_SIRINA_TEKSTA
                        ISSText3.TextString = CIJEV_SUFIKS_PROFILA & kkkint_6.ToString
                        ISSText3.ColorIndex = 1

                        kkk_4 = 13


                        If mypalleteWD.CheckBox2.Checked = True Then draw.Geometry.Draw(ISSText1)
                        If mypalleteWD.CheckBox3.Checked = True Then
                            draw.Geometry.Draw(ISSText2)
                            draw.Geometry.Draw(ISSText3)
                        End If

                    End If
                End If

            End If
        End If

        '#######################################################################################################################################################################
        '########################################################################################################################################################################

        If din_crt_cijevi = 1 Or din_crt_cijevi = 2 Or din_crt_cijevi = 3 Then

            If din_dinamicni_gumb = 1 Then
            End If

            ' Button 2: two circles of radius velicina_vertikale, in colour 4 at pt_V_TOCKA_1 and
            ' in colour 1 at pt_V_TOCKA_2.
            If din_dinamicni_gumb = 2 Then
                CIR_C1.Center = pt_V_TOCKA_1
                CIR_C1.Radius = velicina_vertikale
                CIR_C1.ColorIndex = 4
                draw.Geometry.Draw(CIR_C1)

                CIR_C2.Center = pt_V_TOCKA_2
                CIR_C2.Radius = velicina_vertikale
                CIR_C2.ColorIndex = 1
                draw.Geometry.Draw(CIR_C2)

            End If


            ' Button 3: nine concentric rings per centre, with radii velicina_vertikale divided by
            ' 1, 1.2, 1.4, 1.6, 1.8, 2, 3, 4 and 5. For 12 that gives 12, 10, 8.57, 7.5, 6.67, 6,
            ' 4, 3 and 2.4. The colour-4 set around pt_V_TOCKA_1 is drawn first.
            If din_dinamicni_gumb = 3 Then

                CIR_C1.Center = pt_V_TOCKA_1
                CIR_C1.Radius = velicina_vertikale
                CIR_C1.ColorIndex = 4
                draw.Geometry.Draw(CIR_C1)

                CIR_C2.Center = pt_V_TOCKA_1
                CIR_C2.Radius = velicina_vertikale / 1.2
                CIR_C2.ColorIndex = 4
                draw.Geometry.Draw(CIR_C2)

                CIR_C3.Center = pt_V_TOCKA_1
                CIR_C3.Radius = velicina_vertikale / 1.4
                CIR_C3.ColorIndex = 4
                draw.Geometry.Draw(CIR_C3)

                CIR_C4.Center = pt_V_TOCKA_1
                CIR_C4.Radius = velicina_vertikale / 1.6
                CIR_C4.ColorIndex = 4
                draw.Geometry.Draw(CIR_C4)

                CIR_C5.Center = pt_V_TOCKA_1
                CIR_C5.Radius = velicina_vertikale / 1.8
                CIR_C5.ColorIndex = 4
                draw.Geometry.Draw(CIR_C5)

                CIR_C6.Center = pt_V_TOCKA_1
                CIR_C6.Radius = velicina_vertikale / 2
                CIR_C6.ColorIndex = 4
                draw.Geometry.Draw(CIR_C6)

                CIR_C7.Center = pt_V_TOCKA_1
                CIR_C7.Radius = velicina_vertikale / 3
                CIR_C7.ColorIndex = 4
                draw.Geometry.Draw(CIR_C7)

                CIR_C8.Center = pt_V_TOCKA_1
                CIR_C8.Radius = velicina_vertikale / 4
                CIR_C8.ColorIndex = 4
                draw.Geometry.Draw(CIR_C8)

                CIR_C9.Center = pt_V_TOCKA_1
                CIR_C9.Radius = velicina_vertikale / 5
                CIR_C9.ColorIndex = 4
                draw.Geometry.Draw(CIR_C9)

                ' The second set reuses the same nine entities, now in colour 1 around
                ' pt_V_TOCKA_2.
                CIR_C1.Center = pt_V_TOCKA_2
                CIR_C1.Radius = velicina_vertikale
                CIR_C1.ColorIndex = 1
                draw.Geometry.Draw(CIR_C1)

                CIR_C2.Center = pt_V_TOCKA_2
                CIR_C2.Radius = velicina_vertikale / 1.2
                CIR_C2.ColorIndex = 1
                draw.Geometry.Draw(CIR_C2)

                CIR_C3.Center = pt_V_TOCKA_2
                CIR_C3.Radius = velicina_vertikale / 1.4
                CIR_C3.ColorIndex = 1
                draw.Geometry.Draw(CIR_C3)

                CIR_C4.Center = pt_V_TOCKA_2
                CIR_C4.Radius = velicina_vertikale / 1.6
                CIR_C4.ColorIndex = 1
                draw.Geometry.Draw(CIR_C4)

                CIR_C5.Center = pt_V_TOCKA_2
                CIR_C5.Radius = velicina_vertikale / 1.8
                CIR_C5.ColorIndex = 1
                draw.Geometry.Draw(CIR_C5)

                CIR_C6.Center = pt_V_TOCKA_2
                CIR_C6.Radius = velicina_vertikale / 2
                CIR_C6.ColorIndex = 1
                draw.Geometry.Draw(CIR_C6)

                CIR_C7.Center = pt_V_TOCKA_2
                CIR_C7.Radius = velicina_vertikale / 3
                CIR_C7.ColorIndex = 1
                draw.Geometry.Draw(CIR_C7)

                CIR_C8.Center = pt_V_TOCKA_2
                CIR_C8.Radius = velicina_vertikale / 4
                CIR_C8.ColorIndex = 1
                draw.Geometry.Draw(CIR_C8)

                CIR_C9.Center = pt_V_TOCKA_2
                CIR_C9.Radius = velicina_vertikale / 5
                CIR_C9.ColorIndex = 1
                draw.Geometry.Draw(CIR_C9)

            End If


            '#######################################################################################################################################

            If broj_crtanje_tocke = 1 Then

                ' Button 5 lays its symbol backward from the second point along
                ' kut_rotacije-KUT180. It has a 0.5 dot at the point, a stem from 0.5 to 2, and
                ' 6-unit crossbars at 2 and 10 joined by two crossing diagonals. A stem from 10 to
                ' 11.5 then ends on the rim of a radius-0.5 circle centred at 12.
                If din_dinamicni_gumb = 5 Then
                    pt_p_pr_vert_1_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - KUT180, 0.5)
                    pt_p_pr_vert_1_2 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - KUT180, 2)
                    pt_p_pr_vert_1_3 = PolarPoint(pt_p_pr_vert_1_2, kut_rotacije - KUT90, 3)
                    pt_p_pr_vert_1_4 = PolarPoint(pt_p_pr_vert_1_2, kut_rotacije - KUT270, 3)

                    pt_p_pr_vert_1_1_2 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - KUT180, 10)
                    pt_p_pr_vert_1_1_3 = PolarPoint(pt_p_pr_vert_1_1_2, kut_rotacije - KUT90, 3)
                    pt_p_pr_vert_1_1_4 = PolarPoint(pt_p_pr_vert_1_1_2, kut_rotacije - KUT270, 3)
                    pt_p_pr_vert_1_1_5 = PolarPoint(pt_p_pr_vert_1_1_2, kut_rotacije - KUT180, 1.5)
                    pt_p_pr_vert_1_1_6 = PolarPoint(pt_p_pr_vert_1_1_2, kut_rotacije - KUT180, 2)

                    ' Geometry.Circle and WorldLine draw directly, without entities, and no colour
                    ' index is set for them here.
                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)

                    draw.Geometry.WorldLine(pt_p_pr_vert_1_1, pt_p_pr_vert_1_2)

                    draw.Geometry.WorldLine(pt_p_pr_vert_1_3, pt_p_pr_vert_1_4)

                    draw.Geometry.WorldLine(pt_p_pr_vert_1_1_3, pt_p_pr_vert_1_1_4)

                    draw.Geometry.WorldLine(pt_p_pr_vert_1_3, pt_p_pr_vert_1_1_4)

                    draw.Geometry.WorldLine(pt_p_pr_vert_1_4, pt_p_pr_vert_1_1_3)

                    draw.Geometry.WorldLine(pt_p_pr_vert_1_1_2, pt_p_pr_vert_1_1_5)

                    draw.Geometry.Circle(pt_p_pr_vert_1_1_6, 0.5, Vector3d.ZAxis)

                End If

            End If

            '######################################################################################################################################


            If broj_crtanje_tocke = 1 Then

                ' Button 8 draws the same mark at the second point and at pt_druga. Each mark is a
                ' 25-unit line along kut_rotacije, a 10-unit crossbar 18 units out, and a 0.5 dot
                ' at the base.
                If din_dinamicni_gumb = 8 Then   'PRVI DINAMICKI GUMAB KUT ISO  KRUZNICA

                    pt_p_pr_vert_2_1_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - KUT0, 25)
                    pt_p_pr_vert_2_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - KUT0, 18)
                    pt_p_pr_vert_2_1_2 = PolarPoint(pt_p_pr_vert_2_1, kut_rotacije - KUT90, 5)
                    pt_p_pr_vert_2_1_3 = PolarPoint(pt_p_pr_vert_2_1, kut_rotacije - KUT270, 5)

                    draw.Geometry.WorldLine(pt_p_pr_vert_2_1_1, din_pt3_druga_t_crtanje)
                    draw.Geometry.WorldLine(pt_p_pr_vert_2_1_2, pt_p_pr_vert_2_1_3)
                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)

                    pt_p_pr_vert_2_2_1 = PolarPoint(pt_druga, kut_rotacije - KUT0, 25)
                    pt_p_pr_vert_2_2 = PolarPoint(pt_druga, kut_rotacije - KUT0, 18)
                    pt_p_pr_vert_2_2_2 = PolarPoint(pt_p_pr_vert_2_2, kut_rotacije - KUT90, 5)
                    pt_p_pr_vert_2_2_3 = PolarPoint(pt_p_pr_vert_2_2, kut_rotacije - KUT270, 5)

                    draw.Geometry.WorldLine(pt_p_pr_vert_2_2_1, pt_druga)
                    draw.Geometry.WorldLine(pt_p_pr_vert_2_2_2, pt_p_pr_vert_2_2_3)
                    draw.Geometry.Circle(pt_druga, 0.5, Vector3d.ZAxis)

                End If

            End If
            '---------------------------------------------------------------------------------

            If broj_crtanje_tocke = 1 Then

                ' Button 11 repeats the pair of marks from button 8 and adds a stem and circle
                ' starting between the two ends.
                If din_dinamicni_gumb = 11 Then

                    pt_p_pr_vert_2_5_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - KUT0, 25)
                    pt_p_pr_vert_2_5 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - KUT0, 18)
                    pt_p_pr_vert_2_5_2 = PolarPoint(pt_p_pr_vert_2_5, kut_rotacije - KUT90, 5)
                    pt_p_pr_vert_2_5_3 = PolarPoint(pt_p_pr_vert_2_5, kut_rotacije - KUT270, 5)

                    draw.Geometry.WorldLine(pt_p_pr_vert_2_5_1, din_pt3_druga_t_crtanje)
                    draw.Geometry.WorldLine(pt_p_pr_vert_2_5_2, pt_p_pr_vert_2_5_3)
                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)


                    pt_p_pr_vert_2_6_1 = PolarPoint(pt_druga, kut_rotacije - KUT0, 25)
                    pt_p_pr_vert_2_6 = PolarPoint(pt_druga, kut_rotacije - KUT0, 18)
                    pt_p_pr_vert_2_6_2 = PolarPoint(pt_p_pr_vert_2_6, kut_rotacije - KUT90, 5)
                    pt_p_pr_vert_2_6_3 = PolarPoint(pt_p_pr_vert_2_6, kut_rotacije - KUT270, 5)

                    draw.Geometry.WorldLine(pt_p_pr_vert_2_6_1, pt_druga)
                    draw.Geometry.WorldLine(pt_p_pr_vert_2_6_2, pt_p_pr_vert_2_6_3)
                    draw.Geometry.Circle(pt_druga, 0.5, Vector3d.ZAxis)

                    kkk29_T_pt1 = New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)
                    kkk29_T_pt2 = New Point2d(pt_druga.X, pt_druga.Y)
                    ' kkk22 is the direction from the second point to pt_druga, which is the side
                    ' the companion is offset to; the two 2D points exist only to measure it.
                    kkk22 = kkk29_T_pt1.GetVectorTo(kkk29_T_pt2).Angle

                    ' The start lies 4.5 along that direction. With the companion 9 units off,
                    ' this is halfway across the gap.
                    pt_p_pr_vert_2_7_8 = PolarPoint(din_pt3_druga_t_crtanje, kkk22, 4.5)

                    pt_p_pr_vert_2_7 = PolarPoint(pt_p_pr_vert_2_7_8, kut_rotacije - KUT0, 18)
                    ' The stem runs from 18 to 26 along kut_rotacije, and the radius-5 circle is
                    ' centred at 31, so the stem ends exactly on its rim.
                    pt_p_pr_vert_2_8 = PolarPoint(pt_p_pr_vert_2_7_8, kut_rotacije - KUT0, 26)
                    pt_p_pr_vert_2_9 = PolarPoint(pt_p_pr_vert_2_7_8, kut_rotacije - KUT0, 31)

                    draw.Geometry.WorldLine(pt_p_pr_vert_2_7, pt_p_pr_vert_2_8)

                    draw.Geometry.Circle(pt_p_pr_vert_2_9, 5, Vector3d.ZAxis)

                End If

            End If

            If broj_crtanje_tocke = 1 Then

                ' Button 12 draws circles of radius velicina_vertikale at both ends, plus a
                ' radius-14 circle centred 18 along kut_rotacije from the halfway point between
                ' them.
                If din_dinamicni_gumb = 12 Then

                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, velicina_vertikale, Vector3d.ZAxis)

                    draw.Geometry.Circle(pt_druga, velicina_vertikale, Vector3d.ZAxis)

                    kkk29_T_pt1 = New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)
                    kkk29_T_pt2 = New Point2d(pt_druga.X, pt_druga.Y)
                    kkk22 = kkk29_T_pt1.GetVectorTo(kkk29_T_pt2).Angle

                    pt_p_pr_vert_2_7_8 = PolarPoint(din_pt3_druga_t_crtanje, kkk22, 4.5)
                    pt_p_pr_vert_2_7 = PolarPoint(pt_p_pr_vert_2_7_8, kut_rotacije - KUT0, 18)

                    draw.Geometry.Circle(pt_p_pr_vert_2_7, 14, Vector3d.ZAxis)

                End If

            End If
            '--------------------------------------------------------------------------------------------------------------------------------


        End If


        ' Returning True reports the geometry as complete, so no ViewportDraw pass is requested.
        Return True


    End Function


End Class
