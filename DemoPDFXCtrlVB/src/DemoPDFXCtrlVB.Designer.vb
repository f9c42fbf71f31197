Imports PDFConverterX

Partial Class DemoPDFXCtrlVB
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdShowConvertPDFAdvancedDialog As System.Windows.Forms.Button
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents cmdShowConvertPDFDialog As System.Windows.Forms.Button
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents rbHTMLOutput As System.Windows.Forms.RadioButton
    Public WithEvents rbTextOutput As System.Windows.Forms.RadioButton
    Public WithEvents cmdPerformConversionItemPDFX As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public MainMenu1 As System.Windows.Forms.MainMenu
    Public WithEvents mnuExit As System.Windows.Forms.MenuItem
    Public WithEvents mnuFile As System.Windows.Forms.MenuItem
    Public WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Public WithEvents mnuRegistration As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents Pdfx2 As PDFConverterX.PDFX
    Friend WithEvents Pdfx1 As PDFConverterX.PDFX
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DemoPDFXCtrlVB))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.cmdShowConvertPDFAdvancedDialog = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.cmdShowConvertPDFDialog = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.rbHTMLOutput = New System.Windows.Forms.RadioButton
        Me.rbTextOutput = New System.Windows.Forms.RadioButton
        Me.cmdPerformConversionItemPDFX = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.mnuRegistration = New System.Windows.Forms.MenuItem
        Me.Pdfx1 = New PDFConverterX.PDFX
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.cmdShowConvertPDFAdvancedDialog)
        Me.Frame3.Controls.Add(Me.Label4)
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(10, 208)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(535, 72)
        Me.Frame3.TabIndex = 10
        Me.Frame3.TabStop = False
        '
        'cmdShowConvertPDFAdvancedDialog
        '
        Me.cmdShowConvertPDFAdvancedDialog.BackColor = System.Drawing.SystemColors.Control
        Me.cmdShowConvertPDFAdvancedDialog.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdShowConvertPDFAdvancedDialog.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdShowConvertPDFAdvancedDialog.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdShowConvertPDFAdvancedDialog.Location = New System.Drawing.Point(9, 24)
        Me.cmdShowConvertPDFAdvancedDialog.Name = "cmdShowConvertPDFAdvancedDialog"
        Me.cmdShowConvertPDFAdvancedDialog.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdShowConvertPDFAdvancedDialog.Size = New System.Drawing.Size(205, 27)
        Me.cmdShowConvertPDFAdvancedDialog.TabIndex = 11
        Me.cmdShowConvertPDFAdvancedDialog.Text = "ShowConvertPDF&AdvancedDialog()"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(220, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(301, 32)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "The ShowConvertPDFAdvancedDialog() method allows your end users to modify the man" & _
            "y text setting parameters."
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.cmdShowConvertPDFDialog)
        Me.Frame2.Controls.Add(Me.Label3)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(10, 130)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(535, 72)
        Me.Frame2.TabIndex = 7
        Me.Frame2.TabStop = False
        '
        'cmdShowConvertPDFDialog
        '
        Me.cmdShowConvertPDFDialog.BackColor = System.Drawing.SystemColors.Control
        Me.cmdShowConvertPDFDialog.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdShowConvertPDFDialog.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdShowConvertPDFDialog.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdShowConvertPDFDialog.Location = New System.Drawing.Point(8, 27)
        Me.cmdShowConvertPDFDialog.Name = "cmdShowConvertPDFDialog"
        Me.cmdShowConvertPDFDialog.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdShowConvertPDFDialog.Size = New System.Drawing.Size(205, 27)
        Me.cmdShowConvertPDFDialog.TabIndex = 8
        Me.cmdShowConvertPDFDialog.Text = "Show&ConvertPDFDialog()"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(218, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(301, 32)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "The ShowConvertPDFDialog() method displays a built in dialog box that can be used" & _
            " for PDF file conversions."
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.rbHTMLOutput)
        Me.Frame1.Controls.Add(Me.rbTextOutput)
        Me.Frame1.Controls.Add(Me.cmdPerformConversionItemPDFX)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(10, 52)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(535, 72)
        Me.Frame1.TabIndex = 2
        Me.Frame1.TabStop = False
        '
        'rbHTMLOutput
        '
        Me.rbHTMLOutput.BackColor = System.Drawing.SystemColors.Control
        Me.rbHTMLOutput.Cursor = System.Windows.Forms.Cursors.Default
        Me.rbHTMLOutput.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbHTMLOutput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbHTMLOutput.Location = New System.Drawing.Point(428, 44)
        Me.rbHTMLOutput.Name = "rbHTMLOutput"
        Me.rbHTMLOutput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbHTMLOutput.Size = New System.Drawing.Size(100, 16)
        Me.rbHTMLOutput.TabIndex = 6
        Me.rbHTMLOutput.TabStop = True
        Me.rbHTMLOutput.Text = "HTML Output"
        '
        'rbTextOutput
        '
        Me.rbTextOutput.BackColor = System.Drawing.SystemColors.Control
        Me.rbTextOutput.Checked = True
        Me.rbTextOutput.Cursor = System.Windows.Forms.Cursors.Default
        Me.rbTextOutput.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbTextOutput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rbTextOutput.Location = New System.Drawing.Point(428, 23)
        Me.rbTextOutput.Name = "rbTextOutput"
        Me.rbTextOutput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rbTextOutput.Size = New System.Drawing.Size(100, 16)
        Me.rbTextOutput.TabIndex = 5
        Me.rbTextOutput.TabStop = True
        Me.rbTextOutput.Text = "Text Output"
        '
        'cmdPerformConversionItemPDFX
        '
        Me.cmdPerformConversionItemPDFX.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPerformConversionItemPDFX.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPerformConversionItemPDFX.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPerformConversionItemPDFX.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPerformConversionItemPDFX.Location = New System.Drawing.Point(10, 27)
        Me.cmdPerformConversionItemPDFX.Name = "cmdPerformConversionItemPDFX"
        Me.cmdPerformConversionItemPDFX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPerformConversionItemPDFX.Size = New System.Drawing.Size(205, 27)
        Me.cmdPerformConversionItemPDFX.TabIndex = 3
        Me.cmdPerformConversionItemPDFX.Text = "&PerformConversionItemPDFX()"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(221, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(200, 32)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "The ConvertPDFToFile() method converts a PDF to a TXT or HTML file. "
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(9, 288)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(544, 37)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Did you download the wrong thing??? If you are not a programmer you would be bett" & _
            "er off downloading and trying 'Convert Doc' which is an application that includes" & _
            " the same (and more) functionality as PDFConverterX."
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(13, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(496, 43)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Thank you for trying PDFConverterX. This demo application is meant to serve as an" & _
            " example of how to use this component.  The methods below excercise this componen" & _
            "t and allow you to see what it can do.  It is strongly encouraged that you also " & _
            "view the source code (included)."
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 0
        Me.mnuExit.Text = "E&xit"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 1
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAbout, Me.mnuRegistration})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 0
        Me.mnuAbout.Text = "&About"
        '
        'mnuRegistration
        '
        Me.mnuRegistration.Index = 1
        Me.mnuRegistration.Text = "&Registration"
        '
        'Pdfx1
        '
        Me.Pdfx1.ErrorString = Nothing
        Me.Pdfx1.FirstPage = 0
        Me.Pdfx1.IgnoreProtect = "True"
        Me.Pdfx1.InputFile = "C:\Program Files\PDFConverterX.pdf"
        Me.Pdfx1.Key = "99999998"
        Me.Pdfx1.LastPage = 0
        Me.Pdfx1.Location = New System.Drawing.Point(512, 16)
        Me.Pdfx1.Name = "Pdfx1"
        Me.Pdfx1.OutputFile = "C:\Program Files\New Text Document.txt"
        Me.Pdfx1.PasswordOwner = ""
        Me.Pdfx1.PasswordUser = ""
        Me.Pdfx1.Size = New System.Drawing.Size(40, 32)
        Me.Pdfx1.StateFileUser = "C:\WINDOWS\PDFCX.INI"
        Me.Pdfx1.TabIndex = 14
        Me.Pdfx1.TargetFileType = 1
        Me.Pdfx1.tsBlockkOverlapSlack = 0.5
        Me.Pdfx1.tsBlockMaxFontSizeRatio = 1.3
        Me.Pdfx1.tsBlockMaxSpacing = 2
        Me.Pdfx1.tsFlowMaxDeltaY = 1
        Me.Pdfx1.tsLineMaxBaselineDelta = 0.1
        Me.Pdfx1.tsLineMaxFontSizeRatio = 1.4
        Me.Pdfx1.tsLineMaxSubscriptDeltaX = 0.2
        Me.Pdfx1.tsLineMaxSubscriptFontSizeRatio = 1.01
        Me.Pdfx1.tsLineMaxSuperscriptDeltaX = 0.2
        Me.Pdfx1.tsLineMaxSuperscriptFontSizeRatio = 1.01
        Me.Pdfx1.tsLineMinDeltaX = -0.5
        Me.Pdfx1.tsLineMinSubscriptFontSizeRatio = 0.4
        Me.Pdfx1.tsLineMinSubscriptOverlap = 0.3
        Me.Pdfx1.tsLineMinSuperscriptFontSizeRatio = 0.4
        Me.Pdfx1.tsLineMinSuperscriptOverlap = 0.3
        Me.Pdfx1.tsLineOverlapSlack = 0.3
        Me.Pdfx1.tsSetDupMaxDeltaX = 0
        Me.Pdfx1.tsSetDupMaxDeltaY = 0.4
        Me.Pdfx1.tsWordDefMaxSpaceWidth = 1.5
        Me.Pdfx1.tsWordDefMinSpaceWidth = 0.09
        Me.Pdfx1.tsWordMaxSpaceWidth = 2
        Me.Pdfx1.tsWordMinSpaceWidth = 0.15
        '
        'DemoPDFXCtrlVB
        '
        Me.AcceptButton = Me.cmdShowConvertPDFDialog
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(556, 321)
        Me.Controls.Add(Me.Pdfx1)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 35)
        Me.Menu = Me.MainMenu1
        Me.Name = "DemoPDFXCtrlVB"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PDFXConverterX Demo"
        Me.Frame3.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
