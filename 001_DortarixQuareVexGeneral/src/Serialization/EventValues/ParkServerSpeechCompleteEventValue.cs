using System;
using Dortarix.QuareVex.General.Serialization.EventValues;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
	/// <summary>
	/// Serializable IParkServerSpeechCompleteEventValue Interface
	/// </summary>
	///	<remarks>
    /// The ParkServerSpeechCompleteEventValue class defines what the value in
    /// a ParkServerEvent with PLAY_COMPLETE type contains.
	/// </remarks>
	[Serializable]
	public class ParkServerSpeechCompleteEventValue : ParkServerEventValue, IParkServerSpeechCompleteEventValue
	{
        /// <summary>
        /// Adds no data; the type alone marks that speech playback completed for this leg and park
        /// sequence.
        /// </summary>
        public ParkServerSpeechCompleteEventValue(int interactionLegID, int parkSeq) :
            base(interactionLegID, parkSeq)
        {
            
        }
	}
}
