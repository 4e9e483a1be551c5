Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Partial Module Module1_WD

    ''' <summary>
    ''' Counterpart of ukljuci_lejere, run after a tool when INT_GASI_LEJERE is 1: the floor-data
    ''' layer SolvoZa_INFO, which ukljuci_lejere turned on while the tool read the floors, is turned
    ''' off again. The pipe, text and symbol layers stay on, since they hold the drawing itself.
    ''' </summary>
    Public Function gasi_lejere() As Boolean
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using docLock As DocumentLock = doc.LockDocument
            Using ta As Transaction = db.TransactionManager.StartTransaction()
                Dim acLyrTbl As LayerTable = ta.GetObject(db.LayerTableId, OpenMode.ForRead)
                If acLyrTbl.Has("SolvoZa_INFO") Then
                    Dim acLyrTblRec As LayerTableRecord = ta.GetObject(acLyrTbl("SolvoZa_INFO"), OpenMode.ForWrite)
                    acLyrTblRec.IsOff = True
                End If
                ta.Commit()
            End Using
        End Using
        Return True
    End Function

End Module
