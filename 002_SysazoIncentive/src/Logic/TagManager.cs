using System;
using System.Collections.Generic;
using System.Linq;
using System.Transactions;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Data;
using Sysazo.Incentive.Model;

namespace Sysazo.Incentive.Logic
{
    // <summary>
    // This static class handles all interaction with the tags of content.
    // </summary>
    public static class TagManager
    {
        // <summary>
        // This method removes all tags for a given content.
        // </summary>
        // <param name="contentID">A id that represents a unique instance of Content.</param>
        // <returns>True if successful, false otherwise.</returns>
        public static bool Remove(int contentID)
        {
            return Remove(contentID, null);
        }

        // <summary>
        // This method removes all tags that matches the tags name.
        // </summary>
        // <param name="name">A string that represents a unique name of the tag.</param>
        // <returns>True if successful, false otherwise.</returns>
        public static bool Remove(string name)
        {
            return Remove(null, name);
        }

        // <summary>
        // This method removes all tags that match both the ID of the content 
        // and the name of the tag.
        // </summary>
        // <param name="contentID">A id that represents a unique instance of Content.</param>
        // <param name="name">A string that represents a unique name of the tag.</param>
        // <returns>True if successful, false otherwise.</returns>
        public static bool Remove(int? contentID, string name)
        {
            bool success;

            using (TransactionScope ts = new TransactionScope())
            {
                if (contentID != null)
                {
                    // When a content ID is given, only that content's tag list is rebuilt.
                    success = TagAccess.Remove(contentID, name);
                    success = ContentManager.RebuildTags((int)contentID);
                }
                else
                {
                    // The content IDs are read before the tags are removed, because afterwards the
                    // name no longer links to them and their tag lists could not be rebuilt.
                    IList<int> contentIDs = GetByTagName(name);

                    success = TagAccess.Remove(contentID, name);

                    foreach (int id in contentIDs)
                        success = ContentManager.RebuildTags(id);
                }

                // Complete is reached only when no exception was thrown, so a failure in any step
                // rolls back the removal and every rebuild together.
                ts.Complete();
            }

            // The result is that of the last step only, so an earlier false value is overwritten
            // by later calls.
            return success;
        }

        // <summary>
        // This method retrieves all tags for a specific instance of Content.
        // </summary>
        // <param name="contentID">A id that represents a unique instance of Content.</param>
        // <returns>An IList of tags associated with the content.</returns>
        public static IList<string> Get(int contentID)
        {
            return TagAccess.Get(contentID);
        }

        // <summary>
        // !!!!DEPRECATED - Do not use!!!!
        // This method gets a list of tags for a specific instance of content.
        // </summary>
        // <param name="contentID">A id that represents a unique instance of Content.</param>
        // <param name="count">The number of tags to retrieve from the database.</param>
        // <param name="recursive">Recurse tags for all sub-content.</param>
        // <param name="orderBy">Tag sort order.</param>
        // <returns>An IList of tags.</returns>
        [Obsolete("Do not call this method.")]
        public static IList<Tag> GetTagCloud(int? contentID, int count, bool recursive, TagSortOrder orderBy)
        {
            // The recursive flag is ignored, so this behaves exactly like the overload without it.
            return TagManager.GetTagCloud(contentID, count, orderBy);
        }

        // <summary>
        // !!!!DEPRECATED - Do not use!!!!
        // This method gets a list of tags for a specific instance of content.
        // </summary>
        // <param name="contentID">A id that represents a unique instance of Content.</param>
        // <param name="count">The number of tags to retrieve from the database.</param>
        // <param name="recursive">Recurse tags for all sub-content.</param>
        // <param name="orderBy">Tag sort order.</param>
        // <param name="type">A flagged enum of ContentType.</param>
        // <returns>An IList of tags.</returns>
        [Obsolete("Do not call this method.")]
        public static IList<Tag> GetTagCloud(int? contentID, int count, bool recursive, TagSortOrder orderBy, ContentType type)
        {
            // The recursive flag is ignored here as well.
            return TagManager.GetTagCloud(contentID, count, orderBy, type);
        }

        // <summary>
        // This method gets a list of tags for a specific instance of content.
        // </summary>
        // <param name="contentID">A id that represents a unique instance of Content.</param>
        // <param name="count">The number of tags to retrieve from the database.</param>
        // <param name="orderBy">Tag sort order.</param>
        // <returns>An IList of tags.</returns>
        public static IList<Tag> GetTagCloud(int? contentID, int count, TagSortOrder orderBy)
        {
            // The called overload has already set the weights, so the second call recomputes the
            // same values from the same counts.
            IList<Tag> tags = GetTagCloud(contentID, count, orderBy, ContentType.All);
            SetRelativeWeight(tags);

            return tags;
        }

        // <summary>
        // This method gets a list of tags for a specific instance of content.
        // </summary>
        // <param name="contentID">A id that represents a unique instance of Content.</param>
        // <param name="count">The number of tags to retrieve from the database.</param>
        // <param name="orderBy">Tag sort order.</param>
        // <param name="type">A flagged enum of ContentType.</param>
        // <returns>An IList of tags.</returns>
        public static IList<Tag> GetTagCloud(int? contentID, int count, TagSortOrder orderBy, ContentType type)
        {
            IList<Tag> tags = TagAccess.Get(contentID, count, orderBy, type);
            SetRelativeWeight(tags);

            return tags;
        }

        // <summary>
        // This method sets all the tags' relative weight - the relative font size of the
        // tag also known as a tag cloud.
        // </summary>
        // <param name="tags">an IList of tags.</param>
        internal static void SetRelativeWeight(IList<Tag> tags)
        {
            // Get the max and min count.
            int min = Int32.MaxValue;
            // For an empty list both loops do nothing, min stays at Int32.MaxValue and no tag gets
            // a weight.
            int max = 0;
            foreach (Tag tag in tags)
            {
                min = Math.Min(min, tag.Count);
                max = Math.Max(max, tag.Count);
            }

            // Set the weights
            double distance = (max - min) / 5.0;
            foreach (Tag tag in tags)
            {
                // The min check comes before the max check, so when every tag has the same count,
                // every tag gets weight 1.
                if (tag.Count == min)
                    tag.Weight = 1;
                else if (tag.Count == max)
                    tag.Weight = 5;
                else if (tag.Count > min + (distance * 2))
                    tag.Weight = 4;
                else if (tag.Count > min + distance)
                    tag.Weight = 3;
                else
                    tag.Weight = 2;
            }
        }

        // <summary>
        // This method searches all the tags and constrains the result to a
        // page.
        // </summary>
        // <param name="query">A sting representing the search phrase.</param>
        // <param name="pageIndex">The page number to display.</param>
        // <param name="pageSize">The amount tag to return per page i.e. 10 per page.</param>
        public static PagedList<Tag> Search(string query, int pageIndex, int pageSize)
        {
            return TagAccess.Search(query, pageIndex, pageSize);
        }

        // <summary>
        // This method will take an IList of string and insert them
        // as tags associated with a particular instance of content.
        // </summary>
        // <param name="contentID">A id that represents a unique instance of Content.</param>
        // <param name="tags">An IList of string representing the tags to save.</param>
        // <returns>True if successful, false otherwise.</returns>
        public static bool Insert(int contentID, IList<string> tags)
        {
            bool success = false;

            using (TransactionScope ts = new TransactionScope())
            {
                // The rebuild reads the newly inserted tags, so it has to follow the insert inside
                // the same transaction.
                success = TagAccess.Insert(contentID, tags);
                success = ContentManager.RebuildTags(contentID);

                ts.Complete();
            }

            // This reports only the rebuild result, because it overwrites the insert result.
            return success;
        }

        // <summary>
        // This method renames a tag.
        // </summary>
        // <param name="oldName">The exisiting name of the tag.</param>
        // <param name="newName">The new name of the tag.</param>
        // <returns>True if successful, false otherwise.</returns>
        public static bool Rename(string oldName, string newName)
        {
            bool success = false;

            if (String.IsNullOrEmpty(oldName) || String.IsNullOrEmpty(newName))
                return success;

            using (TransactionScope ts = new TransactionScope())
            {
                // The IDs are collected under the old name before the rename, because afterwards
                // the old name no longer finds them.
                IList<int> contentIDs = GetByTagName(oldName);
                // Names that differ only in letter case skip the rename, but the affected content
                // still has its tag lists rebuilt.
                if (!oldName.ToLower().Equals(newName.ToLower()))
                    success = TagAccess.Rename(oldName, newName);

                foreach (int id in contentIDs)
                    success = ContentManager.RebuildTags(id);

                ts.Complete();
            }

            return success;
        }

        // <summary>
        // This method gets all the content by a specific tag.
        // </summary>
        // <param name="name">The exisiting name of the tag.</param>
        // <returns>An IList of contentIDs.</returns>
        public static IList<int> GetByTagName(string name)
        {
            return TagAccess.GetByTagName(name);
        }
    }
}
