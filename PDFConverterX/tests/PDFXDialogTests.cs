/*
 * Drives each dialog through the control's own Show methods. Because ShowDialog blocks, each test
 * first registers a WhenOpen callback. The callback fires from the dialog's message loop, edits
 * the fields and closes the form, and the assertions run after the Show method returns.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace PDFConverterX.Tests
{
    /// <summary>The control's dialogs, opened by its own methods and driven once they are up.</summary>
    public class PDFXDialogTests
    {
        /// <summary>Runs act on the first open form of type T once the dialog's message loop idles.</summary>
        private static void WhenOpen<T>(Action<T> act) where T : Form
        {
            EventHandler? onIdle = null;
            onIdle = (sender, e) =>
            {
                T? form = Application.OpenForms.OfType<T>().FirstOrDefault();
                if (form == null)
                    return;
                // Unhooking before act limits the callback to a single run. An idle before the
                // form appears simply returns and waits for the next idle.
                Application.Idle -= onIdle;
                act(form);
            };
            Application.Idle += onIdle;
        }

        [Fact]
        public void ConvertDialogConvertsTheChosenPdf()
        {
            string outputFile = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            PDFX control = new PDFX();
            string status = "";
            WhenOpen<PDFX.ConvertPDFDialog>(dialog =>
            {
                dialog.inputFile.Text = Path.Combine(PDFXTests.DataFolder, "pages.pdf");
                dialog.outputFile.Text = outputFile;
                dialog.htmlOutput.Checked = true;
                // PerformClick runs Convert synchronously, so status holds the result before the
                // dialog closes.
                dialog.convert.PerformClick();
                status = dialog.status.Text;
                dialog.Close();
            });
            control.ShowConvertPDFDialog();

            Assert.Equal("Success", status);
            // The HTML output escapes the ampersand and the angle brackets of the page text.
            Assert.Contains("Page one: alpha &amp; &lt;beta&gt;", File.ReadAllText(outputFile));
            // Store ran on the click, so the HTML choice reached the control.
            Assert.Equal(2, control.TargetFileType);
        }

        [Fact]
        public void AdvancedDialogChangesAreKeptByTheControl()
        {
            PDFX control = new PDFX();
            int count = 0;
            WhenOpen<PDFX.ConvertPDFDialog>(dialog =>
            {
                count = dialog.settings.Count;
                dialog.settings["tsLineMinDeltaX"].Text = "-0.7";
                // Closing triggers Store, so the edited -0.7 reaches the control without any
                // Convert.
                dialog.Close();
            });
            control.ShowConvertPDFAdvancedDialog();
            Assert.Equal(22, count);
            Assert.Equal(-0.7, control.tsLineMinDeltaX);

            string shown = "";
            WhenOpen<PDFX.ConvertPDFDialog>(dialog =>
            {
                shown = dialog.settings["tsLineMinDeltaX"].Text;
                dialog.Close();
            });
            control.ShowConvertPDFAdvancedDialog();
            // The reopened dialog formats the stored value with the invariant culture, which gives
            // back the same text.
            Assert.Equal("-0.7", shown);
        }

        [Fact]
        public void RegistrationKeepsATypedKeyOnlyOnOk()
        {
            PDFX control = new PDFX { Key = "99999998" };
            WhenOpen<PDFX.RegistrationDialog>(dialog =>
            {
                dialog.key.Text = "12345";
                // Clicking OK closes the dialog with DialogResult.OK, so the typed key is stored.
                dialog.ok.PerformClick();
            });
            control.ShowRegistration();
            Assert.Equal("12345", control.Key);

            WhenOpen<PDFX.RegistrationDialog>(dialog =>
            {
                dialog.key.Text = "other";
                // Close returns a result other than OK, so the key stays 12345.
                dialog.Close();
            });
            control.ShowRegistration();
            Assert.Equal("12345", control.Key);
        }
    }
}
