/*
 * Disposable managed wrapper around a native PDF document pointer, where Close and Dispose call
 * Dispose(true) and suppress finalization.
 */
namespace pdftron {
	namespace PDF {
		using System;
		using System.Runtime.CompilerServices;

		public partial class PDFDoc : IDisposable
		{
			internal unsafe PDFCPP.PDF.PDFDoc* mp_doc;
			internal object mp_keep_alive;
			private bool disposed;

			public void Close()
			{
				Dispose();
			}

			#region IDisposable Members
			public virtual void Dispose()
			{
				Dispose(true);
				GC.SuppressFinalize(this);
			}

			public void __dtor()
			{
				// Unlike Dispose, finalization is suppressed first and false is passed.
				GC.SuppressFinalize(this);
				Dispose(false);
			}
			#endregion
		}
	}
}
