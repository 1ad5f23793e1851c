/*
 * Park server event value for a completed announcement; it adds nothing to the interaction leg ID
 * and park sequence held by ParkServerEventValue, so the type alone marks the event.
 */
using System;
using Dortarix.QuareVex.General.Serialization.EventValues;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
	/// <summary>
	/// Serializable IParkServerAnnouncementCompleteEventValue Interface
	/// </summary>
	[Serializable]
	public class ParkServerAnnouncementCompleteEventValue : ParkServerEventValue, IParkServerAnnouncementCompleteEventValue
	{
        public ParkServerAnnouncementCompleteEventValue(int interactionLegID, int parkSeq) :
            base(interactionLegID, parkSeq)
        {
            
        }
	}
}
