/*
 * Collects UserSettings keyed by their name, with names compared without case. GetItem returns
 * null for an unknown name instead of throwing.
 */
using System;
using System.Collections.ObjectModel;
using Evdavik.Basics;

namespace Evdavik.Commands
{
    public class UserTableSettings : KeyedCollection<String, UserSettings>
    {
        public UserTableSettings()
            : base(StringComparer.InvariantCultureIgnoreCase)
        {}
        protected override string GetKeyForItem(UserSettings item)
        {
            return item.name;
        }

        public void SetItem(UserSettings item)
        {
            // Checks for this object, not for its name, using the collection's item equality.
            if (!Contains(item))
                Add(item);
        }
        public UserSettings GetItem(String key)
        {
            if (Contains(key))
                return this[key];

            return null;
        }
    }
}
