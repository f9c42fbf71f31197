namespace PDFConverterX
{
    public partial class PDFX
    {
        public void ShowConvertPDFDialog() { }
        public void ShowConvertPDFAdvancedDialog() { }
        public void ShowAbout() { }
        public void ShowRegistration() { }
    }
}
