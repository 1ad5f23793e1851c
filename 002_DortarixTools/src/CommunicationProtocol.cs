namespace Dortarix.Tools
{
    /// <summary>
    /// Protocol of the product's sockets; a member's name is the header sent on the wire.
    /// </summary>
    public enum CommunicationProtocol
    {
        None = 0,
        OneDortarix_2_0 = 1
    }
}
