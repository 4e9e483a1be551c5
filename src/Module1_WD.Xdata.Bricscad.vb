' Writes string data into a drawing object's extended data (XData) and builds a text stamp from
' the current time. XDATA_upisi_u_objekt works on the active document's database inside a document
' lock and a transaction. It opens the target object for write, registers podatak0 as an
' application name if it is missing, and then replaces that application's XData with podatak0
' followed by fifteen strings. Timedate is independent of the XData code and only reads the system
' clock.
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.Runtime.InteropServices
Imports Bricscad.Runtime
Imports Bricscad.ApplicationServices

Partial Module Module1_WD
    ''' <summary>
    ''' The ObjectId must belong to the active document's database, because it is opened through
    ''' that database's transaction. The function has no declared return type, so it returns Object,
    ''' and its value is always True once the transaction completes without an exception.
    ''' </summary>
    Function XDATA_upisi_u_objekt(ByVal ID_objekta As ObjectId, ByVal podatak0 As String, ByVal podatak1 As String, ByVal podatak2 As String, ByVal podatak3 As String, ByVal podatak4 As String, ByVal podatak5 As String, ByVal podatak6 As String, ByVal podatak7 As String, ByVal podatak8 As String, ByVal podatak9 As String, ByVal podatak10 As String, ByVal podatak11 As String, ByVal podatak12 As String, ByVal podatak13 As String, ByVal podatak14 As String, ByVal podatak15 As String)


        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' Writing to a document's database from code that may run outside a command's own lock
        ' requires an explicit lock, which is held until the outer Using ends.
        Using doclock As DocumentLock = doc.LockDocument

            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim pText As DBObject = tr.GetObject(ID_objekta, OpenMode.ForWrite)


                Dim acRegAppTbl As RegAppTable

                acRegAppTbl = tr.GetObject(db.RegAppTableId, _
                                           OpenMode.ForRead)

                ' An XData list whose first item names an unregistered application is rejected, so
                ' podatak0 must be in the RegApp table before XData is assigned.
                If acRegAppTbl.Has(podatak0) = False Then
                    ' The table is opened for read and upgraded to write only when a new record
                    ' has to be added.
                    acRegAppTbl.UpgradeOpen()
                    Dim acRegAppTblRec As New RegAppTableRecord

                    acRegAppTblRec.Name = podatak0
                    acRegAppTbl.Add(acRegAppTblRec)
                    tr.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                End If

                ' An upper bound of 15 gives 16 slots: index 0 holds the application name and
                ' indices 1 to 15 hold the strings.
                Dim acXDataType(15) As TypedValue

                acXDataType.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, podatak0), 0) ' XData tip 1001 Registered Application Name


                acXDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak1), 1) 'char (ascii) string
                acXDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak2), 2) 'char (ascii) string
                acXDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak3), 3) 'char (ascii) string
                acXDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak4), 4) 'char (ascii) string
                acXDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak5), 5) 'char (ascii) string
                acXDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak6), 6) 'char (ascii) string
                acXDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak7), 7) 'char (ascii) string
                acXDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak8), 8) 'char (ascii) string
                acXDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak9), 9) 'char (ascii) string
                acXDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak10), 10) 'char (ascii) string
                acXDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak11), 11) 'char (ascii) string
                acXDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak12), 12) 'char (ascii) string
                acXDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak13), 13) 'char (ascii) string
                acXDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak14), 14) 'char (ascii) string
                acXDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak15), 15) 'char (ascii) string

                Dim rbList As New Teigha.DatabaseServices.ResultBuffer(acXDataType)

                ' Assigning XData replaces any earlier XData under the podatak0 application name,
                ' while other applications' XData on the object stays.
                pText.XData = rbList


                ' Without Commit, leaving the transaction's Using block rolls back the new RegApp
                ' record and the XData.
                tr.Commit()
                acRegAppTbl.Dispose()
                rbList.Dispose()
                tr.Dispose()
            End Using
        End Using
        Return True
    End Function
    ''' <summary>
    ''' Joins day, month, year, hour, minute, second and millisecond with no separators or zero
    ''' padding, then appends "WD". For example, hour 9 and minute 5 contribute "95".
    ''' </summary>
    Public Function Timedate() As String
        Dim dan As Object = DateTime.Now.Day.ToString
        Dim mesec As Object = DateTime.Now.Month.ToString
        Dim godina As Object = DateTime.Now.Year.ToString
        Dim sati As Object = TimeOfDay.Hour.ToString
        Dim minuti As Object = TimeOfDay.Minute.ToString
        Dim sekunde As Object = TimeOfDay.Second.ToString
        Dim milisekunde As Object = DateTime.Now.Millisecond.ToString

        Return dan & mesec & godina & sati & minuti & sekunde & milisekunde & "WD"
    End Function

End Module
