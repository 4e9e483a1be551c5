' Writes sixteen strings as extended data (XData) onto one object in the active AutoCAD drawing,
' and builds a compact text stamp from the current clock. The writer locks the document, opens the
' object and the registered-application table in one transaction, and registers the application
' name before attaching the data. The stamp function has no shared state with the writer.
Imports System.Windows.Forms  'add the "System.Windows.Forms.dll" reference to your project references
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.Gis.Map.ObjectData
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices ' za listove
Imports Autodesk.AutoCAD.Geometry
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data.SqlClient
Imports System.Drawing.Printing

Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports Autodesk.Windows
Imports System.Data.OleDb
Imports System.Web

Partial Module Module1_WD

    ''' <summary>
    ''' The first argument is the application name and goes in as group code 1001. The other fifteen
    ''' go in as 1000 string entries under that name. The result is True once the transaction
    ''' commits.
    ''' </summary>
    Public Function XDATA_upisi_u_objekt(ID_objekta As ObjectId, ByVal podatak0 As String, ByVal podatak1 As String,
                           ByVal podatak2 As String, ByVal podatak3 As String, ByVal podatak4 As String,
                           ByVal podatak5 As String, ByVal podatak6 As String, ByVal podatak7 As String,
                           ByVal podatak8 As String, ByVal podatak9 As String, ByVal podatak10 As String,
                           ByVal podatak11 As String, ByVal podatak12 As String, ByVal podatak13 As String,
                           ByVal podatak14 As String, ByVal podatak15 As String)
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = acApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' AutoCAD requires the document lock before the database can be changed outside a
        ' command's own context.
        Using acDoc As DocumentLock = doc.LockDocument()
            Using acTrans As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead)

                'open the entity you want to add XDATA to it
                Dim acEnt As DBObject
                ' The object must be open for write, or setting XData fails.
                acEnt = acTrans.GetObject(ID_objekta, OpenMode.ForWrite)

                'dodavanje imena aplikacije u RegApp tablicu, ako već nije dodano
                Dim regTable As RegAppTable = acTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                ' AutoCAD rejects XData whose application name is not in the RegApp table, so the
                ' name is added first. UpgradeOpen switches the table to write only when a new
                ' record is needed.
                If Not regTable.Has(podatak0) Then
                    regTable.UpgradeOpen()
                    Dim regAppRecord As RegAppTableRecord = New RegAppTableRecord()
                    regAppRecord.Name = podatak0
                    regTable.Add(regAppRecord)
                    ' This hands the new record to the transaction, so it is committed or rolled
                    ' back together with the XData.
                    acTrans.AddNewlyCreatedDBObject(regAppRecord, True)
                End If

                'upis vrijednosti u XDATA objekta
                Dim entTypValues() As TypedValue

                ' A VB array bound of 15 gives sixteen slots, 0 through 15, one per argument.
                entTypValues = New TypedValue(15) {}
                ' The 1001 entry must come first; the 1000 entries after it belong to that
                ' application.
                entTypValues.SetValue(New TypedValue(1001, podatak0), 0)
                entTypValues.SetValue(New TypedValue(1000, podatak1), 1)
                entTypValues.SetValue(New TypedValue(1000, podatak2), 2)
                entTypValues.SetValue(New TypedValue(1000, podatak3), 3)
                entTypValues.SetValue(New TypedValue(1000, podatak4), 4)
                entTypValues.SetValue(New TypedValue(1000, podatak5), 5)
                entTypValues.SetValue(New TypedValue(1000, podatak6), 6)
                entTypValues.SetValue(New TypedValue(1000, podatak7), 7)
                entTypValues.SetValue(New TypedValue(1000, podatak8), 8)
                entTypValues.SetValue(New TypedValue(1000, podatak9), 9)
                entTypValues.SetValue(New TypedValue(1000, podatak10), 10)
                entTypValues.SetValue(New TypedValue(1000, podatak11), 11)
                entTypValues.SetValue(New TypedValue(1000, podatak12), 12)
                entTypValues.SetValue(New TypedValue(1000, podatak13), 13)
                entTypValues.SetValue(New TypedValue(1000, podatak14), 14)
                entTypValues.SetValue(New TypedValue(1000, podatak15), 15)
                ' dodavanje XDATA u ENTITET
                Dim rb As ResultBuffer = New ResultBuffer(entTypValues)
                ' Assigning XData replaces any data already stored under this application name;
                ' data under other names stays.
                acEnt.XData = rb
                acTrans.Commit()
                regTable.Dispose()
                rb.Dispose()
                acTrans.Dispose()

            End Using
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Joins day, month, year, hour, minute, second and millisecond with no padding or separators.
    ''' For example, day 1 of month 12 and day 11 of month 2 both begin "112".
    ''' </summary>
    Public Function Timedate() As String
        Dim dan As String = DateTime.Now.Day.ToString()
        Dim mjesec As Object = DateTime.Now.Month.ToString()
        Dim godina As Object = DateTime.Now.Year.ToString()
        ' Hour, minute and second come from the VB TimeOfDay property, while the other parts come
        ' from separate DateTime.Now reads.
        Dim sat As Object = TimeOfDay.Hour.ToString()
        Dim minuta As Object = TimeOfDay.Minute.ToString()
        Dim sekunda As Object = TimeOfDay.Second.ToString()
        Dim milisekunda As Object = DateTime.Now.Millisecond.ToString()
        ' The result always ends with the fixed suffix "WD".
        Return CStr(dan & mjesec & godina & sat & minuta & sekunda & milisekunda & "WD")
    End Function

End Module
