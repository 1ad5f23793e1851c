using System;
using Dortarix.QuareVex.General.Serialization.EventValues;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// The ParkServerRecordStartedEventValue class defines what the FILENAME value in
    /// a ParkServerEvent with RECORD_STARTED type contains.
    /// </summary>
    [Serializable]
    public class ParkServerRecordStartedEventValue : ParkServerEventValue, IParkServerRecordStartedEventValue
    {	
        /// <summary>
        /// Carries the recording file name as given; receivers get whatever path or name the sender
        /// supplied.
        /// </summary>
        public ParkServerRecordStartedEventValue(int interactionLegID, int parkSeq, string fileName) : base(interactionLegID, parkSeq)
        {		
            this.fileName = fileName;
        }	

        private readonly string fileName;
        public string FileName
        {			
			get { return fileName; }
        }	
    }
}
