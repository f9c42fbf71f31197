/*
 * Wraps the native SII_PDF.DLL as a WinForms control that turns a range of PDF pages into a text
 * or HTML file. Twenty-two double text settings carry DefaultValue attributes. TextSettings finds
 * them by reflection, so construction, RestoreDefaultTextSettings, the save and load pair and the
 * advanced dialog all walk the same sorted list. ConvertPDFToFile first pushes every setting into
 * the library. It then opens the input, checks the page range, converts and closes the handle.
 * Each failure becomes a negative code, which is stored in ErrorString and raised through OnError.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace PDFConverterX
{
    /// <summary>
    /// The PDF Converter control that a form places: _PDFX run on the core library SII_PDF.DLL.
    /// PDFXClass is its COM import; this is the class the program creates.
    /// </summary>
    public partial class PDFX : UserControl, _PDFX
    {
        /// <summary>The code and message of a failed ConvertPDFToFile.</summary>
        public class OnErrorEventArgs : EventArgs
        {
            public int lErr;
            public string sErr;

            public OnErrorEventArgs(int lErr, string sErr)
            {
                this.lErr = lErr;
                this.sErr = sErr;
            }
        }

        /// <summary>Raised by ConvertPDFToFile when it fails.</summary>
        public event EventHandler<OnErrorEventArgs>? OnError;

        /// <summary>
        /// Without this call every ts property would start at 0, because a DefaultValue attribute
        /// only describes a default. ResetValue is what copies it into the property.
        /// </summary>
        public PDFX()
        {
            RestoreDefaultTextSettings();
        }

        /// <summary>The last ConvertPDFToFile's message, empty after a success.</summary>
        public string ErrorString { get; set; } = "";
        /// <summary>
        /// FirstPage and LastPage start at 0 and go to the library unchanged. ConvertPDFToFile
        /// accepts them only when 0 &lt;= FirstPage &lt;= LastPage and LastPage is below the page
        /// count.
        /// </summary>
        public int FirstPage { get; set; }
        public bool IgnoreProtect { get; set; }
        public string InputFile { get; set; } = "";
        /// <summary>
        /// In the code shown, only ShowRegistration reads and writes this. ConvertPDFToFile does
        /// not pass it to the library.
        /// </summary>
        public string Key { get; set; } = "";
        public int LastPage { get; set; }
        public string OutputFile { get; set; } = "";
        public string PasswordOwner { get; set; } = "";
        public string PasswordUser { get; set; } = "";
        /// <summary>The file that SaveSettingsUser and LoadSettingsUser write and read.</summary>
        public string StateFileUser { get; set; } = "";
        /// <summary>1 writes a text file, 2 an HTML file.</summary>
        public int TargetFileType { get; set; } = 1;

        // The text settings of the core library; the defaults are the ones it is tuned for.
        [DefaultValue(0.5)] public double tsBlockkOverlapSlack { get; set; }
        [DefaultValue(1.3)] public double tsBlockMaxFontSizeRatio { get; set; }
        [DefaultValue(2.0)] public double tsBlockMaxSpacing { get; set; }
        [DefaultValue(1.0)] public double tsFlowMaxDeltaY { get; set; }
        [DefaultValue(0.1)] public double tsLineMaxBaselineDelta { get; set; }
        [DefaultValue(1.4)] public double tsLineMaxFontSizeRatio { get; set; }
        [DefaultValue(0.2)] public double tsLineMaxSubscriptDeltaX { get; set; }
        [DefaultValue(1.01)] public double tsLineMaxSubscriptFontSizeRatio { get; set; }
        [DefaultValue(0.2)] public double tsLineMaxSuperscriptDeltaX { get; set; }
        [DefaultValue(1.01)] public double tsLineMaxSuperscriptFontSizeRatio { get; set; }
        /// <summary>
        /// This is the only negative default. Save, load and the dialog all accept a leading sign,
        /// so it round-trips as -0.5.
        /// </summary>
        [DefaultValue(-0.5)] public double tsLineMinDeltaX { get; set; }
        [DefaultValue(0.4)] public double tsLineMinSubscriptFontSizeRatio { get; set; }
        [DefaultValue(0.3)] public double tsLineMinSubscriptOverlap { get; set; }
        [DefaultValue(0.4)] public double tsLineMinSuperscriptFontSizeRatio { get; set; }
        [DefaultValue(0.3)] public double tsLineMinSuperscriptOverlap { get; set; }
        [DefaultValue(0.3)] public double tsLineOverlapSlack { get; set; }
        [DefaultValue(0.0)] public double tsSetDupMaxDeltaX { get; set; }
        [DefaultValue(0.4)] public double tsSetDupMaxDeltaY { get; set; }
        [DefaultValue(1.5)] public double tsWordDefMaxSpaceWidth { get; set; }
        [DefaultValue(0.09)] public double tsWordDefMinSpaceWidth { get; set; }
        [DefaultValue(2.0)] public double tsWordMaxSpaceWidth { get; set; }
        [DefaultValue(0.15)] public double tsWordMinSpaceWidth { get; set; }

        /// <summary>The 22 text settings, the properties whose names start with "ts", by name.</summary>
        internal PropertyDescriptor[] TextSettings =>
            TypeDescriptor.GetProperties(this).Cast<PropertyDescriptor>()
                .Where(p => p.Name.StartsWith("ts", StringComparison.Ordinal)).OrderBy(p => p.Name).ToArray();

        /// <summary>
        /// Each ts property goes back to its DefaultValue through ResetValue, so any new setting
        /// needs that attribute before it can be reset.
        /// </summary>
        public void RestoreDefaultTextSettings()
        {
            foreach (PropertyDescriptor setting in TextSettings)
            {
                setting.ResetValue(this);
            }
        }

        /// <summary>Writes the text settings to StateFileUser, a line "name=value" each.</summary>
        public bool SaveSettingsUser()
        {
            // Only the listed I/O, access and path errors become false. An empty StateFileUser
            // ends here as an ArgumentException. Any other exception propagates to the caller.
            try
            {
                // Values use the round-trip format and the invariant culture, so LoadSettingsUser
                // parses back the same double whatever the locale. At its default, tsLineMinDeltaX
                // is written as the line tsLineMinDeltaX=-0.5. An existing file is overwritten.
                File.WriteAllLines(StateFileUser, TextSettings.Select(p =>
                    p.Name + "=" + ((double)p.GetValue(this)).ToString("R", CultureInfo.InvariantCulture)));
                return true;
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is ArgumentException || e is NotSupportedException)
            {
                return false;
            }
        }

        /// <summary>Reads back the text settings that SaveSettingsUser wrote.</summary>
        public bool LoadSettingsUser()
        {
            try
            {
                // The settings are wrapped in a collection only so that Find can look up each
                // name. Find is called case-sensitive here.
                PropertyDescriptorCollection settings = new PropertyDescriptorCollection(TextSettings);
                foreach (string line in File.ReadAllLines(StateFileUser))
                {
                    // The line is split at the first '=' only. A line with no '=', including a
                    // blank line, gives a single element, so pair[1] throws
                    // IndexOutOfRangeException and the method returns false.
                    string[] pair = line.Split(new[] { '=' }, 2);
                    // For an unknown name, Find returns null and the null-conditional call skips
                    // the whole SetValue, parse included, so the line is ignored. Settings already
                    // applied before a failing line stay applied.
                    settings.Find(pair[0].Trim(), false)?.SetValue(this, double.Parse(pair[1], CultureInfo.InvariantCulture));
                }
                return true;
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException || e is ArgumentException
                || e is NotSupportedException || e is FormatException || e is IndexOutOfRangeException)
            {
                // A missing file, a bad number or a line without '=' all end as false here.
                return false;
            }
        }

        /// <summary>
        /// Converts pages FirstPage to LastPage of InputFile into OutputFile, as text (TargetFileType 1)
        /// or HTML (2). Returns 0, or the negative code of modPDFDllInterface.ConvertPDFToFile, whose
        /// message goes to ErrorString and, with the code, to OnError.
        /// </summary>
        public int ConvertPDFToFile()
        {
            // OpenPDF fills handle, and every later call on the same document receives it by
            // reference.
            int handle = 0;
            int ret = 0;
            string err = "";
            // The setters take no handle, so the current values are pushed into the library before
            // each conversion rather than when a property changes.
            ApplyTextSettings();

            int lErr = SII_PDF.OpenPDF(InputFile, IgnoreProtect, PasswordUser, PasswordOwner, ref handle);
            // OpenPDF's codes 1 to 6 map to the control's negative results; for example, 4 becomes
            // -7 with the password message. Any nonzero code skips the page check and the
            // conversion.
            switch (lErr)
            {
                case 1:
                    ret = -2;
                    err = "PDFCX\\OpenPDF: File is invalid or could not open\n  " + InputFile;
                    break;
                case 2:
                    ret = -5;
                    err = "PDFCX\\OpenPDF: Couldn't read the page catalog";
                    break;
                case 3:
                    ret = -6;
                    err = "PDFCX\\OpenPDF: PDF File is damaged";
                    break;
                case 4:
                    ret = -7;
                    err = "PDFCX\\OpenPDF: File is encrypted and password was incorrect or not supplied";
                    break;
                case 5:
                    ret = -8;
                    err = "PDFCX\\OpenPDF: User does not have permission to read";
                    break;
                case 6:
                    ret = -10;
                    err = "PDFCX\\OpenPDF: Component not unlocked";
                    break;
            }
            if (lErr == 0)
            {
                // If GetNumPages returns 3, FirstPage 0 with LastPage 2 passes. LastPage 3, a
                // negative FirstPage or a FirstPage above LastPage each give -9.
                if (LastPage >= SII_PDF.GetNumPages(ref handle) || FirstPage < 0 || FirstPage > LastPage)
                {
                    ret = -9;
                    err = "PDFCX: Invalid arguments";
                }
                else
                {
                    // A TargetFileType other than 1 or 2 calls neither converter, so lErr stays 0
                    // and the result is -11.
                    if (TargetFileType == 1)
                        lErr = SII_PDF.ConvertPDFToTextFile(FirstPage, LastPage, ref handle, OutputFile);
                    else if (TargetFileType == 2)
                        lErr = SII_PDF.ConvertPDFToHTMLFile(FirstPage, LastPage, ref handle, OutputFile);
                    // At this point lErr holds the converter's result, and 0 from a converter
                    // means failure, the opposite of OpenPDF's convention.
                    if (lErr == 0)
                    {
                        ret = -11;
                        err = "PDFCX: Failed to convert";
                    }
                }
            }
            // This line is reached on every path, including a failed open and an invalid page
            // range.
            SII_PDF.ClosePDF(ref handle);

            // ErrorString is overwritten on every call, so a success clears the previous message.
            ErrorString = err;
            // Subscribers hear only about failures. The event runs on the calling thread before
            // the code is returned.
            if (ret != 0)
                OnError?.Invoke(this, new OnErrorEventArgs(ret, err));
            return ret;
        }

        /// <summary>
        /// Each ts property is paired with its library setter by hand. A new ts property is saved,
        /// loaded and shown by the dialog automatically, but it reaches the library only if a line
        /// is added here.
        /// </summary>
        private void ApplyTextSettings()
        {
            SII_PDF.SetblkOverlapSlack(tsBlockkOverlapSlack);
            SII_PDF.SetblkMaxFontSizeRatio(tsBlockMaxFontSizeRatio);
            SII_PDF.SetblkMaxSpacing(tsBlockMaxSpacing);
            SII_PDF.SetflowMaxDeltaY(tsFlowMaxDeltaY);
            SII_PDF.SetlineMaxBaselineDelta(tsLineMaxBaselineDelta);
            SII_PDF.SetlineMaxFontSizeRatio(tsLineMaxFontSizeRatio);
            SII_PDF.SetlineMaxSubscriptDeltaX(tsLineMaxSubscriptDeltaX);
            SII_PDF.SetlineMaxSubscriptFontSizeRatio(tsLineMaxSubscriptFontSizeRatio);
            SII_PDF.SetlineMaxSuperscriptDeltaX(tsLineMaxSuperscriptDeltaX);
            SII_PDF.SetlineMaxSuperscriptFontSizeRatio(tsLineMaxSuperscriptFontSizeRatio);
            SII_PDF.SetlineMinDeltaX(tsLineMinDeltaX);
            SII_PDF.SetlineMinSubscriptFontSizeRatio(tsLineMinSubscriptFontSizeRatio);
            SII_PDF.SetlineMinSubscriptOverlap(tsLineMinSubscriptOverlap);
            SII_PDF.SetlineMinSuperscriptFontSizeRatio(tsLineMinSuperscriptFontSizeRatio);
            SII_PDF.SetlineMinSuperscriptOverlap(tsLineMinSuperscriptOverlap);
            SII_PDF.SetlineOverlapSlack(tsLineOverlapSlack);
            SII_PDF.SetdupMaxDeltaX(tsSetDupMaxDeltaX);
            SII_PDF.SetdupMaxDeltaY(tsSetDupMaxDeltaY);
            SII_PDF.SetwordDefMaxSpaceWidth(tsWordDefMaxSpaceWidth);
            SII_PDF.SetwordDefMinSpaceWidth(tsWordDefMinSpaceWidth);
            SII_PDF.SetwordMaxSpaceWidth(tsWordMaxSpaceWidth);
            SII_PDF.SetwordMinSpaceWidth(tsWordMinSpaceWidth);
        }

        /// <summary>The exports of the core library that the control calls.</summary>
        private static class SII_PDF
        {
            /// <summary>
            /// Each entry point uses the stdcall decorated name, whose number after @ is the byte
            /// size of the arguments: 20 for OpenPDF's five 4-byte values and 8 for each setter's
            /// double. Changing a signature means changing that suffix too.
            /// </summary>
            private const string Dll = "SII_PDF.DLL";

            [DllImport(Dll, EntryPoint = "_OpenPDF@20")]
            internal static extern int OpenPDF(string sFileName, bool bIgnoreProtect, string sUserPassword, string sOwnerPassword, ref int lHandle);
            [DllImport(Dll, EntryPoint = "_ClosePDF@4")]
            internal static extern int ClosePDF(ref int lHandle);
            [DllImport(Dll, EntryPoint = "_GetNumPages@4")]
            internal static extern int GetNumPages(ref int lHandle);
            [DllImport(Dll, EntryPoint = "_ConvertPDFToTextFile@16")]
            internal static extern int ConvertPDFToTextFile(int lFirstPage, int lLastPage, ref int lPDFHandle, string sOutputFile);
            [DllImport(Dll, EntryPoint = "_ConvertPDFToHTMLFile@16")]
            internal static extern int ConvertPDFToHTMLFile(int lFirstPage, int lLastPage, ref int lPDFHandle, string sOutputFile);

            [DllImport(Dll, EntryPoint = "_SetblkOverlapSlack@8")] internal static extern void SetblkOverlapSlack(double d);
            [DllImport(Dll, EntryPoint = "_SetblkMaxFontSizeRatio@8")] internal static extern void SetblkMaxFontSizeRatio(double d);
            [DllImport(Dll, EntryPoint = "_SetblkMaxSpacing@8")] internal static extern void SetblkMaxSpacing(double d);
            [DllImport(Dll, EntryPoint = "_SetflowMaxDeltaY@8")] internal static extern void SetflowMaxDeltaY(double d);
            [DllImport(Dll, EntryPoint = "_SetlineMaxBaselineDelta@8")] internal static extern void SetlineMaxBaselineDelta(double d);
            [DllImport(Dll, EntryPoint = "_SetlineMaxFontSizeRatio@8")] internal static extern void SetlineMaxFontSizeRatio(double d);
            [DllImport(Dll, EntryPoint = "_SetlineMaxSubscriptDeltaX@8")] internal static extern void SetlineMaxSubscriptDeltaX(double d);
            [DllImport(Dll, EntryPoint = "_SetlineMaxSubscriptFontSizeRatio@8")] internal static extern void SetlineMaxSubscriptFontSizeRatio(double d);
            [DllImport(Dll, EntryPoint = "_SetlineMaxSuperscriptDeltaX@8")] internal static extern void SetlineMaxSuperscriptDeltaX(double d);
            [DllImport(Dll, EntryPoint = "_SetlineMaxSuperscriptFontSizeRatio@8")] internal static extern void SetlineMaxSuperscriptFontSizeRatio(double d);
            [DllImport(Dll, EntryPoint = "_SetlineMinDeltaX@8")] internal static extern void SetlineMinDeltaX(double d);
            [DllImport(Dll, EntryPoint = "_SetlineMinSubscriptFontSizeRatio@8")] internal static extern void SetlineMinSubscriptFontSizeRatio(double d);
            [DllImport(Dll, EntryPoint = "_SetlineMinSubscriptOverlap@8")] internal static extern void SetlineMinSubscriptOverlap(double d);
            [DllImport(Dll, EntryPoint = "_SetlineMinSuperscriptFontSizeRatio@8")] internal static extern void SetlineMinSuperscriptFontSizeRatio(double d);
            [DllImport(Dll, EntryPoint = "_SetlineMinSuperscriptOverlap@8")] internal static extern void SetlineMinSuperscriptOverlap(double d);
            [DllImport(Dll, EntryPoint = "_SetlineOverlapSlack@8")] internal static extern void SetlineOverlapSlack(double d);
            [DllImport(Dll, EntryPoint = "_SetdupMaxDeltaX@8")] internal static extern void SetdupMaxDeltaX(double d);
            [DllImport(Dll, EntryPoint = "_SetdupMaxDeltaY@8")] internal static extern void SetdupMaxDeltaY(double d);
            [DllImport(Dll, EntryPoint = "_SetwordDefMaxSpaceWidth@8")] internal static extern void SetwordDefMaxSpaceWidth(double d);
            [DllImport(Dll, EntryPoint = "_SetwordDefMinSpaceWidth@8")] internal static extern void SetwordDefMinSpaceWidth(double d);
            [DllImport(Dll, EntryPoint = "_SetwordMaxSpaceWidth@8")] internal static extern void SetwordMaxSpaceWidth(double d);
            [DllImport(Dll, EntryPoint = "_SetwordMinSpaceWidth@8")] internal static extern void SetwordMinSpaceWidth(double d);
        }
    }
}
