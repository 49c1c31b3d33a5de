// Stands in for the other half of pdftron's managed pdftron.PDF.PDFDoc (the part that creates and
// releases the native document); it is not that library.
namespace pdftron {
	namespace PDF {
		public partial class PDFDoc
		{
			public unsafe PDFDoc()
			{
				mp_doc = PDFCPP.PDF.PDFDoc.Create();
			}

			~PDFDoc()
			{
				Dispose(false);
			}

			/// <summary>
			/// Releases the native document once and marks this PDFDoc disposed.
			/// </summary>
			protected virtual unsafe void Dispose(bool disposing)
			{
				if (disposed) return;
				if (mp_doc != null)
				{
					PDFCPP.PDF.PDFDoc.Destroy(mp_doc);
					mp_doc = null;
				}
				mp_keep_alive = null;
				disposed = true;
			}
		}
	}
}
