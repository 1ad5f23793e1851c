using System;
using System.Reflection;
using System.Threading;

namespace Dortarix.Tools
{
    /// <summary>
    /// This class is a wrapper forthe System.Lazy class which does not store exceptions.
    /// </summary>
    public class LazyWithoutExceptionCaching<T>
    {
        /// <summary>
        /// This object contains the "real" instance and is replaced each time a value creation fails.
        /// </summary>
        private System.Lazy<T> _lazy;

        private readonly System.Func<T> _valueFactory;
        private System.Threading.LazyThreadSafetyMode _mode;

        public LazyWithoutExceptionCaching(Func<T> valueFactory, LazyThreadSafetyMode mode)
        {
            _valueFactory = valueFactory;
            _mode = mode;
            _lazy = new Lazy<T>(valueFactory, mode);
        }

        /// <summary>
        /// Constructor with an explicit value factory method.
        /// </summary>
        /// <param name="valueFactory">The value factory method.</param>
        public LazyWithoutExceptionCaching(Func<T> valueFactory)
            : this(valueFactory, LazyThreadSafetyMode.ExecutionAndPublication)
        {
        }

        /// <summary>
        /// Constructor for named types. This uses the default constructor for the type of the specified object and the provided lazy thread safety mode.
        /// </summary>
        /// <param name="mode">The lazy thread safety mode.</param>
        public LazyWithoutExceptionCaching(LazyThreadSafetyMode mode)
        {
            Type t = typeof(T);
            ConstructorInfo ctor = t.GetConstructor(Type.EmptyTypes);
            _valueFactory = () => (T)ctor.Invoke(new object[0]);

            _mode = mode;
            _lazy = new Lazy<T>(_valueFactory, mode);
        }

        /// <summary>
        /// Constructor for named types. This uses the default constructor for the type of the specified object and uses default lazy thread safety mode.
        /// </summary>
        public LazyWithoutExceptionCaching()
            : this(LazyThreadSafetyMode.ExecutionAndPublication)
        {}

        public T Value
        {
            get
            {
                try
                {
                    return _lazy.Value;
                }
                catch (Exception)
                {
                    _lazy = new Lazy<T>(_valueFactory, _mode);
                    throw;
                }
            }
        }

        public bool IsValueCreated
        {
            get { return _lazy.IsValueCreated; }
        }
    }
}
