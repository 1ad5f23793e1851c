namespace Dortarix.DB
{
    /// <summary>
    /// Sub-components a configuration change is addressed to, sent as the event context.
    /// </summary>
    public enum SubComponentID
    {
        AllMachines = 0
    }
}
