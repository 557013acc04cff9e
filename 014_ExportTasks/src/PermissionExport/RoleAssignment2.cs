/*
 * Copies a role element's attributes into fields. No exception is caught here, so a missing
 * attribute makes GetAttributeNode return null and the constructor throw to its caller, which in
 * LoadRolesAsync is logged.
 */
using System.Xml;
using App.Resources;

namespace PermissionExport
{ 
    internal class RoleAssignment2
    {
        internal bool IsEnabled;
        internal string Name = string.Empty;
        internal string Id = string.Empty;
        internal string Email = string.Empty;
        internal string Login = string.Empty;
        internal string Description = string.Empty;
        internal string DescriptionText = string.Empty;

        internal RoleAssignment2(XmlElement roleElement)
        {
            this.Name = roleElement.GetAttributeNode(StringTable.DecodeAt566Len8()).Value;
            this.Id = roleElement.GetAttributeNode(StringTable.ReadText218()).Value;
            this.Email = roleElement.GetAttributeNode(StringTable.ReadTextAt694Length8()).Value;
            this.Login = roleElement.GetAttributeNode(StringTable.DecodeAt2916Len22()).Value;

            this.IsEnabled = false;
            // IsEnabled stays false unless the text parses as a boolean, since TryParse sets false
            // on failure.
            if (roleElement.GetAttributeNode(StringTable.ReadTextAt2324Length12()).Value != null)
            {
                bool.TryParse(roleElement.GetAttributeNode(StringTable.ReadTextAt2324Length12()).Value, out this.IsEnabled);
            }
            this.Description = roleElement.GetAttributeNode(StringTable.ReadTextAt1510Length30()).Value;
            // Reads the same attribute as the line above, so both fields get the same text.
            this.DescriptionText = roleElement.GetAttributeNode(StringTable.ReadTextAt1510Length30()).Value.ToString();
        }
    }
}
