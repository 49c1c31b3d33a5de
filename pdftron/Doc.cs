/*
 * Disposable managed wrapper around a native SDF document pointer; PDFDoc converts to it
 * implicitly, and Close and __dtor lead into Dispose(bool).
 */
namespace pdftron {
	namespace SDF {
		using System;

		public partial class Doc : IDisposable 
		{
			internal unsafe PDFCPP.SDF.Doc* mp_doc;
			internal bool m_owner;
			internal object mp_keep_alive;
			private bool disposed;

			public static implicit operator Doc(PDF.PDFDoc pdfdoc)
			{
				return new Doc(pdfdoc);
			}
			public void Close()
			{
				Dispose();
			}

			public virtual void Dispose()
			{
				Dispose(true);
				GC.SuppressFinalize(this);
			}

			public void __dtor()
			{
				GC.SuppressFinalize(this);
				Dispose(false);
			}

			/// <summary>
			/// Each value is a distinct power of two, so options combine by bitwise OR; 17 means
			/// linearized plus incremental.
			/// </summary>
			public enum SaveOptions : int
			{
				e_linearized = 16,
				e_omit_xref = 8,
				e_hex_strings = 4,
				e_remove_unused = 2,
				e_incremental = 1,
			}
		}
	}
}
