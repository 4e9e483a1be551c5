Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Module Module1_WD

    ''' <summary>
    ''' Draws the bend (LUK) at a joint of two pipes, called by otkrij_poziciju_luka inside its open
    ''' transaction. velicina is the largest pipe size at the joint, tocka_spoja the joint,
    ''' vektor_druge and vektor_vlastite the start-minus-end vectors of the other pipe and of the
    ''' pipe being walked, kraj_druge ("S"/"P") and kraj_vlastite ("S"/"E") the end of each that lies
    ''' at the joint, duljina_druge and duljina_vlastite their lengths; prolaz ("X" start pass, "Y"
    ''' end pass) repeats kraj_vlastite. The bend is a circle of the pipe solids' radius
    ''' (velicina × 0.1 / 2) swept along an arc tangent to both pipes. The arc's radius is the next
    ''' larger size, the first pair for this size in the table of otkrij_poziciju_luka
    ''' (Module1_WD.Cijevi3DLukovi.vb:31-76), × 0.1; the bend takes at most half of the shorter pipe. Pipes in
    ''' one line, or lying on each other, get no bend. The solid goes on the walked pipe's layer with
    ''' that pipe's values under "WDObjekt3D", item 4 being the bend's size.
    ''' </summary>
    Public Sub crtaj_luk(ByVal velicina As Double, ByVal tocka_spoja As Point3d, ByVal vektor_druge As Point3d, ByVal vektor_vlastite As Point3d,
                         ByVal kraj_druge As String, ByVal kraj_vlastite As String, ByVal duljina_druge As Double, ByVal duljina_vlastite As Double, ByVal prolaz As String)
        ' Directions from the joint along each pipe. The vectors are start minus end, so a pipe whose
        ' start lies at the joint runs the other way.
        Dim smjer1 As New Vector3d(vektor_druge.X, vektor_druge.Y, vektor_druge.Z)
        If kraj_druge = "S" Then smjer1 = smjer1.Negate()
        Dim smjer2 As New Vector3d(vektor_vlastite.X, vektor_vlastite.Y, vektor_vlastite.Z)
        If kraj_vlastite = "S" Then smjer2 = smjer2.Negate()
        If smjer1.Length = 0 Or smjer2.Length = 0 Then Exit Sub
        smjer1 = smjer1.GetNormal()
        smjer2 = smjer2.GetNormal()
        Dim kut As Double = Math.Acos(Math.Max(-1.0, Math.Min(1.0, smjer1.DotProduct(smjer2))))
        If kut < 0.001 Or kut > Math.PI - 0.001 Then Exit Sub

        Dim niz_profila() As Double = {20, 25, 32, 40, 50, 63, 75, 90, 110}
        Dim radijus_luka As Double = velicina
        For i As Integer = 0 To niz_profila.Length - 2
            If niz_profila(i) = velicina Then radijus_luka = niz_profila(i + 1)
        Next
        radijus_luka = radijus_luka * 0.1
        Dim radijus_cijevi As Double = velicina * 0.1 / 2
        ' Distance from the joint to the points where the arc touches the pipes.
        Dim odmak As Double = radijus_luka / Math.Tan(kut / 2)
        If odmak > Math.Min(duljina_druge, duljina_vlastite) / 2 Then
            odmak = Math.Min(duljina_druge, duljina_vlastite) / 2
            radijus_luka = odmak * Math.Tan(kut / 2)
        End If
        Dim centar As Point3d = tocka_spoja + (smjer1 + smjer2).GetNormal() * (radijus_luka / Math.Sin(kut / 2))
        Dim os_x As Vector3d = (tocka_spoja + smjer1 * odmak) - centar
        Dim os_z As Vector3d = os_x.CrossProduct((tocka_spoja + smjer2 * odmak) - centar).GetNormal()
        os_x = os_x.GetNormal()

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' As with the pipe solids, a bend that fails is left out.
            Try
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim cijev As Line = Nothing
                For Each id As ObjectId In btr
                    Dim l As Line = TryCast(tr.GetObject(id, OpenMode.ForRead), Line)
                    If l Is Nothing Then Continue For
                    If l.GetXDataForApplication("SolvoZa") Is Nothing Then Continue For
                    Dim kraj As Point3d = l.StartPoint
                    If kraj_vlastite = "E" Then kraj = l.EndPoint
                    If New Point3d(l.StartPoint.X - l.EndPoint.X, l.StartPoint.Y - l.EndPoint.Y, l.StartPoint.Z - l.EndPoint.Z).IsEqualTo(vektor_vlastite) And
                       Math.Round(kraj.X, 0) = Math.Round(tocka_spoja.X, 0) And Math.Round(kraj.Y, 0) = Math.Round(tocka_spoja.Y, 0) And Math.Round(kraj.Z, 0) = Math.Round(tocka_spoja.Z, 0) Then
                        cijev = l
                        Exit For
                    End If
                Next
                If cijev Is Nothing Then Exit Sub

                ' The bend is swept about the origin in the XY plane (from angle 0 to the turn angle)
                ' and then moved onto the joint.
                Dim krug As New Circle(New Point3d(radijus_luka, 0, 0), Vector3d.YAxis, radijus_cijevi)
                Dim putanja As New Arc(Point3d.Origin, Vector3d.ZAxis, radijus_luka, 0, Math.PI - kut)
                Dim sweepOptionsBuilder As New SweepOptionsBuilder()
                sweepOptionsBuilder.Align = SweepOptionsAlignOption.AlignSweepEntityToPath
                sweepOptionsBuilder.BasePoint = krug.Center
                sweepOptionsBuilder.Bank = True
                Dim luk As New Solid3d()
                luk.CreateSweptSolid(krug, putanja, sweepOptionsBuilder.ToSweepOptions())
                luk.TransformBy(Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis,
                                                               centar, os_x, os_z.CrossProduct(os_x), os_z))
                luk.SetDatabaseDefaults(db)
                luk.Layer = cijev.Layer
                btr.AppendEntity(luk)
                tr.AddNewlyCreatedDBObject(luk, True)

                Dim pod(15) As String
                For i As Integer = 0 To 15
                    pod(i) = "0"
                Next
                Dim ix As Integer = 0
                For Each tv As TypedValue In cijev.GetXDataForApplication("SolvoZa")
                    If ix <= 15 Then pod(ix) = tv.Value.ToString
                    ix += 1
                Next
                pod(4) = velicina.ToString
                XDATA_upisi_u_objekt(luk.ObjectId, "WDObjekt3D", pod(1), pod(2), pod(3), pod(4), pod(5), pod(6), pod(7), pod(8), pod(9), pod(10), pod(11), pod(12), pod(13), pod(14), pod(15))
                tr.Commit()
            Catch
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The flow label of the first checked water kind. proracun_ calls it once per run, before any
    ''' crtaj_oznaku_protoka2: it asks where the labels go (pt_proracun) and turns them by the
    ''' palette angle (NumericUpDown1, folded into a quarter turn as for the other inserted labels),
    ''' then draws this label as crtaj_oznaku_protoka2 does; that moves pt_proracun on, so the
    ''' labels of the other kinds follow in a row. Esc sets crt_ident_oznaka to 0 and no label of
    ''' this run is drawn.
    ''' </summary>
    Public Function crtaj_oznaku_protoka1(ByVal Protok, ByVal Profil_cijevi, ByVal podatak2_ukupno, ByVal podatak10_ukupno, ByVal JO_ukupno, oznaka, brzina, profil_bez_d)
        Dim ppo As New PromptPointOptions(vbLf & "Oznacite tocku ubacaja oznake protoka (ili pritisnite ESC za izlaz): ")
        Dim ppr As PromptPointResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetPoint(ppo)
        If ppr.Status <> PromptStatus.OK Then
            crt_ident_oznaka = 0
            Exit Function
        End If
        crt_ident_oznaka = 1
        pt_proracun = ppr.Value
        crt_ident_rotacija = CDbl(mypalleteWD.NumericUpDown1.Value Mod 90) * Math.PI / 180
        Return crtaj_oznaku_protoka2(Protok, Profil_cijevi, podatak2_ukupno, podatak10_ukupno, JO_ukupno, oznaka, brzina, profil_bez_d)
    End Function

End Module
