/*
 * User roles numbered 200 to 202: agent, supervisor and administrator.
 */
namespace Dortarix.QuareVex.General
{
    public enum UserType
    {
        Agent = 200,
        Supervisor = 201,
        Administrator = 202
    }
}
