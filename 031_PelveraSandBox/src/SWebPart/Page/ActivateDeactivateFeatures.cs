/*
 * Declares an empty public class with no fields, methods or constructors.
 */
using Microsoft.SharePoint;
using System.Security.Permissions;
using Microsoft.SharePoint.Security;

namespace Pelvera.SandBox.SWebPart.Page
{
    public class ActivateDeactivateFeatures
    {
    }
}
