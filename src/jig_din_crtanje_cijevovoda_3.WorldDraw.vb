' Renders the on-screen preview of a DrawJig: StartJig runs Editor.Drag with this object, and the
' drag calls WorldDraw on every cursor move to repaint one fixed set of reusable Line, Circle and
' DBText objects. WorldDraw reads and writes shared fields such as din_pt3_druga_t_crtanje,
' kut_rotacije, pt_druga and the pt_V_TOCKA points, so values set in its branches feed the marker
' drawing at its end. With broj_crtanje_tocke = 0 it shows three crosses near the second point.
' With 1 it draws three parallel runs, optionally snapped to a palette angle, plus labels and
' symbols picked by din_dinamicni_gumb.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class jig_din_crtanje_cijevovoda_3
    Inherits Autodesk.AutoCAD.EditorInput.DrawJig

    'member variables'''''''''''''''''''''


#If BRICSCAD Then
    ''' <summary>
    ''' Preview entities, compiled only when the BRICSCAD constant is defined. WorldDraw reuses them
    ''' on every frame by overwriting their points, radius and color before each Draw call, so there
    ''' are no per-frame allocations. They are only drawn through the WorldDraw geometry and are
    ''' never added to a database here, which is why StartJig disposes them itself once the drag
    ''' ends.
    ''' </summary>
    Dim myLine1 As New Line
    Dim myLine1_1 As New Line
    Dim myLine2 As New Line
    Dim myLine3 As New Line

    Dim myLine4 As New Line
    Dim myLine5 As New Line
    Dim myLine6 As New Line
    Dim myLine6_1 As New Line

    Dim myLine7 As New Line
    Dim myLine8 As New Line
    Dim myLine9 As New Line
    Dim myLine9_1 As New Line

    ''' <summary>
    ''' Three lines for the three parallel runs: myLine_p joins the two picked points, myLine_c runs
    ''' at offset 9 and myLine_n at offset 4.5. Each run keeps its own color index (4, 1 and 40)
    ''' everywhere in WorldDraw.
    ''' </summary>
    Dim myLine_p As New Line
    Dim myLine_c As New Line
    Dim myLine_n As New Line

    ''' <summary>
    ''' Radius-1 circles that mark the centre of each of the three crosses, one per run, in that
    ''' run's color.
    ''' </summary>
    Dim CIR1 As New Circle
    Dim CIR2 As New Circle
    Dim CIR3 As New Circle

    ''' <summary>
    ''' Nine circles that are reused for three sets of concentric rings when din_dinamicni_gumb = 3.
    ''' The same objects are redrawn at each of the three pt_V_TOCKA points.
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
    ''' ISSText1 holds the length label; ISSText2 to ISSText4 hold the same profile text, in the
    ''' colors of the three runs.
    ''' </summary>
    Dim ISSText1 As New DBText
    Dim ISSText2 As New DBText
    Dim ISSText3 As New DBText
    Dim ISSText4 As New DBText
#End If
    'constructor'''''''''''''''''''''''''
    Public Sub New()

    End Sub
    'methods''''''''''''''''''''''''''''''
#If BRICSCAD Then
    ''' <summary>
    ''' Runs the drag and returns its PromptPointResult. On OK it only raises the din_crtanje_ident
    ''' and Sam_status flags. On any other status (cancel, keyword, none) it clears those flags,
    ''' unhooks the point monitor, calls ispravi_kraj_tri_linije and disables the palette button.
    ''' Callers must read the returned status and not just the flags.
    ''' </summary>
    Public Function StartJig() As PromptPointResult

        'run the jig and store result
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor

        ' Editor.Drag blocks until the user picks a point or leaves the prompt, calling WorldDraw
        ' for every preview frame. The result is stored in the myPR field rather than a local, so
        ' other code can still see it.
        myPR = ed.Drag(Me)
        ' Each of the 31 preview entities is released right after Drag returns, whatever the
        ' status. After this the jig's entities are disposed, so this instance must not be dragged
        ' again.
        For Each ent As Entity In New Entity() {myLine1, myLine1_1, myLine2, myLine3, myLine4, myLine5, myLine6, myLine6_1, myLine7, myLine8, myLine9, myLine9_1, myLine_p, myLine_c, myLine_n, CIR1, CIR2, CIR3, CIR_C1, CIR_C2, CIR_C3, CIR_C4, CIR_C5, CIR_C6, CIR_C7, CIR_C8, CIR_C9, ISSText1, ISSText2, ISSText3, ISSText4}
            ent.Dispose()
        Next

        ' The body runs at most once: an OK status returns from inside the loop, and any other
        ' status fails the Loop While test and falls through to the cleanup below.
        Do
            If myPR.Status = PromptStatus.OK Then

                din_crtanje_ident = 1

                Dim tocka As Point3d
                tocka = din_pt3_prva_t_crtanje

                Sam_status = 1
                Return myPR
            End If
        Loop While myPR.Status = PromptStatus.OK

        ' Reached only when the drag did not end with OK. Both flags go back to 0 so that other
        ' code sees that drawing has stopped.
        din_crtanje_ident = 0
        Sam_status = 0

        ' RemoveHandler needs the same delegate target that was added elsewhere, here
        ' EditorSample_3.OnPointMonitor on the active document's editor. If the active document
        ' changed during the drag, the handler is removed from the wrong editor.
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.PointMonitor, AddressOf EditorSample_3.OnPointMonitor
        ispravi_kraj_tri_linije()

        ' The palette button is disabled only on the cancel path; a successful pick leaves it as
        ' it was.
        mypalleteWD.Button27.Enabled = False


        Return myPR
    End Function
#End If
    ''' <summary>
    ''' Called by the drag for every frame. It first rebuilds kut_rotacije from the two stored
    ''' points, then draws one of three previews: the start crosses, the snapped runs or the free
    ''' runs. Next come the labels, then the din_dinamicni_gumb symbols. It also writes
    ''' din_pt3_druga_t_crtanje, pt_prva, pt_druga and the pt_V_TOCKA points back into shared state.
    ''' Returning True tells the drag that no ViewportDraw pass is needed.
    ''' </summary>
    Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean

        Dim L, L1, ls, ls1 As Double
        Dim pt1, pt2, pt3, pt4 As Point3d

        Dim pt_0 As Point3d

        Dim L_t, ls_t, ls_t1 As Double
        Dim pt_t0, pt_t1, pt_t2, pt_t2_1, pt_t3 As Point3d
        Dim pt_t4, pt_t5, pt_t6, pt_t6_1, pt_t7 As Point3d

        Dim pt_1_pom, pt_2_pom, pt_22, pt_23, pt_9_pom, pt_10_pom As Point3d

        Dim L_pom, ls_pom As Double
        Dim L_tt, l_t1t, ls_t1t As Double
        Dim pt_tt0, pt_tt1, pt_tt2, pt_tt3, pt_tt4, pt_tt5, pt_tt6 As Point3d
        Dim pt_2_pom_1, pt_3_pom_1, pt_22_1, pt_23_1, pt_9_pom_1, pt_10_pom_1, pt_t6_pom_1, pt_t2_pom_1, pt_t3_pom_1 As Point3d

        Dim kut_rotacije_pom As Double
        Dim kut_rotacije_tekst As Integer
        Dim cur_profil As Double

        ' Only X and Y are used, so the angle below is measured in the XY plane and any Z
        ' difference between the points is ignored.
        Dim pt1_poc As New Point2d(din_pt3_prva_t_crtanje.X, din_pt3_prva_t_crtanje.Y)
        Dim pt2_poc As New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)

        ' kut_rotacije is a shared field, set from the raw stored points before any branch runs.
        ' The snapped mode therefore tests its sectors against the unsnapped direction, even
        ' though it replaces the second point afterwards. Vector2d.Angle returns a value in [0,
        ' 2π), which the wrap tests further down depend on.
        kut_rotacije = pt1_poc.GetVectorTo(pt2_poc).Angle
        ' The first stage, before any run exists: three crosses show where the three runs will
        ' start relative to din_pt3_druga_t_crtanje.
        If (broj_crtanje_tocke = 0) Then

            ' Folds the palette angle into the range 0 to below 90 degrees, so the crosses and
            ' snapping only depend on the angle within its quarter turn. For example 135 becomes
            ' 45, 270 becomes 0 and 300 becomes 30. A value below 90 is kept unchanged.
            L_pom = mypalleteWD.NumericUpDown1.Value

            If L_pom < 90 Then
                L_pom = L_pom

            End If
            If L_pom = 90 Then
                L_pom = 0

            End If
            If L_pom > 90 And L_pom < 180 Then
                L_pom = L_pom - 90

            End If
            If L_pom = 180 Then
                L_pom = 0

            End If
            If L_pom > 180 And L_pom < 270 Then
                L_pom = L_pom - 180

            End If
            If L_pom = 270 Then
                L_pom = 0

            End If
            If L_pom > 270 And L_pom < 360 Then
                L_pom = L_pom - 270
            End If
            ' Degrees become radians, since PolarPoint takes the angle the same way as the kut
            ' constants.
            L1 = L_pom * Math.PI / 180
            ls1 = L1
            ' Four 20-unit arms leave the second point at L1 plus kut90, kut0, kut270 and kut180,
            ' which makes a cross turned by the folded palette angle.
            myLine1.StartPoint = din_pt3_druga_t_crtanje
            myLine1.EndPoint = PolarPoint(myLine1.StartPoint, L1 + kut90, 20)
            myLine1.ColorIndex = 4
            draw.Geometry.Draw(myLine1)

            myLine2.StartPoint = din_pt3_druga_t_crtanje
            myLine2.EndPoint = PolarPoint(myLine2.StartPoint, L1 + kut0, 20)
            myLine2.ColorIndex = 4
            draw.Geometry.Draw(myLine2)

            myLine3.StartPoint = din_pt3_druga_t_crtanje
            myLine3.EndPoint = PolarPoint(myLine3.StartPoint, L1 + kut270, 20)
            myLine3.ColorIndex = 4
            draw.Geometry.Draw(myLine3)

            myLine1_1.StartPoint = din_pt3_druga_t_crtanje
            myLine1_1.EndPoint = PolarPoint(myLine1_1.StartPoint, L1 + kut180, 20)
            myLine1_1.ColorIndex = 4
            draw.Geometry.Draw(myLine1_1)

            ' A radius-1 circle at the cross centre makes the centre easy to see even when the
            ' arms overlap other geometry.
            CIR1.Center = din_pt3_druga_t_crtanje
            CIR1.Radius = 1
            CIR1.ColorIndex = 4
            draw.Geometry.Draw(CIR1)

            ' The second cross is placed 9 back along L1 + kut180 and then 9 along L1 + kut270.
            ' This diagonal puts it at the corner where the offset-9 run will start.
            pt1 = PolarPoint(din_pt3_druga_t_crtanje, L1 + kut180, 9)
            pt2 = PolarPoint(pt1, L1 + kut270, 9)


            ' With a distance of 0 the start is pt2 itself; the same pattern repeats for every arm
            ' of this cross.
            myLine4.StartPoint = PolarPoint(pt2, L1 + kut180, 0)
            myLine4.EndPoint = PolarPoint(myLine4.StartPoint, L1 + kut90, 20)
            myLine4.ColorIndex = 1
            draw.Geometry.Draw(myLine4)

            myLine5.StartPoint = PolarPoint(pt2, L1 + kut180, 0)
            myLine5.EndPoint = PolarPoint(myLine5.StartPoint, L1 + kut0, 20)
            myLine5.ColorIndex = 1
            draw.Geometry.Draw(myLine5)

            myLine6.StartPoint = PolarPoint(pt2, L1 + kut180, 0)
            myLine6.EndPoint = PolarPoint(myLine6.StartPoint, L1 + kut270, 20)
            myLine6.ColorIndex = 1
            draw.Geometry.Draw(myLine6)

            myLine6_1.StartPoint = PolarPoint(pt2, L1 + kut180, 0)
            myLine6_1.EndPoint = PolarPoint(myLine6_1.StartPoint, L1 + kut180, 20)
            myLine6_1.ColorIndex = 1
            draw.Geometry.Draw(myLine6_1)

            CIR2.Center = myLine6.StartPoint
            CIR2.Radius = 1
            CIR2.ColorIndex = 1
            draw.Geometry.Draw(CIR2)

            ' The third cross uses half the offset, 4.5 and 4.5, matching the middle run that is
            ' drawn later at offset 4.5.
            pt3 = PolarPoint(din_pt3_druga_t_crtanje, L1 + kut180, 4.5)
            pt4 = PolarPoint(pt3, L1 + kut270, 4.5)

            myLine7.StartPoint = PolarPoint(pt4, L1 + kut180, 0)
            myLine7.EndPoint = PolarPoint(myLine7.StartPoint, L1 + kut90, 20)
            myLine7.ColorIndex = 40
            draw.Geometry.Draw(myLine7)

            myLine8.StartPoint = PolarPoint(pt4, L1 + kut180, 0)
            myLine8.EndPoint = PolarPoint(myLine8.StartPoint, L1 + kut0, 20)
            myLine8.ColorIndex = 40
            draw.Geometry.Draw(myLine8)


            myLine9.StartPoint = PolarPoint(pt4, L1 + kut180, 0)
            myLine9.EndPoint = PolarPoint(myLine9.StartPoint, L1 + kut270, 20)
            myLine9.ColorIndex = 40
            draw.Geometry.Draw(myLine9)

            myLine9_1.StartPoint = PolarPoint(pt4, L1 + kut180, 0)
            myLine9_1.EndPoint = PolarPoint(myLine9_1.StartPoint, L1 + kut180, 20)
            myLine9_1.ColorIndex = 40
            draw.Geometry.Draw(myLine9_1)

            CIR3.Center = myLine9.StartPoint
            CIR3.Radius = 1
            CIR3.ColorIndex = 40
            draw.Geometry.Draw(CIR3)

            ' The color is changed after the Draw call, so this frame is unaffected. Every branch
            ' sets CIR3 back to 40 before drawing it.
            CIR3.ColorIndex = 7


        End If
        ' The second stage: a run from din_pt3_prva_t_crtanje to the cursor, drawn as three
        ' parallel lines, with labels and symbols added further down.
        If broj_crtanje_tocke = 1 Then
            ' With CheckBox1 checked the run snaps to one of four directions, L, L + kut90, L +
            ' kut180 or L + kut270. The sector that kut_rotacije falls into, within kut45 either
            ' side, picks the direction. The Else branch draws the run exactly as picked.
            If mypalleteWD.CheckBox1.Checked = True Then

                ' Same quarter-turn folding as in the first stage, so that the snap directions and
                ' the start crosses agree.
                L_pom = mypalleteWD.NumericUpDown1.Value

                If L_pom < 90 Then
                    L_pom = L_pom

                End If
                If L_pom = 90 Then
                    L_pom = 0

                End If
                If L_pom > 90 And L_pom < 180 Then
                    L_pom = L_pom - 90

                End If
                If L_pom = 180 Then
                    L_pom = 0

                End If
                If L_pom > 180 And L_pom < 270 Then
                    L_pom = L_pom - 180

                End If
                If L_pom = 270 Then
                    L_pom = 0

                End If
                If L_pom > 270 And L_pom < 360 Then
                    L_pom = L_pom - 270
                End If
                L = L_pom * Math.PI / 180
                ls = L

                ' Sector around L. The third test handles wrap-around: when L is small, L - kut45
                ' is below zero, and a cursor angle near kut360 still belongs here. For example,
                ' with L = 0 an angle just under kut360 passes only through the third test.
                If (kut_rotacije >= L And kut_rotacije <= L + kut45) Or (kut_rotacije <= L And kut_rotacije >= L - kut45) Or (kut_rotacije >= (kut360 + L - kut45) And kut_rotacije <= (kut360 + L + kut45)) Then
                    Dim X1, Y1 As Double

                    ' The absolute X and Y distances from BasePt to the first point control how
                    ' long the snapped run becomes. The run is not sized by the cursor distance.
                    X1 = din_pt3_prva_t_crtanje.X - BasePt.X
                    Y1 = din_pt3_prva_t_crtanje.Y - BasePt.Y
                    If X1 < 0 Then X1 *= -1
                    If Y1 < 0 Then Y1 *= -1

                    ' The later tests override the earlier ones, so only the last matching
                    ' assignment counts. When ls is not below kut45, a kut_rotacije below kut315
                    ' gives Y1 / Sin(ls). At kut315 or above it gives X1 / Cos(ls).
                    Dim R As Double
                    R = X1
                    L_pom = R / Math.Cos(ls)

                    If kut_rotacije >= kut45 Then
                        R = Y1
                        L_pom = R / Math.Sin(ls)
                    End If
                    If kut_rotacije <= kut45 Then
                        R = X1
                        L_pom = R / Math.Cos(ls)
                    End If
                    If kut_rotacije <= kut315 Then
                        R = Y1
                        L_pom = R / Math.Sin(ls)
                    End If
                    If kut_rotacije >= kut315 Then
                        R = X1
                        L_pom = R / Math.Cos(ls)
                    End If
                    ' When ls is below kut45, X1 / Cos(ls) always wins. For example, a 30-degree
                    ' setting gives ls ≈ 0.5236, and with X1 = 100 the run length is 100 / 0.866 ≈
                    ' 115.5. Its cosine component is then exactly X1.
                    If ls < kut45 Then
                        R = X1
                        L_pom = R / Math.Cos(ls)
                    End If

                    ' The shared second point is overwritten with the snapped end. Anything that
                    ' reads din_pt3_druga_t_crtanje after this frame sees the snapped point and
                    ' not the cursor position.
                    din_pt3_druga_t_crtanje = PolarPoint(din_pt3_prva_t_crtanje, L, L_pom)

                    ' The offset-9 and offset-4.5 runs are shifted to the kut_rotacije - kut90
                    ' side. They are placed from the raw cursor angle, not from the snapped angle
                    ' L.
                    pt_prva = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije - kut90, 9)
                    pt_druga = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut90, 9)
                    pt_prva_1 = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije - kut90, 4.5)
                    pt_druga_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut90, 4.5)

                    ' For din_dinamicni_gumb = 3 the three marker points sit 4.5 beyond each run
                    ' end along kut_rotacije. With FLIP_JIG set they sit on a line instead: 4.5 to
                    ' the side of the main run's end, then 9 and 4.5 back from there.
                    If din_dinamicni_gumb = 3 Then
                        If FLIP_JIG = 0 Then
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije, 4.5)
                            pt_V_TOCKA_3 = PolarPoint(pt_druga_1, kut_rotacije, 4.5)
                        Else
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut90, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_V_TOCKA_1, kut_rotacije - kut180, 9)
                            pt_V_TOCKA_3 = PolarPoint(pt_V_TOCKA_1, kut_rotacije - kut180, 4.5)
                        End If
                    End If


                    ' These modes only need the first marker point, 4.5 to the side of the main
                    ' run's end.
                    If din_dinamicni_gumb = 8 Or din_dinamicni_gumb = 11 Or din_dinamicni_gumb = 12 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut90, 4.5)
                    End If
                    ' A distance of 0 puts the three marker points exactly on the three run ends,
                    ' so mode 2 rings the ends themselves.
                    If din_dinamicni_gumb = 2 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije, 0)
                        pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije, 0)
                        pt_V_TOCKA_3 = PolarPoint(pt_druga_1, kut_rotacije, 0)

                    End If

                    ' The three parallel runs are drawn in the fixed colors 4, 1 and 40, which the
                    ' cross and the ring markers reuse.
                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)

                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

                    myLine_n.StartPoint = pt_prva_1
                    myLine_n.EndPoint = pt_druga_1
                    myLine_n.ColorIndex = 40
                    draw.Geometry.Draw(myLine_n)


                    ' In snapped mode only three arms are drawn at the main run's end. myLine1_1,
                    ' which the first stage uses as the fourth arm, is left out.
                    myLine1.StartPoint = din_pt3_druga_t_crtanje
                    myLine1.EndPoint = PolarPoint(myLine1.StartPoint, kut_rotacije + kut90, 20)
                    myLine1.ColorIndex = 4
                    draw.Geometry.Draw(myLine1)

                    myLine2.StartPoint = din_pt3_druga_t_crtanje
                    myLine2.EndPoint = PolarPoint(myLine2.StartPoint, kut_rotacije + kut0, 20)
                    myLine2.ColorIndex = 4
                    draw.Geometry.Draw(myLine2)

                    myLine3.StartPoint = din_pt3_druga_t_crtanje
                    myLine3.EndPoint = PolarPoint(myLine3.StartPoint, kut_rotacije + kut270, 20)
                    myLine3.ColorIndex = 4
                    draw.Geometry.Draw(myLine3)

                    CIR1.Center = din_pt3_druga_t_crtanje
                    CIR1.Radius = 1
                    CIR1.ColorIndex = 4
                    draw.Geometry.Draw(CIR1)

                    ' The offset-9 cross starts 9 back from pt_druga along kut_rotacije + kut180.
                    myLine4.StartPoint = PolarPoint(pt_druga, kut_rotacije + kut180, 9)
                    myLine4.EndPoint = PolarPoint(myLine4.StartPoint, kut_rotacije + kut90, 20)
                    myLine4.ColorIndex = 1
                    draw.Geometry.Draw(myLine4)

                    myLine5.StartPoint = PolarPoint(pt_druga, kut_rotacije + kut180, 9)
                    myLine5.EndPoint = PolarPoint(myLine5.StartPoint, kut_rotacije + kut0, 20)
                    myLine5.ColorIndex = 1
                    draw.Geometry.Draw(myLine5)

                    myLine6.StartPoint = PolarPoint(pt_druga, kut_rotacije + kut180, 9)
                    myLine6.EndPoint = PolarPoint(myLine6.StartPoint, kut_rotacije + kut270, 20)
                    myLine6.ColorIndex = 1
                    draw.Geometry.Draw(myLine6)


                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)


                    ' The offset-4.5 cross is moved 4.5 back the same way, so it matches the
                    ' diagonal layout of the first stage.
                    myLine7.StartPoint = PolarPoint(pt_druga_1, kut_rotacije + kut180, 4.5)
                    myLine7.EndPoint = PolarPoint(myLine7.StartPoint, kut_rotacije + kut90, 20)
                    myLine7.ColorIndex = 40
                    draw.Geometry.Draw(myLine7)

                    myLine8.StartPoint = PolarPoint(pt_druga_1, kut_rotacije + kut180, 4.5)
                    myLine8.EndPoint = PolarPoint(myLine8.StartPoint, kut_rotacije + kut0, 20)
                    myLine8.ColorIndex = 40
                    draw.Geometry.Draw(myLine8)


                    myLine9.StartPoint = PolarPoint(pt_druga_1, kut_rotacije + kut180, 4.5)
                    myLine9.EndPoint = PolarPoint(myLine9.StartPoint, kut_rotacije + kut270, 20)
                    myLine9.ColorIndex = 40
                    draw.Geometry.Draw(myLine9)

                    CIR3.Center = myLine9.StartPoint
                    CIR3.Radius = 1
                    CIR3.ColorIndex = 40
                    draw.Geometry.Draw(CIR3)

                    ' Same post-draw recolor as in the first stage; it has no effect on the frame
                    ' just drawn.
                    CIR3.ColorIndex = 7

                End If

                ' This is the second sector, within kut45 of L + kut90. It has no wrap test;
                ' only the first and fourth sectors handle the wrap past kut360.
                If (kut_rotacije >= (L + kut90) And kut_rotacije <= (kut90 + L + kut45)) Or (kut_rotacije <= (kut90 + L) And kut_rotacije >= (kut90 + L - kut45)) Then

                    Dim X1, Y1 As Double

                    X1 = din_pt3_prva_t_crtanje.X - BasePt.X
                    Y1 = din_pt3_prva_t_crtanje.Y - BasePt.Y

                    If X1 < 0 Then X1 *= -1
                    If Y1 < 0 Then Y1 *= -1

                    ' The two later tests cover every angle, with kut135 as the boundary. At
                    ' kut135 or below, the length is Y1 / Cos(ls); above it, X1 / Sin(ls). For
                    ' example, Y1 = 50 and ls = 0.5236 give 50 / 0.866 ≈ 57.7.
                    Dim R As Double
                    R = X1
                    L_pom = R / Math.Cos(ls)

                    If kut_rotacije >= kut135 Then
                        R = X1
                        L_pom = R / Math.Sin(ls)
                    End If
                    If kut_rotacije <= kut135 Then
                        R = Y1
                        L_pom = R / Math.Cos(ls)
                    End If

                    ' The snapped end runs along L + kut90, a quarter-turn sector, so the length
                    ' computed above is measured along that direction.
                    din_pt3_druga_t_crtanje = PolarPoint(din_pt3_prva_t_crtanje, L + kut90, L_pom)
                    ' In this sector and the next, the parallel runs go to the kut_rotacije +
                    ' kut90 side, the opposite of the first and fourth sectors.
                    pt_prva = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije + kut90, 9)
                    pt_druga = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut90, 9)
                    pt_prva_1 = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije + kut90, 4.5)
                    pt_druga_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut90, 4.5)


                    ' Mode 3 markers here step along kut_rotacije - kut180 instead of
                    ' kut_rotacije. The flipped variant uses the + kut90 side to match the run
                    ' offsets of this sector.
                    If din_dinamicni_gumb = 3 Then
                        If FLIP_JIG = 0 Then
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut180, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije - kut180, 4.5)
                            pt_V_TOCKA_3 = PolarPoint(pt_druga_1, kut_rotacije - kut180, 4.5)
                        Else
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut90, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_V_TOCKA_1, kut_rotacije - kut180, 9)
                            pt_V_TOCKA_3 = PolarPoint(pt_V_TOCKA_1, kut_rotacije - kut180, 4.5)
                        End If
                    End If
                    If din_dinamicni_gumb = 8 Or din_dinamicni_gumb = 11 Or din_dinamicni_gumb = 12 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut90, 4.5)
                    End If

                    If din_dinamicni_gumb = 2 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut180, 0)
                        pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije - kut180, 0)
                        pt_V_TOCKA_3 = PolarPoint(pt_druga_1, kut_rotacije - kut180, 0)
                    End If


                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)

                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

                    myLine_n.StartPoint = pt_prva_1
                    myLine_n.EndPoint = pt_druga_1
                    myLine_n.ColorIndex = 40
                    draw.Geometry.Draw(myLine_n)


                    myLine1.StartPoint = din_pt3_druga_t_crtanje
                    myLine1.EndPoint = PolarPoint(myLine1.StartPoint, kut_rotacije + kut90, 20)
                    myLine1.ColorIndex = 4
                    draw.Geometry.Draw(myLine1)

                    myLine2.StartPoint = din_pt3_druga_t_crtanje
                    myLine2.EndPoint = PolarPoint(myLine2.StartPoint, kut_rotacije + kut0, 20)
                    myLine2.ColorIndex = 4
                    draw.Geometry.Draw(myLine2)

                    myLine3.StartPoint = din_pt3_druga_t_crtanje
                    myLine3.EndPoint = PolarPoint(myLine3.StartPoint, kut_rotacije + kut270, 20)
                    myLine3.ColorIndex = 4
                    draw.Geometry.Draw(myLine3)

                    CIR1.Center = din_pt3_druga_t_crtanje
                    CIR1.Radius = 1
                    CIR1.ColorIndex = 4
                    draw.Geometry.Draw(CIR1)

                    myLine4.StartPoint = PolarPoint(pt_druga, kut_rotacije + kut180, 9)
                    myLine4.EndPoint = PolarPoint(myLine4.StartPoint, kut_rotacije + kut90, 20)
                    myLine4.ColorIndex = 1
                    draw.Geometry.Draw(myLine4)

                    myLine5.StartPoint = PolarPoint(pt_druga, kut_rotacije + kut180, 9)
                    myLine5.EndPoint = PolarPoint(myLine5.StartPoint, kut_rotacije + kut0, 20)
                    myLine5.ColorIndex = 1
                    draw.Geometry.Draw(myLine5)

                    myLine6.StartPoint = PolarPoint(pt_druga, kut_rotacije + kut180, 9)
                    myLine6.EndPoint = PolarPoint(myLine6.StartPoint, kut_rotacije + kut270, 20)
                    myLine6.ColorIndex = 1
                    draw.Geometry.Draw(myLine6)

                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)

                    myLine7.StartPoint = PolarPoint(pt_druga_1, kut_rotacije + kut180, 4.5)
                    myLine7.EndPoint = PolarPoint(myLine7.StartPoint, kut_rotacije + kut90, 20)
                    myLine7.ColorIndex = 40
                    draw.Geometry.Draw(myLine7)

                    myLine8.StartPoint = PolarPoint(pt_druga_1, kut_rotacije + kut180, 4.5)
                    myLine8.EndPoint = PolarPoint(myLine8.StartPoint, kut_rotacije + kut0, 20)
                    myLine8.ColorIndex = 40
                    draw.Geometry.Draw(myLine8)


                    myLine9.StartPoint = PolarPoint(pt_druga_1, kut_rotacije + kut180, 4.5)
                    myLine9.EndPoint = PolarPoint(myLine9.StartPoint, kut_rotacije + kut270, 20)
                    myLine9.ColorIndex = 40
                    draw.Geometry.Draw(myLine9)

                    CIR3.Center = myLine9.StartPoint
                    CIR3.Radius = 1
                    CIR3.ColorIndex = 40
                    draw.Geometry.Draw(CIR3)

                    CIR3.ColorIndex = 7

                End If

                ' Sector around L + kut180. No wrap test is needed here, because for L in its
                ' folded range the whole window stays between 0 and kut360.
                If (kut_rotacije >= (L + kut180) And kut_rotacije <= (kut180 + L + kut45)) Or (kut_rotacije <= (kut180 + L) And kut_rotacije >= (kut180 + L - kut45)) Then

                    Dim X1, Y1 As Double

                    X1 = din_pt3_prva_t_crtanje.X - BasePt.X
                    Y1 = din_pt3_prva_t_crtanje.Y - BasePt.Y
                    If X1 < 0 Then X1 *= -1
                    If Y1 < 0 Then Y1 *= -1

                    ' As before, only the last matching test counts. At kut225 or below, the
                    ' length is X1 / Cos(ls); above it, Y1 / Sin(ls).
                    Dim R As Double
                    R = X1
                    L_pom = R / Math.Cos(ls)

                    If kut_rotacije >= kut225 Then
                        R = Y1
                        L_pom = R / Math.Sin(ls)
                    End If
                    If kut_rotacije <= kut225 Then
                        R = X1
                        L_pom = R / Math.Cos(ls)
                    End If

                    ' The snapped end runs along L + kut180, back from the first point, with the
                    ' length chosen above.
                    din_pt3_druga_t_crtanje = PolarPoint(din_pt3_prva_t_crtanje, L + kut180, L_pom)
                    pt_prva = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije + kut90, 9)
                    pt_druga = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut90, 9)
                    pt_prva_1 = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije + kut90, 4.5)
                    pt_druga_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut90, 4.5)


                    If din_dinamicni_gumb = 3 Then
                        If FLIP_JIG = 0 Then
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut180, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije + kut180, 4.5)
                            pt_V_TOCKA_3 = PolarPoint(pt_druga_1, kut_rotacije + kut180, 4.5)
                        Else
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut90, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_V_TOCKA_1, kut_rotacije, 9)
                            pt_V_TOCKA_3 = PolarPoint(pt_V_TOCKA_1, kut_rotacije, 4.5)
                        End If
                    End If
                    If din_dinamicni_gumb = 8 Or din_dinamicni_gumb = 11 Or din_dinamicni_gumb = 12 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut90, 4.5)
                    End If

                    If din_dinamicni_gumb = 2 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut180, 0)
                        pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije + kut180, 0)
                        pt_V_TOCKA_3 = PolarPoint(pt_druga_1, kut_rotacije + kut180, 0)
                    End If

                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)

                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

                    myLine_n.StartPoint = pt_prva_1
                    myLine_n.EndPoint = pt_druga_1
                    myLine_n.ColorIndex = 40
                    draw.Geometry.Draw(myLine_n)

                    myLine1.StartPoint = din_pt3_druga_t_crtanje
                    myLine1.EndPoint = PolarPoint(myLine1.StartPoint, kut_rotacije + kut90, 20)
                    myLine1.ColorIndex = 4
                    draw.Geometry.Draw(myLine1)

                    myLine2.StartPoint = din_pt3_druga_t_crtanje
                    myLine2.EndPoint = PolarPoint(myLine2.StartPoint, kut_rotacije + kut0, 20)
                    myLine2.ColorIndex = 4
                    draw.Geometry.Draw(myLine2)

                    myLine3.StartPoint = din_pt3_druga_t_crtanje
                    myLine3.EndPoint = PolarPoint(myLine3.StartPoint, kut_rotacije + kut270, 20)
                    myLine3.ColorIndex = 4
                    draw.Geometry.Draw(myLine3)

                    CIR1.Center = din_pt3_druga_t_crtanje
                    CIR1.Radius = 1
                    CIR1.ColorIndex = 4
                    draw.Geometry.Draw(CIR1)

                    ' In this sector and the fourth, the offset crosses move forward along
                    ' kut_rotacije + kut0 instead of back along kut180. This keeps them at the
                    ' diagonal corner for runs that point the other way.
                    myLine4.StartPoint = PolarPoint(pt_druga, kut_rotacije + kut0, 9)
                    myLine4.EndPoint = PolarPoint(myLine4.StartPoint, kut_rotacije + kut90, 20)
                    myLine4.ColorIndex = 1
                    draw.Geometry.Draw(myLine4)

                    myLine5.StartPoint = PolarPoint(pt_druga, kut_rotacije + kut0, 9)
                    myLine5.EndPoint = PolarPoint(myLine5.StartPoint, kut_rotacije + kut0, 20)
                    myLine5.ColorIndex = 1
                    draw.Geometry.Draw(myLine5)

                    myLine6.StartPoint = PolarPoint(pt_druga, kut_rotacije + kut0, 9)
                    myLine6.EndPoint = PolarPoint(myLine6.StartPoint, kut_rotacije + kut270, 20)
                    myLine6.ColorIndex = 1
                    draw.Geometry.Draw(myLine6)

                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)

                    myLine7.StartPoint = PolarPoint(pt_druga_1, kut_rotacije + kut0, 4.5)
                    myLine7.EndPoint = PolarPoint(myLine7.StartPoint, kut_rotacije + kut90, 20)
                    myLine7.ColorIndex = 40
                    draw.Geometry.Draw(myLine7)

                    myLine8.StartPoint = PolarPoint(pt_druga_1, kut_rotacije + kut0, 4.5)
                    myLine8.EndPoint = PolarPoint(myLine8.StartPoint, kut_rotacije + kut0, 20)
                    myLine8.ColorIndex = 40
                    draw.Geometry.Draw(myLine8)


                    myLine9.StartPoint = PolarPoint(pt_druga_1, kut_rotacije + kut0, 4.5)
                    myLine9.EndPoint = PolarPoint(myLine9.StartPoint, kut_rotacije + kut270, 20)
                    myLine9.ColorIndex = 40
                    draw.Geometry.Draw(myLine9)

                    CIR3.Center = myLine9.StartPoint
                    CIR3.Radius = 1
                    CIR3.ColorIndex = 40
                    draw.Geometry.Draw(CIR3)

                    CIR3.ColorIndex = 7

                End If


                ' Sector around L + kut270. The third test adds kut360 to the cursor angle, so a
                ' window that reaches past kut360 still matches small angles. For example, with L
                ' near the top of its range, an angle just above 0 matches only here.
                If (kut_rotacije >= (L + kut270) And kut_rotacije <= (kut270 + L + kut45)) Or (kut_rotacije <= (kut270 + L) And kut_rotacije >= (kut270 + L - kut45)) Or ((kut_rotacije + kut360) >= (kut270 + L - kut45) And (kut_rotacije + kut360) <= (kut270 + L + kut45)) Then

                    Dim X1, Y1 As Double

                    X1 = din_pt3_prva_t_crtanje.X - BasePt.X
                    Y1 = din_pt3_prva_t_crtanje.Y - BasePt.Y

                    If X1 < 0 Then X1 *= -1
                    If Y1 < 0 Then Y1 *= -1

                    Dim R As Double
                    R = X1
                    L_pom = R / Math.Cos(ls)

                    ' The first test catches angles at or above kut315 and, through Or, any angle
                    ' below kut180, and gives X1 / Sin(ls). The second test, between kut180 and
                    ' kut315 inclusive, gives Y1 / Cos(ls). At exactly kut315 both match, and the
                    ' second one, which runs later, stands.
                    If kut_rotacije >= kut315 Or kut_rotacije < kut180 Then
                        R = X1
                        L_pom = R / Math.Sin(ls)
                    End If
                    If kut_rotacije <= kut315 And kut_rotacije >= kut180 Then
                        R = Y1
                        L_pom = R / Math.Cos(ls)
                    End If

                    ' The snapped end runs along L + kut270 with that length. The offsets go back
                    ' to the - kut90 side, as in the first sector.
                    din_pt3_druga_t_crtanje = PolarPoint(din_pt3_prva_t_crtanje, L + kut270, L_pom)
                    pt_prva = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije - kut90, 9)
                    pt_druga = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut90, 9)
                    pt_prva_1 = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije - kut90, 4.5)
                    pt_druga_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut90, 4.5)

                    If din_dinamicni_gumb = 3 Then
                        If FLIP_JIG = 0 Then
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije, 4.5)
                            pt_V_TOCKA_3 = PolarPoint(pt_druga_1, kut_rotacije, 4.5)
                        Else
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut90, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_V_TOCKA_1, kut_rotacije, 9)
                            pt_V_TOCKA_3 = PolarPoint(pt_V_TOCKA_1, kut_rotacije, 4.5)
                        End If
                    End If
                    If din_dinamicni_gumb = 8 Or din_dinamicni_gumb = 11 Or din_dinamicni_gumb = 12 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut90, 4.5)
                    End If

                    If din_dinamicni_gumb = 2 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije, 0)
                        pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije, 0)
                        pt_V_TOCKA_3 = PolarPoint(pt_druga_1, kut_rotacije, 0)
                    End If

                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)

                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

                    myLine_n.StartPoint = pt_prva_1
                    myLine_n.EndPoint = pt_druga_1
                    myLine_n.ColorIndex = 40
                    draw.Geometry.Draw(myLine_n)


                    myLine1.StartPoint = din_pt3_druga_t_crtanje
                    myLine1.EndPoint = PolarPoint(myLine1.StartPoint, kut_rotacije + kut90, 20)
                    myLine1.ColorIndex = 4
                    draw.Geometry.Draw(myLine1)

                    myLine2.StartPoint = din_pt3_druga_t_crtanje
                    myLine2.EndPoint = PolarPoint(myLine2.StartPoint, kut_rotacije + kut0, 20)
                    myLine2.ColorIndex = 4
                    draw.Geometry.Draw(myLine2)

                    myLine3.StartPoint = din_pt3_druga_t_crtanje
                    myLine3.EndPoint = PolarPoint(myLine3.StartPoint, kut_rotacije + kut270, 20)
                    myLine3.ColorIndex = 4
                    draw.Geometry.Draw(myLine3)

                    CIR1.Center = din_pt3_druga_t_crtanje
                    CIR1.Radius = 1
                    CIR1.ColorIndex = 4
                    draw.Geometry.Draw(CIR1)


                    myLine4.StartPoint = PolarPoint(pt_druga, kut_rotacije + kut0, 9)
                    myLine4.EndPoint = PolarPoint(myLine4.StartPoint, kut_rotacije + kut90, 20)
                    myLine4.ColorIndex = 1
                    draw.Geometry.Draw(myLine4)

                    myLine5.StartPoint = PolarPoint(pt_druga, kut_rotacije + kut0, 9)
                    myLine5.EndPoint = PolarPoint(myLine5.StartPoint, kut_rotacije + kut0, 20)
                    myLine5.ColorIndex = 1
                    draw.Geometry.Draw(myLine5)

                    myLine6.StartPoint = PolarPoint(pt_druga, kut_rotacije + kut0, 9)
                    myLine6.EndPoint = PolarPoint(myLine6.StartPoint, kut_rotacije + kut270, 20)
                    myLine6.ColorIndex = 1
                    draw.Geometry.Draw(myLine6)

                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)

                    myLine7.StartPoint = PolarPoint(pt_druga_1, kut_rotacije + kut0, 4.5)
                    myLine7.EndPoint = PolarPoint(myLine7.StartPoint, kut_rotacije + kut90, 20)
                    myLine7.ColorIndex = 40
                    draw.Geometry.Draw(myLine7)

                    myLine8.StartPoint = PolarPoint(pt_druga_1, kut_rotacije + kut0, 4.5)
                    myLine8.EndPoint = PolarPoint(myLine8.StartPoint, kut_rotacije + kut0, 20)
                    myLine8.ColorIndex = 40
                    draw.Geometry.Draw(myLine8)


                    myLine9.StartPoint = PolarPoint(pt_druga_1, kut_rotacije + kut0, 4.5)
                    myLine9.EndPoint = PolarPoint(myLine9.StartPoint, kut_rotacije + kut270, 20)
                    myLine9.ColorIndex = 40
                    draw.Geometry.Draw(myLine9)

                    CIR3.Center = myLine9.StartPoint
                    CIR3.Radius = 1
                    CIR3.ColorIndex = 40
                    draw.Geometry.Draw(CIR3)

                    CIR3.ColorIndex = 7

                End If

            Else

                ' Free mode. The run keeps the picked second point, and its angle is taken again
                ' from the stored points.
                pt1_poc = New Point2d(din_pt3_prva_t_crtanje.X, din_pt3_prva_t_crtanje.Y)
                pt2_poc = New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)

                kut_rotacije_pom = pt1_poc.GetVectorTo(pt2_poc).Angle

                ' An angle within KUT0005 of kut90 or kut270 is pushed up by KUT0005. This nudges
                ' near-vertical runs off the exact boundary, so the half-plane tests below give a
                ' stable answer.
                If (kut_rotacije_pom < kut90 + KUT0005) And (kut_rotacije_pom > kut90 - KUT0005) Then kut_rotacije_pom += KUT0005
                If (kut_rotacije_pom < kut270 + KUT0005) And (kut_rotacije_pom > kut270 - KUT0005) Then kut_rotacije_pom += KUT0005

                ' kut_rotacije_tekst records which half the run points into: 1 for angles from 0
                ' up to kut90 or from kut270 up to 6.29, 2 otherwise. Since Angle stays below 2π,
                ' the 6.29 bound admits every angle up to a full turn.
                kut_rotacije_tekst = 2
                If (kut_rotacije_pom >= 0 And kut_rotacije_pom < kut90) Or (kut_rotacije_pom >= kut270 And kut_rotacije_pom < 6.29) Then kut_rotacije_tekst = 1

                Dim kut_pom As Double
                kut_pom = kut90 + kut_rotacije_pom
                Dim kuttt As Double
                kuttt = kut_rotacije_pom

                ' In the first half the offset side is the angle minus kut90, and kuttt points
                ' back along the run (angle - kut180). In the second half it is the angle plus
                ' kut90, and kuttt keeps the run direction. Both the offset side and kuttt
                ' therefore flip together with the run's heading.
                If (kut_rotacije_pom >= 0 And kut_rotacije_pom < kut90) Or (kut_rotacije_pom >= kut270 And kut_rotacije_pom < 6.29) Then

                    kut_pom = -kut90 + kut_rotacije_pom
                    kuttt = kut_rotacije_pom - kut180

                Else

                    kut_pom = kut90 + kut_rotacije_pom
                    kuttt = kut_rotacije_pom

                End If

                ' The offset-9 and offset-4.5 runs are built on the kut_pom side from both ends of
                ' the main run.
                pt_prva = PolarPoint(din_pt3_prva_t_crtanje, kut_pom, 9)
                pt_druga = PolarPoint(din_pt3_druga_t_crtanje, kut_pom, 9)
                pt_prva_1 = PolarPoint(din_pt3_prva_t_crtanje, kut_pom, 4.5)
                pt_druga_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_pom, 4.5)

                ' The mode 3 markers sit 4.5 along kuttt from each run end. The flipped variant
                ' starts 4.5 to the kuttt + kut90 side of the main end and then steps 9 and 4.5
                ' along kuttt.
                If din_dinamicni_gumb = 3 Then
                    If FLIP_JIG = 0 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kuttt, 4.5)
                        pt_V_TOCKA_2 = PolarPoint(pt_druga, kuttt, 4.5)
                        pt_V_TOCKA_3 = PolarPoint(pt_druga_1, kuttt, 4.5)
                    Else
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kuttt + kut90, 4.5)
                        pt_V_TOCKA_2 = PolarPoint(pt_V_TOCKA_1, kuttt, 9)
                        pt_V_TOCKA_3 = PolarPoint(pt_V_TOCKA_1, kuttt, 4.5)
                    End If
                End If

                If din_dinamicni_gumb = 8 Or din_dinamicni_gumb = 11 Or din_dinamicni_gumb = 12 Then
                    pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kuttt + kut90, 4.5)
                End If

                If din_dinamicni_gumb = 2 Then
                    pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kuttt, 0)
                    pt_V_TOCKA_2 = PolarPoint(pt_druga, kuttt, 0)
                    pt_V_TOCKA_3 = PolarPoint(pt_druga_1, kuttt, 0)
                End If

                ' FLIP_JIG only changes where the two offset crosses sit at the end of the run.
                ' The three runs and the main cross are the same in both branches.
                If FLIP_JIG = 0 Then


                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)

                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

                    myLine_n.StartPoint = pt_prva_1
                    myLine_n.EndPoint = pt_druga_1
                    myLine_n.ColorIndex = 40
                    draw.Geometry.Draw(myLine_n)

                    ' The main cross uses arms at kuttt plus kut90, kut180 and kut270. Its arm
                    ' along kut180 points the opposite way to kuttt.
                    myLine1.StartPoint = din_pt3_druga_t_crtanje
                    myLine1.EndPoint = PolarPoint(myLine1.StartPoint, kuttt + kut90, 20)
                    myLine1.ColorIndex = 4
                    draw.Geometry.Draw(myLine1)

                    myLine2.StartPoint = din_pt3_druga_t_crtanje
                    myLine2.EndPoint = PolarPoint(myLine2.StartPoint, kuttt + kut180, 20)
                    myLine2.ColorIndex = 4
                    draw.Geometry.Draw(myLine2)

                    myLine3.StartPoint = din_pt3_druga_t_crtanje
                    myLine3.EndPoint = PolarPoint(myLine3.StartPoint, kuttt + kut270, 20)
                    myLine3.ColorIndex = 4
                    draw.Geometry.Draw(myLine3)

                    CIR1.Center = din_pt3_druga_t_crtanje
                    CIR1.Radius = 1
                    CIR1.ColorIndex = 4
                    draw.Geometry.Draw(CIR1)

                    ' With FLIP_JIG = 0 the offset crosses are moved 9 and 4.5 forward along kuttt
                    ' from pt_druga and pt_druga_1.
                    myLine4.StartPoint = PolarPoint(pt_druga, kuttt + kut0, 9)
                    myLine4.EndPoint = PolarPoint(myLine4.StartPoint, kuttt + kut90, 20)
                    myLine4.ColorIndex = 1
                    draw.Geometry.Draw(myLine4)

                    myLine5.StartPoint = PolarPoint(pt_druga, kuttt + kut0, 9)
                    myLine5.EndPoint = PolarPoint(myLine5.StartPoint, kuttt + kut180, 20)
                    myLine5.ColorIndex = 1
                    draw.Geometry.Draw(myLine5)

                    myLine6.StartPoint = PolarPoint(pt_druga, kuttt + kut0, 9)
                    myLine6.EndPoint = PolarPoint(myLine6.StartPoint, kuttt + kut270, 20)
                    myLine6.ColorIndex = 1
                    draw.Geometry.Draw(myLine6)

                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)


                    myLine7.StartPoint = PolarPoint(pt_druga_1, kuttt + kut0, 4.5)
                    myLine7.EndPoint = PolarPoint(myLine7.StartPoint, kuttt + kut90, 20)
                    myLine7.ColorIndex = 40
                    draw.Geometry.Draw(myLine7)

                    myLine8.StartPoint = PolarPoint(pt_druga_1, kuttt + kut0, 4.5)
                    myLine8.EndPoint = PolarPoint(myLine8.StartPoint, kuttt + kut180, 20)
                    myLine8.ColorIndex = 40
                    draw.Geometry.Draw(myLine8)


                    myLine9.StartPoint = PolarPoint(pt_druga_1, kuttt + kut0, 4.5)
                    myLine9.EndPoint = PolarPoint(myLine9.StartPoint, kuttt + kut270, 20)
                    myLine9.ColorIndex = 40
                    draw.Geometry.Draw(myLine9)

                    CIR3.Center = myLine9.StartPoint
                    CIR3.Radius = 1
                    CIR3.ColorIndex = 40
                    draw.Geometry.Draw(CIR3)

                    CIR3.ColorIndex = 7

                Else

                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)

                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

                    myLine_n.StartPoint = pt_prva_1
                    myLine_n.EndPoint = pt_druga_1
                    myLine_n.ColorIndex = 40
                    draw.Geometry.Draw(myLine_n)

                    myLine1.StartPoint = din_pt3_druga_t_crtanje
                    myLine1.EndPoint = PolarPoint(myLine1.StartPoint, kuttt + kut90, 20)
                    myLine1.ColorIndex = 4
                    draw.Geometry.Draw(myLine1)

                    myLine2.StartPoint = din_pt3_druga_t_crtanje
                    myLine2.EndPoint = PolarPoint(myLine2.StartPoint, kuttt + kut180, 20)
                    myLine2.ColorIndex = 4
                    draw.Geometry.Draw(myLine2)

                    myLine3.StartPoint = din_pt3_druga_t_crtanje
                    myLine3.EndPoint = PolarPoint(myLine3.StartPoint, kuttt + kut270, 20)
                    myLine3.ColorIndex = 4
                    draw.Geometry.Draw(myLine3)

                    CIR1.Center = din_pt3_druga_t_crtanje
                    CIR1.Radius = 1
                    CIR1.ColorIndex = 4
                    draw.Geometry.Draw(CIR1)


                    ' With FLIP_JIG set they are moved the same distances along kuttt + kut180, to
                    ' the other side of the run ends.
                    myLine4.StartPoint = PolarPoint(pt_druga, kuttt + kut180, 9)
                    myLine4.EndPoint = PolarPoint(myLine4.StartPoint, kuttt + kut90, 20)
                    myLine4.ColorIndex = 1
                    draw.Geometry.Draw(myLine4)

                    myLine5.StartPoint = PolarPoint(pt_druga, kuttt + kut180, 9)
                    myLine5.EndPoint = PolarPoint(myLine5.StartPoint, kuttt + kut180, 20)
                    myLine5.ColorIndex = 1
                    draw.Geometry.Draw(myLine5)

                    myLine6.StartPoint = PolarPoint(pt_druga, kuttt + kut180, 9)
                    myLine6.EndPoint = PolarPoint(myLine6.StartPoint, kuttt + kut270, 20)
                    myLine6.ColorIndex = 1
                    draw.Geometry.Draw(myLine6)

                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)


                    myLine7.StartPoint = PolarPoint(pt_druga_1, kuttt + kut180, 4.5)
                    myLine7.EndPoint = PolarPoint(myLine7.StartPoint, kuttt + kut90, 20)
                    myLine7.ColorIndex = 40
                    draw.Geometry.Draw(myLine7)

                    myLine8.StartPoint = PolarPoint(pt_druga_1, kuttt + kut180, 4.5)
                    myLine8.EndPoint = PolarPoint(myLine8.StartPoint, kuttt + kut180, 20)
                    myLine8.ColorIndex = 40
                    draw.Geometry.Draw(myLine8)

                    myLine9.StartPoint = PolarPoint(pt_druga_1, kuttt + kut180, 4.5)
                    myLine9.EndPoint = PolarPoint(myLine9.StartPoint, kuttt + kut270, 20)
                    myLine9.ColorIndex = 40
                    draw.Geometry.Draw(myLine9)

                    CIR3.Center = myLine9.StartPoint
                    CIR3.Radius = 1
                    CIR3.ColorIndex = 40
                    draw.Geometry.Draw(CIR3)

                    CIR3.ColorIndex = 7

                End If
            End If


            ' Run labels, drawn in both snapped and free mode, because they use the already
            ' updated din_pt3_druga_t_crtanje.
            If JIG_TEKSTA = 1 Then
                ' The radio buttons choose between the two stored suffix and profile pairs. If
                ' neither is checked, CIJEV_SUFIKS_PROFILA keeps its earlier value and cur_profil
                ' stays 0.
                If mypalleteWD.RadioButton1.Checked = True Then
                    CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_SAN
                    cur_profil = SAN_CUR_PROFIL
                End If
                If mypalleteWD.RadioButton2.Checked = True Then
                    CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_TEH
                    cur_profil = TEH_CUR_PROFIL
                End If
                ' The length is the XY distance between the two points. ls_pom keeps it rounded to
                ' 2 decimals, and ls_t1 divides it by 100 before rounding. For example, a distance
                ' of 1234.5 gives ls_t1 = 12.35 and the label "L=12.35m", formatted in the current
                ' culture.
                L_tt = (din_pt3_prva_t_crtanje.X - din_pt3_druga_t_crtanje.X) ^ 2
                l_t1t = (din_pt3_prva_t_crtanje.Y - din_pt3_druga_t_crtanje.Y) ^ 2
                ls_t1t = L_tt + l_t1t
                ls_t = Math.Sqrt(ls_t1t)
                ls_pom = Math.Round(ls_t, 2)
                ls_t = ls_t / 100
                ls_t1 = Math.Round(ls_t, 2)

                pt1_poc = New Point2d(din_pt3_prva_t_crtanje.X, din_pt3_prva_t_crtanje.Y)
                pt2_poc = New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)

                ' The angle is recomputed and nudged here because in snapped mode the second point
                ' changed after kut_rotacije was taken.
                kut_rotacije_pom = pt1_poc.GetVectorTo(pt2_poc).Angle

                If (kut_rotacije_pom < kut90 + KUT0005) And (kut_rotacije_pom > kut90 - KUT0005) Then kut_rotacije_pom += KUT0005
                If (kut_rotacije_pom < kut270 + KUT0005) And (kut_rotacije_pom > kut270 - KUT0005) Then kut_rotacije_pom += KUT0005

                ' pt_0 is the label anchor: half the rounded length along the run from the first
                ' point, which is about the midpoint.
                pt_0 = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije_pom, ls_pom / 2)

                ' Labels are only built when the scaled length reaches TEKST_MIN_DULJINA and at
                ' least one of the two label checkboxes is on. Short runs get no text.
                If (ls_t1 >= TEKST_MIN_DULJINA And mypalleteWD.CheckBox2.Checked = True) Or (ls_t1 >= TEKST_MIN_DULJINA And mypalleteWD.CheckBox3.Checked = True) Then

                    kut_rotacije_tekst = 2
                    If (kut_rotacije_pom >= 0 And kut_rotacije_pom < kut90) Or (kut_rotacije_pom >= kut270 And kut_rotacije_pom < 6.29) Then kut_rotacije_tekst = 1
                    ' For runs heading into the first half, the text rotation equals the run
                    ' angle. The Else branch turns it by a half turn, so labels never read upside
                    ' down.
                    If (kut_rotacije_pom >= 0 And kut_rotacije_pom < kut90) Or (kut_rotacije_pom >= kut270 And kut_rotacije_pom < 6.29) Then

                        ' The length label goes VISINA_TEKSTA to the kut90 side of the midpoint
                        ' and is centre-bottom justified. For this justification the text is
                        ' placed by its AlignmentPoint, pt_t1, rather than by Position.
                        L_t = 1 * VISINA_TEKSTA
                        pt_t1 = PolarPoint(pt_0, kut90 + kut_rotacije_pom, L_t)
                        pt_t2 = PolarPoint(pt_0, kut90 + kut_rotacije_pom, L_t + 3)

                        pt_t2_1 = PolarPoint(pt_t2, kut0 + kut_rotacije_pom, -10 - 30)

                        ISSText1.Position = pt_t2_1
                        ISSText1.HorizontalMode = TextHorizontalMode.TextCenter
                        ISSText1.VerticalMode = TextVerticalMode.TextBottom
                        ISSText1.AlignmentPoint = pt_t1
                        ISSText1.Rotation = kut_rotacije_pom
                        ' All four labels use height 18 × TEKST_VEL_TEKSTA and the same width
                        ' factor, so the size of the preview text follows those two settings.
                        ISSText1.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText1.WidthFactor = TEKST_SIRINA_TEKSTA
                        ls_pom = Math.Round(ls_t1, 2)
                        ' The label shows ls_pom re-rounded from the metre value ls_t1, replacing
                        ' the raw rounded distance stored earlier.
                        ISSText1.TextString = "L=" & ls_pom.ToString() & "m"
                        ISSText1.ColorIndex = 4


                        ' The three profile labels share a row 13 × VISINA_TEKSTA to the -kut90
                        ' side of the midpoint. ISSText2 is right-justified, ending 18 back along
                        ' the run, in the main run's color 4.
                        L_t = 13 * VISINA_TEKSTA
                        pt_tt0 = PolarPoint(pt_0, -kut90 + kut_rotacije_pom, L_t)
                        pt_tt2 = PolarPoint(pt_tt0, kut_rotacije_pom - 3.14159265, 18)
                        pt_tt1 = PolarPoint(pt_0, -kut90 + kut_rotacije_pom, 30)
                        pt_tt3 = PolarPoint(pt_tt1, kut0 + kut_rotacije_pom, -10 - 45)
                        ISSText2.Position = pt_tt3
                        ISSText2.HorizontalMode = TextHorizontalMode.TextRight
                        ISSText2.VerticalMode = TextVerticalMode.TextTop
                        ISSText2.AlignmentPoint = pt_tt2
                        ISSText2.Rotation = kut_rotacije_pom
                        ISSText2.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText2.WidthFactor = TEKST_SIRINA_TEKSTA
                        ISSText2.TextString = CIJEV_SUFIKS_PROFILA & cur_profil.ToString()
                        ISSText2.ColorIndex = 4

                        ' ISSText3 is left-justified, starting 18 forward from the same row point,
                        ' in the offset-9 color 1.
                        L_t = 13 * VISINA_TEKSTA
                        pt_tt6 = PolarPoint(pt_0, -kut90 + kut_rotacije_pom, L_t)
                        pt_tt4 = PolarPoint(pt_tt0, kut_rotacije_pom, 18)
                        pt_tt2 = PolarPoint(pt_0, -kut90 + kut_rotacije_pom, 30)
                        pt_tt3 = PolarPoint(pt_tt2, kut0 + kut_rotacije_pom, 15)
                        ISSText3.Position = pt_tt3
                        ISSText3.HorizontalMode = TextHorizontalMode.TextLeft
                        ISSText3.VerticalMode = TextVerticalMode.TextTop
                        ISSText3.AlignmentPoint = pt_tt4
                        ISSText3.Rotation = kut_rotacije_pom
                        ISSText3.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText3.WidthFactor = TEKST_SIRINA_TEKSTA
                        ISSText3.TextString = CIJEV_SUFIKS_PROFILA & cur_profil.ToString()
                        ISSText3.ColorIndex = 1
                        ' ISSText4 is centred on pt_tt6, the row point itself, in the offset-4.5
                        ' color 40. So the three profile texts sit left, right and middle of the
                        ' midpoint.
                        L_t = 13 * VISINA_TEKSTA
                        pt_tt0 = PolarPoint(pt_0, -kut90 + kut_rotacije_pom, 30)
                        pt_tt5 = PolarPoint(pt_tt0, kut0 + kut_rotacije_pom, -20)
                        ISSText4.Position = pt_tt5
                        ISSText4.HorizontalMode = TextHorizontalMode.TextCenter
                        ISSText4.VerticalMode = TextVerticalMode.TextTop
                        ISSText4.AlignmentPoint = pt_tt6
                        ISSText4.Rotation = kut_rotacije_pom
                        ISSText4.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText4.WidthFactor = TEKST_SIRINA_TEKSTA
                        ISSText4.TextString = CIJEV_SUFIKS_PROFILA & cur_profil.ToString()
                        ISSText4.ColorIndex = 40


                        ' The labels are always filled in, but each checkbox decides on its own
                        ' whether its group is drawn. CheckBox2 controls the length label and
                        ' CheckBox3 the three profile labels.
                        If mypalleteWD.CheckBox2.Checked = True Then
                            draw.Geometry.Draw(ISSText1)
                        End If
                        If mypalleteWD.CheckBox3.Checked = True Then
                            draw.Geometry.Draw(ISSText2)
                            draw.Geometry.Draw(ISSText3)
                            draw.Geometry.Draw(ISSText4)
                        End If

                    Else

                        ' Mirror of the branch above for runs heading into the other half. The
                        ' sides and along-run offsets are reversed, and every label is turned by
                        ' the literal 3.14159265, so the layout reads the same after the half
                        ' turn.
                        L_t = 1 * VISINA_TEKSTA
                        pt_t1 = PolarPoint(pt_0, -kut90 + kut_rotacije_pom, L_t)
                        pt_t2 = PolarPoint(pt_0, -kut90 + kut_rotacije_pom, L_t + 3)

                        pt_t2_1 = PolarPoint(pt_t2, kut0 + kut_rotacije_pom, 40)

                        ISSText1.Position = pt_t2_1
                        ISSText1.HorizontalMode = TextHorizontalMode.TextCenter
                        ISSText1.VerticalMode = TextVerticalMode.TextBottom
                        ISSText1.AlignmentPoint = pt_t1
                        ISSText1.Rotation = kut_rotacije_pom - 3.14159265
                        ISSText1.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText1.WidthFactor = TEKST_SIRINA_TEKSTA
                        ls_pom = Math.Round(ls_t1, 2)
                        ISSText1.TextString = "L=" & ls_pom.ToString() & "m"
                        ISSText1.ColorIndex = 4

                        L_t = 13 * VISINA_TEKSTA
                        ' Here the row offset uses the literal 1.57079633 instead of kut90. pt_tt2
                        ' steps forward along the run, and because the text is turned, the
                        ' right-justified ISSText2 again ends on the reader's left.
                        pt_tt0 = PolarPoint(pt_0, 1.57079633 + kut_rotacije_pom, L_t)
                        pt_tt2 = PolarPoint(pt_tt0, kut_rotacije_pom, 18)
                        pt_tt1 = PolarPoint(pt_0, kut90 + kut_rotacije_pom, 30)

                        pt_tt3 = PolarPoint(pt_tt1, kut0 + kut_rotacije_pom, 20 + 35)
                        ISSText2.Position = pt_tt3
                        ISSText2.HorizontalMode = TextHorizontalMode.TextRight
                        ISSText2.VerticalMode = TextVerticalMode.TextTop
                        ISSText2.AlignmentPoint = pt_tt2
                        ISSText2.Rotation = kut_rotacije_pom - 3.14159265
                        ISSText2.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText2.WidthFactor = TEKST_SIRINA_TEKSTA

                        ISSText2.TextString = CIJEV_SUFIKS_PROFILA & cur_profil.ToString()
                        ISSText2.ColorIndex = 4

                        L_t = 13 * VISINA_TEKSTA
                        ' ISSText3's start point is stepped back along the turned run direction,
                        ' so after the half turn it stays on the reader's right of the centre
                        ' label.
                        pt_tt6 = PolarPoint(pt_0, 1.57079633 + kut_rotacije_pom, L_t)
                        pt_tt4 = PolarPoint(pt_tt6, kut_rotacije_pom - 3.14159265, 18)
                        pt_tt2 = PolarPoint(pt_0, kut90 + kut_rotacije_pom, 30)
                        pt_tt3 = PolarPoint(pt_tt2, kut0 + kut_rotacije_pom, -15)
                        ISSText3.Position = pt_tt3
                        ISSText3.HorizontalMode = TextHorizontalMode.TextLeft
                        ISSText3.VerticalMode = TextVerticalMode.TextTop
                        ISSText3.AlignmentPoint = pt_tt4
                        ISSText3.Rotation = kut_rotacije_pom - 3.14159265
                        ISSText3.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText3.WidthFactor = TEKST_SIRINA_TEKSTA
                        ISSText3.TextString = CIJEV_SUFIKS_PROFILA & cur_profil.ToString()
                        ISSText3.ColorIndex = 1

                        L_t = 13 * VISINA_TEKSTA
                        pt_tt0 = PolarPoint(pt_0, kut90 + kut_rotacije_pom, 30)
                        pt_tt5 = PolarPoint(pt_tt0, kut0 + kut_rotacije_pom, 20)
                        ISSText4.Position = pt_tt5
                        ISSText4.HorizontalMode = TextHorizontalMode.TextCenter
                        ISSText4.VerticalMode = TextVerticalMode.TextTop
                        ISSText4.AlignmentPoint = pt_tt6
                        ISSText4.Rotation = kut_rotacije_pom - 3.14159265
                        ISSText4.Height = 18 * TEKST_VEL_TEKSTA
                        ISSText4.WidthFactor = TEKST_SIRINA_TEKSTA
                        ISSText4.TextString = CIJEV_SUFIKS_PROFILA & cur_profil.ToString()
                        ISSText4.ColorIndex = 40


                        If mypalleteWD.CheckBox2.Checked = True Then
                            draw.Geometry.Draw(ISSText1)
                        End If
                        If mypalleteWD.CheckBox3.Checked = True Then
                            draw.Geometry.Draw(ISSText2)
                            draw.Geometry.Draw(ISSText3)
                            draw.Geometry.Draw(ISSText4)
                        End If

                    End If
                End If

            End If
        End If


        ' Symbol markers, drawn for din_crt_cijevi 1 to 3. They use the pt_V_TOCKA, pt_druga and
        ' pt_druga_1 values last stored in shared state, which in the first stage means values
        ' kept from earlier frames.
        If din_crt_cijevi = 1 Or din_crt_cijevi = 2 Or din_crt_cijevi = 3 Then
            If din_dinamicni_gumb = 1 Then

            End If
            ' Mode 2: one ring of radius velicina_vertikale at each marker point, in that run's
            ' color.
            If din_dinamicni_gumb = 2 Then

                CIR_C1.Center = pt_V_TOCKA_1
                CIR_C1.Radius = velicina_vertikale
                CIR_C1.ColorIndex = 4
                draw.Geometry.Draw(CIR_C1)

                CIR_C2.Center = pt_V_TOCKA_2
                CIR_C2.Radius = velicina_vertikale
                CIR_C2.ColorIndex = 1
                draw.Geometry.Draw(CIR_C2)

                CIR_C3.Center = pt_V_TOCKA_3
                CIR_C3.Radius = velicina_vertikale
                CIR_C3.ColorIndex = 40
                draw.Geometry.Draw(CIR_C3)

            End If

            ' Mode 3: nine concentric rings per marker point with radii velicina_vertikale divided
            ' by 1, 1.2, 1.4, 1.6, 1.8, 2, 3, 4 and 5. For example, 10 gives 10, 8.33, 7.14, 6.25,
            ' 5.56, 5, 3.33, 2.5 and 2.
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

                ' The same nine circles are moved to the second and third points right after being
                ' drawn. This reuse relies on each Draw call taking the entity's state at the
                ' moment of the call.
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

                CIR_C1.Center = pt_V_TOCKA_3
                CIR_C1.Radius = velicina_vertikale
                CIR_C1.ColorIndex = 40
                draw.Geometry.Draw(CIR_C1)

                CIR_C2.Center = pt_V_TOCKA_3
                CIR_C2.Radius = velicina_vertikale / 1.2
                CIR_C2.ColorIndex = 40
                draw.Geometry.Draw(CIR_C2)

                CIR_C3.Center = pt_V_TOCKA_3
                CIR_C3.Radius = velicina_vertikale / 1.4
                CIR_C3.ColorIndex = 40
                draw.Geometry.Draw(CIR_C3)

                CIR_C4.Center = pt_V_TOCKA_3
                CIR_C4.Radius = velicina_vertikale / 1.6
                CIR_C4.ColorIndex = 40
                draw.Geometry.Draw(CIR_C4)

                CIR_C5.Center = pt_V_TOCKA_3
                CIR_C5.Radius = velicina_vertikale / 1.8
                CIR_C5.ColorIndex = 40
                draw.Geometry.Draw(CIR_C5)

                CIR_C6.Center = pt_V_TOCKA_3
                CIR_C6.Radius = velicina_vertikale / 2
                CIR_C6.ColorIndex = 40
                draw.Geometry.Draw(CIR_C6)

                CIR_C7.Center = pt_V_TOCKA_3
                CIR_C7.Radius = velicina_vertikale / 3
                CIR_C7.ColorIndex = 40
                draw.Geometry.Draw(CIR_C7)

                CIR_C8.Center = pt_V_TOCKA_3
                CIR_C8.Radius = velicina_vertikale / 4
                CIR_C8.ColorIndex = 40
                draw.Geometry.Draw(CIR_C8)

                CIR_C9.Center = pt_V_TOCKA_3
                CIR_C9.Radius = velicina_vertikale / 5
                CIR_C9.ColorIndex = 40
                draw.Geometry.Draw(CIR_C9)
            End If

            ' Mode 5 draws straight through the geometry primitives, behind the run end along
            ' kut_rotacije - kut180: a crossed outline from 2 to 10 back, 6 wide, between two
            ' radius-0.5 circles.
            If broj_crtanje_tocke = 1 Then
                If din_dinamicni_gumb = 5 Then
                    pt_t0 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut180, 0.5)
                    pt_t1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut180, 2)
                    pt_t2 = PolarPoint(pt_t1, kut_rotacije - kut90, 3)
                    pt_t3 = PolarPoint(pt_t1, kut_rotacije - kut270, 3)

                    pt_t4 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut180, 10)
                    pt_t5 = PolarPoint(pt_t4, kut_rotacije - kut90, 3)

                    pt_t6 = PolarPoint(pt_t4, kut_rotacije - kut270, 3)
                    pt_t6_1 = PolarPoint(pt_t4, kut_rotacije - kut180, 1.5)
                    pt_t7 = PolarPoint(pt_t4, kut_rotacije - kut180, 2)

                    ' The circle has radius 0.5 and the first stub starts 0.5 back, so the stub
                    ' begins exactly on the circle's edge.
                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)

                    draw.Geometry.WorldLine(pt_t0, pt_t1)
                    draw.Geometry.WorldLine(pt_t2, pt_t3)
                    draw.Geometry.WorldLine(pt_t5, pt_t6)
                    draw.Geometry.WorldLine(pt_t2, pt_t6)
                    draw.Geometry.WorldLine(pt_t3, pt_t5)
                    draw.Geometry.WorldLine(pt_t4, pt_t6_1)

                    ' pt_t7 is 2 past pt_t4 and the stub ends 1.5 past it, so with radius 0.5 this
                    ' circle touches the end of the stub.
                    draw.Geometry.Circle(pt_t7, 0.5, Vector3d.ZAxis)

                End If

            End If
            ' Mode 8: a 25-unit line forward from the main end with a 10-unit crossbar at 18. The
            ' same mark is repeated from pt_druga for the offset-9 run.
            If broj_crtanje_tocke = 1 Then
                If din_dinamicni_gumb = 8 Then

                    pt_1_pom = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 25)
                    pt_2_pom = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 25 - 7)
                    pt_22 = PolarPoint(pt_2_pom, kut_rotacije - kut90, 5)
                    pt_23 = PolarPoint(pt_2_pom, kut_rotacije - kut270, 5)

                    draw.Geometry.WorldLine(pt_1_pom, din_pt3_druga_t_crtanje)
                    draw.Geometry.WorldLine(pt_22, pt_23)
                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)

                    ' The offset-9 mark copies the main one, starting at pt_druga and using the
                    ' same kut_rotacije direction.
                    pt_2_pom_1 = PolarPoint(pt_druga, kut_rotacije - kut0, 25)
                    pt_3_pom_1 = PolarPoint(pt_druga, kut_rotacije - kut0, 25 - 7)
                    pt_22_1 = PolarPoint(pt_3_pom_1, kut_rotacije - kut90, 5)
                    pt_23_1 = PolarPoint(pt_3_pom_1, kut_rotacije - kut270, 5)

                    draw.Geometry.WorldLine(pt_2_pom_1, pt_druga)
                    draw.Geometry.WorldLine(pt_22_1, pt_23_1)
                    draw.Geometry.Circle(pt_druga, 0.5, Vector3d.ZAxis)

                End If

            End If
            ' Mode 11: the same two forward marks as mode 8, plus a stub and a circle on the
            ' middle run.
            If broj_crtanje_tocke = 1 Then
                If din_dinamicni_gumb = 11 Then

                    pt_9_pom = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 25)
                    pt_10_pom = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 25 - 7)
                    pt_t6_pom_1 = PolarPoint(pt_10_pom, kut_rotacije - kut90, 5)
                    pt_t6 = PolarPoint(pt_10_pom, kut_rotacije - kut270, 5)

                    draw.Geometry.WorldLine(pt_9_pom, din_pt3_druga_t_crtanje)
                    draw.Geometry.WorldLine(pt_t6_pom_1, pt_t6)
                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)

                    pt_9_pom_1 = PolarPoint(pt_druga, kut_rotacije - kut0, 25)
                    pt_10_pom_1 = PolarPoint(pt_druga, kut_rotacije - kut0, 25 - 7)
                    pt_t2_pom_1 = PolarPoint(pt_10_pom_1, kut_rotacije - kut90, 5)
                    pt_t2 = PolarPoint(pt_10_pom_1, kut_rotacije - kut270, 5)

                    draw.Geometry.WorldLine(pt_9_pom_1, pt_druga)
                    draw.Geometry.WorldLine(pt_t2_pom_1, pt_t2)
                    draw.Geometry.Circle(pt_druga, 0.5, Vector3d.ZAxis)


                    ' The direction from the main end toward pt_druga is the offset direction, so
                    ' 4.5 along it lands on the middle run's end, pt_druga_1.
                    pt1_poc = New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)
                    pt2_poc = New Point2d(pt_druga.X, pt_druga.Y)

                    kut_rotacije_pom = pt1_poc.GetVectorTo(pt2_poc).Angle
                    pt_t2_pom_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije_pom, 4.5)
                    pt_t3_pom_1 = PolarPoint(pt_t2_pom_1, kut_rotacije - kut0, 18)

                    ' The stub runs from 18 to 26 along the run. The radius-5 circle is centred at
                    ' 31, so its edge meets the stub's end.
                    pt_t6_pom_1 = PolarPoint(pt_t2_pom_1, kut_rotacije - kut0, 18 + 8)
                    pt_22_1 = PolarPoint(pt_t2_pom_1, kut_rotacije - kut0, 18 + 13)
                    draw.Geometry.WorldLine(pt_t3_pom_1, pt_t6_pom_1)
                    draw.Geometry.Circle(pt_22_1, 5, Vector3d.ZAxis)

                End If
            End If
            ' Mode 12: rings of radius velicina_vertikale at all three run ends.
            If broj_crtanje_tocke = 1 Then
                If din_dinamicni_gumb = 12 Then

                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, velicina_vertikale, Vector3d.ZAxis)

                    draw.Geometry.Circle(pt_druga, velicina_vertikale, Vector3d.ZAxis)

                    draw.Geometry.Circle(pt_druga_1, velicina_vertikale, Vector3d.ZAxis)
                    Dim pt1_pom As New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)
                    Dim pt2_pom As New Point2d(pt_druga.X, pt_druga.Y)

                    kut_rotacije_pom = pt1_pom.GetVectorTo(pt2_pom).Angle
                    pt_t2_pom_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije_pom, 4.5)
                    pt_t3_pom_1 = PolarPoint(pt_t2_pom_1, kut_rotacije - kut0, 18)

                    ' A radius-14 circle centred 18 along kut_rotacije from the middle run's end.
                    draw.Geometry.Circle(pt_t3_pom_1, 14, Vector3d.ZAxis)

                End If
            End If
        End If
        ' True means this frame is fully drawn by WorldDraw, so the drag does not call
        ' ViewportDraw.
        Return True

    End Function
End Class
