using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    [Serializable]
    public class ParkServerEventValue : CommonEventValue, IParkServerEventValue
    {    
        /// <summary>
        /// Base for every park-server signal; the leg ID and park sequence together tell which
        /// parked interaction and which park step a signal belongs to.
        /// </summary>
        public ParkServerEventValue(int interactionLegID, int parkSeq)
        {
            this.interactionLegID = interactionLegID;
            this.parkSeq = parkSeq;
        }

        private readonly int interactionLegID;
        /// <summary>
        /// Gets the InteractionLegID property which is the ID of the interaction
        /// </summary>
        /// <returns>
        ///  Integer that represents the ID of the interaction this playback is being done
        /// </returns>
        public int InteractionLegID
        {   
            get { return interactionLegID; }
        }

        private readonly int parkSeq;
        /// <summary>
        /// In some cases when the Interaction is Parked, it waits for the end of the announcement
        /// to send the PLAY_COMPLETE event. As there may be VXML announcements being played back,
        /// we need to have the Park Sequence to know who is the component receiving this event.
        /// </summary>
        /// <returns>
        ///  Integer that represents the ID of the Park Sequence in Vector
        /// </returns>
        public int ParkSeq
        {   
            get { return parkSeq; }
        }
    }
}
