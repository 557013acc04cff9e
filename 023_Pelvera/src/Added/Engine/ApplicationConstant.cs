// The constants TaskRunner.Sharepoint.Core reads as _ApplicationConstants (its alias of this class).
namespace Pelvera.Dockit.AllList.Updating
{
    public static class ApplicationConstant
    {
        public const string String_Empty = "";
    }
}
