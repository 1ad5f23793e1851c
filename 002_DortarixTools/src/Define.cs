namespace Dortarix.Tools
{
    public static class Define
    {
        /// <summary>Source name of the product's event log entries.</summary>
        public const string EventSource = "QuareVex";

        /// <summary>Dialling prefix used when a caller gives none.</summary>
        public const string DefaultGlobalPrefix = "";
    }
}
