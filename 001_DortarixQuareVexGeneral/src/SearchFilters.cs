namespace Dortarix.QuareVex.General
{
    using System;
    using System.Collections.Generic;

    // Second copies of SearchFilter and NArySearchFilter; the ones in SearchFilter.cs and
    // NArySearchFilter.cs are built (README).
#if false
    public interface SearchFilter<T>
    {
        Func<T, bool> Filter { get; }
    }

    public interface NArySearchFilter<T> : SearchFilter<T>
    {
        IEnumerable<SearchFilter<T>> SearchFilters { get; }
    }
#endif

    [Serializable]
    public sealed class BoolSearchFilter<T> : SearchFilter<T>
    {
        public static readonly BoolSearchFilter<T> TrueSearchFilter = new BoolSearchFilter<T>(true);
        public static readonly BoolSearchFilter<T> FalseSearchFilter = new BoolSearchFilter<T>(false);

        public bool Value { get; private set; }

        private BoolSearchFilter(bool value)
        {
            Value = value;
        }

        #region Implementation of SearchFilter<T>

        public Func<T, bool> Filter
        {
            get
            {
                return _ => Value;
            }
        }

        #endregion
    }

    [Serializable]
    public abstract class AbstractNArySearchFilter<T> : NArySearchFilter<T>
    {
        protected IList<SearchFilter<T>> searchFilters;

        public abstract bool Compose(bool acum, SearchFilter<T> filter, T item);

        #region NArySearchFilter<T> Members

        public IEnumerable<SearchFilter<T>> SearchFilters
        {
            get
            {
                return searchFilters;
            }
        }

        #endregion

        protected AbstractNArySearchFilter(bool neutralOperator)
        {
            this.NeutralOperator = neutralOperator;
            this.searchFilters = new List<SearchFilter<T>>();
        }

        protected AbstractNArySearchFilter(bool neutralOperator, IList<SearchFilter<T>> searchFilters)
            : this(neutralOperator)
        {
            this.searchFilters = searchFilters;
        }


        public AbstractNArySearchFilter(bool neutralOperator, SearchFilter<T> first, params SearchFilter<T>[] others)
            : this(neutralOperator)
        {
            searchFilters.Add(first);
            foreach (var other in others)
            {
                searchFilters.Add(other);
            }
        }

        public bool NeutralOperator { get; protected set; }

        protected bool Apply(SearchFilter<T> filter, T item) { return filter.Filter(item); }

        #region SearchFilter<T> Members

        public Func<T, bool> Filter
        {
            get
            {
                return x =>
                {
                    bool acum = this.NeutralOperator;

                    foreach (var filter in this.SearchFilters)
                    {
                        acum = this.Compose(acum, filter, x);
                    }

                    return acum;
                };
            }
        }

        #endregion
    }

    [Serializable]
    public sealed class AndSearchFilter<T> : AbstractNArySearchFilter<T>
    {
        public AndSearchFilter(SearchFilter<T> first, SearchFilter<T> second, params SearchFilter<T>[] others)
            : base(true)
        {
            searchFilters.Add(first);
            searchFilters.Add(second);
            foreach (var other in others)
            {
                searchFilters.Add(other);
            }
        }

        #region AbstractNArySearchFilter<T> Members

        public override bool Compose(bool acum, SearchFilter<T> filter, T item)
        {
            return acum && Apply(filter, item);
        }

        #endregion
    }

    [Serializable]
    public sealed class OrSearchFilter<T> : AbstractNArySearchFilter<T>
    {
        public OrSearchFilter(SearchFilter<T> first, SearchFilter<T> second, params SearchFilter<T>[] others)
            : base(false)
        {
            searchFilters.Add(first);
            searchFilters.Add(second);
            foreach (var other in others)
            {
                searchFilters.Add(other);
            }
        }

        #region AbstractNArySearchFilter<T> Members

        public override bool Compose(bool acum, SearchFilter<T> filter, T item)
        {
            return acum || Apply(filter, item);
        }

        #endregion
    }
}
