/*
 * A list of User objects whose lookups compare entries by UserId only, not by reference.
 */
using System;
using System.Collections.Generic;

namespace WelvoVia.DesignerForWeb.LicenseManager
{
    public class Users : List<User>
    {
        public bool ContainsUser(User user)
        {
            bool exists = false;
            foreach (User u in this)
            {
                if (u.UserId.Equals(user.UserId))
                {
                    exists = true;
                }
            }

            return exists;
        }

        public bool RemoveUser(User userToRemove)
        {
            bool removed = false;

            // Walks backward so each RemoveAt shifts only entries already checked. Every entry
            // with a matching UserId is removed, not just the first.
            for (int i = this.Count - 1; i >= 0; i--)
            {
                if (this[i].UserId.Equals(userToRemove.UserId))
                {
                    this.RemoveAt(i);
                }
            }

            return removed;
        }
    }
}
