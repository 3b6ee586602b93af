// Stand-in for Spire.PDFViewer (Spire.PdfViewer.Forms) and Spire.PDF (Spire.Pdf, Spire.Pdf.Graphics):
// a PDF renderer, which is not here. PdfDocumentViewer is a plain UserControl that accepts a file and
// draws nothing; Spire.Pdf and Spire.Pdf.Graphics are only declared so that their Imports resolve.
// Written from the callers in NORMENIA.
using System.IO;
using System.Windows.Forms;

namespace Spire.PdfViewer.Forms
{
    public enum ZoomMode
    {
        Default = 0,
    }

    public class PdfDocumentViewer : UserControl
    {
        public ZoomMode ZoomMode { get; set; }
        public int MultiPagesThreshold { get; set; }
        public int Threshold { get; set; }

        /// <summary>Path of the last file loaded (it is not rendered).</summary>
        public string FileName { get; private set; }

        public void LoadFromFile(string filePath)
        {
            if (!File.Exists(filePath))
                throw new FileNotFoundException("File not found.", filePath);
            FileName = filePath;
        }
    }
}

namespace Spire.Pdf
{
    // Only imported by ApplicationUpdater.ProjectImport.vb; no type of it is used.
    internal static class NamespaceMarker { }
}

namespace Spire.Pdf.Graphics
{
    // Only imported by ApplicationUpdater.ProjectImport.vb; no type of it is used.
    internal static class NamespaceMarker { }
}
