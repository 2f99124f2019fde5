// Stand-in for PdfiumViewer: the PDFium calls it needs, from libpdfium.so (NuGet bblanchon.PDFium.Linux).
// Preload() loads the library for this processor (runtimes/linux-x64 or linux-arm64) by its full path, so the
// [DllImport("pdfium")] lookups below bind to it. Mono binds a DllImport when it compiles the calling method,
// so Preload() must run before any method that calls into PDFium is compiled.
using System;
using System.IO;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace PdfiumViewer
{
    internal static class NativeMethods
    {
        static bool _loaded;

        public static void Preload()
        {
            if (_loaded) return;
            string rid = RuntimeInformation.ProcessArchitecture == Architecture.Arm64 ? "linux-arm64" : "linux-x64";
            string path = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "runtimes", rid, "native", "libpdfium.so");
            if (dlopen(path, RTLD_NOW | RTLD_GLOBAL) == IntPtr.Zero)
                throw new DllNotFoundException(path + ": " + Marshal.PtrToStringAnsi(dlerror()));
            _loaded = true;
            InitLibrary();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        static void InitLibrary()
        {
            FPDF_InitLibrary();
        }

        const int RTLD_NOW = 2, RTLD_GLOBAL = 0x100;
        [DllImport("libdl.so.2")] static extern IntPtr dlopen(string file, int mode);
        [DllImport("libdl.so.2")] static extern IntPtr dlerror();

        public const int FPDF_ANNOT = 0x01, FPDF_PRINTING = 0x800, FPDFBitmap_BGRA = 4;

        [DllImport("pdfium")] static extern void FPDF_InitLibrary();
        [DllImport("pdfium")] public static extern IntPtr FPDF_LoadDocument(string filePath, string password);
        [DllImport("pdfium")] public static extern void FPDF_CloseDocument(IntPtr document);
        [DllImport("pdfium")] public static extern uint FPDF_GetLastError();
        [DllImport("pdfium")] public static extern int FPDF_GetPageCount(IntPtr document);
        [DllImport("pdfium")] public static extern int FPDF_GetPageSizeByIndex(IntPtr document, int index, out double width, out double height);
        [DllImport("pdfium")] public static extern IntPtr FPDF_LoadPage(IntPtr document, int index);
        [DllImport("pdfium")] public static extern void FPDF_ClosePage(IntPtr page);
        [DllImport("pdfium")] public static extern IntPtr FPDFBitmap_CreateEx(int width, int height, int format, IntPtr firstScan, int stride);
        [DllImport("pdfium")] public static extern int FPDFBitmap_FillRect(IntPtr bitmap, int left, int top, int width, int height, uint color);
        [DllImport("pdfium")] public static extern void FPDF_RenderPageBitmap(IntPtr bitmap, IntPtr page, int startX, int startY, int sizeX, int sizeY, int rotate, int flags);
        [DllImport("pdfium")] public static extern void FPDFBitmap_Destroy(IntPtr bitmap);
    }
}
