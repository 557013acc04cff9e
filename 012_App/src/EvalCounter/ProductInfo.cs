/*
 * Holds product and licence details in shared static fields, filled either from built-in values by
 * LoadDefaults or from a file's version resource by LoadFromVersionInfo. ProductDetails then joins
 * several of these fields into one display string. The fields are plain statics with no locking,
 * so whichever loader runs last wins, and ProductDetails reads whatever values are present when it
 * is called.
 */
using Pelvera.SPListX;
using Microsoft.Win32;
using System.Diagnostics;
using c;

namespace EvalCounter
{
    public static class ProductInfo
    {
        public static string ProductName;
        public static string ProductDescription;
        public static string ProductTitle;
        public static string ProductVersion;
        public static string Build;
        public static string Copyright;
        public static string Vendor;
        public static EvalTypeEnum EvalType;
        public static bool IsRegistered;
        public static bool IsTrialExpired;
        public static string Website;
        public static string SupportEmail;
        public static string LicenseKey;
        public static string ContactName;
        public static string Region;
        public static string Language;
        public static string Runtime;
        public static string Platform;
        public static string Culture;
        public static string Signature;
        public static string Suffix;
        public static string Code;
        public static string Token;
        public static bool ShowDetails;
        public static string ProductDetails
        {
            get
            {
                // The am.Ш() value is appended only for Eval and NFRLicense; every other type,
                // including Expired, adds an empty string.
                string str = ((ProductInfo.EvalType != EvalTypeEnum.Eval) && (ProductInfo.EvalType != EvalTypeEnum.NFRLicense)) ? "" : am.Ш();
                // Order is description, ExtraDetails, the am.Щ() value, version, then the
                // evaluation piece; a null field concatenates as an empty string.
                return (((ProductInfo.ProductDescription + ProductInfo.ExtraDetails) + am.Щ()) + ProductInfo.ProductVersion) + str;
            }
        }
        public static string ExtraDetails
        {
            get
            {
                // Text is added only when ShowDetails is set; otherwise this contributes nothing
                // to ProductDetails.
                string str = ProductInfo.ShowDetails ? am.nn() : "";
                return str;
            }
        }
        public static void LoadDefaults()
        {
            // ProductName and ProductTitle receive the same value; Build, EvalType and the licence
            // fields are left untouched.
            ProductInfo.ProductName = am.Ο();
            ProductInfo.ProductTitle = am.Ο();
            ProductInfo.ProductDescription = am.Ф();
            ProductInfo.ProductVersion = am.Ч();
            ProductInfo.Copyright = am.Ц();
            ProductInfo.Vendor = am.У();
        }

        public static void LoadFromVersionInfo(FileVersionInfo fileVersionInfo)
        {
            // A null argument leaves every field as it was, so earlier LoadDefaults values
            // survive.
            if (fileVersionInfo != null)
            {
                ProductInfo.ProductName = fileVersionInfo.ProductName;
                ProductInfo.ProductTitle = fileVersionInfo.ProductName;
                ProductInfo.ProductDescription = fileVersionInfo.FileDescription + am.Р();
                // The build part is included only when non-zero: version 3.1 with build 0 gives an
                // empty third argument, while build 7 passes am.Т() followed by 7.
                ProductInfo.ProductVersion = string.Format(am.С(), fileVersionInfo.ProductMajorPart, fileVersionInfo.ProductMinorPart, (fileVersionInfo.ProductBuildPart != 0) ? (am.Т() + fileVersionInfo.ProductBuildPart) : "");
                ProductInfo.Copyright = fileVersionInfo.LegalCopyright;
                // Vendor comes from am.У(), not from the version resource.
                ProductInfo.Vendor = am.У();
            }
        }
    }
}
