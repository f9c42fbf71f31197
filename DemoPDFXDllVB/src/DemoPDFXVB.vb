Option Strict Off
Option Explicit On 

Public Class DemoPDFXVB
	''' <summary>
	''' Windows Forms expects its UI thread to run in a single-threaded apartment.
	''' </summary>
	<System.STAThread()> _
	Public Shared Sub Main()
		System.Windows.Forms.Application.Run(New DemoPDFXVB)
	End Sub
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		'Add any initialization after the InitializeComponent() call.
		
		
	End Sub
	
    Private Sub cmdTest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTest.Click
        Dim lErr As Integer
        Dim sErr As String

        Dim lTargetFileType As Integer
        Dim bIgnoreProtect As Boolean

        Dim sInputFile As String
        Dim sOutputFile As String

        Dim sPasswordOwner As String
        Dim sPasswordUser As String

        Dim lFirstPage As Integer
        Dim lLastPage As Integer

        '-- set input parameters
        sInputFile = "C:\tryme\It.pdf"
        sOutputFile = "C:\tryme\It.TXT"
        bIgnoreProtect = True
        sPasswordUser = ""
        sPasswordOwner = ""
        ' Page indexes start at zero, so 0 is the first page. lLastPage must be below the page
        ' count and not below lFirstPage.
        lFirstPage = 0
        lLastPage = 0
        ' 1 writes a text file and 2 an HTML file. Any other value converts nothing and returns
        ' -11.
        lTargetFileType = 1

        '-- call the dll interface routine
        '-- refer to the documentation for more information 
        '-- on using the PDFDLL.DLL low level functions
        lErr = ConvertPDFToFile(sInputFile, sOutputFile, bIgnoreProtect, sPasswordUser, sPasswordOwner, lFirstPage, lLastPage, lTargetFileType, sErr)

        ' Zero is success. Every failure code is negative and comes with sErr set.
        If (lErr = 0) Then
            MessageBox.Show("Success", "PDFConverterX", MessageBoxButtons.OK)
        Else
            MessageBox.Show("Error: " & lErr & " - " & sErr, "PDFConverterX", MessageBoxButtons.OK)
        End If

    End Sub
End Class
