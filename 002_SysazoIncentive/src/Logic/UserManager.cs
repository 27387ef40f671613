/*
 * Provides the application's user operations: resolving the current principal, caching, likes,
 * creating, importing, updating and deleting users, password handling and Active Directory
 * lookups. Most methods forward straight to UserAccess. The write paths wrap several UserAccess
 * and ContentManager calls in one TransactionScope, so a user row, its group links and its profile
 * content item are written together. Directory users are built by GetFromAD, which runs an LDAP
 * search and then GetGroupMemberShip. Import and SyncUser then make sure every directory group
 * exists locally by NetworkGuid before Insert or Update links the user to the groups by their
 * database IDs.
 */
using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Text;
using System.Web;
using System.DirectoryServices;
using System.Transactions;

using Sysazo.Incentive.Data;
using Sysazo.Incentive.Model;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Exceptions;
using SortDirection = Sysazo.Incentive.Model.SortDirection;

namespace Sysazo.Incentive.Logic
{
    public static class UserManager
    {
        /// <summary>
        /// Cache key for a user, formatted with the username (not the ID), for example "user-jdoe";
        /// ClearCache, Remove, InsertStatus and Update all clear entries under this key.
        /// </summary>
        public const string CACHE_KEY = "user-{0}";
        /// <summary>
        /// Cache key for a user's set of liked status IDs, formatted with the numeric user ID, for
        /// example "likes-42-userstatus".
        /// </summary>
        public const string LIKES_CACHE_KEY = "likes-{0}-userstatus";

        /// <summary>
        /// Fallback principal returned by CurrentUser when no User is attached to the request or
        /// thread; its negative ID is what makes Remove treat it as built-in and refuse to delete
        /// it.
        /// </summary>
        public static User AnonymousUser = new User() { ID = -1, Name = "Anonymous", Identity = new Security.IncentiveIdentity("anonymous"), Username = "anonymous" };
        /// <summary>
        /// Pseudo-group with ID -1; Insert grants read access on each new profile to UserGroupID
        /// -1, the same ID this instance carries.
        /// </summary>
        public static UserGroup Everyone = new UserGroup() { ID = -1, Name = "Everyone" };

        /// <summary>
        /// Because the getter and setter pass values through HttpContext.User and
        /// Thread.CurrentPrincipal, User must be usable as an IPrincipal.
        /// </summary>
        public static User CurrentUser
        {
            get
            {
                // The web request's principal is checked first, so inside a request it wins over
                // whatever is set on the thread.
                if (HttpContext.Current != null && HttpContext.Current.User != null)
                {
                    if (HttpContext.Current.User is User)
                        return ((User)HttpContext.Current.User);
                }
                // Outside a web request, or when the request principal is some other principal
                // type, the thread principal is tried next.
                if (System.Threading.Thread.CurrentPrincipal is User)
                {
                    return (User)System.Threading.Thread.CurrentPrincipal;
                }
                return AnonymousUser;
            }
            set
            {
                // The setter writes to only one place: the request when there is one, otherwise
                // the thread.
                if (HttpContext.Current != null)
                    HttpContext.Current.User = value;
                else
                    System.Threading.Thread.CurrentPrincipal = value;
            }
        }

        public static void ClearCache(string userName)
        {
            // Removes only the username-keyed user entry; the likes cache, keyed by ID, is left
            // alone.
            if (HttpRuntime.Cache[string.Format(CACHE_KEY, userName)] != null) HttpRuntime.Cache.Remove(string.Format(CACHE_KEY, userName));
        }

        /// <summary>
        /// Deletes a user and everything tied to it; returns false for an unknown ID and throws for
        /// built-in (negative ID) users and for administrators.
        /// </summary>
        public static bool Remove(int ID)
        {
            bool returnVal = false;
            var user = Get(ID);
            if (user == null)
            {
                return false;
            }
            else
            {
                if (user.ID < 0)
                    throw new ApplicationException("Built-in users cannot be deleted.");
                else
                {
                    if (user.IsAdmin)
                        throw new ApplicationException("Administrators cannot be deleted.");
                }
            }

            // The profile content, group memberships and user row are deleted in one transaction,
            // so a failure partway rolls back the database steps together.
            using (var ts = new TransactionScope())
            {
                // The profile content item is removed first, before the user row that references
                // it through ContentID.
                if (user.ContentID.HasValue)
                    ContentManager.Remove(user.ContentID.Value, false, false);

                UserAccess.RemoveUserGroupUser(user.ID, AccessType.User);
                returnVal = UserAccess.Remove(ID);

                // The cache key is built from the username read before deletion, because the user
                // row is gone after UserAccess.Remove.
                HttpRuntime.Cache.Remove(string.Format(CACHE_KEY, user.Username));

                ts.Complete();
            }

            return returnVal;
        }

        public static bool RemoveUserGroup(int ID)
        {
            return UserAccess.RemoveUserGroup(ID);
        }

        public static bool RemoveUserStatus(Nullable<int> ID, int userID)
        {
            return UserAccess.RemoveUserStatus(ID, userID);
        }

        public static User Get(int ID)
        {
            return UserAccess.Get(ID);
        }

        public static UserGroup GetUserGroup(int ID)
        {
            return UserAccess.GetUserGroup(ID);
        }

        public static UserGroup GetUserGroup(string networkGuid)
        {
            return UserAccess.GetUserGroup(networkGuid,null);
        }

        public static UserGroup GetUserGroupByName(string name)
        {
            return UserAccess.GetUserGroup(null, name);
        }

        /// <summary>
        /// Convenience overload that passes 0 for both pageIndex and pageSize and throws away the
        /// total count.
        /// </summary>
        public static PagedList<UserGroup> GetUserGroups(int ID)
        {
            int count = 0;
            return UserAccess.GetUserGroups(ID, 0, 0, ref count);
        }

        public static PagedList<UserGroup> GetUserGroups(int ID, int pageIndex, int pageSize, ref int count)
        {
            return UserAccess.GetUserGroups(ID, pageIndex, pageSize, ref count);
        }

        public static PagedList<string> GetUserRank(ChangeItemType changeItem, ContentType contentType, int pageIndex, int pageSize, ref int count)
        {
            return UserAccess.GetUserRank(changeItem, contentType, pageIndex, pageSize, ref count);
        }

        public static PagedList<UserStatus> GetUserStatus(Nullable<int> userID, int pageIndex, int pageSize, ref int count)
        {
            return UserAccess.GetUserStatus(userID, pageIndex, pageSize, ref count);
        }

        public static UserStatus GetUserStatus(int userStatusID)
        {
            return UserAccess.GetUserStatus(userStatusID);
        }

        /// <summary>
        /// Reads the set of status IDs the user has liked, going to UserAccess only on a cache
        /// miss; Like and Unlike evict this entry so the next read reloads it.
        /// </summary>
        static HashSet<int> GetLikes(int userID)
        {
            // Get from cache
            string cacheKey = string.Format(LIKES_CACHE_KEY, userID);
            HashSet<int> likes = (HashSet<int>)HttpRuntime.Cache[cacheKey];
            if (likes == null)
            {
                // Get from database
                likes = UserAccess.GetLikes(userID);

                // A null result is not cached, so the database is queried again on the next call.
                if (likes != null)
                {
                    // Add to cache
                    HttpRuntime.Cache[cacheKey] = likes;
                }
            }

            return likes;
        }

        public static bool IsLiked(int userStatusID)
        {
            // Uses CurrentUser, so for an unauthenticated caller this checks the likes of
            // AnonymousUser, ID -1.
            return IsLiked(userStatusID, CurrentUser.ID);
        }

        public static bool IsLiked(int userStatusID, int userID)
        {
            // HashSet lookup, so each check costs one set probe once the set is cached.
            return GetLikes(userID).Contains(userStatusID);
        }

        public static void Like(int userStatusID)
        {
            Like(userStatusID, CurrentUser.ID);
        }

        /// <summary>
        /// Writes the like and then evicts the cached set instead of editing it, so the next
        /// GetLikes sees the database state.
        /// </summary>
        public static void Like(int userStatusID, int userID)
        {
            // Insert into database
            UserAccess.SetLike(userStatusID, userID, true);

            // Remove cache
            HttpRuntime.Cache.Remove(string.Format(LIKES_CACHE_KEY, userID));
        }

        public static void Unlike(int userStatusID)
        {
            Unlike(userStatusID, CurrentUser.ID);
        }

        /// <summary>
        /// Same as Like but stores false; the cached set is evicted the same way.
        /// </summary>
        public static void Unlike(int userStatusID, int userID)
        {
            // Insert into database
            UserAccess.SetLike(userStatusID, userID, false);

            // Remove cache
            HttpRuntime.Cache.Remove(string.Format(LIKES_CACHE_KEY, userID));
        }

        public static PagedList<User> GetUsers(int ID, int pageIndex, int pageSize, ref int count)
        {
            return UserAccess.GetUsers(ID, pageIndex, pageSize, ref count);
        }

        public static PagedList<User> GetUsers(int pageIndex, int pageSize, ref int count, SortUserColumn sortColumn, SortDirection sortDirection)
        {
            return UserAccess.GetUsers(pageIndex, pageSize, ref count, sortColumn, sortDirection);
        }

        public static User GetByUsername(string username)
        {
            return UserAccess.GetByUsername(username);
        }

        public static User GetByNetworkUsername(string networkUsername)
        {
            return UserAccess.GetByNetworkUsername(networkUsername);
        }

        public static User GetByEmail(string email)
        {
            return UserAccess.GetByEmail(email);
        }

        public static User GetUserFromProfile(int ProfileID)
        {
            return UserAccess.GetUserFromProfile(ProfileID);
        }

        // Gets a user from the AD by network username (domain\username)
        public static User GetFromAD(string networkUsername)
        {
            // Builds a User from the directory entry matching the account name, including its
            // group list; returns null for empty input, when nothing matches, or when the search
            // fails.
            User user = null;
            string samAccountName = "";
            if (string.IsNullOrEmpty(networkUsername))
                return null;

            // Accepts both "DOMAIN\jdoe" and "jdoe": with a backslash, the part after the first
            // backslash becomes the sAMAccountName ("jdoe"); without one, the whole trimmed input
            // is used.
            int position = networkUsername.IndexOf("\\");
            if (position.Equals(-1))
            {
                samAccountName = networkUsername.Trim();
            }
            else
            {
                samAccountName = networkUsername.Trim().Split('\\')[1];
            }

            DirectorySearcher search;
            SearchResult result;
            DirectoryEntry entry = new DirectoryEntry(string.Format("LDAP://{0}", SettingsManager.Get("adspath")), SettingsManager.Get("adusername"), SettingsManager.Get("adpassword"), AuthenticationTypes.Secure);


            try
            {
                // The account name is escaped before it is placed in the filter, so characters
                // such as "*" or ")" are matched literally and cannot change the query.
                search = new DirectorySearcher(entry, string.Format("(&(objectCategory=person)(objectClass=user)(sAMAccountName={0}))", EscapeLdapFilterValue(samAccountName)));
                search.PropertiesToLoad.Add("cn");
                search.PropertiesToLoad.Add("distinguishedName");
                search.PropertiesToLoad.Add("displayName");
                search.PropertiesToLoad.Add("mail");
                result = search.FindOne();
            }
            catch (Exception)
            {
                // On a search failure the request is sent to the warning page with an
                // "adnotaccessible" item, unless the current page already is that page, which
                // keeps the warning page from transferring to itself.
                if (HttpContext.Current.Request.CurrentExecutionFilePath.ToLower().IndexOf("pages/warning.aspx").Equals(-1))
                {
                    HttpContext.Current.Items.Add("warning", "adnotaccessible");
                    HttpContext.Current.Server.Transfer("~/pages/warning.aspx");
                }
                return null;
            }

            if (result != null)
            {
                user = new User();

                DirectoryEntry searchEntry = result.GetDirectoryEntry();


                // NativeGuid is the identifier stored as NetworkGuid; groups get theirs the same
                // way, and Import and SyncUser look groups up by it.
                user.NetworkGuid = searchEntry.NativeGuid.ToString();
                // NetworkUsername keeps the full trimmed input such as "DOMAIN\jdoe", while
                // Username keeps only the account part.
                user.NetworkUsername = networkUsername.Trim();
                user.Username = samAccountName;

                // Name falls back from displayName to cn, and to an empty string when both are
                // absent.
                if (result.Properties["displayname"].Count > 0)
                    user.Name = result.Properties["displayname"][0].ToString();
                else
                    if (result.Properties["cn"].Count > 0)
                    user.Name = result.Properties["cn"][0].ToString();
                else
                    user.Name = "";

                if (result.Properties["mail"].Count > 0)
                    user.Email = result.Properties["mail"][0].ToString();
                else
                    user.Email = "";
                user.AuthenticationType = AuthenticationType.Directory;
                // Unlike mail and displayName, distinguishedName is read with no presence check.
                user.DistinguishedName = result.Properties["distinguishedName"][0].ToString();
                // The found entry and the search root are passed on so the group lookup can read
                // tokenGroups from this user and search for the groups under the same root.
                user.Groups = GetGroupMemberShip(user, searchEntry, entry);


                search.Dispose();
                entry.Dispose();
                searchEntry.Dispose();
            }
            return user;
        }

        /// <summary>
        /// Get the default naming context from the AD for the incentive
        /// domain controller to use
        /// Can pass the username/password if need to use other account 
        /// </summary>
        /// <returns>incentive domain controller default naming context</returns>
        /// <remarks>Feature 23192 </remarks>
        public static string GetDefaultNamingContext(string userName, string password)
        {
            try
            {
                // Binds to rootDSE with the supplied credentials; rootDSE exposes
                // defaultNamingContext, the domain's base distinguished name.
                DirectoryEntry entry = new DirectoryEntry("LDAP://rootDSE", userName, password, AuthenticationTypes.Secure);
                return (string)entry.Properties["defaultNamingContext"].Value;
            }
            catch (Exception)
            {
                // suppress the exception here
                return string.Empty;
            }
        }

        /// <summary>
        /// Saves a directory user locally, first creating any of its groups not yet stored;
        /// everything runs in one transaction, which the nested TransactionScope in Insert joins.
        /// </summary>
        public static bool Import(User user)
        {
            UserGroup group = null;

            using (TransactionScope ts = new TransactionScope())
            {
                foreach (UserGroup usergroup in user.Groups)
                {
                    // Groups are matched by NetworkGuid, so a group already imported through
                    // another user is reused instead of duplicated.
                    group = GetUserGroup(usergroup.NetworkGuid);
                    if (group == null)
                    {
                        group = new UserGroup()
                        {
                            Name = usergroup.Name,
                            Email = usergroup.Email,
                            DistinguishedName = usergroup.DistinguishedName,
                            NetworkGuid = usergroup.NetworkGuid,
                            Description = usergroup.Description,
                            AuthenticationType = AuthenticationType.Directory,
                        };
                        InsertUserGroup(group);
                    }

                    // Copies the database ID onto the in-memory group, because Insert links
                    // memberships using group.ID.
                    usergroup.ID = group.ID;
                }

                // Imported users are always enabled, whatever Enabled held before.
                user.Enabled = true;
                Insert(user);

                ts.Complete();
            }

            return true;
        }

        /// <summary>
        /// Creates a user together with a profile content item, links its groups and gives the user
        /// full rights on its own profile; throws LicenseException when the user limit is already
        /// reached.
        /// </summary>
        public static bool Insert(User user)
        {
            bool returnVal = false;

            using (TransactionScope ts = new TransactionScope())
            {
                if (LicenseManager.UserCountExceeded())
                    throw new LicenseException(LicenseManager.Info.Users);

                IList<AccessControlEntry> acl = new List<AccessControlEntry>();
                // The first entry grants read to UserGroupID -1, the ID held by Everyone, so new
                // profiles are readable by everyone.
                acl.Add(new AccessControlEntry() { UserGroupID = -1, AccessMask = AccessMask.Read });

                Profile profile = new Profile()
                {
                    Title = user.Name,
                    AccessControlList = acl,
                    CreatedName = user.Name,
                    ModifiedName = user.Name,
                    Visible = true,
                    AllowedChildren = ContentType.Comment | ContentType.File | ContentType.Article
                };
                // The profile is inserted first so its ID can be stored in user.ContentID before
                // the user row is written.
                ContentManager.Insert(profile, false);

                user.ContentID = profile.ID;
                returnVal = UserAccess.Insert(user);

                if (returnVal)
                {
                    // Group links are written only when the user row insert reports success.
                    foreach (UserGroup group in user.Groups)
                        UserAccess.InsertUserGroupForUser(user.ID, group.ID);
                }

                // The owner entry is added after the user insert because it needs user.ID; the
                // full list, read for group -1 plus All for the user, then replaces the profile's
                // access list.
                acl.Add(new AccessControlEntry() { UserID = user.ID, AccessMask = AccessMask.All });
                ContentManager.SetAccessControlList(profile.ID, acl, false, AccessMask.None);

                ts.Complete();
            }

            return returnVal;
        }

        public static bool InsertUserGroup(UserGroup usergroup)
        {
            return UserAccess.InsertUserGroup(usergroup);
        }

        /// <summary>
        /// Stores a new status text for the user, then clears the user's cache entry, which needs
        /// the username and so needs a Get by ID.
        /// </summary>
        public static void InsertStatus(int ID, string status)
        {
            UserStatus userstatus = new UserStatus();
            userstatus.UserID = ID;
            userstatus.Status = status;
            UserAccess.Insert(userstatus);

            var user = Get(ID);
            // Clear cache
            if (user != null && HttpRuntime.Cache[string.Format(CACHE_KEY, user.Username)] != null) HttpRuntime.Cache.Remove(string.Format(CACHE_KEY, user.Username));
        }

        /// <summary>
        /// Returns the user only for database-authenticated, enabled accounts with a non-empty
        /// password whose hash verifies; otherwise null.
        /// </summary>
        public static User Authenticate(string username, string password)
        {
            User user = GetByUsername(username);
            // Because of short-circuit evaluation, directory users and empty passwords are
            // rejected before VerifyHash runs.
            if (user != null && user.AuthenticationType == AuthenticationType.Database
                && !string.IsNullOrEmpty(password)
                && CryptoManager.VerifyHash(password, user.Password)
                && user.Enabled)
            {
                // A successful login gets an identity built with the true flag and has its last
                // login time updated; failed attempts change nothing.
                user.Identity = new Security.IncentiveIdentity(user.Username, true);
                UpdateLastLogin(user.ID);
                return user;
            }
            return null;
        }

        public static void UpdateLastLogin(int ID)
        {
            UserAccess.UpdateLastLogin(ID);
        }

        public static PagedList<User> Search(string query, int pageIndex, int pageSize, ref int count)
        {
            return UserAccess.Search(query, pageIndex, pageSize, ref count);
        }

        public static PagedList<User> Search(string query, int pageIndex, int pageSize, ref int count, bool? enabled)
        {
            return UserAccess.Search(query, pageIndex, pageSize, ref count, enabled);
        }

        public static PagedList<UserGroup> SearchUserGroups(string query, int pageIndex, int pageSize, ref int count)
        {
            return UserAccess.SearchUserGroups(query, pageIndex, pageSize, ref count);
        }

        public static PagedList<IUserOrGroup> SearchUsersAndGroups(string query, int pageIndex, int pageSize, ref int count)
        {
            return UserAccess.SearchUsersAndGroups(query, pageIndex, pageSize, ref count);
        }

        /// <summary>
        /// Lists directory users whose name starts with the given text, sorted by cn.
        /// </summary>
        public static IList<User> SearchADUsers(string filter)
        {
            User user = null;
            IList<User> users = new List<User>();
            DirectoryEntry entry = new DirectoryEntry(string.Format("LDAP://{0}", SettingsManager.Get("adspath")), SettingsManager.Get("adusername"), SettingsManager.Get("adpassword"), AuthenticationTypes.Secure);
            DirectorySearcher search = new DirectorySearcher(entry);
            // The value is escaped and then followed by "*", so "smi" matches names starting with
            // "smi", and a "*" typed by the caller is matched literally and cannot widen the
            // search.
            search.Filter = string.Format("(&(objectCategory=person)(ObjectClass=user)(name={0}*))", EscapeLdapFilterValue(filter));
            search.Sort.PropertyName = "cn";
            search.PropertiesToLoad.Add("cn");
            search.PropertiesToLoad.Add("distinguishedName");
            search.PropertiesToLoad.Add("displayName");
            search.PropertiesToLoad.Add("mail");
            search.PropertiesToLoad.Add("description");
            search.PropertiesToLoad.Add("sAMAccountName");
            SearchResultCollection results = search.FindAll();
            foreach (SearchResult result in results)
            {
                user = new User();
                // cn, distinguishedName and sAMAccountName are read at index 0 without presence
                // checks; only mail falls back to an empty string.
                user.Name = result.Properties["cn"][0].ToString();
                user.DistinguishedName = result.Properties["distinguishedName"][0].ToString();
                user.Username = result.Properties["sAMAccountName"][0].ToString();

                if (result.Properties["mail"].Count != 0)
                {
                    user.Email = result.Properties["mail"][0].ToString();
                }
                else
                {
                    user.Email = "";
                }
                users.Add(user);
            }
            return users;
        }

        public static IList<UserGroup> SearchADUserGroups(string filter)
        {
            IList<UserGroup> adgroups = new List<UserGroup>();
            UserGroup adgroup = null;
            DirectoryEntry entry = new DirectoryEntry(string.Format("LDAP://{0}", SettingsManager.Get("adspath")), SettingsManager.Get("adusername"), SettingsManager.Get("adpassword"), AuthenticationTypes.Secure);
            DirectorySearcher search = new DirectorySearcher(entry);
            // Same prefix search as SearchADUsers but for group objects, and it also tests a bit
            // in groupType.
            search.Filter = string.Format("(&(objectCategory=group)(groupType:1.2.840.113556.1.4.804:=2147483648)(name={0}*))", EscapeLdapFilterValue(filter));
            search.Sort.PropertyName = "cn";
            search.PropertiesToLoad.Add("cn");
            search.PropertiesToLoad.Add("distinguishedName");
            search.PropertiesToLoad.Add("displayName");
            search.PropertiesToLoad.Add("description");
            search.PropertiesToLoad.Add("sAMAccountName");
            SearchResultCollection results = search.FindAll();
            foreach (SearchResult result in results)
            {
                adgroup = new UserGroup();
                adgroup.Name = result.Properties["cn"][0].ToString();
                adgroup.DistinguishedName = result.Properties["distinguishedName"][0].ToString();
                // NetworkGuid is not set here, unlike the groups built by GetGroupMemberShip.
                adgroup.AuthenticationType = AuthenticationType.Directory;
                adgroups.Add(adgroup);
            }
            return adgroups;
        }

        /// <summary>
        /// Stores only the hash from CryptoManager.ComputeHash; Authenticate checks passwords
        /// against it with CryptoManager.VerifyHash.
        /// </summary>
        public static bool SetPassword(int userID, string password)
        {
            string hashpass = CryptoManager.ComputeHash(password);
            return UserAccess.SetPassword(userID, hashpass);
        }

        /// <summary>
        /// Builds a random password from the 58 characters in _allowedChars; a length of 0 gives an
        /// empty string.
        /// </summary>
        public static string GeneratePassword(int passwordLength)
        {
            // The set has 25 lowercase letters (no "l"), 25 uppercase letters (no "I") and the
            // digits 2 to 9.
            string _allowedChars = "abcdefghijkmnopqrstuvwxyzABCDEFGHJKLMNOPQRSTUVWXYZ23456789";
            byte[] randomBytes = new byte[passwordLength];
            RNGCryptoServiceProvider rngCsp = new RNGCryptoServiceProvider();
            rngCsp.GetBytes(randomBytes);
            char[] chars = new char[passwordLength];
            int allowedCharCount = _allowedChars.Length;
            for (int i = 0; i < passwordLength; i++)
                chars[i] = _allowedChars[(int)randomBytes[i] % allowedCharCount];
            return new string(chars);
        }

        /// <summary>
        /// Refreshes a directory user from Active Directory: directory group memberships are
        /// replaced by the current ones, database-only groups are kept, and name and email are
        /// copied over when the sync setting allows it.
        /// </summary>
        public static bool SyncUser(User user)
        {
            // Only directory users can be synchronized; a database user throws before any lookup.
            if (user.AuthenticationType != AuthenticationType.Directory)
                throw new Exception("You cannot synchronize a user that does not originate from the directory.");

            // The stored copy supplies the old directory memberships, and the fresh directory copy
            // supplies the current ones.
            User dbuser = Get(user.ID);
            User adUser = UserManager.GetFromAD(user.NetworkUsername);
            
            if (adUser == null)
            {
                // we're not importing users that are no longer in the directory
                throw new Exception("The user no longer exist in directory.");
            }

            UserGroup group = null;
            using (TransactionScope ts = new TransactionScope())
            {
                foreach (UserGroup usergroup in adUser.Groups)
                {
                    // Groups new to the database are created just as in Import, so each group in
                    // adUser.Groups has a database ID before Update links it.
                    group = GetUserGroup(usergroup.NetworkGuid);
                    if (group == null)
                    {
                        group = new UserGroup()
                        {
                            Name = usergroup.Name,
                            Email = usergroup.Email,
                            DistinguishedName = usergroup.DistinguishedName,
                            NetworkGuid = usergroup.NetworkGuid,
                            Description = usergroup.Description,
                            AuthenticationType = AuthenticationType.Directory
                        };
                        InsertUserGroup(group);
                    }

                    usergroup.ID = group.ID;
                }

                // removing groups that are only part of database, to synchronize with the directory
                foreach (UserGroup usergroup in dbuser.Groups)
                {
                    // Directory-origin groups held by the stored user are removed from the
                    // incoming user's list, while groups created in the database stay.
                    if (usergroup.AuthenticationType == AuthenticationType.Directory)
                    {
                        user.Groups.Remove(usergroup);
                    }
                }

                // updating the groups that the user object
                foreach (UserGroup adUsergroup in adUser.Groups)
                {
                    // The current directory groups are then appended, so the list Update writes is
                    // the kept database groups plus the directory groups.
                    user.Groups.Add(adUsergroup);
                }

                // The "user.syncuserproperties" setting defaults to "1", so name and email are
                // overwritten unless it is set to another value.
                if (SettingsManager.Get("user.syncuserproperties", "1") == "1")
                {
                    // synchronizing properties
                    user.Name = adUser.Name;
                    user.Email = adUser.Email;
                }

                user.DistinguishedName = adUser.DistinguishedName;
                user.LastSync = DateTime.UtcNow;

                // Passing true makes Update delete and rewrite every group link from user.Groups.
                Update(user, true);

                ts.Complete();
            }

            return true;
        }

        /// <summary>
        /// Saves a user, optionally rewriting its group links, keeps the profile title equal to the
        /// user name and clears the user's cache entry.
        /// </summary>
        public static bool Update(User user, bool updateusergroups)
        {
            bool returnVal = false;

            // The license limit is enforced only for enabled users, so disabling a user can still
            // be saved when the limit is reached.
            if (user.Enabled && LicenseManager.UserCountExceeded())
                throw new LicenseException(LicenseManager.Info.Users);

            using (TransactionScope ts = new TransactionScope())
            {
                if (updateusergroups)
                {
                    // Memberships are replaced, not merged: all existing links are deleted and
                    // each group in user.Groups is inserted again.
                    UserAccess.RemoveUserGroupUser(user.ID, AccessType.User);
                    foreach (UserGroup group in user.Groups)
                        UserAccess.InsertUserGroupForUser(user.ID, group.ID);
                }

                // The profile is updated only when it is loaded on the object, not merely
                // referenced by ContentID.
                if (user.ContentID.HasValue && user.Profile != null)
                {
                    user.Profile.Title = user.Name;
                    ContentManager.Update(user.Profile, false, false, false, null);
                }

                returnVal = UserAccess.Update(user);

                if (HttpRuntime.Cache[string.Format(CACHE_KEY, user.Username)] != null) HttpRuntime.Cache.Remove(string.Format(CACHE_KEY, user.Username));

                ts.Complete();
            }

            return returnVal;
        }

        public static bool UpdateUserGroup(UserGroup usergroup)
        {
            return UserAccess.UpdateUserGroup(usergroup);
        }

        /// <summary>
        /// Reads tokenGroups (security identifiers of the user's groups) from the user's entry and
        /// turns them into UserGroup objects with one LDAP search.
        /// </summary>
        static IList<UserGroup> GetGroupMemberShip(User user, DirectoryEntry searchEntry, DirectoryEntry entry)
        {
            IList<UserGroup> groups = new List<UserGroup>();
            UserGroup group = null;

            if (user != null)
            {
                // tokenGroups is a computed attribute, so it has to be fetched explicitly with
                // RefreshCache before Properties can return it.
                searchEntry.RefreshCache(new string[] { "tokenGroups" });
                StringBuilder groupSearch = new StringBuilder();
                // Builds one OR filter with a clause per SID, for example
                // "(|(objectSid=\01\05...)(objectSid=\01\05...))", so all groups come back in a
                // single query.
                groupSearch.Append("(|");
                foreach (byte[] tokenGroup in searchEntry.Properties["tokenGroups"])
                {
                    groupSearch.AppendFormat("(objectSid={0})", BuildOctetString(tokenGroup));
                }
                groupSearch.Append(")");

                DirectorySearcher tokenGroupSearcher = new DirectorySearcher(entry, groupSearch.ToString(), new string[] { "cn", "mail", "distinguishedName", "description", "objectGuid" });
                SearchResultCollection groupResults = tokenGroupSearcher.FindAll();

                foreach (SearchResult asd in groupResults)
                {
                    group = new UserGroup();
                    // NetworkGuid comes from NativeGuid, matching how GetFromAD identifies users
                    // and how Import looks groups up.
                    group.NetworkGuid = asd.GetDirectoryEntry().NativeGuid.ToString();

                    // Each optional attribute falls back to an empty string when the directory
                    // returns no value for it.
                    if (asd.Properties["cn"].Count != 0)
                        group.Name = asd.Properties["cn"][0].ToString();
                    else
                        group.Name = "";
                    if (asd.Properties["distinguishedName"].Count != 0)
                        group.DistinguishedName = asd.Properties["distinguishedName"][0].ToString();
                    else
                        group.DistinguishedName = "";
                    if (asd.Properties["description"].Count != 0)
                        group.Description = asd.Properties["description"][0].ToString();
                    else
                        group.Description = "";
                    if (asd.Properties["mail"].Count != 0)
                        group.Email = asd.Properties["mail"][0].ToString();
                    else
                        group.Email = "";
                    group.AuthenticationType = AuthenticationType.Directory;

                    groups.Add(group);
                }

                groupResults.Dispose();
                tokenGroupSearcher.Dispose();
            }

            return groups;
        }

        /// <summary>
        /// Formats raw bytes for an LDAP filter as a backslash followed by two uppercase hex digits
        /// per byte, for example bytes 0x01 and 0xA5 become "\01\A5".
        /// </summary>
        private static string BuildOctetString(byte[] tokenGroup)
        {
            StringBuilder octetString = new StringBuilder();
            for (int i = 0; i != tokenGroup.Length; i++)
                octetString.AppendFormat("\\{0}", tokenGroup[i].ToString("X2"));

            return octetString.ToString();
        }

        /// <summary>
        /// Parses a GUID string and returns its ToByteArray bytes as 32 lowercase hex digits with
        /// no separators; ToByteArray stores the first three GUID fields little-endian, so the
        /// output order differs from the GUID's text form.
        /// </summary>
        private static string ConvertGuidToOctectString(string objectGuid)
        {
            System.Guid guid = new System.Guid(objectGuid);
            byte[] octet = guid.ToByteArray();
            string returnString = "";

            foreach (byte b in octet)
                returnString = returnString + b.ToString("x2");
            return returnString;
        }

        /// <summary>
        /// Escapes the characters that have a special meaning in an LDAP filter value, so "a*(b"
        /// becomes "a\2a\28b"; null or empty input is returned unchanged.
        /// </summary>
        private static string EscapeLdapFilterValue(string value)
        {
            if (string.IsNullOrEmpty(value))
                return value;

            StringBuilder escaped = new StringBuilder();
            foreach (char ch in value)
            {
                switch (ch)
                {
                    // Backslash is handled like the others, one character at a time, so the
                    // backslashes added by this method are never escaped a second time.
                    case '\\': escaped.Append("\\5c"); break;
                    case '*': escaped.Append("\\2a"); break;
                    case '(': escaped.Append("\\28"); break;
                    case ')': escaped.Append("\\29"); break;
                    case '\0': escaped.Append("\\00"); break;
                    default: escaped.Append(ch); break;
                }
            }
            return escaped.ToString();
        }
    }
}
