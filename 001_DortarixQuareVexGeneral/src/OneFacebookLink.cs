/*
 * Builds a link record from a dynamic, dictionary-like result by copying each known key into a
 * string property. Keys that are absent leave their property null, except the ID and the title,
 * which have fallbacks.
 */
using System;
using System.Linq;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// This class is used to define a Facebook Link
    /// </summary>
    [Serializable]
    public class OneFacebookLink : OneFacebookObject
    {
        public const string QueryFields = "id,title,from,picture,description,site_name,url,image";
        /// <summary>
        /// The video field list drops site_name, url and image, so a video result fills only ID,
        /// Title, Image (from picture) and Description.
        /// </summary>
        public const string QueryFields_Video = "id,title,from,picture,description";
        public string URL { get; set; }
        public string Title { get; set; }
        public string Description { get; set; }
        public string Image { get; set; }
        public string SiteName { get; set; }

        /// <summary>
        /// Constructor : Initialization using a Json Object
        /// </summary>
        /// <param name="result"></param>
        public OneFacebookLink(dynamic result)
        {
            // A missing id yields the string "0", not null.
            ID = result.ContainsKey("id") ? result["id"].ToString() : "0";
            if (result.ContainsKey("title")) Title = result["title"].ToString();

            // Video specific properties
            if (Title == null && result.ContainsKey("from")) Title = result["from"]["name"].ToString();

            if (result.ContainsKey("image")) Image = result["image"][0]["url"].ToString();

            // This runs after the image lookup, so when both keys exist the picture value wins;
            // only the first image entry's url is ever read.
            if (result.ContainsKey("picture")) Image = result["picture"].ToString();

            SiteName = result.ContainsKey("site_name") ? result["site_name"].ToString() : null;

            URL = result.ContainsKey("url") ? result["url"].ToString() : null;

            Description = result.ContainsKey("description") ? result["description"].ToString() : null;
        }
    }

}
