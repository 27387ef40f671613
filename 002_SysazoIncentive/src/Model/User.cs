using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Principal;
using Sysazo.Incentive.Logic;

namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// What users and groups share, so that one list can hold both (see AccessType).
    /// </summary>
    public interface IUserOrGroup
    {
        int ID { get; set; }
        string Name { get; set; }
        string Email { get; set; }
        string DistinguishedName { get; set; }
        string NetworkGuid { get; set; }
        AuthenticationType AuthenticationType { get; set; }
        DateTime Created { get; set; }
        DateTime Modified { get; set; }
        AccessType AccessType { get; }
    }

    /// <summary>
    /// A user of the site; it is the principal put into HttpContext.User.
    /// </summary>
    public class User : IPrincipal, IUserOrGroup
    {
        /// <summary>
        /// The stored password hash, set by the data layer.
        /// </summary>
        internal string password;

        private IList<UserGroup> groups;

        public int ID { get; set; }
        public string Name { get; set; }
        public string Email { get; set; }
        public string DistinguishedName { get; set; }
        public string NetworkGuid { get; set; }
        public string NetworkUsername { get; set; }
        public string Username { get; set; }
        public AuthenticationType AuthenticationType { get; set; }
        public DateTime Created { get; set; }
        public DateTime Modified { get; set; }
        public bool IsAdmin { get; set; }
        public bool Enabled { get; set; }
        public DateTime? LastLogin { get; set; }

        /// <summary>
        /// The ID of the user's Profile content.
        /// </summary>
        public int? ContentID { get; set; }

        public DateTime? LastSync { get; set; }
        public string Status { get; set; }
        public DateTime StatusModified { get; set; }

        /// <summary>
        /// The user's offset from UTC in hours, for showing dates.
        /// </summary>
        public short Timezone { get; set; }

        public string Password
        {
            get { return password; }
        }

        public AccessType AccessType
        {
            get { return AccessType.User; }
        }

        /// <summary>
        /// The groups of the user; read from the database on first use when not set.
        /// </summary>
        public IList<UserGroup> Groups
        {
            get
            {
                if (groups == null)
                    groups = ID > 0 ? (IList<UserGroup>)UserManager.GetUserGroups(ID) : new List<UserGroup>();
                return groups;
            }
            set { groups = value; }
        }

        /// <summary>
        /// The user's profile page, or null when the user has none; read once and then kept, so
        /// that changes made to it (attributes, title) reach UserManager.Update and SetAttributes.
        /// </summary>
        public Profile Profile
        {
            get
            {
                if (profile == null && ContentID.HasValue)
                    profile = ContentManager.Get(ContentID.Value) as Profile;
                return profile;
            }
        }

        private Profile profile;

        public IIdentity Identity { get; set; }

        public bool IsInRole(string role)
        {
            return Groups.Any(g => string.Equals(g.Name, role, StringComparison.OrdinalIgnoreCase));
        }
    }

    public class UserGroup : IUserOrGroup
    {
        public int ID { get; set; }
        public string Name { get; set; }
        public string Email { get; set; }
        public string DistinguishedName { get; set; }
        public string NetworkGuid { get; set; }
        public string Description { get; set; }
        public AuthenticationType AuthenticationType { get; set; }
        public DateTime Created { get; set; }
        public DateTime Modified { get; set; }

        public AccessType AccessType
        {
            get { return AccessType.UserGroup; }
        }
    }

    /// <summary>
    /// A status message of a user, with its likes.
    /// </summary>
    public class UserStatus : ILikeable
    {
        public int ID { get; set; }
        public int UserID { get; set; }
        public string Status { get; set; }
        public DateTime Created { get; set; }
        public int Likes { get; set; }
    }

    /// <summary>
    /// One entry of a content access list: a user or a group and its rights.
    /// </summary>
    [Serializable]
    public class AccessControlEntry
    {
        public AccessControlEntry()
        {
        }

        public AccessControlEntry(int? userID, int? userGroupID, AccessMask accessMask)
        {
            UserID = userID;
            UserGroupID = userGroupID;
            AccessMask = accessMask;
        }

        public int? UserID { get; set; }
        public int? UserGroupID { get; set; }
        public AccessMask AccessMask { get; set; }
    }
}
