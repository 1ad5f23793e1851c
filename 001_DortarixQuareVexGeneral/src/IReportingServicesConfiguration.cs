/*
 * Read-only connection settings for a reporting server: URL, credentials and domain.
 */
namespace Dortarix.QuareVex.General
{
    public interface IReportingServicesConfiguration
    {

        string URL { get; }

        string Username { get; }

        string Password { get; }

        string Domain { get; }

    }

}
