namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Interface implemented if your class wants to directly bypass notifications receiving via call-back
    /// The runtime will then call the method below instead
    /// </summary>
    public interface IInternalNotifierReceiver
    {
        /// <summary>
        /// Called for every notification instead of the callback, as the existing summary says.
        /// </summary>
        void OnAnyNotification(object sender, NotifierServiceEventArgs e);
    }
}
