/*
 * Converts each page of the PDF named by the last command-line argument into image files with
 * PdfiumViewer. Main reads the -f and -r options, loads the document, renders each page at its
 * size scaled by the ratio, and hands the image to saveImage, which picks the extension and
 * encoder. A one-page document is written under the bare file name, while longer ones get a page
 * suffix.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using PdfiumViewer;
using System.IO;
using System.Globalization;

namespace pdf2png
{
	class Program
	{
		/// <summary>
		/// Any format other than 1 falls back to PNG, so -f 5 writes a .png.
		/// </summary>
		static void saveImage(Image image, string name, int format)
		{
			switch (format)
			{
				case 1: // jpeg
					image.Save(name + ".jpg", ImageFormat.Jpeg);
					break;
				default: // png
					image.Save(name + ".png", ImageFormat.Png);
					break;
			}
		}
		static void Main(string[] args)
		{
			if (args.Length == 0)
			{
				System.Console.WriteLine("Usage : pdf2png <option> <pdf file name>");
				System.Console.WriteLine("\toption");
				System.Console.WriteLine("\t -f 0:png(default), 1:jpeg");
				System.Console.WriteLine("\t -r image ratio(default=1.0)");
				return;
			}

			int imageFormat = 0;
			double imageRatio = 1.0;

			for (int i = 0; i < args.Length; i++ )
			{
				if (args[i] == "-f" && i + 1 < args.Length)
				{
					imageFormat = Int32.Parse(args[i + 1]);
					// Skips the consumed value so it is not tested as an option.
					++i;
				}
				else if (args[i] == "-r" && i + 1 < args.Length)
				{
					imageRatio = Double.Parse(args[i + 1], CultureInfo.InvariantCulture);
				}
			}
			PdfDocument pdfDoc = PdfDocument.Load(args[args.Length - 1]);
			if (pdfDoc == null)
			{
				System.Console.WriteLine("Error : can't load " + args[args.Length - 1]);
				return;
			}
			// The folder part is dropped, so "docs/report.pdf" gives the prefix "report" and
			// output lands in the working directory.
			string outputPrefix = Path.GetFileNameWithoutExtension(args[args.Length - 1]);

			if (pdfDoc.PageCount == 1)
			{
				SizeF pageSize = pdfDoc.PageSizes[0];
				// The width 612 with ratio 0.5 renders as 306 pixels, with fractions truncated.
				Image image = pdfDoc.Render(0, (int)(pageSize.Width * imageRatio), (int)(pageSize.Height * imageRatio), 96.0f, 96.0f, true);
				saveImage(image, outputPrefix, imageFormat);
				image.Dispose();
			}
			else
			{
				for (int pageCount = 0; pageCount < pdfDoc.PageCount; pageCount++)
				{
					SizeF pageSize = pdfDoc.PageSizes[pageCount];
					Image image = pdfDoc.Render(pageCount, (int)(pageSize.Width * imageRatio), (int)(pageSize.Height * imageRatio), 96.0f, 96.0f, true);
					// Pages count from zero, so the first page of report becomes report_000.
					saveImage(image, string.Format("{0}_{1:d3}", outputPrefix, pageCount), imageFormat);
					image.Dispose();
					System.Console.WriteLine(string.Format("{0} / {1} ...", pageCount, pdfDoc.PageCount));
				}
			}
		}
	}
}
