// Stands in for the native PDFNet C++ types that pdftron's managed wrapper holds by pointer
// (PDFCPP.SDF.Doc, PDFCPP.PDF.PDFDoc); it is not that library. A native PDFDoc is a block of
// unmanaged memory holding its SDF Doc.
namespace PDFCPP {
	namespace SDF {
		public struct Doc
		{
		}
	}

	namespace PDF {
		using System.Runtime.InteropServices;

		public unsafe struct PDFDoc
		{
			internal SDF.Doc m_sdfdoc;

			internal static PDFDoc* Create()
			{
				PDFDoc* p = (PDFDoc*)Marshal.AllocHGlobal(sizeof(PDFDoc));
				*p = new PDFDoc();
				return p;
			}

			internal static void Destroy(PDFDoc* p)
			{
				Marshal.FreeHGlobal((System.IntPtr)p);
			}

			internal static SDF.Doc* GetSDFDoc(PDFDoc* p)
			{
				return &p->m_sdfdoc;
			}
		}
	}
}
