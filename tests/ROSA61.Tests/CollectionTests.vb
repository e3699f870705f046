Imports Xunit
Imports ROSA61

Public Class CollectionTests
    ' Stages are added under their number as key, as AddStage2Pass does, and convergences in
    ' order, as priAssignPermConvInPass does. coll(n) must then give item n, not item n + 1.
    <Fact>
    Public Sub PassItemsIndexedByNumberGiveThatItem()
        Dim oPass As New cSystemPass
        For i As Short = 1 To 3
            Dim oS As New cStage
            oS.ID = i
            oPass.Stages.Add(oS, CStr(i))
            Dim oC As New cConvergence
            oC.ID = i
            oPass.Convergences.Add(oC)
        Next
        Assert.Equal(1S, oPass.Stages(1).ID)
        Assert.Equal(3S, oPass.Stages(3).ID)
        Assert.Equal(1S, oPass.Convergences(1).ID)
        Assert.Equal(3S, oPass.Convergences(3).ID)
    End Sub
End Class
