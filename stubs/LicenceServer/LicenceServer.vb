' Stand-in for SolvoZa's licence server, which can't be had here. It answers every licence query
' (GET <POM_SERVER_TEKST><id>/solvoza?emailFilter=...) with an empty list, "[]": no licence.
' Each request's path is written to standard output, so a run shows the machine id and then the
' drive id that the plug-in asked about.
' Start: mono LicenceServer.exe [port]   (port 8765 by default); SolvoZa.dll.config then sets
' POM_SERVER_TEKST to http://127.0.0.1:<port>/api/licenses/
Imports System.Net
Imports System.Text
Imports System.Threading

Public Class LicenceServer

    Public Shared Sub Main(args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8765)
        Pokreni(port)
        Console.WriteLine("LicenceServer: http://127.0.0.1:" & port & "/")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>Starts answering on http://127.0.0.1:port/ in the background; Stop ends it.</summary>
    Public Shared Function Pokreni(port As Integer) As HttpListener
        Dim slusatelj As New HttpListener
        slusatelj.Prefixes.Add("http://127.0.0.1:" & port & "/")
        slusatelj.Start()
        Dim nit As New Thread(Sub() Odgovaraj(slusatelj))
        nit.IsBackground = True
        nit.Start()
        Return slusatelj
    End Function

    Private Shared Sub Odgovaraj(slusatelj As HttpListener)
        Dim prazno As Byte() = Encoding.UTF8.GetBytes("[]")
        Do
            Dim kontekst As HttpListenerContext
            Try
                kontekst = slusatelj.GetContext()
            Catch
                Exit Do ' stopped
            End Try
            Console.WriteLine(kontekst.Request.Url.AbsolutePath)
            kontekst.Response.ContentType = "application/json"
            kontekst.Response.ContentLength64 = prazno.Length
            kontekst.Response.OutputStream.Write(prazno, 0, prazno.Length)
            kontekst.Response.Close()
        Loop
    End Sub
End Class
