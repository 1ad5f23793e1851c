/*
 * Serializable page type that adds a string Name to the inherited ID.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class OneFacebookPage : OneFacebookObject
    {
        public string Name { get; set; }
    }
}
