// String table of the migrator engine. Its texts are not in the first commit: each member is a placeholder that returns its
// own name, written as the callers call it.
namespace Pelvera.XPlica.Exporting
{
    public static class ResourceStrings
    {
        public static string aaq() => nameof(aaq);
        public static string abz() => nameof(abz);
        public static string ach() => nameof(ach);
        public static string acx() => nameof(acx);
        public static string acz() => nameof(acz);
        public static string ada() => nameof(ada);
        public static string adb() => nameof(adb);
        public static string ajt() => nameof(ajt);
        public static string ajv() => nameof(ajv);
        public static string auc() => nameof(auc);
        public static string ayo() => nameof(ayo);
        public static string ayp() => nameof(ayp);
        public static string ayq() => nameof(ayq);
        public static string ayr() => nameof(ayr);
        public static string ays() => nameof(ays);
        public static string ayt() => nameof(ayt);
        public static string ayu() => nameof(ayu);
        public static string ayv() => nameof(ayv);
        public static string ayw() => nameof(ayw);
        public static string ayx() => nameof(ayx);
        public static string ayy() => nameof(ayy);
        public static string ayz() => nameof(ayz);
        public static string aza() => nameof(aza);
        public static string azb() => nameof(azb);
        public static string azc() => nameof(azc);
        public static string azd() => nameof(azd);
        public static string aze() => nameof(aze);
        public static string azf() => nameof(azf);
        public static string azg() => nameof(azg);
        public static string azh() => nameof(azh);
        public static string azi() => nameof(azi);
        public static string azj() => nameof(azj);
        public static string azk() => nameof(azk);
        public static string azl() => nameof(azl);
        public static string azm() => nameof(azm);
        public static string azn() => nameof(azn);
        public static string azo() => nameof(azo);
        public static string azp() => nameof(azp);
        public static string azq() => nameof(azq);
        public static string azr() => nameof(azr);
        public static string azs() => nameof(azs);
        public static string azt() => nameof(azt);
        public static string azu() => nameof(azu);
        public static string azv() => nameof(azv);
        public static string azw() => nameof(azw);
        public static string azx() => nameof(azx);
        public static string azy() => nameof(azy);
        public static string azz() => nameof(azz);
        public static string baa() => nameof(baa);
        public static string bab() => nameof(bab);
        public static string bac() => nameof(bac);
        public static string bad() => nameof(bad);
        public static string bae() => nameof(bae);
        public static string baf() => nameof(baf);
        public static string bag() => nameof(bag);
        public static string bah() => nameof(bah);
        public static string bai() => nameof(bai);
        public static string baj() => nameof(baj);
        public static string bak() => nameof(bak);
        public static string bal() => nameof(bal);
        public static string bam() => nameof(bam);
        public static string ban() => nameof(ban);
        public static string bao() => nameof(bao);
        public static string bfa() => nameof(bfa);
        public static string bfb() => nameof(bfb);
        public static string vr() => nameof(vr);
        public static string б() => nameof(б);
    }
}
