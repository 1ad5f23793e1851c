namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Kinds of messenger user. ServerManager stands apart at 200.
	/// </summary>
	public enum MessengerUserType
	{
		Default =		100,
		Agent =			101,
		Script =		102,
		ServerManager = 200
	}
}
