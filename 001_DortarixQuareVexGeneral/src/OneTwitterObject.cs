using System;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Base for Twitter objects, as OneFacebookObject is for Facebook ones.
    /// </summary>
    [Serializable]
    public abstract class OneTwitterObject
    {
        public string ID { get; set; }
    }
}
