/*
 * Records which interaction a leg belongs to, along with its leg number and media type; all three
 * are read-only after construction.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization
{
	/// <summary>
	/// Summary description for InteractionLeg.
	/// </summary>
	[Serializable]
	public class InteractionLeg : IInteractionLeg
	{
		/// <summary>
		/// When no media type is given, InteractionMediaType.Unknown is used.
		/// </summary>
		public InteractionLeg(int interactionID, int interactionLegID)
			: this(interactionID, interactionLegID, InteractionMediaType.Unknown)
		{
			
		}
		public InteractionLeg(int interactionID, int interactionLegID, InteractionMediaType interactionMediaType)
		{
			this.interactionLegID = interactionLegID;
			this.interactionID = interactionID;
			this.interactionMediaType = interactionMediaType;
		}

		/// <summary>
		/// Leaves both IDs at 0 and the media type at the enum's zero value rather than explicitly
		/// at Unknown.
		/// </summary>
		public InteractionLeg()
		{

		}

		#region Properties
		public int InteractionLegID
		{
			get { return interactionLegID; }
		}
		public int InteractionID
		{
			get { return interactionID; }
		}
		public InteractionMediaType InteractionMediaType
		{
			get { return interactionMediaType; }
		}
		#endregion
		#region Data members
		protected int interactionLegID;
		
		protected int interactionID;
		
		protected InteractionMediaType interactionMediaType;
		#endregion
	}
}
