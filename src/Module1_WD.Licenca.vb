Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports System.Math
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.Windows
Imports System.Windows.Forms
Imports System.Drawing

Imports Newtonsoft.Json
Imports System.Net
Imports System.Text

Partial Module Module1_WD


    ''' <summary>
    ''' Checks whether this machine is licensed by querying a web service and returns "0" when a
    ''' license is found or "XXX" when none is. The service URL is built from a server base text, an
    ''' identifier, the fixed option "solvoza" and an email filter, and the JSON reply is read as an
    ''' array of LicenseInfo. The CPU-based identifier is tried first, and the identifier from
    ''' GetDriveSerialNumber is tried only when that reply is empty. A separate helper scales an
    ''' image to fit a button.
    ''' </summary>
    Public Function prov_lic() As String
        Err.Number = 0

        Dim ID_CPU As String = WDdllv04.racunanje_bc1()
        Dim EMAIL = Module1_WD.POM_SERVER_EMAIL
        Dim OPCIJA = "solvoza"

        Dim URL As String = Module1_WD.POM_SERVER_TEKST & ID_CPU & "/" & OPCIJA & "?emailFilter=" & EMAIL

        Dim uri As New Uri(URL)

        Dim client As New WebClient()
        client.Headers.Add("Accept: application/json")
        client.Encoding = System.Text.Encoding.UTF8

        ' DownloadString throws on network or HTTP errors, and nothing here catches them, so they
        ' reach the caller.
        Dim response As String = client.DownloadString(uri)

        Dim jsonDoc As String = response

        Dim movie_json As Array = JsonConvert.DeserializeObject(Of LicenseInfo())(jsonDoc)

        Dim duz_array As Integer = movie_json.Length
        ' Only the number of entries matters, not their fields, so any non-empty array counts as
        ' licensed.
        If duz_array >= 1 Then
            prov_lic = "0"
        Else

            Dim ID_CPU_DFD1 As String = GetDriveSerialNumber()

            Dim EMAIL_dF1 = Module1_WD.POM_SERVER_EMAIL
            Dim OPCIJA_dF1 = "solvoza"

            Dim URL1 As String = Module1_WD.POM_SERVER_TEKST & ID_CPU_DFD1 & "/" & OPCIJA_dF1 & "?emailFilter=" & EMAIL_dF1

            Dim uri_dF1 As New Uri(URL1)

            Dim client_dF1 As New WebClient()
            client_dF1.Headers.Add("Accept: application/json")
            client_dF1.Encoding = System.Text.Encoding.UTF8

            Dim response_dF1 As String = client_dF1.DownloadString(uri_dF1)

            Dim movie_json_dF1 As Array = JsonConvert.DeserializeObject(Of LicenseInfo())(response_dF1)

            Dim movie_json_dF1_int As Integer = movie_json_dF1.Length
            If movie_json_dF1_int >= 1 Then
                prov_lic = "0"
            Else
                prov_lic = "XXX"
            End If
        End If


    End Function


    Public Function GetDriveSerialNumber() As String
        ' Forwards to LicencaHelper.RegistracijskiBroj, which supplies the fallback identifier.
        GetDriveSerialNumber = LicencaHelper.RegistracijskiBroj()
    End Function

    Public Function ResizeImageForButton(original As Image, button As Button, Optional padding As Integer = 30) As Image
        If original Is Nothing OrElse button Is Nothing Then Return Nothing

        ' parent slike je sam button: visina gumba minus padding
        Dim targetHeight As Integer = button.Height - padding
        ' The result is always square, whatever the original's aspect ratio. For example, a button
        ' 80 high with the default padding of 30 gives a 50x50 image.
        Dim targetWidth As Integer = targetHeight ' ako želiš kvadratni prikaz

        ' Napravi novi Bitmap skaliranjem originala
        Dim resizedImage As Bitmap = New Bitmap(original, New Size(targetWidth, targetHeight))

        Return resizedImage
    End Function

End Module
