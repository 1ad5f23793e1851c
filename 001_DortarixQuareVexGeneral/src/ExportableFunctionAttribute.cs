using System;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    ///     This is an attribute that can be applied to classes and functions. When this attribute is applied, the fuunction
    ///     exported to the override
    ///     pagecode that you see in the visual designer.
    /// </summary>
    [AttributeUsage(AttributeTargets.Method)]
    public sealed class ExportableFunctionAttribute : Attribute, ICustomAttribute
    {
        /// <summary>
        /// Both fields are readonly and set only in a constructor, so an attribute instance never
        /// changes after reflection creates it.
        /// </summary>
        private readonly string _description;
        private readonly string _category;

        /// <summary>
        ///     Creates an instance of the ExportableFunctionAttribute attribute
        /// </summary>
        /// <param name="description">
        ///     String. The description that will be seen in IntelliSense when the attribute is referenced.
        /// </param>
        public ExportableFunctionAttribute(string description)
        {
            // With this overload the category is never assigned, so Category returns null and
            // callers must treat null as "no category".
            _description = description;
        }

        /// <summary>
        /// Creates an instance of the ExportableFunctionAttribute attribute.
        /// </summary>
        /// <param name="category">String. The category the function is part of.</param>
        /// <param name="description">String. The description that will be seen in IntelliSense when the attribute is referenced.</param>
        public ExportableFunctionAttribute(string category, string description)
        {
            // Argument order is category first, then description, the reverse of the property
            // order; swapping them at a call site still compiles because both are strings.
            _description = description;
            _category = category;
        }

        /// <summary>Returns the description.</summary>
        /// <returns>String. The description that was queried.</returns>
        public string Description
        {
            // Returned as given; a null or empty description passed to the constructor is not
            // replaced or checked.
            get { return _description; }
        }
       

        /// <summary>
        ///     Returns the category that the function belongs to.
        /// </summary>
        public string Category
        {
            get { return _category; }
        }
    }
}
