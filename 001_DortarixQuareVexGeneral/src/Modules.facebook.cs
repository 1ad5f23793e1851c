/*
 * Holds Facebook results in serializable objects: a user built from a dynamic key-value result,
 * and a like count with a flag for whether the user likes it.
 */
using System;
using System.Web;


namespace Dortarix.QuareVex.General {
  [Serializable]
  public class OneFacebookUser : OneFacebookObject {

    public string Name { get; set; }
    public string Category { get; set; }

    public OneFacebookUser(dynamic result) {
      // A missing "id" key gives "0", while missing "name" or "category" give null. The result
      // must offer ContainsKey and an indexer, or the call fails at run time.
      ID = result.ContainsKey("id") ? result["id"].ToString() : "0";
      Name = result.ContainsKey("name") ? result["name"].ToString() : null as string;
      Category = result.ContainsKey("category") ? result["category"].ToString() : null as string;
    }

  }

  [Serializable]
  public class OneFacebookLike : OneFacebookObject {
    public long Count;
    public bool UserLikes;
  }

}
