''' <summary>
''' The demo form's conversion through its own PDFX control, Pdfx1, as its button runs it.
''' </summary>
Public Class DemoPDFXCtrlVBTests
    <Fact>
    Public Sub PerformConversionItemPDFXWritesTheFirstPage()
        ' The data folder is the test assembly's own output folder, so pages.pdf must be copied
        ' next to the built tests.
        Dim sDataFolder As String = Path.GetDirectoryName(GetType(DemoPDFXCtrlVBTests).Assembly.Location)
        Dim sOutputFile As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim sErr As String = Nothing
        Using form As New Global.DemoPDFXCtrlVB.DemoPDFXCtrlVB()
            ' Page numbers are zero-based and inclusive, so first page 0 and last page 0 ask for
            ' page one only, and type 1 writes plain text.
            Assert.Equal(0, form.PerformConversionItemPDFX(Path.Combine(sDataFolder, "pages.pdf"), sOutputFile, True, "", "", 0, 0, 1, sErr))
            Assert.Equal("", sErr)
        End Using
        Dim sText As String = File.ReadAllText(sOutputFile)
        ' Plain text keeps the ampersand and angle brackets as they are, unlike the HTML type.
        Assert.Contains("Page one: alpha & <beta>", sText)
        Assert.DoesNotContain("Page two", sText)
    End Sub

    <Fact>
    Public Sub ButtonConvertsIntoANewTargetFile()
        Dim sDataFolder As String = Path.GetDirectoryName(GetType(DemoPDFXCtrlVBTests).Assembly.Location)
        ' The random name does not exist yet, so the save dialog gets a new file rather than one
        ' to overwrite.
        Dim sOutputFile As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".TXT")
        ' Each file pick gets the next name; any other window that comes up is closed.
        Dim names As New Queue(Of String)({Path.Combine(sDataFolder, "pages.pdf"), sOutputFile})
        Using form As New Global.DemoPDFXCtrlVB.DemoPDFXCtrlVB()
            ' Starting from the main form keeps the idle handler from acting on it, and later
            ' holds the last dialog handled so Idle, which fires repeatedly, acts on each window
            ' once.
            Dim handled As Form = form
            Dim onIdle As EventHandler =
                Sub()
                    Dim top As Form = Application.OpenForms.OfType(Of Form)().LastOrDefault()
                    If top Is Nothing OrElse top Is handled Then Return
                    handled = top
                    ' A file dialog is recognised by its editable name box; message boxes and
                    ' other windows have none and are closed below.
                    Dim fileName As ComboBox = top.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                    If fileName IsNot Nothing AndAlso names.Count > 0 Then
                        fileName.Text = names.Dequeue()
                        ' The first dialog gets the source PDF and Open, the second the target and
                        ' Save, in queue order.
                        top.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
                    Else
                        top.Close()
                    End If
                End Sub
            form.Show()
            ' PerformClick runs the button's handler synchronously, so any dialogs it opens run
            ' their own message loops and raise Idle before this call returns.
            AddHandler Application.Idle, onIdle
            form.cmdPerformConversionItemPDFX.PerformClick()
            ' Application.Idle is shared by the whole process, so the handler is removed before
            ' other tests run.
            RemoveHandler Application.Idle, onIdle
        End Using
        Assert.Contains("Page one: alpha & <beta>", File.ReadAllText(sOutputFile))
    End Sub
End Class
