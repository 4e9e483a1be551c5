' Draws a two-column table in the active AutoCAD drawing's model space from the filled rows of
' DataGridView1, anchored at a point the user picks. Button2 hides the form and asks for the
' point. Inside one transaction it then adds the header lines, two header captions, and one
' bordered row with two texts per grid row. It commits only when the pick was not cancelled, then
' closes the form. Row positions are chained: each row's bottom points become the next row's top
' points. When shown, the form puts images on both buttons, centres itself on the screen that
' holds mypalleteWD and removes its title-bar buttons.
Imports System
Imports System.Windows.Forms

Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports acapp = Autodesk.AutoCAD.ApplicationServices.Application

Imports System.Drawing
Imports WinForms = System.Windows.Forms

Public Class Form11
    ''' <summary>
    ''' Closes without drawing anything.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim ed As Editor = doc.Editor

        ' Every distance and text height is a multiple of jedinica, so changing it rescales the
        ' whole table. With 100, cells are 400 wide, the header is 200 tall, data rows are 100
        ' tall, header text is 25 high and row text is 20 high.
        Dim jedinica As Integer = 100

        Dim acBlkTbl As BlockTable

        Dim acBlkTblRec As BlockTableRecord

        Dim Pt As Point3d
        Dim PromptResult As PromptPointResult

        ' Hidden before the prompt so the form does not cover the drawing during the point pick.
        Me.Hide()

        Dim PromptOptions As PromptPointOptions
        Dim Pt_1, Pt_2, Pt_3, Pt_4, Pt_5, Pt_6, Pt_7, Pt_8, Pt_9, Pt_10, Pt_11, Pt_12 As Point3d
        Dim Pt_6b As Point3d
        Dim Pt_1_ As Point3d
        Dim Pt_13 As Point3d

        Dim P1, P2, P3, P4, P5, P6, P7 As Point3d
        Dim ptZaMove As Point3d
        Dim ptTemp As Point3d

        Dim text As DBText

        Dim line1, line2, line7, line8 As Line

        ' RowCount includes the blank new-entry row the grid keeps at the bottom, so looping 0 to
        ' RowCount - 2 visits only the filled rows. With no filled rows the value is -1 and the
        ' loop draws nothing. An empty cell in a filled row is drawn as empty text.
        Dim headNumber As Integer = Me.DataGridView1.RowCount - 2


        Dim P_1, P_2, P_3, P_4, P_5, P_6, P_7 As Point3d


        ' Each entity is appended to model space and registered with this transaction, so nothing
        ' reaches the drawing unless Commit runs. Disposing an uncommitted transaction discards
        ' the new entities.
        Using acTrans = db.TransactionManager.StartTransaction()

            acBlkTbl = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead)

            ' Opened ForWrite because AppendEntity needs write access to model space.
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            PromptOptions = New PromptPointOptions("")

            PromptOptions.Message = vbLf & "Oznacite gornju lijevu tocku tablice (ili pritisnite ESC za izlaz): "


            PromptResult = ed.GetPoint(PromptOptions)


            Pt = PromptResult.Value

            ' The pick is flattened to Z = 0, so the whole table lies in the XY plane whatever
            ' elevation was picked.
            Pt_1 = New Point3d(Pt.X, Pt.Y, 0)


            ' Only Cancel ends the command; any other status goes on with the returned point. No
            ' entity has been added yet, so exiting here leaves the drawing unchanged.
            If PromptResult.Status = PromptStatus.Cancel Then

                acTrans.Dispose()

                Exit Sub

            Else


                ' Two angle values are used throughout: 0 and 4.71238898, which is 3π/2 radians
                ' (270°). With jedinica at 100, Pt_2 is 400 from Pt_1 and Pt_3 is 400 from Pt_2.
                Pt_2 = PolarPoint(Pt_1, 0, 4 * jedinica)
                line1 = New Line(Pt_1, Pt_2)

                line1.SetDatabaseDefaults(db)
                line1.Visible = True
                acBlkTblRec.AppendEntity(line1)
                acTrans.AddNewlyCreatedDBObject(line1, True)


                Pt_3 = PolarPoint(Pt_2, 0, 4 * jedinica)
                line2 = New Line(Pt_2, Pt_3)

                line2.SetDatabaseDefaults(db)
                line2.Visible = True
                acBlkTblRec.AppendEntity(line2)
                acTrans.AddNewlyCreatedDBObject(line2, True)

                Pt_4 = PolarPoint(Pt_3, 0, 4 * jedinica)

                Pt_5 = PolarPoint(Pt_4, 0, 4 * jedinica)

                Pt_6 = PolarPoint(Pt_5, 0, 4 * jedinica)

                Pt_6b = PolarPoint(Pt_6, 0, 4 * jedinica)

                ' Pt_7, Pt_8 and Pt_9 lie 200 from Pt_1, Pt_2 and Pt_3 along the other angle.
                ' Together with the two top segments, the three joining lines and the
                ' Pt_7–Pt_8–Pt_9 segments below, they close the two header cells.
                Pt_7 = PolarPoint(Pt_1, 4.71238898, 2 * jedinica)

                line7 = New Line(Pt_1, Pt_7)

                line7.SetDatabaseDefaults(db)
                line7.Visible = True
                acBlkTblRec.AppendEntity(line7)
                acTrans.AddNewlyCreatedDBObject(line7, True)

                Pt_8 = PolarPoint(Pt_2, 4.71238898, 2 * jedinica)
                line8 = New Line(Pt_2, Pt_8)

                line8.SetDatabaseDefaults(db)
                line8.Visible = True
                acBlkTblRec.AppendEntity(line8)
                acTrans.AddNewlyCreatedDBObject(line8, True)

                Pt_9 = PolarPoint(Pt_3, 4.71238898, 2 * jedinica)
                line1 = New Line(Pt_3, Pt_9)

                line1.SetDatabaseDefaults(db)
                line1.Visible = True
                acBlkTblRec.AppendEntity(line1)
                acTrans.AddNewlyCreatedDBObject(line1, True)

                Pt_10 = PolarPoint(Pt_4, 4.71238898, 2 * jedinica)

                Pt_11 = PolarPoint(Pt_5, 4.71238898, 2 * jedinica)

                Pt_12 = PolarPoint(Pt_6, 4.71238898, 2 * jedinica)

                Pt_13 = PolarPoint(Pt_6b, 4.71238898, 2 * jedinica)

                ' These segments close the header, and Pt_7, Pt_8 and Pt_9 are also where the
                ' first data row starts.
                line1 = New Line(Pt_7, Pt_8)

                line1.SetDatabaseDefaults(db)
                line1.Visible = True
                acBlkTblRec.AppendEntity(line1)
                acTrans.AddNewlyCreatedDBObject(line1, True)

                line2 = New Line(Pt_8, Pt_9)

                line2.SetDatabaseDefaults(db)
                line2.Visible = True
                acBlkTblRec.AppendEntity(line2)
                acTrans.AddNewlyCreatedDBObject(line2, True)

                ' Offsets of 1 unit along 4.71238898 and 2 units along 0 are half the header
                ' height (200) and half the cell width (400). The centred caption therefore sits
                ' in the middle of the first header cell.
                Pt_1_ = PolarPoint(Pt_1, 4.71238898, 1 * jedinica)
                Pt_1_ = PolarPoint(Pt_1_, 0, 2 * jedinica)

                ' Pt_2 is reused as the second caption's point, 4 units (400) further along 0 from
                ' Pt_1_, which is the middle of the second header cell.
                Pt_2 = PolarPoint(Pt_1_, 0, 4 * jedinica)
                Pt_3 = PolarPoint(Pt_2, 0, 4 * jedinica)
                Pt_4 = PolarPoint(Pt_3, 0, 4 * jedinica)
                Pt_5 = PolarPoint(Pt_4, 0, 4 * jedinica)
                Pt_6 = PolarPoint(Pt_5, 0, 4 * jedinica)

                text = New DBText
                text.SetDatabaseDefaults(db)
                ' With TextCenter and TextVerticalMid, DBText places the text by AlignmentPoint
                ' rather than Position, so the point set below is the text's midpoint.
                text.HorizontalMode = TextHorizontalMode.TextCenter
                text.VerticalMode = TextVerticalMode.TextVerticalMid
                text.AlignmentPoint = Pt_1_
                text.Rotation = 0

                text.Height = 0.25 * jedinica
                text.WidthFactor = 0.8

                text.TextString = "NAZIV OBJEKTA"

                acBlkTblRec.AppendEntity(text)

                acTrans.AddNewlyCreatedDBObject(text, True)

                text = New DBText
                text.SetDatabaseDefaults(db)
                text.HorizontalMode = TextHorizontalMode.TextCenter
                text.VerticalMode = TextVerticalMode.TextVerticalMid
                text.AlignmentPoint = Pt_2
                text.Rotation = 0

                text.Height = 0.25 * jedinica
                text.WidthFactor = 0.8

                text.TextString = "DULJINA [m]/KOMADA"

                acBlkTblRec.AppendEntity(text)

                acTrans.AddNewlyCreatedDBObject(text, True)


                ' P_1, P_2 and P_3 hold the current row's top points. They start at the header's
                ' bottom points.
                P_1 = Pt_7
                P_2 = Pt_8
                P_3 = Pt_9
                P_4 = Pt_10

                ' Each pass draws one row 1 unit (100) tall. It draws three lines from P_1, P_2
                ' and P_3 to their offset points P1, P2 and P3, then the two segments P1–P2 and
                ' P2–P3, then two centred texts.
                For i As Integer = 0 To headNumber

                    P1 = PolarPoint(P_1, 4.71238898, 1 * jedinica)
                    P2 = PolarPoint(P_2, 4.71238898, 1 * jedinica)
                    P3 = PolarPoint(P_3, 4.71238898, 1 * jedinica)
                    P4 = PolarPoint(P_4, 4.71238898, 1 * jedinica)
                    P5 = PolarPoint(P_5, 4.71238898, 1 * jedinica)
                    P6 = PolarPoint(P_6, 4.71238898, 1 * jedinica)
                    P7 = PolarPoint(P_7, 4.71238898, 1 * jedinica)

                    line1 = New Line(P_1, P1)

                    line1.SetDatabaseDefaults(db)
                    line1.Visible = True
                    acBlkTblRec.AppendEntity(line1)
                    acTrans.AddNewlyCreatedDBObject(line1, True)

                    line2 = New Line(P1, P2)

                    line2.SetDatabaseDefaults(db)
                    line2.Visible = True
                    acBlkTblRec.AppendEntity(line2)
                    acTrans.AddNewlyCreatedDBObject(line2, True)


                    line7 = New Line(P_2, P2)

                    line7.SetDatabaseDefaults(db)
                    line7.Visible = True
                    acBlkTblRec.AppendEntity(line7)
                    acTrans.AddNewlyCreatedDBObject(line7, True)


                    line8 = New Line(P2, P3)

                    line8.SetDatabaseDefaults(db)
                    line8.Visible = True
                    acBlkTblRec.AppendEntity(line8)
                    acTrans.AddNewlyCreatedDBObject(line8, True)


                    line7 = New Line(P_3, P3)

                    line7.SetDatabaseDefaults(db)
                    line7.Visible = True
                    acBlkTblRec.AppendEntity(line7)
                    acTrans.AddNewlyCreatedDBObject(line7, True)

                    ' The first text point is half a row (50) from P_1 along 4.71238898 and 2
                    ' units (200) along 0, the middle of the first cell. The second text is 400
                    ' further along 0.
                    ptZaMove = PolarPoint(P_1, 4.71238898, 0.5 * jedinica)

                    ptTemp = PolarPoint(ptZaMove, 0, 2 * jedinica)

                    text = New DBText
                    text.SetDatabaseDefaults(db)
                    text.HorizontalMode = TextHorizontalMode.TextCenter
                    text.VerticalMode = TextVerticalMode.TextVerticalMid
                    text.AlignmentPoint = ptTemp
                    text.Rotation = 0

                    text.Height = 0.2 * jedinica
                    text.WidthFactor = 0.8

                    ' Cell 0 fills the first column and cell 1 the second; any further grid
                    ' columns are not drawn.
                    text.TextString = Convert.ToString(Me.DataGridView1.Rows(i).Cells(0).Value)

                    acBlkTblRec.AppendEntity(text)

                    acTrans.AddNewlyCreatedDBObject(text, True)

                    ptTemp = PolarPoint(ptTemp, 0, 4 * jedinica)
                    text = New DBText
                    text.SetDatabaseDefaults(db)
                    text.HorizontalMode = TextHorizontalMode.TextCenter
                    text.VerticalMode = TextVerticalMode.TextVerticalMid
                    text.AlignmentPoint = ptTemp
                    text.Rotation = 0

                    text.Height = 0.2 * jedinica
                    text.WidthFactor = 0.8

                    text.TextString = Convert.ToString(Me.DataGridView1.Rows(i).Cells(1).Value)

                    acBlkTblRec.AppendEntity(text)

                    acTrans.AddNewlyCreatedDBObject(text, True)

                    ' The row's bottom points become the next row's top points. Row i therefore
                    ' starts after the 200 header offset plus i offsets of 100: the third row (i =
                    ' 2) begins 400 from Pt_1.
                    P_1 = P1
                    P_2 = P2
                    P_3 = P3
                    P_4 = P4
                    P_5 = P5
                    P_6 = P6
                    P_7 = P7
                Next


                ' Committed once, after every row is built. An exception before this point leaves
                ' the Using block to dispose the transaction, and nothing is added to the drawing.
                acTrans.Commit()
            End If
            acTrans.Dispose()
        End Using

        ' Reached only after a completed drawing; a cancelled pick exits earlier.
        Me.Close()
    End Sub

    Private Sub Form11_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Form11_Shown(sender As Object, e As EventArgs) Handles Me.Shown


        'puni potrebne elemente
        Dim img As System.Drawing.Image


        img = My.Resources.zatvori
        ' Each button gets a resource image placed before its text and centred.
        Me.Button1.Image = ResizeImageForButton(img, Me.Button1, 30)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText

        img = My.Resources.crtaj
        Me.Button2.Image = ResizeImageForButton(img, Me.Button2, 30)
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText

        ' The target screen is the one holding mypalleteWD. It is found among AllScreens by
        ' comparing ToString values, and the first match is used.
        Dim ScreenInp As Screen = System.Windows.Forms.Screen.FromControl(mypalleteWD)
        For Each ScreenInp2 In System.Windows.Forms.Screen.AllScreens
            If ScreenInp2.ToString = ScreenInp.ToString Then
                Me.StartPosition = FormStartPosition.Manual
                ' Example: a 1920×1040 working area and a 400×300 form give xcenter 760 and
                ' ycenter 370. Adding WorkingArea.Location keeps the form on that screen when its
                ' working area does not start at 0,0.
                Dim ycenter As Integer = ScreenInp2.WorkingArea.Height / 2 - Me.Height / 2
                Dim xcenter As Integer = ScreenInp2.WorkingArea.Width / 2 - Me.Width / 2
                Me.Location = ScreenInp2.WorkingArea.Location + New Point(xcenter, ycenter)
                Exit For
            End If
        Next

        ' With no control box, the form closes through Button1 or after a completed drawing.
        Me.ControlBox = False

    End Sub
End Class
