namespace Pelvera.Dockit.AllList.Updating.ListManagement
{
    using System.Text;
    
    internal  sealed partial class i
    {
        
        /// <summary>
        /// Every accessor here reads a fixed slice of h by start offset and length, so its text
        /// depends only on those two numbers and on the bytes of h. Moving or resizing stored bytes
        /// means updating every pair that covers them.
        /// </summary>
        internal static string abh()
        {
            // The second argument is the start offset into h and the third is the count. This
            // slice covers 31272 through 31303.
            return e.GetString(h, 31272, 32);
        }
        
        internal static string abi()
        {
            return e.GetString(h, 2218, 32);
        }
        
        internal static string abj()
        {
            // The slice from 554 to 557 is also the start of the slice read by ace. Editing these
            // bytes changes both results.
            return e.GetString(h, 554, 4);
        }
        
        internal static string abk()
        {
            return e.GetString(h, 17458, 22);
        }
        
        internal static string abl()
        {
            return e.GetString(h, 13124, 14);
        }
        
        internal static string abm()
        {
            return e.GetString(h, 20168, 18);
        }
        
        internal static string abn()
        {
            return e.GetString(h, 11076, 4);
        }
        
        internal static string abo()
        {
            return e.GetString(h, 7276, 6);
        }
        
        internal static string abp()
        {
            return e.GetString(h, 22094, 6);
        }
        
        internal static string abq()
        {
            return e.GetString(h, 2352, 8);
        }
        
        internal static string abr()
        {
            return e.GetString(h, 18680, 6);
        }
        
        internal static string abs()
        {
            return e.GetString(h, 2660, 4);
        }
        
        internal static string abt()
        {
            return e.GetString(h, 17570, 90);
        }
        
        internal static string abu()
        {
            return e.GetString(h, 15442, 46);
        }
        
        internal static string abv()
        {
            return e.GetString(h, 10192, 78);
        }
        
        internal static string abw()
        {
            return e.GetString(h, 558, 56);
        }
        
        internal static string abx()
        {
            return e.GetString(h, 16160, 104);
        }
        
        internal static string aby()
        {
            return e.GetString(h, 9504, 84);
        }
        
        internal static string abz()
        {
            return e.GetString(h, 12080, 94);
        }
        
        internal static string aca()
        {
            return e.GetString(h, 5266, 80);
        }
        
        internal static string acb()
        {
            return e.GetString(h, 7592, 82);
        }
        
        internal static string acc()
        {
            return e.GetString(h, 23894, 78);
        }
        
        internal static string acd()
        {
            return e.GetString(h, 27116, 48);
        }
        
        internal static string ace()
        {
            // This starts at the same offset as abj and runs 62 long, covering 554 through 615.
            // abj reads only its first 4.
            return e.GetString(h, 554, 62);
        }
        
        internal static string acf()
        {
            return e.GetString(h, 31612, 48);
        }
        
        internal static string acg()
        {
            return e.GetString(h, 12674, 32);
        }
        
        internal static string ach()
        {
            return e.GetString(h, 33752, 30);
        }
        
        internal static string aci()
        {
            return e.GetString(h, 36258, 66);
        }
        
        internal static string acj()
        {
            return e.GetString(h, 15208, 46);
        }
        
        internal static string ack()
        {
            return e.GetString(h, 13266, 28);
        }
        
        internal static string acl()
        {
            return e.GetString(h, 14290, 32);
        }
        
        internal static string acm()
        {
            return e.GetString(h, 17660, 76);
        }
        
        internal static string acn()
        {
            return e.GetString(h, 13146, 26);
        }
        
        internal static string aco()
        {
            return e.GetString(h, 16074, 38);
        }
        
        internal static string acp()
        {
            return e.GetString(h, 3286, 12);
        }
        
        internal static string acq()
        {
            // This is among the longest slices here at 220. It ends at 35675, just past the start
            // of aci's slice at 36258? No: aci starts later, so the two do not share bytes.
            return e.GetString(h, 35456, 220);
        }
        
        internal static string acr()
        {
            return e.GetString(h, 32510, 214);
        }
        
        internal static string acs()
        {
            return e.GetString(h, 25780, 212);
        }
        
        internal static string act()
        {
            return e.GetString(h, 18698, 26);
        }
        
        internal static string acu()
        {
            return e.GetString(h, 19234, 42);
        }
        
        internal static string acv()
        {
            return e.GetString(h, 19778, 26);
        }
        
        internal static string acw()
        {
            return e.GetString(h, 23276, 78);
        }
        
        internal static string acx()
        {
            return e.GetString(h, 21610, 26);
        }
        
        internal static string acy()
        {
            return e.GetString(h, 35082, 138);
        }
        
        internal static string acz()
        {
            return e.GetString(h, 42432, 98);
        }
        
        internal static string ada()
        {
            return e.GetString(h, 402, 44);
        }
        
        internal static string adb()
        {
            return e.GetString(h, 1046, 102);
        }
        
        internal static string adc()
        {
            // This lies inside ade's slice, so it is not independent of ade.
            return e.GetString(h, 2466, 30);
        }
        
        internal static string ade()
        {
            // This slice, 2392 through 2503, contains all of adc's slice, 2466 through 2495.
            // Editing that range changes both results.
            return e.GetString(h, 2392, 112);
        }
        
        internal static string adf()
        {
            return e.GetString(h, 20642, 18);
        }
        
        internal static string adg()
        {
            // This lies inside adh's slice, which spans 16874 to 16993.
            return e.GetString(h, 16948, 38);
        }
        
        internal static string adh()
        {
            // This covers 16874 through 16993, which contains adg's slice at 16948 with length 38.
            return e.GetString(h, 16874, 120);
        }
        
        internal static string adi()
        {
            return e.GetString(h, 22526, 24);
        }
        
        internal static string adj()
        {
            return e.GetString(h, 23972, 24);
        }
        
        internal static string adk()
        {
            return e.GetString(h, 20800, 8);
        }
        
        internal static string adl()
        {
            return e.GetString(h, 19414, 32);
        }
        
        internal static string adm()
        {
            return e.GetString(h, 24984, 18);
        }
        
        internal static string adn()
        {
            return e.GetString(h, 25108, 44);
        }
        
        internal static string ado()
        {
            // This shares offset 27220 with adr. adr reads the first 34 of these 56, so both
            // change if this stretch is edited.
            return e.GetString(h, 27220, 56);
        }
        
        internal static string adp()
        {
            // This shares offset 28550 with ads. ads reads the first 34 of these 58.
            return e.GetString(h, 28550, 58);
        }
        
        internal static string adq()
        {
            // This starts at 29430, where adt's slice ends: 29396 + 34 = 29430. The two sit next
            // to each other without overlapping.
            return e.GetString(h, 29430, 56);
        }
        
        internal static string adr()
        {
            // This is a 34-long prefix of ado's slice at 27220.
            return e.GetString(h, 27220, 34);
        }
        
        internal static string ads()
        {
            // This is a 34-long prefix of adp's slice at 28550.
            return e.GetString(h, 28550, 34);
        }
        
        internal static string adt()
        {
            return e.GetString(h, 29396, 34);
        }
        
        internal static string adu()
        {
            // adu and adv both start at 30186 and differ only in length, 36 against 38. Only the
            // last two of adv's bytes are its own.
            return e.GetString(h, 30186, 36);
        }
        
        internal static string adv()
        {
            // This is adu's slice extended by 2, covering 30186 through 30223.
            return e.GetString(h, 30186, 38);
        }
        
        internal static string adw()
        {
            return e.GetString(h, 33624, 22);
        }
        
        internal static string adx()
        {
            return e.GetString(h, 34164, 24);
        }
        
        internal static string ady()
        {
            return e.GetString(h, 33712, 24);
        }
        
        internal static string adz()
        {
            return e.GetString(h, 36190, 32);
        }
        
        internal static string aea()
        {
            return e.GetString(h, 37190, 46);
        }
        
        internal static string aeb()
        {
            return e.GetString(h, 38886, 40);
        }
        
        internal static string aec()
        {
            return e.GetString(h, 39734, 44);
        }
        
        internal static string aed()
        {
            return e.GetString(h, 40612, 30);
        }
        
        internal static string aee()
        {
            // This shares offset 41110 with aef. aef reads the first 36 of these 56.
            return e.GetString(h, 41110, 56);
        }
        
        internal static string aef()
        {
            // This is a 36-long prefix of aee's slice at 41110.
            return e.GetString(h, 41110, 36);
        }
        
        internal static string aeg()
        {
            // This is the only slice starting at offset 0. Anything inserted at the head of h
            // shifts it and every other offset in this table.
            return e.GetString(h, 0, 24);
        }
        
        internal static string aeh()
        {
            return e.GetString(h, 41990, 34);
        }
        
        internal static string aei()
        {
            return e.GetString(h, 1218, 20);
        }
        
        internal static string aej()
        {
            // This shares offset 2182 with aek. aek reads the first 14 of these 36, and this slice
            // ends where abi's slice begins, at 2218.
            return e.GetString(h, 2182, 36);
        }
        
        internal static string aek()
        {
            // This is a 14-long prefix of aej's slice at 2182.
            return e.GetString(h, 2182, 14);
        }
        
        internal static string ael()
        {
            return e.GetString(h, 3250, 20);
        }
        
        internal static string aem()
        {
            return e.GetString(h, 3956, 28);
        }
    }
}
