/*
 * Key and value strings of a database parameter that has changed.
 */
namespace Dortarix.QuareVex.General
{
    public interface IDBParameterChangedEventValue
    {
        string Key {get;}
        string Value {get;}
    }
}
