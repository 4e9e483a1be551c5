Imports Autodesk.AutoCAD.DatabaseServices
Imports SolvoZa

''' <summary>
''' xUnit runs the tests of one collection one after another, so the shared palette, console and
''' registry state used here is never touched by two tests at once.
''' </summary>
<Collection("CAD")>
Public Class StartTests
    <Fact>
    Public Sub Without_a_licence_the_command_asks_both_ids_and_opens_no_palette()
        Start()
        Dim server = LicenceServer.Pokreni(8765)
        ' Console output is captured because the comparison below reads the request paths from it:
        ' the serial number is checked first, then the registration number.
        Dim log As New IO.StringWriter
        Dim console0 = Console.Out
        Try
            Console.SetOut(log)
            Run(Sub()
                    ' The palette is hidden first, so the Visible check at the end shows what the
                    ' command did rather than what Start left open.
                    Module1_WD.mypalleteWD.FindForm()?.Hide()
                    StandIn.HostIO.RunCommand("SOLVOZA")
                End Sub)
        Finally
            Console.SetOut(console0)
            server.Stop()
        End Try
        Assert.Equal({"/api/licenses/" & LicencaHelper.SerijskiBroj() & "/solvoza", "/api/licenses/" & LicencaHelper.RegistracijskiBroj() & "/solvoza"},
                     log.ToString().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Trim()))
        Assert.Contains(StandIn.HostIO.Messages, Function(m) m.Contains("Nema valjane licence"))
        Assert.False(Module1_WD.mypalleteWD.Visible)
    End Sub

    <Fact>
    Public Sub Palette_opens_with_the_plugin_layers_and_the_default_floor()
        Start()
        Dim layers As New List(Of String)
        Run(Sub()
                Using tr = Db.TransactionManager.StartTransaction()
                    For Each id As ObjectId In CType(tr.GetObject(Db.LayerTableId, OpenMode.ForRead), LayerTable)
                        layers.Add(CType(tr.GetObject(id, OpenMode.ForRead), LayerTableRecord).Name)
                    Next
                End Using
            End Sub)
        Assert.Equal(18, layers.Where(Function(l) l.StartsWith("SolvoZa_")).Count())
        Assert.True(Module1_WD.mypalleteWD.Visible)
        Assert.Equal({"  0 | Nivo0 | 2,70"}, Rows())
    End Sub

    <Fact>
    Public Sub Palette_lists_the_floors_of_the_drawing()
        Start("dvije_etaze.dxf")
        Assert.Equal({"  0 | P | 2,70", "  1 | K1 | 3,00"}, Rows())
    End Sub

    <Fact>
    Public Sub Saved_settings_are_loaded_and_missing_ones_come_back_as_defaults()
        Start()
        Assert.True(WDdllv04.spremi_postavke(2, 0.5, 0.9, 25, 32, 63, "DN", "fi", "Ø", 0.4, 0.3, 0.2, 0))
        Dim key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SolvoZa\Settings")
        ' The saved TEH_CUR_PROFIL of 32 is removed, so loading must fall back to the default 20
        ' while every other saved value comes back unchanged.
        key.DeleteValue("TEH_CUR_PROFIL")
        Run(Sub() Module1_WD.OCITAVANJE_POSTAVKA())
        Assert.Equal({2, 0.5, 0.9, 25, 20, 63, 0.4, 0.3, 0.2},
                     {Module1_WD.TEKST_VEL_TEKSTA, Module1_WD.TEKST_SIRINA_TEKSTA, Module1_WD.TEKST_MIN_DULJINA, Module1_WD.SAN_CUR_PROFIL,
                      Module1_WD.TEH_CUR_PROFIL, Module1_WD.HID_CUR_PROFIL, Module1_WD.TEKST_VEL_TEKSTA_SHEMA,
                      Module1_WD.TEKST_SIRINA_TEKSTA_SHEMA, Module1_WD.TEKST_MIN_DULJINA_SHEMA})
        Assert.Equal({"DN", "fi", "Ø"}, {Module1_WD.CIJEV_SUFIKS_PROFILA_SAN, Module1_WD.CIJEV_SUFIKS_PROFILA_TEH, Module1_WD.CIJEV_SUFIKS_PROFILA_HID})
        Assert.Equal(0, Module1_WD.INT_GASI_LEJERE)
        ' The fallback is also written back, so the key holds "20" again after loading.
        Assert.Equal("20", Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\SolvoZa\Settings").GetValue("TEH_CUR_PROFIL"))
        ' Registry values outlive the test, so a fixed set of settings is saved and reloaded
        ' before the test ends.
        WDdllv04.spremi_postavke(1, 0.6, 0.7, 20, 20, 50, "d", "d", "%%c", 0.5, 0.6, 0.4, 1)
        Run(Sub() Module1_WD.OCITAVANJE_POSTAVKA())
    End Sub
End Class
