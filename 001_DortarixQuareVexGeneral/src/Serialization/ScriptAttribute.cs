/*
 * Lets an assembly name script types through repeatable assembly-level attributes, each holding
 * one type name in a public readonly field.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization
{
    /// <summary>
    /// Summary description for ScriptAttribute.
    /// </summary>
    [AttributeUsage(System.AttributeTargets.Assembly, AllowMultiple = true)]
    public sealed class ScriptAttribute : System.Attribute
    {
        public readonly string typeName;

        public ScriptAttribute(String typeName)
        {
            this.typeName = typeName;
        }
    }
}
