/*
 * Extension methods that sort call-control, service, session and media enum values into groups,
 * map call-control failures to session event reasons, and join sequences into separated text. The
 * classifiers are switches or comparisons with a false or Other default, so enum values they do
 * not list fall outside every group. The text helpers build with a StringBuilder and drop the
 * trailing separator before returning.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Text;

namespace Dortarix.QuareVex.General
{
    public static class GeneralExtensions
    {
        /// <summary>
        /// Several failures share a reason. Invalid state, accept timeout, disconnect and both
        /// reconnect failures become InteractionAbandoned. CallNoLongerExists and any unlisted
        /// value become Other.
        /// </summary>
        public static SessionEventReason ConvertToSessionEventReason(this CallControlException.ExceptionType ccExceptionType)
        {
            switch (ccExceptionType)
            {
                case CallControlException.ExceptionType.SwitchingNoAnswer:
                    return SessionEventReason.NoAnswer;
                case CallControlException.ExceptionType.SwitchingInvalidState:
                case CallControlException.ExceptionType.SwitchingAcceptTimeout:
                case CallControlException.ExceptionType.CallControlInvalidState:
                case CallControlException.ExceptionType.SwitchingCallDisconnected:
                    return SessionEventReason.InteractionAbandoned;
                case CallControlException.ExceptionType.SwitchingCallRejected:
                    return SessionEventReason.Reject;
                case CallControlException.ExceptionType.SwitchingInvalidNumber:
                    return SessionEventReason.InvalidDestination;
                case CallControlException.ExceptionType.SwitchingBusy:
                case CallControlException.ExceptionType.CallControlDeviceBusy:
                    return SessionEventReason.Busy;
                case CallControlException.ExceptionType.SwitchingReconnectTimeout:
                case CallControlException.ExceptionType.SwitchingReconnectRejected:
                    return SessionEventReason.InteractionAbandoned;
                case CallControlException.ExceptionType.CallControlOperationCancelled:
                    return SessionEventReason.OperationCancelled;
                case CallControlException.ExceptionType.CallControlCallNoLongerExists:
                    return SessionEventReason.Other;
                default:
                    return SessionEventReason.Other;
            }
        }

        /// <summary>
        /// True for the four outbound service kinds: power, preview, predictive and IVR.
        /// </summary>
        public static bool IsOutboundService(this ServiceType serviceType)
        {
            switch (serviceType)
            {
                case ServiceType.OutboundPower:
                case ServiceType.OutboundPreview:
                case ServiceType.OutboundPredictive:
                case ServiceType.OutboundIVR:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Session counterpart of IsOutboundService, covering the same four kinds.
        /// </summary>
        public static bool IsOutboundSession(this SessionType sessionType)
        {
            switch (sessionType)
            {
                case SessionType.Power:
                case SessionType.Preview:
                case SessionType.Predictive:
                case SessionType.OutboundIVR:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Predictive and outbound IVR sessions go together here, while Power and Preview belong to
        /// IsPowerLike.
        /// </summary>
        public static bool IsPredictiveLike(this SessionType sessionType)
        {
            return sessionType == SessionType.Predictive || sessionType == SessionType.OutboundIVR;
        }

        public static bool IsPowerLike(this SessionType sessionType)
        {
            return sessionType == SessionType.Power || sessionType == SessionType.Preview;
        }

        /// <summary>
        /// ServiceType counterpart of the SessionType IsPredictiveLike.
        /// </summary>
        public static bool IsPredictiveLike(this ServiceType serviceType)
        {
            return serviceType == ServiceType.OutboundPredictive || serviceType == ServiceType.OutboundIVR;
        }

        public static bool IsOutboundIVR(this ServiceType serviceType)
        {
            return serviceType == ServiceType.OutboundIVR;
        }

        /// <summary>
        /// Joins with commas through the separator overload; for example {1, 2, 3} gives "1,2,3".
        /// </summary>
        public static string ToCSV(this IEnumerable instance)
        {
            return ToCSV(instance, ',');
        }

        //use for timezone list
        public static string ToCSV(this IEnumerable<TimeZoneInfo> obj)
        {
            // Each zone Id is wrapped in single quotes; for example zones X and Y give 'X','Y'
            // once the trailing comma is dropped.
            StringBuilder csvString = new StringBuilder();

            foreach(TimeZoneInfo timeZone in obj) 
            {
                csvString.Append("'").Append(timeZone.Id).Append("'").Append(",");
            }

            // Decrementing Length drops the last comma, and ToString then takes that many
            // characters; an empty sequence skips this and returns an empty string.
            if (csvString.Length > 0) return csvString.ToString(0, --csvString.Length);

            return string.Empty;
        }

        /// <summary>
        /// Writes each key followed by its zones in brackets, with no separator between entries.
        /// For example, key 1 with zone X and key 2 with no zones give 1['X']2[]. A null zone list
        /// throws when ToCSV enumerates it.
        /// </summary>
        public static string ToLog(this Dictionary<int,IEnumerable<TimeZoneInfo>> obj)
        {
            StringBuilder csvString = new StringBuilder();

            foreach (var item in obj)
            {
                csvString.Append(item.Key).Append("[");
                IEnumerable<TimeZoneInfo> timezones;
                // The lookup returns the same value the pair already carries.
                obj.TryGetValue(item.Key, out timezones);
                csvString.Append(timezones.ToCSV());
                csvString.Append("]");
            }

            return csvString.ToString();
        }

        /// <summary>
        /// Each item is appended through its ToString, and null items add nothing. The final
        /// separator is then removed, and an empty sequence gives an empty string.
        /// </summary>
        public static string ToCSV(this IEnumerable instance, char separator)
        {
            StringBuilder csvString = new StringBuilder();

            foreach (object item in instance)
            {
                csvString.Append(item).Append(separator);
            }

            if (csvString.Length > 0) return csvString.ToString(0, --csvString.Length);

            return string.Empty;
        }

        /// <summary>
        /// IM with or without audio or video.
        /// </summary>
        public static bool IsIMLike(this InteractionMediaType interactionMediaType)
        {
            switch (interactionMediaType)
            {
                case InteractionMediaType.IM:
                case InteractionMediaType.IMAudio:
                case InteractionMediaType.IMVideo:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Also true for IMAudio and IMVideo, so those two count both as IM-like and as audio/video
        /// calls.
        /// </summary>
        public static bool IsAudioVideoCall(this InteractionMediaType mediaType)
        {
            switch (mediaType)
            {
                case InteractionMediaType.Audio:
                case InteractionMediaType.Video:
                case InteractionMediaType.IMAudio:
                case InteractionMediaType.IMVideo:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Message media: e-mail, Facebook, Twitter and Data.
        /// </summary>
        public static bool IsMessage(this InteractionMediaType mediaType)
        {
            switch (mediaType)
            {
                case InteractionMediaType.EMail:
                case InteractionMediaType.Facebook:
                case InteractionMediaType.Twitter:
                case InteractionMediaType.Data:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Same set as IsMessage without EMail.
        /// </summary>
        public static bool IsSocial(this InteractionMediaType mediaType)
        {
            switch (mediaType)
            {
                case InteractionMediaType.Facebook:
                case InteractionMediaType.Twitter:
                case InteractionMediaType.Data:
                    return true;
                default:
                    return false;
            }
        }
    }
}
