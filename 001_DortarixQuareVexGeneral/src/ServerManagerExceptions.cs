/*
 * Defines three serializable ServerManagerException subclasses that add detail fields to a
 * server-manager error type. Each subclass writes its extra fields after the base data under short
 * keys, and its deserializing constructor reads those same keys back. The unauthorized-call
 * exception always has type UnAuthorizedCall and names the dial plan and authorization rule. The
 * off-schedule exception always has type AgentOffSchedule and carries the seconds left plus an
 * optional message. The invalid-policy exception takes its type from the caller and carries the
 * password policies and a lockout DateTime.
 */
using System;
using System.Runtime.Serialization;

using Dortarix.Tools.DB.PasswordPolicies;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class ServerManagerUnauthorizedCallException : ServerManagerException
    {
        public string DialPlanName { get; private set; }
        public string AuthorizationRuleName { get; private set; }


        public ServerManagerUnauthorizedCallException(string dialPlanName, string authorizationRuleName)
            : base(ServerManagerExceptionType.UnAuthorizedCall)
        {
            this.DialPlanName = dialPlanName;
            this.AuthorizationRuleName = authorizationRuleName;
        }


        /// <summary>
        /// "DP" and "AR" must match the keys written in GetObjectData.
        /// </summary>
        public ServerManagerUnauthorizedCallException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            DialPlanName = info.GetString("DP");
            AuthorizationRuleName = info.GetString("AR");
        }


        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            info.AddValue("DP", DialPlanName);
            info.AddValue("AR", AuthorizationRuleName);
        }


        /// <summary>
        /// Appends both names to the base text, which helps a reader see which rule blocked the
        /// call.
        /// </summary>
        public override string ToString()
        {
            return base.ToString() + " DialPlanName:" + DialPlanName + " AuthorizationRuleName: " + AuthorizationRuleName;
        }
    }


    [Serializable]
    public class ServerManagerAgentOffScheduleException : ServerManagerException
    {
        public int SecondsLeft { get; private set; }
        public string ErrorMessage { get; private set; }



        public ServerManagerAgentOffScheduleException(int secondsLeft)
            : base(ServerManagerExceptionType.AgentOffSchedule)
        {
            SecondsLeft = secondsLeft;
            // The message defaults to empty, not null, so ToString ends with " - " and nothing
            // after it.
            ErrorMessage = string.Empty;
        }


        public ServerManagerAgentOffScheduleException(int secondsLeft, string errorMessage)
            : base(ServerManagerExceptionType.AgentOffSchedule)
        {
            SecondsLeft = secondsLeft;
            ErrorMessage = errorMessage;
        }


        /// <summary>
        /// Reads "SL" and "EM", the keys written by GetObjectData below.
        /// </summary>
        public ServerManagerAgentOffScheduleException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            SecondsLeft = info.GetInt32("SL");
            ErrorMessage = info.GetString("EM");
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            info.AddValue("SL", SecondsLeft);
            info.AddValue("EM", ErrorMessage);
        }



        public override string ToString()
        {
            // For example, with no message the result is the base text followed by " - ".
            return base.ToString() + " - " + ErrorMessage;
        }
    }


    [Serializable]
    public class ServerManagerInvalidPolicyException : ServerManagerException
    {
        /// <summary>
        /// Serialized as its integer value under "_ipe" and cast back on deserialization.
        /// </summary>
        public PasswordPolicies Policies { get; private set; }

        /// <summary>
        /// A point in time (DateTime), not a span. DateTime.MinValue means no lockout was supplied.
        /// </summary>
        public DateTime LockoutDuration { get; private set; }        

        public ServerManagerInvalidPolicyException(ServerManagerExceptionType type, PasswordPolicies policies, DateTime lockoutDuration)
            : base(type)
        {
            this.Policies = policies;
            this.LockoutDuration = lockoutDuration;
        }

        public ServerManagerInvalidPolicyException(ServerManagerExceptionType type, PasswordPolicies policies)
            : base(type)
        {
            this.Policies = policies;
            this.LockoutDuration = DateTime.MinValue;
        }

        /// <summary>
        /// Reads back the integer stored under "_ipe" and casts it to PasswordPolicies. "_ld" holds
        /// the lockout value.
        /// </summary>
        public ServerManagerInvalidPolicyException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            this.Policies = (PasswordPolicies)info.GetInt32("_ipe");
            this.LockoutDuration = info.GetDateTime("_ld");
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("_ipe", (int)this.Policies);
            info.AddValue("_ld", this.LockoutDuration);
        }
    }
}
