using System;
using System.Collections;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace Dortarix.QuareVex.General.Serialization
{
    /// <summary>
    /// The skills a session demands, in the order they were added, found by name.
    /// </summary>
    [Serializable]
    public class SessionSkillList : ISessionSkillList
    {
        private readonly ArrayList skills = new ArrayList();

        public int Count
        {
            get { return skills.Count; }
        }

        /// <summary>
        /// The skill of that name, or null.
        /// </summary>
        public ISessionSkill this[string name]
        {
            get
            {
                foreach (SessionSkill skill in skills)
                {
                    if (skill.Name == name)
                    {
                        return skill;
                    }
                }
                return null;
            }
        }

        /// <summary>
        /// The list in binary form.
        /// </summary>
        public byte[] GetBytes()
        {
            using (var stream = new MemoryStream())
            {
                new BinaryFormatter().Serialize(stream, this);
                return stream.ToArray();
            }
        }

        public void Add(SessionSkill s)
        {
            skills.Add(s);
        }

        public void Add(object o)
        {
            Add((SessionSkill)o);
        }

        public IEnumerator GetEnumerator()
        {
            return skills.GetEnumerator();
        }
    }
}
