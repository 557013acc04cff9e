/*
 * Makes a lazily created task awaitable directly. The factory runs on the first await or Value
 * read, and later awaits share that same task.
 */
using System;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;

namespace Pelvera.SharePoint.Core.Utilities
{
	public sealed class LazyTask<T> : Lazy<Task<T>>
	{
		public LazyTask(Func<Task<T>> taskFactory) : base(taskFactory)
		{
		}

		public LazyTask(Func<Task<T>> taskFactory, System.Threading.LazyThreadSafetyMode mode) : base(taskFactory, mode)
		{
		}

		public TaskAwaiter<T> GetAwaiter()
		{
			return Value.GetAwaiter();
		}
	}
}
