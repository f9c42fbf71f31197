' Lets a user convert a PDF file to a text or HTML file through a PDFConverterX control on the
' form. It also opens the control's dialogs, about box and registration screen from buttons and
' menus. The convert button picks the source and target paths through PickFile, then
' PerformConversionItemPDFX calls ConvertPDFToFile, which loads every setting into the shared
' Pdfx1 control before converting. A missing output file becomes an error code, and a password
' prompt is shown once when the control returns -7 or -8.
Option Explicit On 
Imports PDFConverterX

Public Class DemoPDFXCtrlVB
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


    End Sub

    ''' <summary>
    ''' Target type codes handed to Pdfx1.TargetFileType; the convert button picks one from the
    ''' text/HTML radio buttons.
    ''' </summary>
    Const FT_TXT As Short = 1
    Const FT_HTML As Short = 2


    Private Sub cmdShowConvertPDFAdvancedDialog_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShowConvertPDFAdvancedDialog.Click
        Pdfx1.ShowConvertPDFAdvancedDialog()
    End Sub

    Private Sub cmdShowConvertPDFDialog_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShowConvertPDFDialog.Click
        Pdfx1.ShowConvertPDFDialog()
    End Sub

    ''' <summary>
    ''' Popup forwards to the Click handler, so opening or clicking the menu has the same effect;
    ''' the other Popup handlers below do the same.
    ''' </summary>
    Public Sub mnuAbout_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAbout.Popup
        mnuAbout_Click(eventSender, eventArgs)
    End Sub

    Public Sub mnuAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAbout.Click
        Pdfx1.ShowAbout()
    End Sub

    Public Sub mnuRegistration_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRegistration.Popup
        mnuRegistration_Click(eventSender, eventArgs)
    End Sub

    Public Sub mnuRegistration_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRegistration.Click
        Pdfx1.ShowRegistration()
    End Sub

    Public Sub mnuExit_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExit.Popup
        mnuExit_Click(eventSender, eventArgs)
    End Sub

    Public Sub mnuExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExit.Click
        ' Ends the whole process with exit code 0 rather than closing only this form.
        System.Environment.Exit(0)
    End Sub
    'Demo of error handling.
    Private Sub Pdfx1_OnError(ByVal Sender As Object, ByVal e As PDFConverterX.PDFX.OnErrorEventArgs) Handles Pdfx1.OnError
        ' The control's numeric code and message are joined with a space into one line.
        System.Windows.Forms.MessageBox.Show(CStr(e.lErr) + " " + e.sErr, "Demo - PDFConverterX", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

    End Sub

    Private Sub cmdPerformConversionItemPDFX_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPerformConversionItemPDFX.Click
        Dim lR As Integer
        Dim sFileIN As String
        Dim sFileOUT As String
        Dim lTargetFileType As Integer
        Dim sErr As String

        ' An empty name means the user cancelled or the dialog failed, so the click ends without
        ' converting.
        sFileIN = PickFile("Select PDF File", "PDF File(*.PDF)|*.PDF", 0)
        If StrComp(sFileIN, "") = 0 Then
            Exit Sub
        End If
        ' The radio button sets both the file filter and the target type. The word "save" in each
        ' title makes PickFile show a save dialog.
        If (rbTextOutput.Checked) Then
            sFileOUT = PickFile("Save Target (Text) File", "Text File(*.TXT)|*.TXT", 0)
            lTargetFileType = FT_TXT
        Else
            sFileOUT = PickFile("Save Target (Text) File", "HTML File(*.HTM;*.HTML)|*.HTM;*.HTML", 0)
            lTargetFileType = FT_HTML
        End If
        If StrComp(sFileOUT, "") = 0 Then
            Exit Sub
        End If

        ' No passwords and the page numbers 0 and 0 are passed. A nonzero result shows the
        ' control's error text instead of success.
        lR = PerformConversionItemPDFX(sFileIN, sFileOUT, True, "", "", 0, 0, lTargetFileType, sErr)

        If lR = 0 Then
            System.Windows.Forms.MessageBox.Show("Success!")
        Else
            System.Windows.Forms.MessageBox.Show(sErr)
        End If
    End Sub


    'Convert a PDF file to a text or HTML file
    Function PerformConversionItemPDFX(ByVal sOriginalFile As String, ByVal sTargetFile As String, ByVal bIgnoreProtect As Boolean, ByVal sPasswordUser As String, ByVal sPasswordOwner As String, ByVal lFirstPage As Integer, ByVal lLastPage As Integer, ByVal lTargetFileType As Integer, ByRef sErr As String) As Integer
        Dim bAsk As Boolean
        Dim lR As Integer
        Dim sPassword As String
        bAsk = False
        sPassword = ""
        ' Runs at most twice: first with an empty password, then once with what the user types
        ' after a -7 or -8 result. For example, a first result of -8 prompts for a password. If
        ' the second try again gives -7 or -8, the loop stops and -3 is returned. Any other
        ' result, including 0 and -100, leaves at once.
        While True
            ' The same password is passed as both the user and the owner password.
            lR = ConvertPDFToFile(sOriginalFile, sTargetFile, True, sPassword, sPassword, lFirstPage, lLastPage, lTargetFileType, sErr)
            If lR = 0 Then
                ' A zero result with no target file on disk is turned into -100 with its own
                ' message, so the caller never reports success without output.
                If FileExists(sTargetFile) = False Then
                    lR = -100
                    sErr = "The target file was not created:" + vbLf + "  " + sTargetFile
                End If
            End If
            If lR = -7 Or lR = -8 Then
                If bAsk Then
                    'Can't handle this trully need to ask once. We are here because we tried a later method e.g. user or owner, so assume 
                    lR = -3
                    Exit While
                End If
                bAsk = True
                ' Cancelling the box yields an empty string, so the retry uses an empty password
                ' again.
                sPassword = InputBox(sOriginalFile + vbLf + "is password protected." + vbLf + "Please enter a valid password", "Password")
            Else
                Exit While
            End If
        End While
        PerformConversionItemPDFX = lR
    End Function
    ''' <summary>
    ''' Sets every property on the form's single Pdfx1 control, so values from an earlier call never
    ''' carry over. sErr is read right after the conversion so it matches this result.
    ''' </summary>
    Function ConvertPDFToFile(ByVal sInputFile As String, ByVal sOutputFile As String, ByVal bIgnoreProtect As Boolean, ByVal sPasswordUser As String, ByVal sPasswordOwner As String, ByVal lFirstPage As Integer, ByVal lLastPage As Integer, ByVal lTargetFileType As Integer, ByRef sErr As String) As Integer
        Dim lRet As Integer

        Pdfx1.InputFile = sInputFile
        Pdfx1.OutputFile = sOutputFile
        Pdfx1.PasswordOwner = sPasswordOwner
        Pdfx1.PasswordUser = sPasswordUser
        Pdfx1.TargetFileType = lTargetFileType
        Pdfx1.FirstPage = lFirstPage
        Pdfx1.LastPage = lLastPage

        'Perform the conversion
        lRet = Pdfx1.ConvertPDFToFile()
        sErr = Pdfx1.ErrorString()
        ConvertPDFToFile = lRet
    End Function

    Function PickFile(ByVal sTitle As String, ByVal sFilter As String, ByVal lFilterIndex As Integer) As String
        Dim opendlg As System.Windows.Forms.OpenFileDialog
        ' Both dialogs are created up front and disposed in Finally, whichever one is shown.
        Dim dlg As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        opendlg = New System.Windows.Forms.OpenFileDialog
        Try
            dlg.Title = sTitle
            opendlg.Title = sTitle
            dlg.Filter = sFilter
            opendlg.Filter = sFilter
            dlg.FilterIndex = lFilterIndex
            opendlg.FilterIndex = lFilterIndex
            dlg.FileName = ""
            dlg.CheckFileExists = False
            dlg.ValidateNames = False
            opendlg.ValidateNames = False
            ' Only titles containing "save" in any case get the save dialog, which also takes a
            ' name that does not exist yet. In this class those are the target file picks.
            If InStr(1, sTitle, "save", CompareMethod.Text) <> 0 Then
                ' The dialog result is not checked; on cancel FileName keeps its empty value,
                ' which callers take as a cancel.
                dlg.ShowDialog()
                PickFile = dlg.FileName
            Else
                opendlg.ShowDialog()
                PickFile = opendlg.FileName
            End If
        Catch ex As Exception
            ' Any exception while setting up or showing a dialog returns an empty name, handled
            ' like a cancel.
            PickFile = ""
        Finally
            dlg.Dispose()
            opendlg.Dispose()
        End Try
    End Function



    'return False if the file does not exist
    Function FileExists(ByVal filename As String) As Boolean
        ' Blank or whitespace-only names return False before a FileInfo is built from them.
        If StrComp(filename.Trim(), "") = 0 Then
            Return False
        End If


        Dim fi As System.IO.FileInfo
        fi = New System.IO.FileInfo(filename)
        If fi.Exists = False Then
            Return False
        Else
            Return True
        End If

    End Function
End Class
