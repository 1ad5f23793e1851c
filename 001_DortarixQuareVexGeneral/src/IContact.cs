/*
 * Read-only contact person: three name parts, a full name and up to three email addresses.
 */
namespace Dortarix.QuareVex.General
{
    public interface IContact
    {
        string FirstName {get;}
        string MiddleName { get; }
        string Surname { get; }
        string Email { get; }
        string Email2 { get; }
        string Email3 { get; }
        string FullName { get; }
    }

}
