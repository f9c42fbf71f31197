/*
 * Adds the control's modal dialogs: a conversion form, its advanced variant with one box per text
 * setting, an about box and a key entry form. The conversion form copies its fields back into the
 * control through Store before each Convert and again whenever it closes, so the control keeps
 * what was typed even after Close. All layout is absolute, built with AddRow and DialogButton.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Reflection;
using System.Windows.Forms;

namespace PDFConverterX
{
    public partial class PDFX
    {
        /// <summary>Displays a built in dialog box that can be used for PDF file conversions.</summary>
        public void ShowConvertPDFDialog()
        {
            // ShowDialog blocks the caller until the form closes, and the using block then
            // disposes it.
            using (ConvertPDFDialog dialog = new ConvertPDFDialog(this, false))
                dialog.ShowDialog();
        }

        /// <summary>The same dialog, with the text settings to edit.</summary>
        public void ShowConvertPDFAdvancedDialog()
        {
            using (ConvertPDFDialog dialog = new ConvertPDFDialog(this, true))
                dialog.ShowDialog();
        }

        public void ShowAbout()
        {
            AssemblyName name = typeof(PDFX).Assembly.GetName();
            MessageBox.Show(name.Name + " version " + name.Version, "About " + name.Name);
        }

        /// <summary>Shows Key and lets the user type another; OK stores it, Cancel leaves it.</summary>
        public void ShowRegistration()
        {
            // Cancel, Escape or the close box return a result other than OK, so the typed text is
            // dropped.
            using (RegistrationDialog dialog = new RegistrationDialog(Key))
            {
                if (dialog.ShowDialog() == DialogResult.OK)
                    Key = dialog.key.Text;
            }
        }

        /// <summary>Puts a label and its field on a dialog at (x, y), with an optional button after them.</summary>
        private static void AddRow(Form dialog, string label, Control field, int x, int y, int labelWidth, Button? button = null)
        {
            // The label sits 3 pixels below its field's top edge so the text lines up. An optional
            // button goes 6 pixels to the right of the field.
            dialog.Controls.Add(new Label { Text = label, Location = new Point(x, y + 3), Size = new Size(labelWidth, 20) });
            field.Location = new Point(x + labelWidth, y);
            dialog.Controls.Add(field);
            if (button != null)
            {
                button.Location = new Point(field.Right + 6, y - 1);
                dialog.Controls.Add(button);
            }
        }

        /// <summary>
        /// Each button is 80 by 24. A result other than None makes a click close a modal form with
        /// that result.
        /// </summary>
        private static Button DialogButton(string text, int x, int y, DialogResult result = DialogResult.None) =>
            new Button { Text = text, Location = new Point(x, y), Size = new Size(80, 24), DialogResult = result };

        /// <summary>
        /// Input and output file, text or HTML, and in the advanced form the text settings. They go
        /// back to the control on Convert and when the dialog closes.
        /// </summary>
        internal sealed class ConvertPDFDialog : Form
        {
            private readonly PDFX control;
            internal readonly TextBox inputFile = new TextBox { Width = 300 };
            internal readonly TextBox outputFile = new TextBox { Width = 300 };
            internal readonly RadioButton htmlOutput = new RadioButton { Text = "HTML", Width = 80 };
            internal readonly Button convert;
            internal readonly Label status = new Label();
            internal readonly Dictionary<string, TextBox> settings = new Dictionary<string, TextBox>();

            internal ConvertPDFDialog(PDFX control, bool advanced)
            {
                this.control = control;
                Text = advanced ? "Convert PDF (advanced)" : "Convert PDF";
                FormBorderStyle = FormBorderStyle.FixedDialog;
                MaximizeBox = MinimizeBox = false;
                StartPosition = FormStartPosition.CenterScreen;

                Button browseInput = DialogButton("Browse...", 0, 0);
                browseInput.Click += (s, e) => Browse(new OpenFileDialog { Filter = "PDF File(*.PDF)|*.pdf;*.PDF|All files|*" }, inputFile);
                Button browseOutput = DialogButton("Browse...", 0, 0);
                browseOutput.Click += (s, e) => Browse(new SaveFileDialog(), outputFile);
                AddRow(this, "Input file", inputFile, 12, 12, 80, browseInput);
                AddRow(this, "Output file", outputFile, 12, 40, 80, browseOutput);
                // Any TargetFileType other than 2 shows as Text, and Store then writes 1 back.
                // Both radio buttons sit directly on the form, so checking one clears the other.
                RadioButton textOutput = new RadioButton { Text = "Text", Width = 80, Checked = control.TargetFileType != 2 };
                AddRow(this, "Output type", textOutput, 12, 68, 80);
                htmlOutput.Location = new Point(textOutput.Right, 68);
                htmlOutput.Checked = control.TargetFileType == 2;
                Controls.Add(htmlOutput);
                inputFile.Text = control.InputFile;
                outputFile.Text = control.OutputFile;

                int y = 104;
                if (advanced)
                {
                    PropertyDescriptor[] textSettings = control.TextSettings;
                    for (int i = 0; i < textSettings.Length; i++)
                    {
                        TextBox value = new TextBox { Width = 60, Text = ((double)textSettings[i].GetValue(control)).ToString(CultureInfo.InvariantCulture) };
                        settings.Add(textSettings[i].Name, value);
                        // Settings fill two columns 290 pixels apart, two per row, with rows 26
                        // pixels apart; setting 5 lands in the right column of the third row.
                        AddRow(this, textSettings[i].Name, value, 12 + i % 2 * 290, y + i / 2 * 26, 220);
                    }
                    // An odd count rounds the row count up. With 22 settings there are 11 rows, so
                    // y moves from 104 to 398.
                    y += (textSettings.Length + 1) / 2 * 26 + 8;
                }

                convert = DialogButton("Convert", 12, y);
                convert.Click += (s, e) => Convert();
                Button close = DialogButton("Close", 98, y, DialogResult.Cancel);
                // In the basic form the buttons sit at 104 and the height is 168. The status label
                // below the buttons wraps within 30 pixels.
                ClientSize = new Size(advanced ? 594 : 490, y + 64);
                status.Bounds = new Rectangle(12, y + 30, ClientSize.Width - 24, 30);
                Controls.AddRange(new Control[] { convert, close, status });
                AcceptButton = convert;
                CancelButton = close;
            }

            private void Browse(FileDialog picker, TextBox file)
            {
                // This disposes the picker that the click handler created. The current text seeds
                // the picker's file name.
                using (picker)
                {
                    picker.FileName = file.Text;
                    if (picker.ShowDialog(this) == DialogResult.OK)
                        file.Text = picker.FileName;
                }
            }

            private void Store()
            {
                control.InputFile = inputFile.Text;
                control.OutputFile = outputFile.Text;
                control.TargetFileType = htmlOutput.Checked ? 2 : 1;
                PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(control);
                foreach (KeyValuePair<string, TextBox> setting in settings)
                {
                    // Text that does not parse as an invariant-culture number leaves the control's
                    // value unchanged, with no message. Signs and exponents are accepted.
                    if (double.TryParse(setting.Value.Text, NumberStyles.Float, CultureInfo.InvariantCulture, out double value))
                        properties[setting.Key].SetValue(control, value);
                }
            }

            private void Convert()
            {
                // Store runs first, so the conversion uses exactly what the form shows.
                Store();
                status.Text = control.ConvertPDFToFile() == 0 ? "Success" : control.ErrorString;
            }

            protected override void OnFormClosing(FormClosingEventArgs e)
            {
                // Storing here means Close, Escape and the close box all keep the edits, not only
                // Convert.
                Store();
                base.OnFormClosing(e);
            }
        }

        internal sealed class RegistrationDialog : Form
        {
            internal readonly TextBox key = new TextBox { Width = 200 };
            /// <summary>
            /// DialogResult.OK makes a click close the form and return OK from ShowDialog, which is
            /// what ShowRegistration checks.
            /// </summary>
            internal readonly Button ok = DialogButton("OK", 12, 44, DialogResult.OK);

            internal RegistrationDialog(string currentKey)
            {
                Text = "Registration";
                FormBorderStyle = FormBorderStyle.FixedDialog;
                MaximizeBox = MinimizeBox = false;
                StartPosition = FormStartPosition.CenterScreen;
                key.Text = currentKey;
                AddRow(this, "Key", key, 12, 12, 60);
                Button cancel = DialogButton("Cancel", 98, 44, DialogResult.Cancel);
                Controls.AddRange(new Control[] { ok, cancel });
                AcceptButton = ok;
                CancelButton = cancel;
                ClientSize = new Size(284, 80);
            }
        }
    }
}
