namespace Dortarix.QuareVex.General.DBChange
{
    /// <summary>
    /// Notifier event types of configuration changes that a TraceClient listens to. They have a
    /// block of their own (4000), apart from the Event enums' blocks.
    /// </summary>
    public enum DBChangeOperation
    {
        UpdateProfile = 4000,
        UpdatePreferences = 4001,
        Dumpering = 4002,
        UpdateTraceMachine = 4003
    }
}
