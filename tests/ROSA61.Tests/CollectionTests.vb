Imports Xunit

<Collection("Program")>
Public Class CollectionTests

    Public Sub New(ByVal oFixture As ProgramStart)
    End Sub

    ' The program's collections are indexed as coll(n): stages added by AddStage2Pass, as the
    ' stage spinner adds them, must be found under their own number, not the one after it.
    <Fact>
    Public Sub StagesAddedToAPassAreFoundByTheirNumber()
        Dim oPass As New cSystemPass
        For i As Integer = 1 To 3
            Assert.Null(AddStage2Pass(oPass, "GB-8040"))
        Next
        Assert.Equal({1S, 2S, 3S}, {oPass.Stages(1).ID, oPass.Stages(2).ID, oPass.Stages(3).ID})
        Assert.Equal(1S, oPass.Stages(2).Feed_source_Idx)
        Assert.Equal("GB-8040", oPass.Stages(3).PressureVessels(1).Elements(1).ProdName)
        Assert.Equal(0, EH.colMsg.Count)
    End Sub
End Class
