// Stands in for the native PDFNet C++ types that pdftron's managed wrapper holds by pointer
// (PDFCPP.SDF.Doc, PDFCPP.PDF.PDFDoc); it is not that library. A native PDFDoc is a block of
// unmanaged memory holding its SDF Doc; OpenCount is the number of native PDFDocs not yet released.
namespace PDFCPP {
	namespace SDF {
		public struct Doc
		{
		}
	}

	namespace PDF {
		using System.Runtime.InteropServices;
		using System.Threading;

		public unsafe struct PDFDoc
		{
			internal SDF.Doc m_sdfdoc;

			private static int s_open_count;

			public static int OpenCount
			{
				get { return s_open_count; }
			}

			internal static PDFDoc* Create()
			{
				PDFDoc* p = (PDFDoc*)Marshal.AllocHGlobal(sizeof(PDFDoc));
				*p = new PDFDoc();
				Interlocked.Increment(ref s_open_count);
				return p;
			}

			internal static void Destroy(PDFDoc* p)
			{
				Marshal.FreeHGlobal((System.IntPtr)p);
				Interlocked.Decrement(ref s_open_count);
			}

			internal static SDF.Doc* GetSDFDoc(PDFDoc* p)
			{
				return &p->m_sdfdoc;
			}
		}
	}
}
