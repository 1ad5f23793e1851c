namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Implicit values from zero. QuareVexOnly is the default.
    /// </summary>
    public enum AppAuthenticationType { QuareVexOnly, WindowsOnly, Mixed }
}
