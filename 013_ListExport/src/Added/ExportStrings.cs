// Missing string table a.ExportStrings of the list exporter (its text is not part of the first commit): each member
// returns its own name as a placeholder (BUILD.md).
namespace a
{
    internal static partial class ExportStrings
    {
        internal static string bvf() => nameof(bvf);
        internal static string bvg() => nameof(bvg);
        internal static string bvh() => nameof(bvh);
        internal static string bvi() => nameof(bvi);
        internal static string bvj() => nameof(bvj);
        internal static string bvk() => nameof(bvk);
        internal static string bvl() => nameof(bvl);
        internal static string bvm() => nameof(bvm);
        internal static string bvn() => nameof(bvn);
        internal static string bvo() => nameof(bvo);
        internal static string bvp() => nameof(bvp);
        internal static string bvq() => nameof(bvq);
        internal static string bvr() => nameof(bvr);
        internal static string bvs() => nameof(bvs);
        internal static string bvt() => nameof(bvt);
        internal static string bvu() => nameof(bvu);
        internal static string bvv() => nameof(bvv);
        internal static string bvw() => nameof(bvw);
        internal static string Я() => nameof(Я);
        internal static string ј() => nameof(ј);
    }
}
