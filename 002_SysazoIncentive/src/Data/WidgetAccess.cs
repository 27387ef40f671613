/*
 * Persists dashboard tabs (dbo.WidgetTab) and the widgets placed on them (dbo.Widget). Every
 * method creates its own Database through DatabaseHelper and runs one parameterised SQL batch.
 * Each query returns its columns in a fixed order, and the two Fill overloads map rows to
 * WidgetTab or Widget objects by that position. Single-item getters reuse the list Fill and take
 * its first element. Inserts write the generated identity back onto the passed object, so it can
 * be updated or deleted by ID afterwards. A widget's Configuration travels as XML, written with
 * ToXml and read back with AttributeDictionary.FromXml.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Xml;
using System.Xml.Serialization;
using System.Text;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Model;
using Sysazo.Incentive.Helpers;

namespace Sysazo.Incentive.Data
{
  internal class WidgetAccess
  {
    internal static bool DeleteTab(int widgetTabID)
    {
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
DELETE FROM dbo.WidgetTab
WHERE ID = @ID");

      db.AddInParameter(dbCmd, "ID", DbType.Int32, widgetTabID);

      db.ExecuteNonQuery(dbCmd);

      // The affected-row count is discarded, so true is returned even when no tab had this ID.
      return true;
    }

    internal static bool DeleteWidget(int widgetID)
    {
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
DELETE FROM dbo.Widget
WHERE ID = @ID");

      db.AddInParameter(dbCmd, "ID", DbType.Int32, widgetID);

      db.ExecuteNonQuery(dbCmd);

      // Like DeleteTab, this reports true whether or not a row was removed.
      return true;
    }

    internal static WidgetTab GetTab(int id)
    {
      IList<WidgetTab> tabs = new List<WidgetTab>();
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
SELECT ID, PageName, ContentID, UserID, TabName, TabOrder, Columns, Shared, Forced
FROM dbo.WidgetTab
WHERE ID = @ID
ORDER BY Forced DESC, TabOrder");

      db.AddInParameter(dbCmd, "ID", DbType.Int32, id);

      using (IDataReader dr = db.ExecuteReader(dbCmd))
      {
        Fill(dr, tabs);
      }

      // Fill produced zero or one tab; an empty list means no tab has this ID, and the caller gets
      // null.
      if (tabs.Count > 0)
      {
        return tabs[0];
      }
      else
      {
        return null;
      }
    }

    internal static IList<WidgetTab> GetTabsByContent(string pageName, int contentID)
    {
      IList<WidgetTab> tabs = new List<WidgetTab>();
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
SELECT ID, PageName, ContentID, UserID, TabName, TabOrder, Columns, Shared, Forced
FROM dbo.WidgetTab
WHERE PageName = @PageName
AND (ContentID = @ContentID OR Forced = 1)
ORDER BY Forced DESC, TabOrder");

      db.AddInParameter(dbCmd, "PageName", DbType.String, pageName);
      db.AddInParameter(dbCmd, "ContentID", DbType.Int32, contentID);

      using (IDataReader dr = db.ExecuteReader(dbCmd))
      {
        Fill(dr, tabs);
      }

      return tabs;
    }

    internal static IList<WidgetTab> GetTabsByPage(string pageName)
    {
      IList<WidgetTab> tabs = new List<WidgetTab>();
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
SELECT ID, PageName, ContentID, UserID, TabName, TabOrder, Columns, Shared, Forced
FROM dbo.WidgetTab
WHERE PageName = @PageName
ORDER BY TabOrder");

      db.AddInParameter(dbCmd, "PageName", DbType.String, pageName);

      using (IDataReader dr = db.ExecuteReader(dbCmd))
      {
        Fill(dr, tabs);
      }

      return tabs;
    }

    internal static IList<WidgetTab> GetTabsByUser(string pageName, int userID)
    {
      IList<WidgetTab> tabs = new List<WidgetTab>();
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
SELECT ID, PageName, ContentID, UserID, TabName, TabOrder, Columns, Shared, Forced
FROM dbo.WidgetTab
WHERE PageName = @PageName
AND (UserID = @UserID OR Forced = 1)
ORDER BY Forced DESC, TabOrder");

      db.AddInParameter(dbCmd, "PageName", DbType.String, pageName);
      db.AddInParameter(dbCmd, "UserID", DbType.Int32, userID);

      using (IDataReader dr = db.ExecuteReader(dbCmd))
      {
        Fill(dr, tabs);
      }

      return tabs;
    }

    internal static Widget GetWidget(int id)
    {
      IList<Widget> widgets = new List<Widget>();
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
SELECT ID, WidgetTabID, WidgetID, Configuration, State
FROM dbo.Widget
WHERE ID = @ID");

      db.AddInParameter(dbCmd, "ID", DbType.Int32, id);

      using (IDataReader dr = db.ExecuteReader(dbCmd))
      {
        Fill(dr, widgets);
      }

      // Same single-row pattern as GetTab: null when no widget has this ID.
      if (widgets.Count > 0)
      {
        return widgets[0];
      }
      else
      {
        return null;
      }
    }

    internal static IList<Widget> GetWidgetsByTab(int id)
    {
      IList<Widget> widgets = new List<Widget>();
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
SELECT ID, WidgetTabID, WidgetID, Configuration, State
FROM dbo.Widget
WHERE WidgetTabID = @WidgetTabID");

      db.AddInParameter(dbCmd, "WidgetTabID", DbType.Int32, id);

      using (IDataReader dr = db.ExecuteReader(dbCmd))
      {
        Fill(dr, widgets);
      }

      return widgets;
    }

    internal static bool Insert(WidgetTab widgetTab)
    {
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
INSERT INTO dbo.WidgetTab (PageName, ContentID, UserID, TabName, TabOrder, Columns, Shared, Forced) 
VALUES (@PageName, @ContentID, @UserID, @TabName, @TabOrder, @Columns, @Shared, @Forced);

SELECT CONVERT(int, SCOPE_IDENTITY())");

      db.AddInParameter(dbCmd, "PageName", DbType.String, widgetTab.PageName);
      db.AddInParameter(dbCmd, "ContentID", DbType.Int32, widgetTab.ContentID);
      db.AddInParameter(dbCmd, "UserID", DbType.Int32, widgetTab.UserID);
      db.AddInParameter(dbCmd, "TabName", DbType.String, widgetTab.TabName);
      db.AddInParameter(dbCmd, "TabOrder", DbType.Int32, widgetTab.TabOrder);
      db.AddInParameter(dbCmd, "Columns", DbType.Int32, widgetTab.Columns);
      db.AddInParameter(dbCmd, "Shared", DbType.Boolean, widgetTab.Shared);
      db.AddInParameter(dbCmd, "Forced", DbType.Boolean, widgetTab.Forced);

      // Assigns the new key back onto the caller's object, which is how callers learn the ID.
      widgetTab.ID = (int)db.ExecuteScalar(dbCmd);

      return true;
    }

    internal static bool Insert(Widget widget)
    {
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
INSERT INTO dbo.Widget (WidgetTabID, WidgetID, Configuration, State) 
VALUES (@WidgetTabID, @WidgetID, @Configuration, @State);

SELECT CONVERT(int, SCOPE_IDENTITY())");

      db.AddInParameter(dbCmd, "WidgetTabID", DbType.Int32, widget.WidgetTabID);
      db.AddInParameter(dbCmd, "WidgetID", DbType.String, widget.WidgetID);
      // The dictionary is serialized to XML here; Fill reverses this with FromXml when reading.
      db.AddInParameter(dbCmd, "Configuration", DbType.Xml, widget.Configuration.ToXml());
      db.AddInParameter(dbCmd, "State", DbType.String, widget.State);

      widget.ID = (int)db.ExecuteScalar(dbCmd);

      return true;
    }

    internal static bool Update(WidgetTab widgetTab)
    {
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
UPDATE dbo.WidgetTab 
SET PageName = @PageName, ContentID = @ContentID, UserID = @UserID, TabName = @TabName, TabOrder = @TabOrder, Columns = @Columns, Shared = @Shared, Forced = @Forced
WHERE ID = @ID");

      db.AddInParameter(dbCmd, "PageName", DbType.String, widgetTab.PageName);
      db.AddInParameter(dbCmd, "ContentID", DbType.Int32, widgetTab.ContentID);
      db.AddInParameter(dbCmd, "UserID", DbType.Int32, widgetTab.UserID);
      db.AddInParameter(dbCmd, "TabName", DbType.String, widgetTab.TabName);
      db.AddInParameter(dbCmd, "TabOrder", DbType.Int32, widgetTab.TabOrder);
      db.AddInParameter(dbCmd, "Columns", DbType.Int32, widgetTab.Columns);
      db.AddInParameter(dbCmd, "Shared", DbType.Boolean, widgetTab.Shared);
      db.AddInParameter(dbCmd, "Forced", DbType.Boolean, widgetTab.Forced);
      db.AddInParameter(dbCmd, "ID", DbType.Int32, widgetTab.ID);

      // Every column is overwritten from the object, so the caller must pass a fully populated
      // tab. The row count is ignored and the method reports true.
      db.ExecuteNonQuery(dbCmd);

      return true;
    }

    internal static bool Update(Widget widget)
    {
      Database db = DatabaseHelper.CreateDatabase();

      DbCommand dbCmd = db.GetSqlStringCommand(@"
UPDATE dbo.Widget 
SET WidgetTabID = @WidgetTabID, WidgetID = @WidgetID, Configuration = @Configuration, State = @State
WHERE ID = @ID");

      db.AddInParameter(dbCmd, "WidgetTabID", DbType.Int32, widget.WidgetTabID);
      db.AddInParameter(dbCmd, "WidgetID", DbType.String, widget.WidgetID);
      db.AddInParameter(dbCmd, "Configuration", DbType.Xml, widget.Configuration.ToXml());
      db.AddInParameter(dbCmd, "State", DbType.String, widget.State);
      db.AddInParameter(dbCmd, "ID", DbType.Int32, widget.ID);

      // As with the tab update, all columns are replaced and true is returned even if no row
      // matched the ID.
      db.ExecuteNonQuery(dbCmd);

      return true;
    }

    #region Protected Methods

    /// <summary>
    /// The ordinals 0 to 8 rely on the column order used by every WidgetTab SELECT in this class.
    /// Changing a query's column list means changing this mapping too.
    /// </summary>
    protected static void Fill(IDataReader dr, IList<WidgetTab> list)
    {
      WidgetTab item = null;

      while (dr.Read())
      {
        item = new WidgetTab();
        item.ID = dr.GetInt32(0);
        item.PageName = dr.GetString(1);
        // ContentID, UserID and TabName may be NULL in the table and become null here. The
        // remaining columns are read directly and are expected to be non-null.
        item.ContentID = dr.IsDBNull(2) ? (int?)null : dr.GetInt32(2);
        item.UserID = dr.IsDBNull(3) ? (int?)null : dr.GetInt32(3);
        item.TabName = dr.IsDBNull(4) ? null : dr.GetString(4);
        item.TabOrder = dr.GetInt32(5);
        item.Columns = dr.GetInt32(6);
        item.Shared = dr.GetBoolean(7);
        item.Forced = dr.GetBoolean(8);

        list.Add(item);
      }
    }

    protected static void Fill(IDataReader dr, IList<Widget> list)
    {
      Widget item = null;

      while (dr.Read())
      {
        item = new Widget();
        item.ID = dr.GetInt32(0);
        item.WidgetTabID = dr.GetInt32(1);
        item.WidgetID = dr.GetString(2);
        // A NULL Configuration yields an empty dictionary rather than null, so callers can use it
        // without a null check.
        item.Configuration = dr.IsDBNull(3) ? new AttributeDictionary() : AttributeDictionary.FromXml(dr.GetString(3));
        item.State = dr.IsDBNull(4) ? null : dr.GetString(4);

        list.Add(item);
      }
    }

    #endregion
  }
}
