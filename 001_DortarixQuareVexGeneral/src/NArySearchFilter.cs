/*
 * Search filter built from child filters, plus a NeutralOperator flag.
 */
using System.Collections.Generic;
using System.Collections;

namespace Dortarix.QuareVex.General
{
	public interface NArySearchFilter<T> : SearchFilter<T>
	{
		bool NeutralOperator { get; }
		IEnumerable<SearchFilter<T>> SearchFilters { get; }
	}
}
