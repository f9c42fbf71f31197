Option Strict Off
Option Explicit On 

''' <summary>
''' Declares the exports of SII_PDF.DLL and wraps them in ConvertPDFToFile. Each Alias is the
''' stdcall-decorated export name, where the number after @ is the byte count of the arguments. For
''' example, _OpenPDF@20 is five 4-byte values: three string pointers, a BOOL and the handle
''' pointer. Changing a parameter's type or count without matching the export breaks the entry point
''' lookup or the call stack.
''' </summary>
Module modPDFDllInterface
'  ***************************************************************************
'  ***************************************************************************
'  * $Workfile:   modPDFDLLInterface.bas  $
'  *
'  * Summary:  This file contains function declaration for the
'  *           PDF Converter core library, and a helper function.
'  *
'  ***************************************************************************
'  ***************************************************************************


    ' This DLL is original named pdfdll.dll and should be renamed to SII_PDF.DLL
    ' or FOO.DLL for testing.

    ' Decalare Add-in only routines first, these must be before _UnLockDLL

    ' Changed from _SetPassword to _Trigger
    Declare Function pdfTrigger Lib "SII_PDF.DLL" Alias "_Trigger@4" (ByVal sKey As String) As Integer

    ' This call unlocks the core SII PDF DLL - _UnlockDLL
    '
    ' Parameters:
    '    - lKey          : Unlock key.
    Declare Function pdfUnlockDLL Lib "SII_PDF.DLL" Alias "_UnlockDLL@4" (ByVal lKey As Integer) As Integer

    ' This function opens the PDF file sFileName.
    '
    '  Parameters:
    '    - sFileName     : Fully qualified input file (Must be an accessible local file).
    '    - sUserPassword  : Password to decrypt document.
    '    - sOwnerPassword : Password to decrypt document.
    '    - bIgnoreProtect: Ignore all permissions.
    '    - lHandleA     : Returned handle.
    Declare Function pdfOpenPDF Lib "SII_PDF.DLL" Alias "_OpenPDF@20" (ByVal sFileName As String, ByVal bIgnoreProtect As Boolean, ByVal sUserPassword As String, ByVal sOwnerPassword As String, ByRef lHandle As Integer) As Integer


    ' This function closes the PDF file. The pdfHandle is invalid
    ' after this call.
    Declare Function pdfClosePDF Lib "SII_PDF.DLL" Alias "_ClosePDF@4" (ByRef lHandle As Integer) As Integer

    ' This function returns the total number of pages in the PDF file.
    Declare Function pdfGetNumPages Lib "SII_PDF.DLL" Alias "_GetNumPages@4" (ByRef lHandle As Integer) As Integer

    ' This function converts the PDF to a Text file. The output file is
    '  sOutputFile.
    '
    '  Parameters:
    '    - lFirstPage    : First page to convert. This is an index starting at ZERO.
    '                      So to convert the first page, set this parameter to 0.
    '    - lLastPage    : Last page to convert.
    '    - lPDFHandle     : Valid handle to an open PDF file object.
    '    - sOutputFile   : Fully qualified path for output Text file.
    Declare Function pdfConvertPDFToTextFile Lib "SII_PDF.DLL" Alias "_ConvertPDFToTextFile@16" (ByVal lFirstPage As Integer, ByVal lLastPage As Integer, ByRef lPDFHandle As Integer, ByVal sOutputFile As String) As Integer

    ' This function converts the PDF to an HTML file. The output file is 
    ' sOutputFile.
    '
    '  Parameters:
    '    - lFirstPage    : First page to convert. This is an index starting at ZERO.
    '                      So to convert the first page, set this parameter to 0.
    '    - lLastPage    : Last page to convert.
    '    - lPDFHandle     : Valid PDF handle to an open PDF file object.
    '    - sOutputFile   : Fully qualified path for output HTML file.
    Declare Function pdfConvertPDFToHTMLFile Lib "SII_PDF.DLL" Alias "_ConvertPDFToHTMLFile@16" (ByVal lFirstPage As Integer, ByVal lLastPage As Integer, ByRef lPDFHandle As Integer, ByVal sOutputFile As String) As Integer

    ' This function converts the PDF to text. The output text is placed
    ' in sBuffer. The maximum string size is lSize. If the buffer size
    ' is exceeded, a value (>0) is returned.
    '  Parameters:
    '    - lFirstPage    : First page to convert. This is an index starting at ZERO.
    '                      So to convert the first page, set this parameter to 0.
    '    - lLastPage    : Last page to convert.
    '    - lPDFHandle     : Valid PDF handle to an open PDF file object.
    '    - sBuffer       : Output buffer.
    '    - lSize         : Size of the output buffer.

    Declare Function pdfConvertPDFToText Lib "SII_PDF.DLL" Alias "_ConvertPDFToText@20" (ByVal lFirstPage As Integer, ByVal lLastPage As Integer, ByRef lPDFHandle As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)> ByRef sBuffer As String, ByVal lSize As Integer) As Integer

    ' This function converts the PDF to HTML. The output HTML is placed
    ' in sBuffer. The maximum string size is lSize. If the buffer size
    ' is exceeded, a value (>0) is returned.
    '  Parameters:
    '    - lFirstPage    : First page to convert. This is an index starting at ZERO.
    '                      So to convert the first page, set this parameter to 0.
    '    - lLastPage    : Last page to convert.
    '    - lPDFHandle     : Valid PDF handle to an open PDF file object.
    '    - sBuffer       : Output buffer.
    '    - lSize         : Size of the output buffer.
    Declare Function pdfConvertPDFToHTML Lib "SII_PDF.DLL" Alias "_ConvertPDFToHTML@20" (ByVal lFirstPage As Integer, ByVal lLastPage As Integer, ByRef lPDFHandle As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)> ByRef sBuffer As String, ByVal lSize As Integer) As Integer

    ' These routine are used to suppress error messages in the DLL.
    ' If an error occurs an error code string is returned instead
    ' of an error dialog box.
    ' By default the DLL will display error message, to set the
    ' quiet flag to TRUE pass TRUE as the parameter... for example
    ' pdfSetErrQuite(TRUE). Setting the quiet flag to TRUE disables
    ' error dialog message boxes.

    Declare Function pdfGetErrQuiet Lib "SII_PDF.DLL" Alias "_GetErrQuiet@0" () As Integer
    Declare Function pdfSetErrQuiet Lib "SII_PDF.DLL" Alias "_SetErrQuiet@4" (ByVal bErrQuietA As Boolean)


    ' Legacy routine for querying the text encoding. If called, returns the following values:
    '   0 = Windows Latin-1
    '   1 = Adobe Standard
    '   2 = Adobe Expert

    Declare Function pdfGetTextEncoding Lib "SII_PDF.DLL" Alias "_GetTextEncoding@8" (<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)> ByRef sBuffer As String, ByVal lSize As Integer) As Integer


    ' These flag will affect the conversion options. They are defined
    ' as follows:
    '   1) blkOverlapSlack -       percentage that a block can overlap another block
    '                              and not confuse the reading order.
    '   2) flowMaxDeltaY -         Double the slack that affects how the flow is
    '                              built and the lines contained within the flow.
    '   3) blkMaxFontSizeRatio -   Fractions of a font that can be considered for
    '                              a possible block merge. Large point sizes are
    '                              often used for dropped capitals, and other effects.
    '   4) blkMaxSpacing -         Between blocks that can be merged. Normally this
    '                              is zero, however, it may help capture layouts
    '                              separated by a few points.
    '   5) lineMaxSubscriptDeltaX - Maximum subscript spacing for subscripts, this 
    '                              most likely should NOT be changed.
    '   6) lineMaxSuperscriptDeltaX - Maximum superscript spacing for superscripts, 
    '                              this most likely should NOT be changed.
    '   7) lineMinSuperscriptFontSizeRatio - Minimum superscript font size vs the font
    '                              of the tested symbol. This most likely should NOT
    '                              be changed.
    '   8) lineMaxSuperscriptFontSizeRatio - Maximum superscript font size vs the font
    '                              of the tested symbol. This most likely should NOT
    '                              be changed.
    '   9) lineMinSubscriptFontSizeRatio -  Minimum subscript font size vs the font
    '                              of the tested symbol. This most likely should NOT
    '                              be changed.
    '  10) lineMaxSubscriptFontSizeRatio - Maximum subscript font size vs the font
    '                              of the tested symbol. This most likely should NOT
    '                              be changed.
    '  11) lineMinSubscriptOverlap -       Minimum overlap required to associate a subscript
    '                              with a possible previous scripted symbol.
    '  12) lineMinSuperscriptOverlap -     Minimum overlap required to associate a superscript
    '                              with a possible previous scripted symbol.
    '  13) lineMinDeltaX -         Minimum gap between symbols that allow their
    '                              association within the same line.
    '  14) lineOverlapSlack -      Percentage that one symbols can over lap another 
    '                              symbol and be associated within the same line.
    '  15) lineMaxBaselineDelta -  Maximum change in baseline (in points), that
    '                              symbols can have and still be considered within
    '                              the same line.
    '  16) lineMaxFontSizeRatio -  Increase/decrease of font size between neighboring
    '                              symbols without breaking the line.
    '  17) dupMaxDeltaX -          Number of points that may separate multiple transparency
    '                              layers, typically within an image.
    '  18) dupMaxDeltaY -          Same as dupMaxDeltaX only in the Y direction.
    '  19) wordDefMinSpaceWidth -  Minimum width for a space to be considered a white
    '                              space like a tab. 
    '  20) wordDefMaxSpaceWidth -  Maximum space width that can divide words.
    '  21) wordMaxSpaceWidth -     Any white space greater than this will enforce a
    '                              possible word and or line break.
    '  22) wordMinSpaceWidth -     Normally the same or less than wordDefMaxSpaceWidth.
    '
    ' **************************************************************************
    ' * The settings below generally should not be changed.                    *
    ' * Testing has shown them to be optimal but, can be modified for testing  *
    ' * specific documents.                                                    *
    ' **************************************************************************
    Declare Function pdfGetblkOverlapSlack Lib "SII_PDF.DLL" Alias "_GetblkOverlapSlack@0" () As Double
    Declare Sub pdfSetblkOverlapSlack Lib "SII_PDF.DLL" Alias "_SetblkOverlapSlack@8" (ByVal dOverlap As Double)
    Declare Function pdfGetflowMaxDeltaY Lib "SII_PDF.DLL" Alias "_GetflowMaxDeltaY@0" () As Double
    Declare Sub pdfSetflowMaxDeltaY Lib "SII_PDF.DLL" Alias "_SetflowMaxDeltaY@8" (ByVal dMaxVert As Double)
    Declare Function pdfGetblkMaxFontSizeRatio Lib "SII_PDF.DLL" Alias "_GetblkMaxFontSizeRatio@0" () As Double
    Declare Sub pdfSetblkMaxFontSizeRatio Lib "SII_PDF.DLL" Alias "_SetblkMaxFontSizeRatio@8" (ByVal dMaxSize As Double)
    Declare Function pdfGetblkMaxSpacing Lib "SII_PDF.DLL" Alias "_GetblkMaxSpacing@0" () As Double
    Declare Sub pdfSetblkMaxSpacing Lib "SII_PDF.DLL" Alias "_SetblkMaxSpacing@8" (ByVal dMaxSpace As Double)
    Declare Function pdfGetlineMaxSubscriptDeltaX Lib "SII_PDF.DLL" Alias "_GetlineMaxSubscriptDeltaX@0" () As Double
    Declare Sub pdfSetlineMaxSubscriptDeltaX Lib "SII_PDF.DLL" Alias "_SetlineMaxSubscriptDeltaX@8" (ByVal dMaxSub As Double)
    Declare Function pdfGetlineMaxSuperscriptDeltaX Lib "SII_PDF.DLL" Alias "_GetlineMaxSuperscriptDeltaX@0" () As Double
    Declare Sub pdfSetlineMaxSuperscriptDeltaX Lib "SII_PDF.DLL" Alias "_SetlineMaxSuperscriptDeltaX@8" (ByVal dMaxSuper As Double)
    Declare Function pdfGetlineMinSuperscriptFontSizeRatio Lib "SII_PDF.DLL" Alias "_GetlineMinSuperscriptFontSizeRatio@0" () As Double
    Declare Sub pdfSetlineMinSuperscriptFontSizeRatio Lib "SII_PDF.DLL" Alias "_SetlineMinSuperscriptFontSizeRatio@8" (ByVal dSize As Double)
    Declare Function pdfGetlineMaxSuperscriptFontSizeRatio Lib "SII_PDF.DLL" Alias "_GetlineMaxSuperscriptFontSizeRatio@0" () As Double
    Declare Sub pdfSetlineMaxSuperscriptFontSizeRatio Lib "SII_PDF.DLL" Alias "_SetlineMaxSuperscriptFontSizeRatio@8" (ByVal dSize As Double)
    Declare Function pdfGetlineMinSubscriptFontSizeRatio Lib "SII_PDF.DLL" Alias "_GetlineMinSubscriptFontSizeRatio@0" () As Double
    Declare Sub pdfSetlineMinSubscriptFontSizeRatio Lib "SII_PDF.DLL" Alias "_SetlineMinSubscriptFontSizeRatio@8" (ByVal dSize As Double)
    Declare Function pdfGetlineMaxSubscriptFontSizeRatio Lib "SII_PDF.DLL" Alias "_GetlineMaxSubscriptFontSizeRatio@0" () As Double
    Declare Sub pdfSetlineMaxSubscriptFontSizeRatio Lib "SII_PDF.DLL" Alias "_SetlineMaxSubscriptFontSizeRatio@8" (ByVal dSize As Double)
    Declare Function pdfGetlineMinSubscriptOverlap Lib "SII_PDF.DLL" Alias "_GetlineMinSubscriptOverlap@0" () As Double
    Declare Sub pdfSetlineMinSubscriptOverlap Lib "SII_PDF.DLL" Alias "_SetlineMinSubscriptOverlap@8" (ByVal dMinSub As Double)
    Declare Function pdfGetlineMinSuperscriptOverlap Lib "SII_PDF.DLL" Alias "_GetlineMinSuperscriptOverlap@0" () As Double
    Declare Sub pdfSetlineMinSuperscriptOverlap Lib "SII_PDF.DLL" Alias "_SetlineMinSuperscriptOverlap@8" (ByVal dMinSuper As Double)
    Declare Function pdfGetlineMinDeltaX Lib "SII_PDF.DLL" Alias "_GetlineMinDeltaX@0" () As Double
    Declare Sub pdfSetlineMinDeltaX Lib "SII_PDF.DLL" Alias "_SetlineMinDeltaX@8" (ByVal dDeltaX As Double)
    Declare Function pdfGetlineOverlapSlack Lib "SII_PDF.DLL" Alias "_GetlineOverlapSlack@0" () As Double
    Declare Sub pdfSetlineOverlapSlack Lib "SII_PDF.DLL" Alias "_SetlineOverlapSlack@8" (ByVal dOverlap As Double)
    Declare Function pdfGetlineMaxBaselineDelta Lib "SII_PDF.DLL" Alias "_GetlineMaxBaselineDelta@0" () As Double
    Declare Sub pdfSetlineMaxBaselineDelta Lib "SII_PDF.DLL" Alias "_SetlineMaxBaselineDelta@8" (ByVal dMaxBase As Double)
    Declare Function pdfGetlineMaxFontSizeRatio Lib "SII_PDF.DLL" Alias "_GetlineMaxFontSizeRatio@0" () As Double
    Declare Sub pdfSetlineMaxFontSizeRatio Lib "SII_PDF.DLL" Alias "_SetlineMaxFontSizeRatio@8" (ByVal dMaxSize As Double)
    Declare Function pdfGetdupMaxDeltaX Lib "SII_PDF.DLL" Alias "_GetdupMaxDeltaX@0" () As Double
    Declare Sub pdfSetdupMaxDeltaX Lib "SII_PDF.DLL" Alias "_SetdupMaxDeltaX@8" (ByVal dDeltaX As Double)
    Declare Function pdfGetdupMaxDeltaY Lib "SII_PDF.DLL" Alias "_GetdupMaxDeltaY@0" () As Double
    Declare Sub pdfSetdupMaxDeltaY Lib "SII_PDF.DLL" Alias "_SetdupMaxDeltaY@8" (ByVal dDeltaY As Double)
    Declare Function pdfGetwordDefMinSpaceWidth Lib "SII_PDF.DLL" Alias "_GetwordDefMinSpaceWidth@0" () As Double
    Declare Sub pdfSetwordDefMinSpaceWidth Lib "SII_PDF.DLL" Alias "_SetwordDefMinSpaceWidth@8" (ByVal dWidth As Double)
    Declare Function pdfGetwordDefMaxSpaceWidth Lib "SII_PDF.DLL" Alias "_GetwordDefMaxSpaceWidth@0" () As Double
    Declare Sub pdfSetwordDefMaxSpaceWidth Lib "SII_PDF.DLL" Alias "_SetwordDefMaxSpaceWidth@8" (ByVal dWidth As Double)
    Declare Function pdfGetwordMaxSpaceWidth Lib "SII_PDF.DLL" Alias "_GetwordMaxSpaceWidth@0" () As Double
    Declare Sub pdfSetwordMaxSpaceWidth Lib "SII_PDF.DLL" Alias "_SetwordMaxSpaceWidth@8" (ByVal dWidth As Double)
    Declare Function pdfGetwordMinSpaceWidth Lib "SII_PDF.DLL" Alias "_GetwordMinSpaceWidth@0" () As Double
    Declare Sub pdfSetwordMinSpaceWidth Lib "SII_PDF.DLL" Alias "_SetwordMinSpaceWidth@8" (ByVal dWidth As Double)

    Declare Sub pdfSetTextEncoding Lib "SII_PDF.DLL" Alias "_SetTextEncoding@4" (ByVal sEncodingName As String)
    Declare Sub pdfSetblkMaxSortSpacing Lib "SII_PDF.DLL" Alias "_SetblkMaxSortSpacing@8" (ByVal dMaxSpace As Double)
    Declare Function pdfGetblkMaxSortSpacing Lib "SII_PDF.DLL" Alias "_GetblkMaxSortSpacing@0" () As Double


    ''' <summary>
    ''' Opens sInputFile, checks the page range, and writes sOutputFile as text (lTargetFileType 1)
    ''' or HTML (2), then closes the handle. Returns 0 on success or a negative code: -2, -5, -6,
    ''' -7, -8 and -10 for open failures, -9 for bad page arguments, and -11 when conversion fails.
    ''' Only sErr is written back to the caller, and only on failure.
    ''' </summary>
    Function ConvertPDFToFile(ByRef sInputFile As String, ByRef sOutputFile As String, ByRef bIgnoreProtect As Boolean, ByRef sPasswordUser As String, ByRef sPasswordOwner As String, ByRef lFirstPage As Integer, ByRef lLastPage As Integer, ByRef lTargetFileType As Integer, ByRef sErr As String) As Integer
        Dim lNumPages As Integer
        Dim lHandle As Integer
        Dim lErr As Integer
        Dim lRet As Integer


        ' **************************************************************************
        ' * Open Sample file for Testing                                           *
        ' **************************************************************************
        If (bIgnoreProtect) Then
            lErr = pdfOpenPDF(sInputFile, True, sPasswordUser, sPasswordOwner, lHandle)
        Else
            lErr = pdfOpenPDF(sInputFile, False, sPasswordUser, sPasswordOwner, lHandle)
        End If

        ' Maps the open result codes 1 to 6 onto this function's negative return codes. A result
        ' of 0 means the document is open and lHandle holds its handle.
        Select Case lErr
            Case 1
                lRet = -2
                ' Only this message carries the file path, on a new line after vbLf.
                sErr = "PDFCX\OpenPDF: File is invalid or could not open" & vbLf & "  " & sInputFile
            Case 2
                lRet = -5
                sErr = "PDFCX\OpenPDF: Couldn't read the page catalog"
            Case 3
                lRet = -6
                sErr = "PDFCX\OpenPDF: PDF File is damaged"
            Case 4
                lRet = -7
                sErr = "PDFCX\OpenPDF: File is encrypted and password was incorrect or not supplied"
            Case 5
                lRet = -8
                sErr = "PDFCX\OpenPDF: User does not have permission to read"
            Case 6
                sErr = "PDFCX\OpenPDF: Component not unlocked"
                lRet = -10
            Case 0
        End Select
        ' The handle is closed on this early exit as well, before the mapped code is returned.
        If lErr <> 0 Then
            ' pdfClosePDF takes the handle by reference, one 4-byte pointer, hence @4.
            pdfClosePDF(lHandle)
            ConvertPDFToFile = lRet
            Exit Function
        End If

        ' The page count is used only for the range check below.
        lNumPages = pdfGetNumPages(lHandle)

        ' **************************************************************************
        ' * Check arguments                                                        *
        ' **************************************************************************
        If lLastPage >= lNumPages Or lFirstPage < 0 Or lFirstPage > lLastPage Then
            ' Reached when lLastPage is not below the page count (pages count from 0), lFirstPage
            ' is negative, or lFirstPage is above lLastPage. For a 3-page file, lLastPage values 0
            ' to 2 pass.
            lRet = -9
            sErr = "PDFCX: Invalid arguments"
            Call pdfClosePDF(lHandle)
            ConvertPDFToFile = lRet
            Exit Function
        End If

        ' **************************************************************************
        ' * Convert The Page To Text or HTML.                                      *
        ' **************************************************************************
        Select Case lTargetFileType
            Case 1
                ' The handle goes by reference, so the DLL gets a 4-byte pointer to lHandle. With
                ' two 4-byte page numbers and the output path pointer, that makes @16.
                lErr = pdfConvertPDFToTextFile(lFirstPage, lLastPage, lHandle, sOutputFile)
            Case 2
                lErr = pdfConvertPDFToHTMLFile(lFirstPage, lLastPage, lHandle, sOutputFile)
        End Select
        ' The conversion routines signal success with a non-zero result, the reverse of
        ' pdfOpenPDF. If lTargetFileType is neither 1 nor 2, lErr still holds the 0 from the open,
        ' and the result is -11.
        If (lErr = 0) Then
            lRet = -11
            sErr = "PDFCX: Failed to convert"
        Else
            lRet = 0
        End If

        ' Closed after both successful and failed conversions. lHandle is not valid after this
        ' call.
        Call pdfClosePDF(lHandle)

        ConvertPDFToFile = lRet
    End Function
End Module
