Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Colors
''' <summary>
''' DrawJig subclass: geometry is emitted directly in WorldDraw rather than through one jigged
''' entity, which lets a single frame draw many lines, circles and texts.
''' </summary>
Public Class jig_din_crtanje_cijevovoda_2
    Inherits DrawJig

    ''' <summary>
    ''' Latest sampled cursor position, with Z zeroed when CheckBox7 is checked. WorldDraw reads it
    ''' as the raw cursor when computing snapped lengths, so it keeps the unsnapped position even
    ''' after WorldDraw has moved din_pt3_druga_t_crtanje onto a DIN direction.
    ''' </summary>
    Dim BasePt As Point3d
    ''' <summary>
    ''' Result of the Drag call; its Status decides in StartJig whether the shared drawing flags are
    ''' set or cleared.
    ''' </summary>
    Dim myPR As PromptPointResult

    ''' <summary>
    ''' Temporary entities, not added to the database, reused every frame. myLine1, myLine2, myLine3
    ''' (and myLine1_1 in the first-point preview) form the cyan cross at the cursor point. myLine4
    ''' to myLine6 (and myLine6_1) form the red cross. myLine_p is the cyan pipe line and myLine_c
    ''' its red parallel.
    ''' </summary>
    Dim myLine1 As New Autodesk.AutoCAD.DatabaseServices.Line
    Dim myLine1_1 As New Autodesk.AutoCAD.DatabaseServices.Line
    Dim myLine2 As New Autodesk.AutoCAD.DatabaseServices.Line
    Dim myLine3 As New Autodesk.AutoCAD.DatabaseServices.Line
    Dim myLine4 As New Autodesk.AutoCAD.DatabaseServices.Line
    Dim myLine5 As New Autodesk.AutoCAD.DatabaseServices.Line
    Dim myLine6 As New Autodesk.AutoCAD.DatabaseServices.Line
    Dim myLine6_1 As New Autodesk.AutoCAD.DatabaseServices.Line
    Dim myLine_p As New Autodesk.AutoCAD.DatabaseServices.Line
    Dim myLine_c As New Autodesk.AutoCAD.DatabaseServices.Line
    ''' <summary>
    ''' CIR1 marks the cyan cross centre and CIR2 the red cross centre, both redrawn each frame with
    ''' radius 1.
    ''' </summary>
    Dim CIR1 As New Autodesk.AutoCAD.DatabaseServices.Circle
    Dim CIR2 As New Autodesk.AutoCAD.DatabaseServices.Circle
    Dim CIR3 As New Autodesk.AutoCAD.DatabaseServices.Circle

    ''' <summary>
    ''' Nine circles reused for the control-point markers: mode 3 draws them as concentric rings at
    ''' pt_V_TOCKA_1 and then again at pt_V_TOCKA_2, while mode 2 uses only CIR_C1 and CIR_C2.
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
    ''' Label texts: ISSText1 shows the length in metres; ISSText2 (cyan) and ISSText3 (red) both
    ''' show the profile prefix and size on the other side of the pipe.
    ''' </summary>
    Dim ISSText1 As New Autodesk.AutoCAD.DatabaseServices.DBText
    Dim ISSText2 As New Autodesk.AutoCAD.DatabaseServices.DBText
    Dim ISSText3 As New Autodesk.AutoCAD.DatabaseServices.DBText

    ''' <summary>
    ''' Runs the drag and then settles the shared drawing state. On OK it sets din_crtanje_ident and
    ''' Sam_status to 1 and returns at once. On any other status (cancel, Enter through
    ''' NullResponseAccepted, error) it clears both flags, detaches EditorSample_2.OnPointMonitor
    ''' from the active editor's PointMonitor, calls ispravi_kraj_dvije_linije and disables
    ''' Button27, then returns the same result.
    ''' </summary>
    Public Function StartJig() As PromptPointResult
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' Drag blocks while AutoCAD alternates Sampler and WorldDraw for each cursor move, until
        ' the user picks a point, presses Enter or cancels.
        myPR = ed.Drag(Me)
        ' All 25 preview entities are disposed as soon as the drag ends, before the status is even
        ' looked at, so this happens on success too; each jig instance therefore serves a single
        ' Drag call.
        For Each ent As Autodesk.AutoCAD.DatabaseServices.Entity In New Autodesk.AutoCAD.DatabaseServices.Entity() {myLine1, myLine1_1, myLine2, myLine3, myLine4, myLine5, myLine6, myLine6_1, myLine_p, myLine_c, CIR1, CIR2, CIR3, CIR_C1, CIR_C2, CIR_C3, CIR_C4, CIR_C5, CIR_C6, CIR_C7, CIR_C8, CIR_C9, ISSText1, ISSText2, ISSText3}
            ent.Dispose()
        Next

        ' The loop body runs once: the OK branch returns and every other status exits the loop, so
        ' it acts as a two-way branch on myPR.Status.
        Do

            Select Case myPR.Status

                Case PromptStatus.OK
                    ' An accepted point marks the segment as placed. The caller gets the same
                    ' PromptPointResult, while din_pt3_druga_t_crtanje keeps the last value set by
                    ' Sampler or WorldDraw, which is the snapped end when snapping was on.
                    din_crtanje_ident = 1

                    Dim temp1 = din_pt3_prva_t_crtanje
                    Sam_status = 1
                    Return myPR

                Case Else
                    Exit Do

            End Select
        Loop
        ' Any non-OK status resets both shared flags to 0, the opposite of the OK branch.
        din_crtanje_ident = 0
        Sam_status = 0

        ' The point monitor handler is removed only on this path; after an OK pick it stays
        ' attached.
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.PointMonitor, AddressOf EditorSample_2.OnPointMonitor


        ' Cleanup runs before Button27 is disabled. The unaccepted result is still returned, so
        ' callers must check its Status rather than use Value directly.
        ispravi_kraj_dvije_linije()
        mypalleteWD.Button27.Enabled = False
        Return myPR

    End Function


    ''' <summary>
    ''' Called by AutoCAD for each cursor sample. It reads a point, ignores moves within 0.01 of the
    ''' previous sample, and publishes the new point in din_pt3_druga_t_crtanje for WorldDraw to
    ''' use.
    ''' </summary>
    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus

        Dim jigOpts As JigPromptPointOptions = New JigPromptPointOptions("Oznaci tocku :")
        ' Accept3dCoordinates lets typed or snapped points carry Z; NullResponseAccepted lets
        ' Enter end the drag with a non-OK status, which StartJig handles as a finish without a
        ' point.
        jigOpts.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.NullResponseAccepted

        Dim myPointResult As PromptPointResult = prompts.AcquirePoint(jigOpts)

        ' The comparison is against the stored BasePt, which may already have Z zeroed.
        ' Tolerance(0.01, 0.01) treats nearby points as equal, and NoChange tells AutoCAD not to
        ' redraw for that sample.
        If myPointResult.Value.IsEqualTo(Me.BasePt, New Tolerance(0.01, 0.01)) Then
            Return SamplerStatus.NoChange
        End If

        Me.BasePt = myPointResult.Value

        ' Z is flattened first and then restored from the raw input when CheckBox7 is unchecked,
        ' so only a checked CheckBox7 keeps the preview at Z = 0. Example: raw (10, 5, 3) gives
        ' (10, 5, 0) with CheckBox7 checked and (10, 5, 3) otherwise.
        Me.BasePt = New Point3d(Me.BasePt.X, Me.BasePt.Y, 0)

        If mypalleteWD.CheckBox7.Checked = False Then
            Me.BasePt = New Point3d(Me.BasePt.X, Me.BasePt.Y, myPointResult.Value.Z)
        End If

        ' WorldDraw draws from this shared point, not from BasePt, and may replace it with a point
        ' snapped onto a DIN direction.
        din_pt3_druga_t_crtanje = BasePt

        ' OK makes AutoCAD call WorldDraw for the new point.
        Return SamplerStatus.OK

    End Function


    ''' <summary>
    ''' Draws one preview frame. kut_rotacije is taken first from the first point to the current
    ''' second point in XY. With broj_crtanje_tocke = 0 only a start marker at the cursor is drawn.
    ''' With 1 the pipe pair, end crosses and optional labels are drawn, either snapped to the DIN
    ''' directions (CheckBox1) or free. Control-point symbols for din_dinamicni_gumb follow when
    ''' din_crt_cijevi is 1, 2 or 3, and computed points are kept in module-level variables.
    ''' </summary>
    Protected Overrides Function WorldDraw(ByVal draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean


        ' Vector2d.Angle is measured counterclockwise from +X and lies in [0, 2π), so the sector
        ' tests below always compare a non-negative angle; Z of both points is ignored.
        kut_rotacije = New Point2d(din_pt3_prva_t_crtanje.X, din_pt3_prva_t_crtanje.Y).GetVectorTo(New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)).Angle

        ' Profile size for the labels; it stays 0 when neither RadioButton1 nor RadioButton2 is
        ' checked, so the label then ends in 0.
        Dim DIMENZIJA_PROFILA As Double
        Dim kut_rotacije_DIN As Double
        Dim DIN_Kut1 As Double


        If broj_crtanje_tocke = 0 Then

            ' The chain folds the palette angle to its offset inside its quarter turn: 135 becomes
            ' 45, 200 becomes 20 and 300 becomes 30. Exact 90, 180 and 270, and anything from 360
            ' up, become 0, and values below 90 pass unchanged. Each If sees the previous result,
            ' but after a subtraction the value is below 90, so no later test fires.
            DIN_Kut1 = mypalleteWD.NumericUpDown1.Value
            If DIN_Kut1 < 90 Then DIN_Kut1 = DIN_Kut1
            If DIN_Kut1 = 90 Then DIN_Kut1 = 0
            If DIN_Kut1 > 90 And DIN_Kut1 < 180 Then DIN_Kut1 -= 90
            If DIN_Kut1 = 180 Then DIN_Kut1 = 0

            If DIN_Kut1 > 180 And DIN_Kut1 < 270 Then DIN_Kut1 -= 180
            If DIN_Kut1 = 270 Then DIN_Kut1 = 0

            If DIN_Kut1 > 270 And DIN_Kut1 < 360 Then DIN_Kut1 -= 270
            If DIN_Kut1 >= 360 Then DIN_Kut1 = 0
            ' Degrees to radians; a folded 30 gives about 0.5236. The start preview rotates both
            ' crosses by this DIN angle, not by the cursor direction. The cyan cross has four
            ' 20-unit arms from the cursor point at DIN plus kut90, kut0, kut270 and kut180.
            kut_rotacije_DIN = DIN_Kut1 * Math.PI / 180

            '************************************* DIN LIJEVA VERTIKALA **********************************************************
            '*********************************************************************************************************************

            myLine1.StartPoint = din_pt3_druga_t_crtanje
            myLine1.EndPoint = PolarPoint(myLine1.StartPoint, kut_rotacije_DIN + kut90, 20)
            myLine1.ColorIndex = 4
            draw.Geometry.Draw(myLine1)

            myLine2.StartPoint = din_pt3_druga_t_crtanje
            myLine2.EndPoint = PolarPoint(myLine2.StartPoint, kut_rotacije_DIN + kut0, 20)
            myLine2.ColorIndex = 4
            draw.Geometry.Draw(myLine2)

            myLine3.StartPoint = din_pt3_druga_t_crtanje
            myLine3.EndPoint = PolarPoint(myLine3.StartPoint, kut_rotacije_DIN + kut270, 20)
            myLine3.ColorIndex = 4
            draw.Geometry.Draw(myLine3)

            myLine1_1.StartPoint = din_pt3_druga_t_crtanje
            myLine1_1.EndPoint = PolarPoint(myLine1_1.StartPoint, kut_rotacije_DIN + kut180, 20)
            myLine1_1.ColorIndex = 4
            draw.Geometry.Draw(myLine1_1)

            '************************************* DIN LIJEVA VERTIKALA **********************************************************
            '************************************************************************************************************************
            '************************************* DIN desna strana  ****************************************************************


            CIR1.Center = din_pt3_druga_t_crtanje
            ' A radius-1 circle marks the cyan cross centre.
            CIR1.Radius = 1
            CIR1.ColorIndex = 4
            draw.Geometry.Draw(CIR1)


            '************************************* DIN desna strana  ****************************************************************
            Dim pt1_CIR2 As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije_DIN + kut180, 9)
            ' The red cross centre is reached by stepping 9 along DIN + kut180 and then 9 along
            ' DIN + kut270 from the cursor, the same 9-unit spacing the parallel pipe uses later.
            ' The zero-distance PolarPoint calls below return pt3_CIR2 itself.
            Dim pt3_CIR2 As Point3d = PolarPoint(pt1_CIR2, kut_rotacije_DIN + kut270, 9)
            myLine4.StartPoint = PolarPoint(pt3_CIR2, kut_rotacije_DIN + kut180, 0)
            myLine4.EndPoint = PolarPoint(myLine4.StartPoint, kut_rotacije_DIN + kut90, 20)
            myLine4.ColorIndex = 1
            draw.Geometry.Draw(myLine4)
            myLine5.StartPoint = PolarPoint(pt3_CIR2, kut_rotacije_DIN + kut180, 0)
            myLine5.EndPoint = PolarPoint(myLine5.StartPoint, kut_rotacije_DIN + kut0, 20)
            myLine5.ColorIndex = 1
            draw.Geometry.Draw(myLine5)
            myLine6.StartPoint = PolarPoint(pt3_CIR2, kut_rotacije_DIN + kut180, 0)
            myLine6.EndPoint = PolarPoint(myLine6.StartPoint, kut_rotacije_DIN + kut270, 20)
            myLine6.ColorIndex = 1
            draw.Geometry.Draw(myLine6)
            myLine6_1.StartPoint = PolarPoint(pt3_CIR2, kut_rotacije_DIN + kut180, 0)
            myLine6_1.EndPoint = PolarPoint(myLine6_1.StartPoint, kut_rotacije_DIN + kut180, 20)
            myLine6_1.ColorIndex = 1
            draw.Geometry.Draw(myLine6_1)
            ' CIR2 is centred on the shared start of the red arms. Its colour is set to 7 after
            ' drawing, but each frame sets it back to 1 before the next Draw.
            CIR2.Center = myLine6.StartPoint
            CIR2.Radius = 1
            CIR2.ColorIndex = 1
            draw.Geometry.Draw(CIR2)
            CIR2.ColorIndex = 7

        End If


        ' Second-point phase. CheckBox1 chooses between snapping the pipe onto the four DIN
        ' directions and the free-direction branch after the sector blocks.
        If broj_crtanje_tocke = 1 Then
            If mypalleteWD.CheckBox1.Checked = True Then
                DIN_Kut1 = mypalleteWD.NumericUpDown1.Value
                If DIN_Kut1 < 90 Then DIN_Kut1 = DIN_Kut1
                If DIN_Kut1 = 90 Then DIN_Kut1 = 0
                If DIN_Kut1 > 90 And DIN_Kut1 < 180 Then DIN_Kut1 -= 90
                If DIN_Kut1 = 180 Then DIN_Kut1 = 0

                If DIN_Kut1 > 180 And DIN_Kut1 < 270 Then DIN_Kut1 -= 180
                If DIN_Kut1 = 270 Then DIN_Kut1 = 0

                If DIN_Kut1 > 270 And DIN_Kut1 < 360 Then DIN_Kut1 -= 270
                If DIN_Kut1 >= 360 Then DIN_Kut1 = 0

                ' Same folding as in the first-point branch, then conversion to radians; a palette
                ' value of 120 gives 30 degrees, about 0.5236 rad.
                kut_rotacije_DIN = DIN_Kut1 * Math.PI / 180
                DIN_Kut1 = kut_rotacije_DIN

                '************************************* DIN 1. kvadrant **********************************************************
                '*********************************************************************************************************************

                If kut_rotacije >= kut_rotacije_DIN And kut_rotacije <= kut_rotacije_DIN + kut45 Or _
                                             kut_rotacije <= kut_rotacije_DIN And kut_rotacije >= kut_rotacije_DIN - kut45 Or _
                                             kut_rotacije >= kut360 + kut_rotacije_DIN - kut45 And kut_rotacije <= kut360 + kut_rotacije_DIN + kut45 Then
                    ' Sector 1 covers a cursor direction within kut45 of the DIN angle; its third
                    ' clause uses kut360 to catch directions just below a full turn. Lengths use
                    ' the absolute X and Y distances from the first point to the raw cursor
                    ' BasePt.
                    Dim pomX = din_pt3_prva_t_crtanje.X - BasePt.X
                    Dim pomY = din_pt3_prva_t_crtanje.Y - BasePt.Y

                    If pomX < 0 Then pomX = pomX * (-1)
                    If pomY < 0 Then pomY = pomY * (-1)
                    ' Several Ifs below may assign duljina1, and only the last one that fires
                    ' counts. Whenever kut_rotacije_DIN is below kut45, the final If wins and the
                    ' length is the X distance over cos. Example: DIN 30 degrees, first point
                    ' (0,0), cursor (100,40): pomX = 100, cos 30° ≈ 0.866, duljina1 ≈ 115.47.
                    Dim duljina1 = pomX / Math.Cos(kut_rotacije_DIN) ' DULJINA UCITANE LINIJE


                    If kut_rotacije >= kut45 Then duljina1 = pomY / Math.Sin(kut_rotacije_DIN)
                    If kut_rotacije <= kut45 Then duljina1 = pomX / Math.Cos(kut_rotacije_DIN)


                    If kut_rotacije <= kut315 Then duljina1 = pomY / Math.Sin(kut_rotacije_DIN)
                    If kut_rotacije >= kut315 Then duljina1 = pomX / Math.Cos(kut_rotacije_DIN)

                    If kut_rotacije_DIN < kut45 Then duljina1 = pomX / Math.Cos(kut_rotacije_DIN)

                    ' The end is moved onto the ray from the first point at exactly the DIN angle.
                    ' This overwrites the shared cursor point, so myLine_p and everything after
                    ' use the snapped end. In the example it becomes about (100, 57.74).
                    din_pt3_druga_t_crtanje = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije_DIN, duljina1)


                    ' Parallel line ends lie 9 units to the kut_rotacije - kut90 side of each end;
                    ' the side follows the raw cursor direction kut_rotacije, not the snapped DIN
                    ' angle.
                    pt_prva = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije - kut90, 9)
                    pt_druga = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut90, 9)

                    ' Control points per din_dinamicni_gumb: mode 3 steps 4.5 along kut_rotacije,
                    ' or with FLIP_JIG set, 4.5 sideways and then 9 back. Modes 8, 11 and 12 set
                    ' only pt_V_TOCKA_1, 4.5 sideways; that is half the 9-unit spacing, so it sits
                    ' midway between the two pipe ends. Mode 2 puts both points on the pipe ends,
                    ' and other modes leave both points unchanged.
                    If din_dinamicni_gumb = 3 Then

                        If FLIP_JIG = 0 Then
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije, 4.5)
                        Else
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut90, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_V_TOCKA_1, kut_rotacije - kut180, 9)
                        End If
                    End If

                    If din_dinamicni_gumb = 8 Or din_dinamicni_gumb = 11 Or din_dinamicni_gumb = 12 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut90, 4.5)
                    End If

                    If din_dinamicni_gumb = 2 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije, 0)
                        pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije, 0)
                    End If


                    ' The cyan pipe runs from the first point to the snapped end; the red line
                    ' joins pt_prva and pt_druga.
                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)
                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

                    ' The cyan end cross has three arms, at kut_rotacije plus kut90, kut0 and
                    ' kut270; there is no arm along kut180.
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
                    '************************************* DIN desna strana  ****************************************************************

                    myLine4.StartPoint = PolarPoint(pt_druga, kut_rotacije + kut180, 9)
                    ' The red cross centre just set sits 9 along kut180 from pt_druga, and all
                    ' three red arms share that start.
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


                    '************************************* DIN desna strana  ****************************************************************

                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)
                    CIR2.ColorIndex = 7

                End If

                '************************************* DIN 2. kvadrant **********************************************************
                '*********************************************************************************************************************

                If kut_rotacije >= kut_rotacije_DIN + kut90 And kut_rotacije <= kut90 + kut_rotacije_DIN + kut45 _
                        Or kut_rotacije <= kut90 + kut_rotacije_DIN And kut_rotacije >= kut90 + kut_rotacije_DIN - kut45 Then

                    ' Sector 2 covers directions within kut45 of DIN + kut90 and needs no wrap
                    ' clause. The parallel line goes to the kut_rotacije + kut90 side, opposite to
                    ' sectors 1 and 4.
                    Dim pomX = din_pt3_prva_t_crtanje.X - BasePt.X
                    Dim pomY = din_pt3_prva_t_crtanje.Y - BasePt.Y


                    If pomX < 0 Then pomX = pomX * (-1)
                    If pomY < 0 Then pomY = pomY * (-1)

                    ' The last firing If sets duljina1, and every direction satisfies one of the
                    ' two kut135 tests, so the cos-based default is always replaced. At or beyond
                    ' kut135 the length is X over sin; below it, Y over cos. Example: DIN 30°,
                    ' cursor (-50, 86.6) from the first point; the Y branch gives 86.6 / cos 30° =
                    ' 100, the true distance.
                    Dim duljina1 = pomX / Math.Cos(kut_rotacije_DIN) ' DULJINA UCITANE LINIJE


                    If kut_rotacije >= kut135 Then duljina1 = pomX / Math.Sin(kut_rotacije_DIN)


                    If kut_rotacije <= kut135 Then duljina1 = pomY / Math.Cos(kut_rotacije_DIN)


                    ' The end is snapped onto the DIN + kut90 direction.
                    din_pt3_druga_t_crtanje = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije_DIN + kut90, duljina1)
                    pt_prva = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije + kut90, 9)
                    pt_druga = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut90, 9)


                    ' Same modes as sector 1 but mirrored: the mode 3 step uses kut_rotacije -
                    ' kut180, and the flip step goes to the +kut90 side, where pt_druga lies.
                    If din_dinamicni_gumb = 3 Then

                        If FLIP_JIG = 0 Then
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut180, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije - kut180, 4.5)
                        Else
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut90, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_V_TOCKA_1, kut_rotacije - kut180, 9)
                        End If
                    End If

                    If din_dinamicni_gumb = 8 Or din_dinamicni_gumb = 11 Or din_dinamicni_gumb = 12 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut90, 4.5)
                    End If

                    If din_dinamicni_gumb = 2 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut180, 0)
                        pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije - kut180, 0)
                    End If


                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)
                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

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
                    '************************************* DIN desna strana  ****************************************************************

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


                    '************************************* DIN desna strana  ****************************************************************

                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)
                    CIR2.ColorIndex = 7

                End If

                '************************************* DIN 3. kvadrant **********************************************************
                '*********************************************************************************************************************


                If kut_rotacije >= kut_rotacije_DIN + kut180 And kut_rotacije <= kut180 + kut_rotacije_DIN + kut45 _
                        Or kut_rotacije <= kut180 + kut_rotacije_DIN And kut_rotacije >= kut180 + kut_rotacije_DIN - kut45 Then

                    ' Sector 3 covers directions within kut45 of DIN + kut180. Y over sin is used
                    ' at or beyond kut225 and X over cos below it; one of the two always fires.
                    Dim pomX = din_pt3_prva_t_crtanje.X - BasePt.X
                    Dim pomY = din_pt3_prva_t_crtanje.Y - BasePt.Y

                    If pomX < 0 Then pomX = pomX * (-1)
                    If pomY < 0 Then pomY = pomY * (-1)

                    Dim duljina1 = pomX / Math.Cos(kut_rotacije_DIN) ' DULJINA UCITANE LINIJE

                    If kut_rotacije >= kut225 Then duljina1 = pomY / Math.Sin(kut_rotacije_DIN)


                    If kut_rotacije <= kut225 Then duljina1 = pomX / Math.Cos(kut_rotacije_DIN)


                    ' The end is snapped onto DIN + kut180; the parallel line stays on the +kut90
                    ' side as in sector 2.
                    din_pt3_druga_t_crtanje = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije_DIN + kut180, duljina1)
                    pt_prva = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije + kut90, 9)
                    pt_druga = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut90, 9)


                    ' The mode 3 step uses kut_rotacije + kut180; with FLIP_JIG set, the step goes
                    ' 4.5 to the +kut90 side and then 9 along kut_rotacije.
                    If din_dinamicni_gumb = 3 Then

                        If FLIP_JIG = 0 Then
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut180, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije + kut180, 4.5)

                        Else
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut90, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_V_TOCKA_1, kut_rotacije, 9)
                        End If
                    End If

                    If din_dinamicni_gumb = 8 Or din_dinamicni_gumb = 11 Or din_dinamicni_gumb = 12 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut90, 4.5)
                    End If

                    If din_dinamicni_gumb = 2 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije + kut180, 0)
                        pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije + kut180, 0)
                    End If


                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)
                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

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

                    '************************************* DIN desna strana  *****************************************************************

                    CIR1.Center = din_pt3_druga_t_crtanje
                    CIR1.Radius = 1
                    CIR1.ColorIndex = 4
                    draw.Geometry.Draw(CIR1)

                    '************************************* DIN desna strana  *****************************************************************
                    myLine4.StartPoint = PolarPoint(pt_druga, kut_rotacije + kut0, 9)
                    ' In sectors 3 and 4 the red cross centre just set lies 9 forward along
                    ' kut_rotacije from pt_druga instead of back.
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

                    '************************************* DIN desna strana  ****************************************************************

                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)
                    CIR2.ColorIndex = 7

                End If

                '************************************* DIN 4. kvadrant **********************************************************
                '*********************************************************************************************************************


                If kut_rotacije >= kut_rotacije_DIN + kut270 And kut_rotacije <= kut270 + kut_rotacije_DIN + kut45 _
                        Or kut_rotacije <= kut270 + kut_rotacije_DIN And kut_rotacije >= kut270 + kut_rotacije_DIN - kut45 _
                        Or kut_rotacije + kut360 >= kut_rotacije_DIN + kut270 And kut_rotacije + kut360 <= kut270 + kut_rotacije_DIN + kut45 Then

                    ' Sector 4 covers directions within kut45 of DIN + kut270. The third clause
                    ' adds kut360 to the cursor angle, so small angles just past a full turn still
                    ' match when DIN + kut270 + kut45 exceeds that turn.
                    Dim pomX = din_pt3_prva_t_crtanje.X - BasePt.X
                    Dim pomY = din_pt3_prva_t_crtanje.Y - BasePt.Y
                    If pomX < 0 Then pomX = pomX * (-1)
                    If pomY < 0 Then pomY = pomY * (-1)

                    Dim duljina1 = pomX / Math.Cos(kut_rotacije_DIN) ' DULJINA UCITANE LINIJE

                    ' X over sin and Y over cos split at kut315 and kut180. Exactly one test
                    ' fires, except at exactly kut315, where both do and the second one wins.
                    If kut_rotacije >= kut315 Or kut_rotacije < kut180 Then duljina1 = pomX / Math.Sin(kut_rotacije_DIN)

                    If kut_rotacije <= kut315 And kut_rotacije >= kut180 Then duljina1 = pomY / Math.Cos(kut_rotacije_DIN)


                    ' The end is snapped onto DIN + kut270, and the parallel line goes back to the
                    ' kut_rotacije - kut90 side, as in sector 1.
                    din_pt3_druga_t_crtanje = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije_DIN + kut270, duljina1)
                    pt_prva = PolarPoint(din_pt3_prva_t_crtanje, kut_rotacije - kut90, 9)
                    pt_druga = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut90, 9)


                    ' Same control-point rules as sector 1, except the flip step's 9-unit move
                    ' goes along kut_rotacije.
                    If din_dinamicni_gumb = 3 Then

                        If FLIP_JIG = 0 Then
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_rotacije, 4.5)
                        Else
                            pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut90, 4.5)
                            pt_V_TOCKA_2 = PolarPoint(pt_V_TOCKA_1, kut_rotacije, 9)
                        End If
                    End If

                    If din_dinamicni_gumb = 8 Or din_dinamicni_gumb = 11 Or din_dinamicni_gumb = 12 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut90, 4.5)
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
                    '************************************* DIN desna strana  ****************************************************************

                    CIR1.Center = din_pt3_druga_t_crtanje
                    CIR1.Radius = 1
                    CIR1.ColorIndex = 4
                    draw.Geometry.Draw(CIR1)
                    '****************************************************************************************************************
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
                    CIR2.ColorIndex = 7

                End If
            Else

                ' Free-direction branch (CheckBox1 unchecked): the end follows the cursor exactly.
                ' Sides are chosen from the pipe angle kutDR, split into a right-going half and a
                ' left-going half.
                Dim s_din_pt3_prva_t_crtanje As Point2d
                Dim s_din_pt3_druga_t_crtanje As Point2d
                Dim kutDR As Double

                s_din_pt3_prva_t_crtanje = New Point2d(din_pt3_prva_t_crtanje.X, din_pt3_prva_t_crtanje.Y)
                s_din_pt3_druga_t_crtanje = New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)
                kutDR = s_din_pt3_prva_t_crtanje.GetVectorTo(s_din_pt3_druga_t_crtanje).Angle

                ' Angles within KUT0005 of kut90 or kut270 are raised by KUT0005, which lifts them
                ' past the boundary. Near-vertical pipes pointing up then count as left-going, and
                ' those pointing down as right-going.
                If kutDR < kut90 + KUT0005 And kutDR > kut90 - KUT0005 Then kutDR += KUT0005
                If kutDR < kut270 + KUT0005 And kutDR > kut270 - KUT0005 Then kutDR += KUT0005
                Dim stop_kut As Boolean = kutDR >= 0 And kutDR < kut90 Or kutDR >= kut270 And kutDR < 6.29
                Dim kut_string As Double = kut90 + kutDR
                Dim kut_string2 As Double = kutDR
                ' 6.29 sits just above a full turn (about 6.283 rad), so this covers kut270 round
                ' to 2π. Right-going pipes put the red line on the kutDR - kut90 side with
                ' kut_string2 = kutDR - kut180. Left-going pipes use kutDR + kut90 with
                ' kut_string2 = kutDR. Example: kutDR = 0 gives kut_string = -kut90 and
                ' kut_string2 = -kut180.
                If kutDR >= 0 And kutDR < kut90 Or kutDR >= kut270 And kutDR < 6.29 Then
                    kut_string = -kut90 + kutDR
                    kut_string2 = kutDR - kut180
                Else
                    kut_string = kut90 + kutDR
                    kut_string2 = kutDR
                End If

                ' Both parallel ends are offset 9 along kut_string.
                pt_prva = PolarPoint(din_pt3_prva_t_crtanje, kut_string, 9)
                pt_druga = PolarPoint(din_pt3_druga_t_crtanje, kut_string, 9)
                '****************************************************************************************************************************************************************
                If din_dinamicni_gumb = 3 Then
                    If FLIP_JIG = 0 Then
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_string2, 4.5)
                        pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_string2, 4.5)
                    Else
                        pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_string2 + kut90, 4.5)
                        pt_V_TOCKA_2 = PolarPoint(pt_V_TOCKA_1, kut_string2, 9)
                    End If
                End If

                If din_dinamicni_gumb = 8 Or din_dinamicni_gumb = 11 Or din_dinamicni_gumb = 12 Then
                    pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_string2 + kut90, 4.5)
                End If


                If din_dinamicni_gumb = 2 Then
                    pt_V_TOCKA_1 = PolarPoint(din_pt3_druga_t_crtanje, kut_string2, 0)
                    pt_V_TOCKA_2 = PolarPoint(pt_druga, kut_string2, 0)
                End If


                ' The two FLIP_JIG branches draw the same pipe lines and cyan cross. They differ
                ' only in the red cross centre: 9 along kut_string2 here and 9 along kut_string2 +
                ' kut180 in the other branch.
                If FLIP_JIG = 0 Then
                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)
                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

                    ' Cyan end cross arms point along kut_string2 plus kut90, kut180 and kut270;
                    ' no arm is drawn along kut_string2 itself.
                    myLine1.StartPoint = din_pt3_druga_t_crtanje
                    myLine1.EndPoint = PolarPoint(myLine1.StartPoint, kut_string2 + kut90, 20)
                    myLine1.ColorIndex = 4
                    draw.Geometry.Draw(myLine1)
                    myLine2.StartPoint = din_pt3_druga_t_crtanje
                    myLine2.EndPoint = PolarPoint(myLine2.StartPoint, kut_string2 + kut180, 20)
                    myLine2.ColorIndex = 4
                    draw.Geometry.Draw(myLine2)
                    myLine3.StartPoint = din_pt3_druga_t_crtanje
                    myLine3.EndPoint = PolarPoint(myLine3.StartPoint, kut_string2 + kut270, 20)
                    myLine3.ColorIndex = 4
                    draw.Geometry.Draw(myLine3)


                    CIR1.Center = din_pt3_druga_t_crtanje
                    CIR1.Radius = 1
                    CIR1.ColorIndex = 4
                    draw.Geometry.Draw(CIR1)
                    '************************************* DIN desna strana  ****************************************************************

                    myLine4.StartPoint = PolarPoint(pt_druga, kut_string2 + kut0, 9)
                    myLine4.EndPoint = PolarPoint(myLine4.StartPoint, kut_string2 + kut90, 20)
                    myLine4.ColorIndex = 1
                    draw.Geometry.Draw(myLine4)
                    myLine5.StartPoint = PolarPoint(pt_druga, kut_string2 + kut0, 9)
                    myLine5.EndPoint = PolarPoint(myLine5.StartPoint, kut_string2 + kut180, 20)
                    myLine5.ColorIndex = 1
                    draw.Geometry.Draw(myLine5)
                    myLine6.StartPoint = PolarPoint(pt_druga, kut_string2 + kut0, 9)
                    myLine6.EndPoint = PolarPoint(myLine6.StartPoint, kut_string2 + kut270, 20)
                    myLine6.ColorIndex = 1
                    draw.Geometry.Draw(myLine6)


                    '************************************* DIN desna strana  ****************************************************************

                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)
                    CIR2.ColorIndex = 7
                Else
                    ' With FLIP_JIG set, the red cross is shifted the other way along kut_string2;
                    ' everything else matches the branch above.
                    myLine_p.StartPoint = din_pt3_prva_t_crtanje
                    myLine_p.EndPoint = din_pt3_druga_t_crtanje
                    myLine_p.ColorIndex = 4
                    draw.Geometry.Draw(myLine_p)
                    myLine_c.StartPoint = pt_prva
                    myLine_c.EndPoint = pt_druga
                    myLine_c.ColorIndex = 1
                    draw.Geometry.Draw(myLine_c)

                    myLine1.StartPoint = din_pt3_druga_t_crtanje
                    myLine1.EndPoint = PolarPoint(myLine1.StartPoint, kut_string2 + kut90, 20)
                    myLine1.ColorIndex = 4
                    draw.Geometry.Draw(myLine1)
                    myLine2.StartPoint = din_pt3_druga_t_crtanje
                    myLine2.EndPoint = PolarPoint(myLine2.StartPoint, kut_string2 + kut180, 20)
                    myLine2.ColorIndex = 4
                    draw.Geometry.Draw(myLine2)
                    myLine3.StartPoint = din_pt3_druga_t_crtanje
                    myLine3.EndPoint = PolarPoint(myLine3.StartPoint, kut_string2 + kut270, 20)
                    myLine3.ColorIndex = 4
                    draw.Geometry.Draw(myLine3)


                    CIR1.Center = din_pt3_druga_t_crtanje
                    CIR1.Radius = 1
                    CIR1.ColorIndex = 4
                    draw.Geometry.Draw(CIR1)
                    '************************************* DIN desna strana  ****************************************************************

                    myLine4.StartPoint = PolarPoint(pt_druga, kut_string2 + kut180, 9)
                    myLine4.EndPoint = PolarPoint(myLine4.StartPoint, kut_string2 + kut90, 20)
                    myLine4.ColorIndex = 1
                    draw.Geometry.Draw(myLine4)
                    myLine5.StartPoint = PolarPoint(pt_druga, kut_string2 + kut180, 9)
                    myLine5.EndPoint = PolarPoint(myLine5.StartPoint, kut_string2 + kut180, 20)
                    myLine5.ColorIndex = 1
                    draw.Geometry.Draw(myLine5)
                    myLine6.StartPoint = PolarPoint(pt_druga, kut_string2 + kut180, 9)
                    myLine6.EndPoint = PolarPoint(myLine6.StartPoint, kut_string2 + kut270, 20)
                    myLine6.ColorIndex = 1
                    draw.Geometry.Draw(myLine6)


                    '************************************* DIN desna strana  ****************************************************************

                    CIR2.Center = myLine6.StartPoint
                    CIR2.Radius = 1
                    CIR2.ColorIndex = 1
                    draw.Geometry.Draw(CIR2)
                    CIR2.ColorIndex = 7

                End If
            End If


            '*********************************************************************************************************************************************************************************************************************
            '**************************** TEXT ****************************************************************

            If JIG_TEKSTA = 1 Then

                ' Labels are built only when JIG_TEKSTA is 1 and only in the second-point phase.
                ' The prefix and profile come from the SAN or TEH settings according to the
                ' checked radio button.
                If mypalleteWD.RadioButton1.Checked = True Then
                    CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_SAN
                    DIMENZIJA_PROFILA = SAN_CUR_PROFIL
                End If
                If mypalleteWD.RadioButton2.Checked = True Then
                    CIJEV_SUFIKS_PROFILA = CIJEV_SUFIKS_PROFILA_TEH
                    DIMENZIJA_PROFILA = TEH_CUR_PROFIL
                End If

                ' Pipe length comes from the XY distance between the ends, after any snapping.
                ' iznosm divides by 100 and rounds to 2 decimals for the metre label. Example:
                ' ends (0,0) and (300,400) give iznos 500, iznosm 5 and the label "L=5m".
                Dim T1 As Double = din_pt3_prva_t_crtanje.X - din_pt3_druga_t_crtanje.X
                T1 = T1 ^ 2
                Dim T2 As Double = din_pt3_prva_t_crtanje.Y - din_pt3_druga_t_crtanje.Y
                T2 = T2 ^ 2
                Dim iznos As Double = Math.Sqrt(T1 + T2)
                Dim iznos2 As Double = Math.Round(iznos, 2)
                Dim iznosm As Double = Math.Round(iznos / 100, 2)


                Dim kut_string As Double
                Dim s_point1_NASj As Point2d = New Point2d(din_pt3_prva_t_crtanje.X, din_pt3_prva_t_crtanje.Y)
                Dim s_point2_NASj As Point2d = New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)
                kut_string = s_point1_NASj.GetVectorTo(s_point2_NASj).Angle

                ' Same near-vertical nudge as in the free branch, applied to the label angle.
                If kut_string < kut90 + KUT0005 And kut_string > kut90 - KUT0005 Then kut_string += KUT0005
                If kut_string < kut270 + KUT0005 And kut_string > kut270 - KUT0005 Then kut_string += KUT0005

                ' The label anchor lies half the rounded length along kut_string from the first
                ' point, near the pipe midpoint; the 500-unit example puts it 250 along.
                Dim ss_ttek As Point3d = PolarPoint(din_pt3_prva_t_crtanje, kut_string, iznos2 / 2)


                ' Labels are built only when the length in metres reaches TEKST_MIN_DULJINA and at
                ' least one label checkbox is on. In VB, And binds tighter than Or, so each
                ' checkbox is paired with the length test.
                If iznosm >= TEKST_MIN_DULJINA And mypalleteWD.CheckBox2.Checked = True Or iznosm >= TEKST_MIN_DULJINA And mypalleteWD.CheckBox3.Checked = True Then

                    Dim stop_kut As Boolean = kut_string >= 0 And kut_string < kut90 Or kut_string >= kut270 And kut_string < 6.29

                    ' Right-going pipes: text rotation equals kut_string. The length label goes 1
                    ' unit to the +kut90 side of the anchor, and the profile labels go 13 units to
                    ' the -kut90 side.
                    If kut_string >= 0 And kut_string < kut90 Or kut_string >= kut270 And kut_string < 6.29 Then

                        Dim korekcija As Double = 1

                        Dim pt_tek1 As Point3d = PolarPoint(ss_ttek, kut90 + kut_string, korekcija)
                        Dim pt_tek1_pom2 As Point3d = PolarPoint(ss_ttek, kut90 + kut_string, 4)
                        Dim pt_tek1_pom3 As Point3d = PolarPoint(pt_tek1_pom2, kut0 + kut_string, -35)
                        Dim txt_pos1 As Point3d = pt_tek1_pom3
                        Dim txt_pos1b As Point3d = pt_tek1

                        ' ISSText1 is centred with its bottom on the alignment point pt_tek1, 1
                        ' unit off the pipe at the anchor; Position is set 4 across and 35 back.
                        ISSText1.Position = txt_pos1

                        ISSText1.HorizontalMode = TextHorizontalMode.TextCenter
                        ISSText1.VerticalMode = TextVerticalMode.TextBottom
                        ISSText1.AlignmentPoint = txt_pos1b
                        ISSText1.Rotation = kut_string
                        ' Height is 18 times TEKST_VEL_TEKSTA; all three labels share this height
                        ' and the width factor.
                        ISSText1.Height = 18 * TEKST_VEL_TEKSTA ' textHeight
                        ISSText1.WidthFactor = TEKST_SIRINA_TEKSTA   ' widthFactor

                        Dim iznos2dd As Double = Math.Round(iznosm, 2)
                        ' iznosm already has 2 decimals, so the rounding here changes nothing.
                        ' Double.ToString uses the current culture, so the decimal separator
                        ' follows the system setting.
                        ISSText1.TextString = "L=" & iznos2dd.ToString & "m"
                        ISSText1.ColorIndex = 4


                        ' Profile labels sit 13 units to the other side. ISSText2 is right-aligned
                        ' to a point 18 along kut_string - 3.14159265 (π) from the perpendicular
                        ' foot, and ISSText3 is left-aligned 18 the other way, so the cyan and red
                        ' copies flank the anchor 36 units apart.
                        korekcija = 13
                        Dim pt_tek2 As Point3d = PolarPoint(ss_ttek, -kut90 + kut_string, korekcija)
                        Dim pt_tek2pom2 As Point3d = PolarPoint(pt_tek2, kut_string - 3.14159265, 18)
                        Dim pt_tek2pom3 As Point3d = PolarPoint(ss_ttek, -kut90 + kut_string, 30)
                        Dim pt_tek2pom4 As Point3d = PolarPoint(pt_tek2pom3, kut0 + kut_string, -35)
                        Dim txt_pos2 As Point3d = pt_tek2pom4
                        Dim txt_pos2b As Point3d = pt_tek2pom2


                        ISSText2.Position = txt_pos2

                        ISSText2.HorizontalMode = TextHorizontalMode.TextRight
                        ISSText2.VerticalMode = TextVerticalMode.TextTop
                        ISSText2.AlignmentPoint = txt_pos2b
                        ISSText2.Rotation = kut_string
                        ISSText2.Height = 18 * TEKST_VEL_TEKSTA ' textHeight
                        ISSText2.WidthFactor = TEKST_SIRINA_TEKSTA   ' widthFactor

                        ISSText2.TextString = CIJEV_SUFIKS_PROFILA & DIMENZIJA_PROFILA.ToString
                        ISSText2.ColorIndex = 4


                        korekcija = 13

                        Dim pt_tek3 As Point3d = PolarPoint(ss_ttek, -kut90 + kut_string, korekcija)
                        ' pt_tek2 is used here; it equals pt_tek3, since both lie 13 along -kut90
                        ' + kut_string from ss_ttek.
                        Dim pt_tek3pom2 As Point3d = PolarPoint(pt_tek2, kut_string, 18)
                        Dim pt_tek3pom3 As Point3d = PolarPoint(ss_ttek, -kut90 + kut_string, 30)
                        Dim pt_tek3pom4 As Point3d = PolarPoint(pt_tek3pom3, kut0 + kut_string, 5)
                        Dim txt_pos3 As Point3d = pt_tek3pom4
                        Dim txt_pos3b As Point3d = pt_tek3pom2


                        ISSText3.Position = txt_pos3

                        ISSText3.HorizontalMode = TextHorizontalMode.TextLeft
                        ISSText3.VerticalMode = TextVerticalMode.TextTop
                        ISSText3.AlignmentPoint = txt_pos3b
                        ISSText3.Rotation = kut_string
                        ISSText3.Height = 18 * TEKST_VEL_TEKSTA ' textHeight
                        ISSText3.WidthFactor = TEKST_SIRINA_TEKSTA   ' widthFactor

                        ISSText3.TextString = CIJEV_SUFIKS_PROFILA & DIMENZIJA_PROFILA.ToString
                        ISSText3.ColorIndex = 1

                        ' CheckBox2 shows the length label and CheckBox3 shows both profile
                        ' labels, independently of each other.
                        If mypalleteWD.CheckBox2.Checked = True Then draw.Geometry.Draw(ISSText1)
                        If mypalleteWD.CheckBox3.Checked = True Then
                            draw.Geometry.Draw(ISSText2)
                            draw.Geometry.Draw(ISSText3)
                        End If

                    Else
                        ' Left-going pipes: the sides swap, and rotation becomes kut_string -
                        ' 3.14159265, a half turn, so the text reads the opposite way along the
                        ' pipe. 1.57079633 below is π/2 written out.
                        Dim korekcija As Double = 1

                        Dim pt_tek1 As Point3d = PolarPoint(ss_ttek, -kut90 + kut_string, korekcija)
                        Dim pt_tek1_pom2 As Point3d = PolarPoint(ss_ttek, -kut90 + kut_string, 4)
                        Dim pt_tek1_pom3 As Point3d = PolarPoint(pt_tek1_pom2, kut0 + kut_string, 35)
                        Dim txt_pos1 As Point3d = pt_tek1_pom3
                        Dim txt_pos1b As Point3d = pt_tek1

                        ISSText1.Position = txt_pos1

                        ISSText1.HorizontalMode = TextHorizontalMode.TextCenter
                        ISSText1.VerticalMode = TextVerticalMode.TextBottom
                        ISSText1.AlignmentPoint = txt_pos1b
                        ISSText1.Rotation = kut_string - 3.14159265
                        ISSText1.Height = 18 * TEKST_VEL_TEKSTA ' textHeight
                        ISSText1.WidthFactor = TEKST_SIRINA_TEKSTA   ' widthFactor

                        Dim iznos2dd As Double = Math.Round(iznosm, 2)
                        ISSText1.TextString = "L=" & iznos2dd.ToString & "m"
                        ISSText1.ColorIndex = 4


                        korekcija = 13
                        ' ISSText2 is now aligned 18 along kut_string and ISSText3 18 along
                        ' kut_string - π, mirroring the right-going layout because the text
                        ' direction is reversed.
                        Dim pt_tek2 As Point3d = PolarPoint(ss_ttek, 1.57079633 + kut_string, korekcija)
                        Dim pt_tek2pom2 As Point3d = PolarPoint(pt_tek2, kut_string, 18)
                        Dim pt_tek2pom3 As Point3d = PolarPoint(ss_ttek, kut90 + kut_string, 30)
                        Dim pt_tek2pom4 As Point3d = PolarPoint(pt_tek2pom3, kut0 + kut_string, 35)
                        Dim txt_pos2 As Point3d = pt_tek2pom4
                        Dim txt_pos2b As Point3d = pt_tek2pom2


                        ISSText2.Position = txt_pos2

                        ISSText2.HorizontalMode = TextHorizontalMode.TextRight
                        ISSText2.VerticalMode = TextVerticalMode.TextTop
                        ISSText2.AlignmentPoint = txt_pos2b
                        ISSText2.Rotation = kut_string - 3.14159265
                        ISSText2.Height = 18 * TEKST_VEL_TEKSTA ' textHeight
                        ISSText2.WidthFactor = TEKST_SIRINA_TEKSTA   ' widthFactor

                        ISSText2.TextString = CIJEV_SUFIKS_PROFILA & DIMENZIJA_PROFILA.ToString
                        ISSText2.ColorIndex = 4


                        korekcija = 13
                        Dim pt_tek3 As Point3d = PolarPoint(ss_ttek, 1.57079633 + kut_string, korekcija)
                        Dim pt_tek3pom2 As Point3d = PolarPoint(pt_tek3, kut_string - 3.14159265, 18)
                        Dim pt_tek3pom3 As Point3d = PolarPoint(ss_ttek, kut90 + kut_string, 30)
                        Dim pt_tek3pom4 As Point3d = PolarPoint(pt_tek3pom3, kut0 + kut_string, -5)
                        Dim txt_pos3 As Point3d = pt_tek3pom4
                        Dim txt_pos3b As Point3d = pt_tek3pom2


                        ISSText3.Position = txt_pos3

                        ISSText3.HorizontalMode = TextHorizontalMode.TextLeft
                        ISSText3.VerticalMode = TextVerticalMode.TextTop
                        ISSText3.AlignmentPoint = txt_pos3b
                        ISSText3.Rotation = kut_string - 3.14159265
                        ISSText3.Height = 18 * TEKST_VEL_TEKSTA ' textHeight
                        ISSText3.WidthFactor = TEKST_SIRINA_TEKSTA   ' widthFactor

                        ISSText3.TextString = CIJEV_SUFIKS_PROFILA & DIMENZIJA_PROFILA.ToString
                        ISSText3.ColorIndex = 1

                        korekcija = 13
                        If mypalleteWD.CheckBox2.Checked = True Then draw.Geometry.Draw(ISSText1)
                        If mypalleteWD.CheckBox3.Checked = True Then
                            draw.Geometry.Draw(ISSText2)
                            draw.Geometry.Draw(ISSText3)

                        End If

                    End If


                End If

            End If

            '*********************************************************************************************************************************************************************************************************************
            '**************************** END TEXT ****************************************************************


        End If
        '**********************************DINAMIČKI GEOMETRIJSKI PRIKAZ KONTROLNIH TOČAKA*********************************
        '******************************************************************************************************************


        If (din_crt_cijevi = 1 Or din_crt_cijevi = 2 Or din_crt_cijevi = 3) Then

            ' Control-point markers are drawn only while din_crt_cijevi is 1, 2 or 3, in either
            ' point phase. They use pt_V_TOCKA_1 and pt_V_TOCKA_2 as last stored by the
            ' second-point branches. Mode 2 draws one cyan and one red circle of radius
            ' velicina_vertikale.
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
            ' Mode 3 draws nine concentric circles per point, with radius velicina_vertikale
            ' divided by 1, 1.2, 1.4, 1.6, 1.8, 2, 3, 4 and 5; velicina_vertikale = 6 gives 6, 5,
            ' about 4.29, 3.75, about 3.33, 3, 2, 1.5 and 1.2. The cyan set is at pt_V_TOCKA_1 and
            ' the red set at pt_V_TOCKA_2.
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


                ' The red set reuses the same nine Circle objects after the cyan set has been
                ' drawn, so each object must be drawn before it is recentred and recoloured.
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

            ' Mode symbols below appear only in the second-point phase and are emitted directly
            ' with WorldLine and Circle primitives, without entities.
            If broj_crtanje_tocke = 1 Then

                If din_dinamicni_gumb = 5 Then

                    ' Mode 5 builds a symbol behind the end along kut_rotacije - kut180: a stem
                    ' from 0.5 to 2 back, and crossbars 3 to either side at 2 and 10 back joined
                    ' by diagonals into an X. A 1.5 stub past the far bar meets a radius-0.5
                    ' circle centred 2 past it, so the stub ends on the circle's near edge (2 -
                    ' 0.5 = 1.5).
                    Dim pominus As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut180, 0.5)
                    Dim ptm As Point3d = pominus
                    pominus = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut180, 2)
                    Dim pdm As Point3d = pominus
                    pominus = PolarPoint(pdm, kut_rotacije - kut90, 3)
                    Dim ptr As Point3d = pominus
                    pominus = PolarPoint(pdm, kut_rotacije - kut270, 3)
                    Dim pdr As Point3d = pominus
                    pominus = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut180, 10)
                    Dim rptm As Point3d = pominus
                    pominus = PolarPoint(rptm, kut_rotacije - kut90, 3)
                    Dim rptr As Point3d = pominus
                    pominus = PolarPoint(rptm, kut_rotacije - kut270, 3)
                    Dim rpdr As Point3d = pominus

                    pominus = PolarPoint(rptm, kut_rotacije - kut180, 1.5)
                    Dim rCpdr As Point3d = pominus

                    pominus = PolarPoint(rptm, kut_rotacije - kut180, 2)
                    Dim rCpdr1 As Point3d = pominus

                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)
                    draw.Geometry.WorldLine(ptm, pdm)
                    draw.Geometry.WorldLine(ptr, pdr)
                    draw.Geometry.WorldLine(rptr, rpdr)
                    draw.Geometry.WorldLine(ptr, rpdr)
                    draw.Geometry.WorldLine(pdr, rptr)
                    draw.Geometry.WorldLine(rptm, rCpdr)
                    draw.Geometry.Circle(rCpdr1, 0.5, Vector3d.ZAxis)

                End If

                If din_dinamicni_gumb = 8 Then
                    ' Mode 8 draws, on both the pipe end and pt_druga, a 25-unit line along
                    ' kut_rotacije, a 10-unit crossbar centred 18 along it, and a radius-0.5 dot
                    ' on the point.
                    Dim pominus As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 25)
                    Dim ptm As Point3d = pominus
                    pominus = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 18)
                    Dim pdm As Point3d = pominus

                    pominus = PolarPoint(pdm, kut_rotacije - kut90, 5)
                    Dim ptr As Point3d = pominus
                    pominus = PolarPoint(pdm, kut_rotacije - kut270, 5)
                    Dim pdr As Point3d = pominus

                    draw.Geometry.WorldLine(ptm, din_pt3_druga_t_crtanje)
                    draw.Geometry.WorldLine(ptr, pdr)
                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)

                    pominus = PolarPoint(pt_druga, kut_rotacije - kut0, 25)
                    Dim iptm As Point3d = pominus
                    pominus = PolarPoint(pt_druga, kut_rotacije - kut0, 18)
                    Dim ipdm As Point3d = pominus

                    pominus = PolarPoint(ipdm, kut_rotacije - kut90, 5)
                    Dim iptr As Point3d = pominus
                    pominus = PolarPoint(ipdm, kut_rotacije - kut270, 5)
                    Dim ipdr As Point3d = pominus

                    draw.Geometry.WorldLine(iptm, pt_druga)
                    draw.Geometry.WorldLine(iptr, ipdr)
                    draw.Geometry.Circle(pt_druga, 0.5, Vector3d.ZAxis)

                End If

                ' Mode 11 repeats the mode 8 symbols and adds a third one centred between the two
                ' ends.
                If din_dinamicni_gumb = 11 Then
                    Dim pominus As Point3d = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 25)
                    Dim ptm As Point3d = pominus
                    pominus = PolarPoint(din_pt3_druga_t_crtanje, kut_rotacije - kut0, 18)
                    Dim pdm As Point3d = pominus

                    pominus = PolarPoint(pdm, kut_rotacije - kut90, 5)
                    Dim ptr As Point3d = pominus
                    pominus = PolarPoint(pdm, kut_rotacije - kut270, 5)
                    Dim pdr As Point3d = pominus

                    draw.Geometry.WorldLine(ptm, din_pt3_druga_t_crtanje)
                    draw.Geometry.WorldLine(ptr, pdr)
                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, 0.5, Vector3d.ZAxis)

                    pominus = PolarPoint(pt_druga, kut_rotacije - kut0, 25)
                    Dim iptm As Point3d = pominus
                    pominus = PolarPoint(pt_druga, kut_rotacije - kut0, 18)
                    Dim ipdm As Point3d = pominus

                    pominus = PolarPoint(ipdm, kut_rotacije - kut90, 5)
                    Dim iptr As Point3d = pominus
                    pominus = PolarPoint(ipdm, kut_rotacije - kut270, 5)
                    Dim ipdr As Point3d = pominus

                    draw.Geometry.WorldLine(iptm, pt_druga)
                    draw.Geometry.WorldLine(iptr, ipdr)
                    draw.Geometry.Circle(pt_druga, 0.5, Vector3d.ZAxis)


                    ' This is the direction from the pipe end to pt_druga; stepping 4.5, half the
                    ' 9-unit spacing, lands midway between them. From there a line runs from 18 to
                    ' 26 forward, and a radius-5 circle is centred at 31, so the line ends on the
                    ' circle (31 - 5 = 26).
                    Dim s_din_pt3_druga_t_crtanje As Point2d = New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)
                    Dim s_pt_druga As Point2d = New Point2d(pt_druga.X, pt_druga.Y)
                    Dim temp1 As Double = s_din_pt3_druga_t_crtanje.GetVectorTo(s_pt_druga).Angle
                    pominus = PolarPoint(din_pt3_druga_t_crtanje, temp1, 4.5)

                    Dim textp As Point3d = PolarPoint(pominus, kut_rotacije - kut0, 18)

                    Dim ptm1 As Point3d = PolarPoint(pominus, kut_rotacije - kut0, 26)
                    Dim ptm2 As Point3d = PolarPoint(pominus, kut_rotacije - kut0, 31)
                    draw.Geometry.WorldLine(textp, ptm1)
                    draw.Geometry.Circle(ptm2, 5, Vector3d.ZAxis)

                End If


                ' Mode 12 draws circles of radius velicina_vertikale on both ends and a radius-14
                ' circle centred 18 forward of the midpoint, found the same way as in mode 11.
                If din_dinamicni_gumb = 12 Then

                    draw.Geometry.Circle(din_pt3_druga_t_crtanje, velicina_vertikale, Vector3d.ZAxis)
                    draw.Geometry.Circle(pt_druga, velicina_vertikale, Vector3d.ZAxis)

                    Dim s_din_pt3_druga_t_crtanje As Point2d = New Point2d(din_pt3_druga_t_crtanje.X, din_pt3_druga_t_crtanje.Y)
                    Dim s_pt_druga As Point2d = New Point2d(pt_druga.X, pt_druga.Y)
                    Dim temp1 As Double = s_din_pt3_druga_t_crtanje.GetVectorTo(s_pt_druga).Angle
                    Dim pominus As Point3d = PolarPoint(din_pt3_druga_t_crtanje, temp1, 4.5)

                    Dim textp As Point3d = PolarPoint(pominus, kut_rotacije - kut0, 18)

                    draw.Geometry.Circle(textp, 14, Vector3d.ZAxis)

                End If

            End If

        End If
        ' True tells AutoCAD the frame is complete, so no ViewportDraw call is requested.
        Return (True)
    End Function
End Class
