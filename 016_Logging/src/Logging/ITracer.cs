using System;

namespace Logging
{
	/// <summary>
	/// Run-Time trace.
	/// </summary>
	public interface ITracer
	{
		/// <summary>
		/// Traces the given action.
		/// </summary>
		/// <param name="action"></param>
		void Trace(Action action);
	}
}
