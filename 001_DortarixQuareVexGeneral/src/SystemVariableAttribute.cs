using System;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    ///     This is an attribute that can be applied to classes and properties. When applied, the functions will be exported to
    ///     the visual designer's list of global variables.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public sealed class SystemVariableAttribute : Attribute, ICustomAttribute
    {
        /// <summary>
        /// Readonly fields set only in a constructor keep each attribute instance unchanged once
        /// created.
        /// </summary>
        private readonly string _description;
        private readonly string _category;

        /// <summary>
        ///     Creates an instance of the SystemVariableAttribute variable.
        /// </summary>
        /// <param name="description">
        ///     String. The description that will be seen in IntelliSense when the attribute is referenced.
        /// </param>
        public SystemVariableAttribute(string description)
        {
            // With this overload the category stays null, so Category returns null rather than an
            // empty string.
            _description = description;
        }

        /// <summary>
        /// Creates an isnatnce of the SystemVariableAttribute class.
        /// </summary>
        /// <param name="category">String.  The category the variable belongs to; NOW, or YESTERDAY, or SECONDAGO, etc..</param>
        /// <param name="description">String.  The description that will be seen in IntelliSense if the attribute is referenced.</param>
        public SystemVariableAttribute(string category, string description)
        {
            // Argument order is category first, then description; both are strings, so swapped
            // arguments still compile.
            _category = category;
            _description = description;
        }

        /// <summary>Returns the description.</summary>
        /// <returns>String. The description that was queried.</returns>
        public string Description
        {
            get { return _description; }
        }

        /// <summary>
        /// Null whenever the one-argument constructor was used.
        /// </summary>
        public string Category
        {
            get { return _category; }
        }
    }
}
