/*
 * Pairs a display name with an integer value for use as a list item; ToString gives both, so new
 * CCBoxItem("A", 3) shows as "name: 'A', value: 3".
 */
using System.ComponentModel.Design;
using System.Windows.Forms;
using Pelvera.DocKIT;
using Pelvera.DocKIT.Controls;

namespace Pelvera.DocKIT.Controls
{
     public class CCBoxItem
    {
        private int val;
        private string name;
        public int Value
        {
            get { return val; }
            set { val = value; }
        }
        public string Name
        {
            get { return name; }
            set { name = value; }
        }
        public CCBoxItem()
        {
        }
        public CCBoxItem(string name, int val)
        {
            this.name = name;
            this.val = val;
        }
        public override string ToString()
        {
            return string.Format("name: '{0}', value: {1}", this.name, this.val);
        }
    }
   }
