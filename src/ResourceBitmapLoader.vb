Imports System.Drawing
Imports System.IO
Imports System.Resources
Imports System.Globalization

''' <summary>
''' Sigurno čitanje Bitmap-a iz .resx ResourceManagera.
''' Dobro radi i za <data name="..."><value>...</value></data> i za klasični BinaryData.
''' </summary>
Public NotInheritable Class ResourceBitmapLoader
    Private Sub New()
    End Sub

    ''' <param name="manager">ResourceManager na kojem računamo (npr. My.Resources.ResourceManager)</param>
    ''' <param name="name">Naziv resursa (bez .png nastavka)</param>
    ''' <param name="culture">Opcionalno kultura</param>
    Public Shared Function LoadBitmap(manager As ResourceManager, name As String, Optional culture As CultureInfo = Nothing) As Bitmap
        Dim obj = manager.GetObject(name, culture) 'može biti Bitmap ili Byte()

        ' Copying gives the caller its own bitmap to dispose, separate from the instance the
        ' manager returned.
        If TypeOf obj Is Bitmap Then
            Return New Bitmap(DirectCast(obj, Bitmap))
        End If

        Dim bytes = TryCast(obj, Byte())
        ' A missing resource, where obj is Nothing, also ends here.
        If bytes Is Nothing Then
            Throw New InvalidDataException("Slikovni resurs nije pronađen ili nije Bitmap/Byte(): " & name)
        End If

        ' Stvarni čitanje iz memorijskog streama
        Using ms As New MemoryStream(bytes, false)
            Using tmp = New Bitmap(ms)          ' čita iz streama
                ' GDI+ needs the source stream open for a stream-based Bitmap's lifetime. The copy
                ' drops that tie so both Usings can close.
                Return New Bitmap(tmp)          ' zatvoren klon da oslobodimo stream
            End Using
        End Using
    End Function
End Class
