// Stands in for the other half of pdftron's managed pdftron.SDF.Doc (the part that wraps the native
// SDF document of a PDFDoc); it is not that library.
namespace pdftron {
	namespace SDF {
		public partial class Doc
		{
			/// <summary>
			/// The Doc of a PDFDoc: it points into the PDFDoc's native document, does not own it,
			/// and keeps the PDFDoc alive while it is in use.
			/// </summary>
			internal unsafe Doc(PDF.PDFDoc pdfdoc)
			{
				mp_doc = PDFCPP.PDF.PDFDoc.GetSDFDoc(pdfdoc.mp_doc);
				m_owner = false;
				mp_keep_alive = pdfdoc;
			}

			~Doc()
			{
				Dispose(false);
			}

			/// <summary>
			/// Lets go of the native document once (it belongs to the PDFDoc) and marks this Doc disposed.
			/// </summary>
			protected virtual unsafe void Dispose(bool disposing)
			{
				if (disposed) return;
				mp_doc = null;
				mp_keep_alive = null;
				disposed = true;
			}
		}
	}
}
