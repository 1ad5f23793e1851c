/*
 * Holds a named template with its HTML content as settable properties.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class Template : ITemplate
    {
        public string Name { get; set; }
        public string HTML { get; set; }
    }
}
