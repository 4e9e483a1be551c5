Imports Autodesk.AutoCAD.DatabaseServices

<Collection("CAD")>
Public Class StartTests
    <Fact>
    Public Sub Palette_opens_behind_the_gate_with_layers_and_one_floor()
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
        Dim rows As New List(Of String)
        Run(Sub() rows = StandIn.HostIO.Describe(SolvoZa.Module1_WD.mypalleteWD.ListView1))
        Assert.Equal({"  0 | Nivo0 | 2,70"}, rows)
    End Sub
End Class
