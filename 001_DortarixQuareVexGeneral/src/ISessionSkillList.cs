/*
 * Enumerable skill list with a count and lookup by name. GetBytes returns a byte form, and Add
 * takes either a SessionSkill or any object.
 */
using System;
using System.Collections;

using Dortarix.Tools;

using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
    public interface ISessionSkillList : IEnumerable
    {
        int Count { get;}
        ISessionSkill this [string name] { get; }

        byte[] GetBytes();

        void Add(SessionSkill s);
        void Add(Object o);
    }
}
