/*
 * Facebook item kinds: posts, comments and replies for text, photo and video, numbered 0 to 8.
 */
namespace Dortarix.QuareVex.General
{
    public enum FacebookType
    {
        Post                = 0,
        PhotoPost           = 1,
        VideoPost           = 2,
        PostComment         = 3,
        PhotoComment        = 4,
        VideoComment        = 5,
        PostCommentReply    = 6,
        PhotoCommentReply   = 7,
        VideoCommentReply   = 8,
    }
}
