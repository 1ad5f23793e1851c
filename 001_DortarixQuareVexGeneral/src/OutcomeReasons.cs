/*
 * Outcome reasons such as no answer, busy or voice mail, numbered consecutively from 4100 to 4117.
 * No member is zero, so default(OutcomeReasons) matches none of them.
 */
namespace Dortarix.QuareVex.General
{
	public enum OutcomeReasons
	{
		Unknown				        = 4100,
		NoAnswer			        = 4101,
		Busy				        = 4102,
		Reject				        = 4103,
		InvalidNumber		        = 4104,
		Other				        = 4105,
		Connected			        = 4106,
		LocalError			        = 4107,
		ServiceUnavailable	        = 4108,
		Unauthenticated		        = 4109,
		Cancelled			        = 4110,
		Nuisance			        = 4111,
		Recycled			        = 4112,
		Fax					        = 4113,
		VoiceMail			        = 4114,
		NotReachable		        = 4115,
		Unconditional		        = 4116,
		Handled				        = 4117
	}
}
