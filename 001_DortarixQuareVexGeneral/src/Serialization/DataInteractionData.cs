/*
 * Serializable record that carries a single URL value for a data interaction.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization
{
    [Serializable]
    public class DataInteractionData : IDataInteractionData
    {
        public string URL { get; set; }
    }
}
