/*
 * Abstract serializable base class that gives every derived object a string ID.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public abstract class OneFacebookObject
    {
        public string ID { get; set; }
    }
}
