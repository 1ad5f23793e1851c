/*
 * Builds a comment from a dynamic key-value result. Each property is filled only when its key is
 * present, and otherwise gets a default value.
 */
using Dortarix.Tools;
using System;
using System.Collections.Generic;
using System.Globalization;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class OneFacebookComment : OneFacebookObject
    {
        /// <summary>
        /// These are the same eight keys the constructor reads.
        /// </summary>
        public const string QueryFields = "id,from,message,can_remove,created_time,like_count,user_likes,attachment";

        public OneFacebookUser From { get; set; }
        public bool CanRemove { get; set; }
        public string Message { get; set; }
        public DateTime CreatedTime { get; set; }
        public int LikeCount { get; set; }
        public bool UserLikes { get; set; }
        /// <summary>
        /// The constructor never sets this or ReplyComments, so they stay false and null until the
        /// caller assigns them.
        /// </summary>
        public bool CurrentComment { get; set; }
        public List<OneFacebookComment> ReplyComments { get; set; }
        public string Picture { get; set; }

        public OneFacebookComment(dynamic result)
        {
            // A missing id becomes the string "0" rather than null.
            ID = result.ContainsKey("id") ? result["id"].ToString() : "0";
            From = result.ContainsKey("from") ? new OneFacebookUser(result["from"]) : null;
            Message = result.ContainsKey("message") ? result["message"].ToString() : null;
            CanRemove = result.ContainsKey("can_remove") ? Convert.ToBoolean(result["can_remove"]) : false;
            // RoundtripKind keeps the time zone or UTC marker given in the string. A missing time
            // falls back to the current UTC time.
            CreatedTime = result.ContainsKey("created_time") ? DateTime.Parse(result["created_time"], null, DateTimeStyles.RoundtripKind) : DateTime.UtcNow;
            // The value goes through ToString first, so both numeric and string forms convert.
            LikeCount = result.ContainsKey("like_count") ? Convert.ToInt32(result["like_count"].ToString()) : 0;
            UserLikes = result.ContainsKey("user_likes") ? Convert.ToBoolean(result["user_likes"]) : false;
            // Picture is set only when attachment, media and image are all present, and otherwise
            // stays null.
            if (result.ContainsKey("attachment"))
            {
                dynamic attachment = result["attachment"];
                if (attachment.ContainsKey("media"))
                {
                    dynamic media = attachment["media"];
                    if (media.ContainsKey("image"))
                    {
                        dynamic image = media["image"];
                        Picture = image.ContainsKey("src") ? image["src"].ToString() : null;
                    }
                }
            }
        }
    }
}
