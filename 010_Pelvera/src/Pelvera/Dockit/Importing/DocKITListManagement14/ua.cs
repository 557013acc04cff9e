using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Web.Services;

namespace Pelvera.Dockit.Importing.DocKITListManagement14
{
	[GeneratedCode("System.Web.Services", "4.6.79.0")]
	public delegate void BlockedFileTypesCompletedEventHandler(object sender, BlockedFileTypesCompletedEventArgs e);
}
namespace Pelvera.Dockit.Importing.DocKITListManagement14
{
	[GeneratedCode("System.Web.Services", "4.6.79.0")]
	public delegate void CaptureDocumentSetVersionCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
}
namespace Pelvera.Dockit.Importing.DocKITListManagement14
{
	[GeneratedCode("System.Web.Services", "4.6.79.0")]
	public delegate void MaximumUploadSizeCompletedEventHandler(object sender, MaximumUploadSizeCompletedEventArgs e);
}
namespace Pelvera.Dockit.Importing.DocKITListManagement14
{
	[DebuggerStepThrough, DesignerCategory("code"), GeneratedCode("System.Web.Services", "4.6.79.0")]
	public class BlockedFileTypesCompletedEventArgs : AsyncCompletedEventArgs
	{
		internal BlockedFileTypesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
		{
			this.results = results;
		}

		public string[] Result
		{
			get
			{
				base.RaiseExceptionIfNecessary();
				return (string[])this.results[0];
			}
		}

		private object[] results;
	}
}
namespace Pelvera.Dockit.Importing.DocKITListManagement14
{
	[DesignerCategory("code"), DebuggerStepThrough, GeneratedCode("System.Web.Services", "4.6.79.0")]
	public class MaximumUploadSizeCompletedEventArgs : AsyncCompletedEventArgs
	{
		internal MaximumUploadSizeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
		{
			this.results = results;
		}

		public int Result
		{
			get
			{
				base.RaiseExceptionIfNecessary();
				return (int)this.results[0];
			}
		}

		private object[] results;
	}
}
