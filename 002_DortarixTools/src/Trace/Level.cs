namespace Dortarix.Tools.Trace
{
    /// <summary>
    /// Trace levels, ordered: a lower value is more severe. A line is written when its level is
    /// not above the configured one. The other members are the spellings the callers use.
    /// </summary>
    public enum Level
    {
        Off = 700,
        None = Off,

        Error = 701,
        ERROR = Error,
        error = Error,
        Exception = Error,
        EXCEPTION = Error,

        Warning = 702,
        WARNING = Warning,
        WARN = Warning,
        warning = Warning,

        Info = 703,
        INFO = Info,
        info = Info,
        Information = Info,
        INFORMATION = Info,

        Verbose = 704,
        VERBOSE = Verbose,
        Verbose1 = Verbose,
        Debug = Verbose,
        DEBUG = Verbose,
        debug = Verbose,
        advanced = Verbose,
        trace = Verbose,
        TRACE_1 = Verbose,
        TRACE_3 = Verbose,
        FullDebug = Verbose,
        DetailedTrace = Verbose,
        L7 = Verbose
    }
}
