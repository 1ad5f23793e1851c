/*
 * Filter over T, exposed as a Func<T, bool> predicate delegate.
 */
using System;

namespace Dortarix.QuareVex.General
{
	// Search filter
	public interface SearchFilter<T>
	{
		Func<T, bool> Filter { get; }
	}
}
