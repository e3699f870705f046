''' <summary>
''' Saves every value of cWaterProfile through frmWaterLib and loads it back, without showing the form.
''' </summary>
Public Class WaterLibraryTests

    <Xunit.Fact()> _
    Public Sub SavedWaterLoadsBack()
        ' The library sits beside the running program, here the test host; Main creates it in the program.
        Dim sFolder As String = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "WaterLibrary")
        Dim bMadeFolder As Boolean = Not System.IO.Directory.Exists(sFolder)
        Dim aFields = GetType(cWaterProfile).GetFields().Where(Function(f) f.FieldType Is GetType(Double)).ToArray()
        Dim i As Integer

        System.IO.Directory.CreateDirectory(sFolder)
        cWaterProfile.Clear()
        For i = 0 To aFields.Length - 1
            aFields(i).SetValue(Nothing, i + 0.125)
        Next
        frmWaterLib.SaveWater("Test water")
        cWaterProfile.Clear()

        frmWaterLib.LoadWater("Test water")
        System.IO.File.Delete(System.IO.Path.Combine(sFolder, "Test water.xml"))
        If bMadeFolder Then System.IO.Directory.Delete(sFolder)

        Xunit.Assert.True(cWaterProfile.bHasValues)
        Xunit.Assert.Equal("Test water", cWaterProfile.sName)
        Xunit.Assert.Equal(18, aFields.Length)
        For i = 0 To aFields.Length - 1
            Xunit.Assert.Equal(i + 0.125, CDbl(aFields(i).GetValue(Nothing)))
        Next
    End Sub
End Class
