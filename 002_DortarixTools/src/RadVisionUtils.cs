/*
 * Translates negative numeric error codes returned by RadVision calls into readable messages.
 */
namespace Dortarix.Tools
{
    public static class RadVisionUtils
    {
        /// <summary>
        /// A pure lookup with no state and no side effects.
        /// </summary>
        public static string GetRadvisionErrorMessage(int errorCode)
        {
            // Codes -1 through -17 each map to a fixed message, except that code -15 returns its
            // symbolic name rather than a sentence.
            switch (errorCode)
            {
                case -1:
                    return "There was an error, but we don't know specifics";
                case -2:
                    return "No resource left for this operation";
                case -3:
                    return "Parameter value invalid";
                case -4:
                    return "Required pointer parameter was a NULL pointer";
                case -5:
                    return "Parameter out of range";
                case -6:
                    return "Operation attempted on a destructed object";
                case -7:
                    return "Request not supported under current configuration";
                case -8:
                    return "Object uninitialized";
                case -9:
                    return "Incomplete operation, used by semaphore's try lock";
                case -10:
                    return "The requested action is illegal";
                case -11:
                    return "Action failed due to network problems";
                case -12:
                    return "A handle passed to a function is illegal";
                case -13:
                    return "The requested item cannot be found";
                case -14:
                    return "The buffer is too small";
                case -15:
                    return "RV_ERROR_TIMEOUT -15";
                case -16:
                    return "To signal UDP receive failure, usually due to ICMP message";
                case -17:
                    return "The bind on the socket failed due address unavailability";
                // Zero, positive values and anything below -17 fall through to this generic
                // message.
                default:
                    return "Unknown Error";
            }
        }
    }
}
