using System;
using Dortarix.QuareVex.General.Serialization.EventValues;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// The ParkServerDTMFEventValue class defines what the DTMF value in
    /// a ParkServerEvent contains.
    /// </summary>
    [Serializable]
    public class ParkServerDTMFEventValue : ParkServerEventValue, IParkServerDTMFEventValue
    {	
        /// <summary>
        /// Carries the keys as a string; it is stored as given, so empty or null reaches receivers
        /// unchanged.
        /// </summary>
        public ParkServerDTMFEventValue( int interactionLegID, int parkSeq, string dtmf ) : 
            base(interactionLegID, parkSeq)
        {		
            this.dtmf = dtmf;
        }
        
        private readonly string dtmf;
        public string DTMF
        {   
			get { return dtmf; }
        }	
    }
}
