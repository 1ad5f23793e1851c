using System;
using Dortarix.QuareVex.General.Serialization.EventValues;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// The ParkServerSpeechEventValue class defines what the PHRASE value in
    /// a ParkServerEvent with SPEECH type contains.
    /// </summary>
    [Serializable]
    public class ParkServerSpeechEventValue : ParkServerEventValue, IParkServerSpeechEventValue
    {
        /// <summary>
        /// Carries the recognised phrase as given; no check on empty or null text is made here.
        /// </summary>
        public ParkServerSpeechEventValue(int interactionLegID, int parkSeq, string phrase) : 
            base(interactionLegID, parkSeq)
        {
            this.phrase = phrase;
        }	

        private readonly string phrase;
        public string PHRASE
        {
			get { return phrase; }
        }	
    }
}
