Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows

<Assembly: ExtensionApplication(GetType(SolvoZa.SolvoZa_Start))>
<Assembly: CommandClass(GetType(SolvoZa.SolvoZa_Start))>

''' <summary>
''' The start of SolvoZa: the host calls Initialize when it loads SolvoZa.dll, and the command
''' SOLVOZA opens the palette once the licence check (prov_lic) answers "0".
''' </summary>
Public Class SolvoZa_Start
    Implements IExtensionApplication

    Private Shared paleta As PaletteSet

    Public Sub Initialize() Implements IExtensionApplication.Initialize
    End Sub

    Public Sub Terminate() Implements IExtensionApplication.Terminate
    End Sub

    <CommandMethod("SOLVOZA")>
    Public Sub SOLVOZA_naredba()
        ' The licence server's address comes from the plug-in's own config (SolvoZa.dll.config)
        ' when it names one; otherwise the default in Module1_WD stays.
        Dim postavka As System.Configuration.KeyValueConfigurationElement = System.Configuration.ConfigurationManager.OpenExeConfiguration(GetType(SolvoZa_Start).Assembly.Location).AppSettings.Settings("POM_SERVER_TEKST")
        If postavka IsNot Nothing AndAlso postavka.Value <> "" Then POM_SERVER_TEKST = postavka.Value

        ' A server that can't be reached counts as no licence.
        Dim odgovor As String = "XXX"
        Try
            odgovor = prov_lic()
        Catch
        End Try
        If odgovor <> "0" Then
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & "Nema valjane licence za SolvoZa." & vbLf)
            Exit Sub
        End If
        OtvoriPaletu()
    End Sub

    ''' <summary>
    ''' Everything past the licence gate: the palette (built once, reused on the next run), the
    ''' plug-in's layers and the floor list, which follows the active drawing.
    ''' </summary>
    Public Shared Sub OtvoriPaletu()
        If paleta Is Nothing Then
            paleta = New PaletteSet("SolvoZa")
            paleta.Add("SolvoZa", mypalleteWD)
            AddHandler Application.DocumentManager.DocumentActivated, AddressOf Ispuni_listview_sub
        End If
        paleta.Visible = True
        gasi_start_bar()
        KREIRAJ_POTREBNE_LEJERE()
        Ispuni_Listview()
    End Sub
End Class
