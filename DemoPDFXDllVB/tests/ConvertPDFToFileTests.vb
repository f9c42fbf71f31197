''' <summary>
''' modPDFDllInterface.ConvertPDFToFile as the demo's button calls it, on the core library's stand-in.
''' pages.pdf has three pages of text; locked.pdf is the same file behind the user password "user".
''' </summary>
Public Class ConvertPDFToFileTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test writes to its own random output
    ''' file.
    ''' </summary>
    Private ReadOnly dataFolder As String = Path.GetDirectoryName(GetType(ConvertPDFToFileTests).Assembly.Location)
    Private ReadOnly outputFile As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    ''' <summary>
    ''' Only the password, page range and type vary between tests; the overwrite flag stays True and
    ''' the fifth argument stays empty.
    ''' </summary>
    Private Function Convert(ByVal sFile As String, ByVal sPassword As String, ByVal lFirstPage As Integer, ByVal lLastPage As Integer, ByVal lType As Integer, ByRef sErr As String) As Integer
        Return ConvertPDFToFile(Path.Combine(dataFolder, sFile), outputFile, True, sPassword, "", lFirstPage, lLastPage, lType, sErr)
    End Function

    <Fact>
    Public Sub TextFileHoldsTheAskedPages()
        Dim sErr As String = Nothing
        ' Zero-based pages 1 to 2 are the second and third pages, so page one must be absent.
        Assert.Equal(0, Convert("pages.pdf", "", 1, 2, 1, sErr))
        Dim sText As String = File.ReadAllText(outputFile)
        Assert.Contains("Page two: gamma", sText)
        Assert.Contains("Page three: delta", sText)
        Assert.DoesNotContain("Page one", sText)
    End Sub

    <Fact>
    Public Sub HtmlFileEscapesTheText()
        Dim sErr As String = Nothing
        ' Type 2 writes HTML, and the range 0 to 0 still covers page one.
        Assert.Equal(0, Convert("pages.pdf", "", 0, 0, 2, sErr))
        Dim sHtml As String = File.ReadAllText(outputFile)
        Assert.StartsWith("<html>", sHtml)
        ' The text "alpha & <beta>" comes out as entities in the HTML output.
        Assert.Contains("Page one: alpha &amp; &lt;beta&gt;", sHtml)
    End Sub

    <Fact>
    Public Sub MissingFileGivesMinus2WithItsPath()
        Dim sErr As String = Nothing
        Assert.Equal(-2, Convert("missing.pdf", "", 0, 0, 1, sErr))
        ' The message ends with a line feed, two spaces and the full path that was asked for.
        Assert.EndsWith(vbLf & "  " & Path.Combine(dataFolder, "missing.pdf"), sErr)
    End Sub

    <Fact>
    Public Sub PasswordFileOpensOnlyWithItsPassword()
        Dim sErr As String = Nothing
        Assert.Equal(-7, Convert("locked.pdf", "", 0, 0, 1, sErr))
        Assert.Equal("PDFCX\OpenPDF: File is encrypted and password was incorrect or not supplied", sErr)
        ' The same file opens once its password is given, and sErr is reassigned by the second
        ' call.
        Assert.Equal(0, Convert("locked.pdf", "user", 0, 0, 1, sErr))
        Assert.Contains("Page one", File.ReadAllText(outputFile))
    End Sub

    <Fact>
    Public Sub BadPageArgumentsGiveMinus9()
        Dim sErr As String = Nothing
        ' With three pages the valid indexes are 0 to 2, so both -1 and 4 fall outside the range.
        Assert.Equal(-9, Convert("pages.pdf", "", -1, 0, 1, sErr))
        Assert.Equal(-9, Convert("pages.pdf", "", 0, 4, 1, sErr))
        Assert.Equal("PDFCX: Invalid arguments", sErr)
    End Sub

    <Fact>
    Public Sub OtherTargetTypeGivesMinus11()
        Dim sErr As String = Nothing
        ' Only types 1 and 2 are exercised; type 3 fails without creating the output file.
        Assert.Equal(-11, Convert("pages.pdf", "", 0, 0, 3, sErr))
        Assert.Equal("PDFCX: Failed to convert", sErr)
        Assert.False(File.Exists(outputFile))
    End Sub
End Class
