using System;
using Dortarix.QuareVex.General.Serialization.EventValues;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// The ParkServerInstantMessageEventValue class defines what the MESSAGE value in
    /// a ParkServerEvent with inc message type contains.
    /// </summary>
    [Serializable]
    public class ParkServerInstantMessageEventValue : ParkServerEventValue, IParkServerInstantMessageEventValue
    {
        /// <summary>
        /// Carries the incoming message text as given; null or empty text is passed on without
        /// checks.
        /// </summary>
        public ParkServerInstantMessageEventValue(int interactionLegID, int parkSeq, string message) :
            base(interactionLegID, parkSeq)
        {
            this.message = message;
        }

        private readonly string message;
        public string Message
        {
			get { return message; }
        }	
    }
}
