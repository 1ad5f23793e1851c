/*
 * Media kinds of an interaction, numbered consecutively from 4200 to 4211. No member is zero, so
 * default(InteractionMediaType) matches none of them.
 */
namespace Dortarix.QuareVex.General
{
    public enum InteractionMediaType
    {
        Unknown         = 4200,
        Audio           = 4201,
        Video           = 4202,
        IM              = 4203,
        EMail           = 4204,
        Collaboration   = 4205,
        IMAudio         = 4206,
        IMVideo         = 4207,
        Facebook        = 4208,
        Twitter         = 4209,
        SocialMedia     = 4210,
        Data            = 4211
    }
}
