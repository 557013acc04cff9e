// Part of the program's own remote object model as the list exporter (013) calls it: a list's column
// definitions (the remote field under the name 013 uses) and the list node of an exported list tree.
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting;

namespace __n9571a7e38acef1757c493517
{
    /// <summary>A column of a remote list as the exporter's filters read it.</summary>
    public class ColumnDefinition : __nd840af5e531319a76129f339
    {
        public ColumnDefinition(SPField field) : base(field)
        {
        }
    }

    /// <summary>The column definitions of a list.</summary>
    public class __n456d25e4a4fa10c95adecd8b : List<ColumnDefinition>
    {
        public __n456d25e4a4fa10c95adecd8b()
        {
        }

        public __n456d25e4a4fa10c95adecd8b(SPFieldCollection fields)
        {
            foreach (SPField field in fields)
            {
                Add(new ColumnDefinition(field));
            }
        }
    }

    /// <summary>A node (list or folder) of an exported list tree.</summary>
    public class ListNode
    {
        private readonly SPWeb _web;

        public ListNode(SPWeb web)
        {
            _web = web;
        }

        /// <summary>The web of the node.</summary>
        public SPWeb Web
        {
            get { return _web; }
        }

        /// <summary>Resolves a user's name in the form asked for, through the node's web.</summary>
        public string __nbfa4b85de1e7b8aef1963cc1(string user, Pelvera.SharePoint.Remoting.RequestManagement.UserNameQueryType queryType)
        {
            return _web.QueryUserName(user, queryType);
        }
    }
}
