/*
 * Maps each interaction leg to an EmailState holding its session ID and two session flags. It
 * implements IInteractionLegList, but only the four-argument Add and the dictionary accessor work;
 * indexing and the single-argument Add throw NotSupportedException.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Serialization
{
    /// <summary>
    /// maintains a list of InteractionLegs and their SessionIDs
    /// </summary>
    [Serializable]
    public class InteractionLegWithSessionIDList : IInteractionLegList
    {
        public InteractionLegWithSessionIDList()
        {
            this.list = new Dictionary<IInteractionLeg, EmailState>();
        }

        public InteractionLegWithSessionIDList(int capacity)
        {
            this.list = new Dictionary<IInteractionLeg, EmailState>(capacity);
        }

        #region IList implementation
        public int Count
        {
            get { return list.Count; }
        }

        /// <summary>
        /// Dictionary.Add throws ArgumentException if the same leg is added twice. InteractionLeg
        /// does not override Equals, so two leg objects with equal IDs count as different keys.
        /// </summary>
        public void Add(IInteractionLeg interactionLeg, int sessionID, bool hasTimedOut, bool sessionIsInDistribution)
        {
            list.Add(interactionLeg, new EmailState
            {
                SessionID = sessionID,
                HasTimedOut = hasTimedOut,
                SessionIsInDistribution = sessionIsInDistribution
            });
        }

        public IInteractionLeg this[int index]
        {
            get { throw new NotSupportedException(); }
            set { throw new NotSupportedException(); }
        }

        public int Add(IInteractionLeg interactionLeg)
        {
            throw new NotSupportedException();
        }
        #endregion

        /// <summary>
        /// Returns the internal dictionary itself, so any change a caller makes also changes this
        /// list and its Count.
        /// </summary>
        public Dictionary<IInteractionLeg, EmailState> GetInteractionAndSessionIDList()
        {
            return this.list;
        }
        #region Data members
        private readonly Dictionary<IInteractionLeg, EmailState> list;
        #endregion
    }


    [Serializable]
    public class EmailState
    {
        public int SessionID;
        public bool HasTimedOut;
        public bool SessionIsInDistribution;
    }
}
