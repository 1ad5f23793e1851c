using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Security.Cryptography;

namespace Dortarix.QuareVex.General
{
    [Serializable()]
    public class OneFacebookPost : OneFacebookObject
    {
        public OneFacebookUser From { get; set; } //from	The person who made this post
        public List<OneFacebookUser> To { get; set; } //to	The profiles explicitly mentioned in this post
        public DateTime UpdatedTime { get; set; }
        public DateTime CreatedTime { get; set; } //created_time	The time this post was made
        public string Message { get; set; } //message	The actual content of the post
        public string Name { get; set; }
        public string Description { get; set; } //description	The descriptive content of the post. This is often the description of a link's target.
        public List<OneFacebookUser> Likes { get; set; }
        public List<OneFacebookComment> Comments { get; set; }
        public string Picture { get; set; } //picture	The thumbnail picture at the target of this post
        public string Source { get; set; } //source	The actual media of this post
        public string Link { get; set; } //link	A link to that this post is about
        public string Story { get; set; } //story	An auto generated string for stories about app activity
        public string ObjectID { get; set; } //object_id	Facebook object id of photos, videos, notes, offers or alerts

        /// <summary>
        /// Source is not requested here, so it stays null unless the caller fetched it by other
        /// fields.
        /// </summary>
        public const string QueryFields = "created_time,message,from,icon,is_hidden,is_expired,likes,link,object_id,picture,full_picture,privacy,status_type,subscribed,to,type,updated_time,id,story,comments{id,from,message,can_remove,created_time,like_count,user_likes,attachment},description";
        public OneFacebookPost(dynamic result)
        {
            // A post without an id gets "0", so several such posts share one ID.
            ID = ((result.ContainsKey("id")) ? result["id"].ToString() : "0");

            From = ((result.ContainsKey("from")) ? new OneFacebookUser(result["from"]) : null);

            // To stays null, never an empty list, when "to" or its "data" array is missing or
            // empty; callers must check for null.
            if (result.ContainsKey("to"))
            {
                var to = result["to"];
                if (to.ContainsKey("data") && to["data"].Count > 0)
                {
                    To = new List<OneFacebookUser>();
                    foreach (var _to in to["data"])
                    {
                        To.Add(new OneFacebookUser(_to));
                    }
                }
            }

            Description = ((result.ContainsKey("description")) ? result["description"].ToString() : null);

            Message = ((result.ContainsKey("message")) ? result["message"].ToString() : null);

            // A missing updated_time falls back to the parse moment in UTC, so two builds of the
            // same post can differ; RoundtripKind keeps any offset or Z in the text as the parsed
            // kind.
            UpdatedTime = ((result.ContainsKey("updated_time")) ? DateTime.Parse(result["updated_time"], null, System.Globalization.DateTimeStyles.RoundtripKind) : DateTime.UtcNow);

            // created_time also falls back to the current UTC time, so a post without it looks
            // newly made rather than failing.
            CreatedTime = ((result.ContainsKey("created_time")) ? DateTime.Parse(result["created_time"], null, System.Globalization.DateTimeStyles.RoundtripKind) : DateTime.UtcNow);

            Story = ((result.ContainsKey("story")) ? result["story"].ToString() : null);

            // Comments follow the same rule: null unless "comments.data" holds at least one entry.
            if (result.ContainsKey("comments"))
            {
                var comment = result["comments"];
                if (comment.ContainsKey("data") && comment["data"].Count > 0)
                {

                    Comments = new List<OneFacebookComment>();
                    foreach (var c in comment["data"])
                    {
                        Comments.Add(new OneFacebookComment(c));
                    }
                }
            }

            // Likes are null unless "likes.data" has entries; only the users in this data page are
            // read.
            if (result.ContainsKey("likes"))
            {
                var like = result["likes"];
                if (like.ContainsKey("data") && like["data"].Count > 0)
                {
                    Likes = new List<OneFacebookUser>();
                    foreach (var user in like["data"])
                    {
                        Likes.Add(new OneFacebookUser(user));
                    }
                }
            }


            // Prefer full_picture and use picture only when full_picture is absent; a present
            // full_picture whose text is empty still wins.
            Picture = ((result.ContainsKey("full_picture")) ? result["full_picture"].ToString() : null);
            if (Picture == null)
            {
                Picture = ((result.ContainsKey("picture")) ? result["picture"].ToString() : null);
            }

            Source = ((result.ContainsKey("source")) ? result["source"].ToString() : null);

            Link = ((result.ContainsKey("link")) ? result["link"].ToString() : null);

            ObjectID = ((result.ContainsKey("object_id")) ? result["object_id"].ToString() : null);
        }
    }
}
