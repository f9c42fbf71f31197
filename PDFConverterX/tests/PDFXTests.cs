/*
 * Exercises the PDFX control: each test builds a control, makes one call and checks return codes,
 * the OnError arguments, ErrorString, the converted text or reloaded settings. Output and settings
 * go to one random temporary path per test instance, and xUnit creates a new instance for each
 * test.
 */
using System;
using System.IO;
using Xunit;

namespace PDFConverterX.Tests
{
    /// <summary>
    /// PDFX.ConvertPDFToFile, the text settings and the OnError event provider, on the core library's
    /// stand-in. pages.pdf has three pages of text; locked.pdf is the same file behind the user password
    /// "user".
    /// </summary>
    public class PDFXTests
    {
        /// <summary>
        /// Test PDFs are read from the folder holding the test assembly, so they must be copied to
        /// the build output.
        /// </summary>
        internal static readonly string DataFolder = Path.GetDirectoryName(typeof(PDFXTests).Assembly.Location)!;
        private readonly string outputFile = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());

        /// <summary>
        /// IgnoreProtect is set here, yet locked.pdf still returns -7 until PasswordUser is set, so
        /// it does not get past a user password.
        /// </summary>
        private PDFX Control(string inputFile) => new PDFX
        {
            InputFile = Path.Combine(DataFolder, inputFile),
            OutputFile = outputFile,
            IgnoreProtect = true,
        };

        [Fact]
        public void FailureRaisesOnErrorWithTheCodeAndMessage()
        {
            PDFX control = Control("missing.pdf");
            PDFX.OnErrorEventArgs? raised = null;
            // The handler stores the arguments so they can be checked after the call, which
            // assumes OnError fires before ConvertPDFToFile returns.
            control.OnError += (sender, e) => raised = e;

            Assert.Equal(-2, control.ConvertPDFToFile());
            Assert.NotNull(raised);
            Assert.Equal(-2, raised!.lErr);
            // The expected message is the fixed prefix, a newline, two spaces, then the full input
            // path.
            Assert.Equal("PDFCX\\OpenPDF: File is invalid or could not open\n  " + control.InputFile, raised.sErr);
            Assert.Equal(raised.sErr, control.ErrorString);
        }

        [Fact]
        public void PasswordUserOpensAProtectedFile()
        {
            PDFX control = Control("locked.pdf");
            Assert.Equal(-7, control.ConvertPDFToFile());

            control.PasswordUser = "user";
            Assert.Equal(0, control.ConvertPDFToFile());
            // After the earlier -7 failure, success must reset ErrorString to empty.
            Assert.Equal("", control.ErrorString);
            // The ampersand and angle brackets are expected unescaped in the output.
            Assert.Contains("Page one: alpha & <beta>", File.ReadAllText(outputFile));
        }

        [Fact]
        public void SavedSettingsLoadBack()
        {
            PDFX control = new PDFX { StateFileUser = outputFile, tsLineMinDeltaX = -0.75, tsWordMaxSpaceWidth = 3.125 };
            Assert.True(control.SaveSettingsUser());

            PDFX other = new PDFX { StateFileUser = outputFile };
            Assert.True(other.LoadSettingsUser());
            Assert.Equal(-0.75, other.tsLineMinDeltaX);
            Assert.Equal(3.125, other.tsWordMaxSpaceWidth);

            // This path runs beneath an existing file, so save and load must both return false
            // rather than throw.
            other.StateFileUser = Path.Combine(outputFile, "missing", "PDFCX.INI");
            Assert.False(other.SaveSettingsUser());
            Assert.False(other.LoadSettingsUser());
        }

        [Fact]
        public void RestoreDefaultTextSettingsPutsTheDefaultsBack()
        {
            PDFX control = new PDFX { tsLineMinDeltaX = 9, tsBlockMaxSpacing = 9, tsWordDefMinSpaceWidth = 9 };
            control.RestoreDefaultTextSettings();
            Assert.Equal(-0.5, control.tsLineMinDeltaX);
            Assert.Equal(2, control.tsBlockMaxSpacing);
            Assert.Equal(0.09, control.tsWordDefMinSpaceWidth);
        }

        [Fact]
        public void RemovingAnOnErrorHandlerNeverAddedDoesNothing()
        {
            // Removing a handler that was never added must not throw, even with a null argument to
            // the provider.
            new __PDFX_EventProvider(null!).remove_OnError((ref int lErr, ref string sErr) => { });
        }
    }
}
