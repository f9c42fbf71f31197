''' <summary>
''' The demo form's conversion through its own PDFX control, Pdfx1, as its button runs it.
''' </summary>
Public Class DemoPDFXCtrlVBTests
    <Fact>
    Public Sub PerformConversionItemPDFXWritesTheFirstPage()
        Dim sDataFolder As String = Path.GetDirectoryName(GetType(DemoPDFXCtrlVBTests).Assembly.Location)
        Dim sOutputFile As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim sErr As String = Nothing
        Using form As New Global.DemoPDFXCtrlVB.DemoPDFXCtrlVB()
            Assert.Equal(0, form.PerformConversionItemPDFX(Path.Combine(sDataFolder, "pages.pdf"), sOutputFile, True, "", "", 0, 0, 1, sErr))
            Assert.Equal("", sErr)
        End Using
        Dim sText As String = File.ReadAllText(sOutputFile)
        Assert.Contains("Page one: alpha & <beta>", sText)
        Assert.DoesNotContain("Page two", sText)
    End Sub
End Class
