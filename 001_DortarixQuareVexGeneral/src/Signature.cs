/*
 * Holds a named signature with its HTML content as settable properties.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class Signature : ISignature
    {
        public string Name { get; set; }
        public string HTML { get; set; }      
    }
}
