' When first shown, the form puts scaled icons on its two buttons, centres itself on the monitor
' holding mypalleteWD, and hides its control box.
Imports System.Windows.Forms
Imports System.Drawing
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD
Imports Newtonsoft.Json

Partial Public Class Form_brojac1
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button

#Region "tipke"

    Private Sub Form_brojac1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Both buttons get the same treatment: an icon scaled by ResizeImageForButton with 30,
        ' centred, with the image before the text.
        Dim slika As Image = My.Resources.zatvori
        Button1.Image = ResizeImageForButton(slika, Button1, 30)
        Button1.ImageAlign = ContentAlignment.MiddleCenter
        Button1.TextImageRelation = TextImageRelation.ImageBeforeText

        Dim slika2 As Image = My.Resources.crtaj
        Button2.Image = ResizeImageForButton(slika2, Button2, 30)
        Button2.ImageAlign = ContentAlignment.MiddleCenter
        Button2.TextImageRelation = TextImageRelation.ImageBeforeText

        'ova 3 podatka mi vracaju u koji je monitor dokovan paleta
        Dim monitor1 As Screen = Screen.FromControl(mypalleteWD)
        Dim monitor2 As Screen
        ' The palette's screen is matched against AllScreens by ToString text; if none matches,
        ' the form keeps its location.
        For Each monitor2 In Screen.AllScreens
            If monitor2.ToString = monitor1.ToString Then
                StartPosition = System.Windows.Forms.FormStartPosition.Manual
                ' The / gives a Double that is rounded into Integer; working height 1040 and form
                ' height 300 give 520 - 150 = 370.
                Dim y As Integer = ((monitor2.WorkingArea.Height / 2) - (Me.Height / 2))
                Dim x As Integer = ((monitor2.WorkingArea.Width / 2) - (Me.Width / 2))
                ' x and y are offsets from this monitor's working-area top-left corner.
                Me.Location = monitor2.WorkingArea.Location + New System.Drawing.Point(x, y)
                Exit For
            End If
        Next
        ' This removes the title-bar minimize, maximize and close buttons.
        ControlBox = False
    End Sub

#End Region

End Class
