/*
 * Call data: ANI and its display name, DNIS, primary and secondary contacts both as
 * ContactNumberDetail arrays and as IContactList, media type and site ID.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
	public interface ICallData
	{
		string ANI { get; }
		string ANIDisplayName { get; }
		string DNIS { get; }
        ContactNumberDetail[] PrimaryContact { get; }
        ContactNumberDetail[] SecondaryContact { get; }
        IContactList BasicPrimaryContact { get; }
        IContactList BasicSecondaryContact { get; }
        InteractionMediaType InteractionMediaType { get; }
        int SiteID { get; }
	}
}
