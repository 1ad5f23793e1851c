/*
 * Data interaction leg carrying a read-only DataInteractionType and URL.
 */
using System;

namespace Dortarix.QuareVex.General
{
    public interface IDataInteraction : IMessage, IInteractionLeg
    {
        DataInteractionType Type { get; }
        string URL { get; }
    }
}
