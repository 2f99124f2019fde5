// Stand-in for PdfiumViewer.PdfDocument: only the members pdf2png calls; PDFium does the loading and rendering.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.CompilerServices;

namespace PdfiumViewer
{
    /// <summary>
    /// A document or page that PDFium cannot load throws IOException carrying PDFium's error number
    /// in this stub, unlike PdfiumViewer, which throws its own PdfException.
    /// </summary>
    public class PdfDocument : IDisposable
    {
        IntPtr _document;

        public int PageCount { get; private set; }

        // Page sizes in points (1/72 inch), as PDFium gives them.
        public IList<SizeF> PageSizes { get; private set; }

        PdfDocument(IntPtr document)
        {
            _document = document;
            PageCount = NativeMethods.FPDF_GetPageCount(document);
            var sizes = new List<SizeF>();
            for (int i = 0; i < PageCount; i++)
            {
                double width, height;
                NativeMethods.FPDF_GetPageSizeByIndex(document, i, out width, out height);
                sizes.Add(new SizeF((float)width, (float)height));
            }
            PageSizes = sizes.AsReadOnly();
        }

        public static PdfDocument Load(string path)
        {
            NativeMethods.Preload();
            return Open(path);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        static PdfDocument Open(string path)
        {
            IntPtr document = NativeMethods.FPDF_LoadDocument(path, null);
            if (document == IntPtr.Zero)
                throw new IOException("PDFium cannot load " + path + " (error " + NativeMethods.FPDF_GetLastError() + ")");
            return new PdfDocument(document);
        }

        public Image Render(int page, int width, int height, float dpiX, float dpiY, bool forPrinting)
        {
            var bitmap = new Bitmap(width, height, PixelFormat.Format32bppArgb);
            bitmap.SetResolution(dpiX, dpiY);
            BitmapData data = bitmap.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.ReadWrite, bitmap.PixelFormat);
            IntPtr pdfPage = NativeMethods.FPDF_LoadPage(_document, page);
            IntPtr pdfBitmap = NativeMethods.FPDFBitmap_CreateEx(width, height, NativeMethods.FPDFBitmap_BGRA, data.Scan0, data.Stride);
            try
            {
                if (pdfPage == IntPtr.Zero)
                    throw new IOException("PDFium cannot load page " + page + " (error " + NativeMethods.FPDF_GetLastError() + ")");
                NativeMethods.FPDFBitmap_FillRect(pdfBitmap, 0, 0, width, height, 0xFFFFFFFF);
                NativeMethods.FPDF_RenderPageBitmap(pdfBitmap, pdfPage, 0, 0, width, height, 0,
                    NativeMethods.FPDF_ANNOT | (forPrinting ? NativeMethods.FPDF_PRINTING : 0));
            }
            finally
            {
                NativeMethods.FPDFBitmap_Destroy(pdfBitmap);
                if (pdfPage != IntPtr.Zero) NativeMethods.FPDF_ClosePage(pdfPage);
                bitmap.UnlockBits(data);
            }
            return bitmap;
        }

        public void Dispose()
        {
            if (_document != IntPtr.Zero)
            {
                NativeMethods.FPDF_CloseDocument(_document);
                _document = IntPtr.Zero;
            }
        }
    }
}
