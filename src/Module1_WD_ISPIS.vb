Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Module Module1_WD

    ''' <summary>
    ''' Labels a one-line pipe (JEDNA_LINIJA) the way the one-line drawing jig shows it: "L=…m" and
    ''' the profile (CIJEV_SUFIKS_PROFILA and profil) on the pipe layer's _TEKST layer.
    ''' </summary>
    Public Sub ispis_teksta_za_jednu_liniju_cijevi_Bez_checkboxa(ByVal Spoint As Point3d, ByVal Epoint As Point3d, ByVal lejer As String, ByVal naziv As String, ByVal profil As String)
        ispis_teksta_cijevi(Spoint, Epoint, Spoint, Epoint, lejer, naziv, profil, 0, 1)
    End Sub

    ''' <summary>
    ''' Labels one line of a two-line pipe (DVIJE_LINIJE). Spoint_sredina and Epoint_sredina are the
    ''' middle between this line and its partner; Spoint and Epoint the line itself. The HL line gets
    ''' the length and its profile, the TL line its profile.
    ''' </summary>
    Public Sub ispis_teksta_za_dvije_linije_cijevi_Bez_Checkboxa_ISPIS(ByVal Spoint_sredina As Point3d, ByVal Epoint_sredina As Point3d, ByVal lejer As String, ByVal naziv As String, ByVal profil As String, ByVal lejer2 As String, ByVal Spoint As Point3d, ByVal Epoint As Point3d)
        ispis_teksta_cijevi(Spoint, Epoint, Spoint_sredina, Epoint_sredina, lejer, naziv, profil, If(lejer.Contains("_HL_"), 0, 2), 1)
    End Sub

    ''' <summary>
    ''' Labels one line of a three-line pipe (TRI_LINIJE). Spoint_sredina and Epoint_sredina are the
    ''' middle (HT, circulation) line. HL gets the length and its profile, CIR and TL their profiles.
    ''' </summary>
    Public Sub ispis_teksta_za_TRI_linije_cijevi_Bez_Checkboxa_ISPIS(ByVal Spoint_sredina As Point3d, ByVal Epoint_sredina As Point3d, ByVal lejer As String, ByVal naziv As String, ByVal profil As String, ByVal lejer2 As String, ByVal Spoint As Point3d, ByVal Epoint As Point3d)
        ispis_teksta_cijevi(Spoint, Epoint, Spoint_sredina, Epoint_sredina, lejer, naziv, profil, If(lejer.Contains("_HL_"), 0, If(lejer.Contains("_CIR_"), 1, 2)), VISINA_TEKSTA)
    End Sub

    ''' <summary>
    ''' Adds a pipe's labels as the drawing jigs preview them, when the plan length in metres
    ''' (drawing units / 100) is at least TEKST_MIN_DULJINA. polozaj is the line's place in its run:
    ''' 0 the HL line (or a one-line pipe), 1 the middle (CIR) line, 2 the TL line; Ssredina and
    ''' Esredina are the run's middle line. The length "L=…m" goes 1 unit outside the HL line; the
    ''' profile goes 13 units from the HL line on the side of the other lines, ending 18 before the
    ''' middle (HL), centred (CIR) or starting 18 after it (TL). mjerilo scales the 1 and the 13.
    ''' The length label carries the regapps naziv and SolvoZa_TEKST_CIJEVI_DULJINA that
    ''' ispravi_profil_cijevi_tekst_DULJINA looks for; the profile label carries naziv.
    ''' </summary>
    Private Sub ispis_teksta_cijevi(ByVal Spoint As Point3d, ByVal Epoint As Point3d, ByVal Ssredina As Point3d, ByVal Esredina As Point3d, ByVal lejer As String, ByVal naziv As String, ByVal profil As String, ByVal polozaj As Integer, ByVal mjerilo As Double)
        Dim duljina As Double = Math.Round(Math.Sqrt((Spoint.X - Epoint.X) ^ 2 + (Spoint.Y - Epoint.Y) ^ 2), 2)
        Dim duljina_m As Double = Math.Round(duljina / 100, 2)
        If duljina_m < TEKST_MIN_DULJINA Then Exit Sub

        Dim kut As Double = New Point2d(Spoint.X, Spoint.Y).GetVectorTo(New Point2d(Epoint.X, Epoint.Y)).Angle
        If kut < kut90 + KUT0005 And kut > kut90 - KUT0005 Then kut = kut + KUT0005
        If kut < kut270 + KUT0005 And kut > kut270 - KUT0005 Then kut = kut + KUT0005
        Dim uspravno As Boolean = kut >= 0 And kut < kut90 Or kut >= kut270 And kut < 6.29
        Dim rotacija As Double = If(uspravno, kut, kut - 3.14159265)
        ' The jigs draw the other lines on this side; the middle line tells when they lie opposite.
        Dim kut_strane As Double = If(uspravno, kut - kut90, kut + kut90)
        Dim pomak As Double = (Ssredina.X - Spoint.X) * Math.Cos(kut_strane) + (Ssredina.Y - Spoint.Y) * Math.Sin(kut_strane)
        Dim okrenuto As Boolean = (polozaj = 0 And pomak < 0) Or (polozaj = 2 And pomak > 0)
        If okrenuto Then kut_strane = kut_strane + kut180
        Dim razmak As Double = 0
        If polozaj = 1 Then razmak = razmak_izmedu_cijevi

        ' The labels are placed from the middle of the HL line: the TL line's mirror in the middle line.
        Dim sredina_linije As Point3d = PolarPoint(Spoint, kut, duljina / 2)
        Dim sredina_srednje As New Point3d((Ssredina.X + Esredina.X) / 2, (Ssredina.Y + Esredina.Y) / 2, (Ssredina.Z + Esredina.Z) / 2)
        If polozaj = 2 Then sredina_linije = sredina_linije + sredina_linije.GetVectorTo(sredina_srednje) * 2
        Dim tocka As Point3d = PolarPoint(sredina_linije, kut_strane, 13 * mjerilo - razmak)
        Dim poravnanje As TextHorizontalMode = TextHorizontalMode.TextCenter
        If polozaj = 0 Then
            tocka = PolarPoint(tocka, rotacija + kut180, 18)
            poravnanje = TextHorizontalMode.TextRight
        End If
        If polozaj = 2 Then
            tocka = PolarPoint(tocka, rotacija, 18)
            poravnanje = TextHorizontalMode.TextLeft
        End If

        ' dodaj_tekst (Module1_WD_CRTANJE.vb) writes the labels the drawing tools write.
        Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            dodaj_tekst(tr, btr, db, CIJEV_SUFIKS_PROFILA & profil, lejer & "_TEKST", tocka, poravnanje, If(okrenuto, TextVerticalMode.TextBottom, TextVerticalMode.TextTop), rotacija, naziv, False)
            If polozaj = 0 Then dodaj_tekst(tr, btr, db, "L=" & duljina_m.ToString & "m", lejer & "_TEKST", PolarPoint(sredina_linije, kut_strane + kut180, 1 * mjerilo), TextHorizontalMode.TextCenter, If(okrenuto, TextVerticalMode.TextTop, TextVerticalMode.TextBottom), rotacija, naziv, True)
            tr.Commit()
        End Using
    End Sub

End Module
