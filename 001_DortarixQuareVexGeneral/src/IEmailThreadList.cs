/*
 * One page of an email thread: the emails, the page number and a total count, all of which can be
 * set.
 */
using System.Collections.Generic;
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
    public interface IEmailThreadList
    {
        IList<IEmail> List { get; set; }
        int PageNumber { get; set; }
        int TotalCount { get; set; }
    }
}
