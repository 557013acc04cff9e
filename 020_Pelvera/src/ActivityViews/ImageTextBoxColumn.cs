/*
 * A DataGridView text column that carries an Image and uses ImageTextBoxCell as the template for
 * its cells.
 */
using System.Windows.Forms;
using System.Drawing;

namespace ActivityViews
{
    public class ImageTextBoxColumn : DataGridViewTextBoxColumn
    {
        internal Image image;

        public ImageTextBoxColumn()
            : base()
        {
            this.CellTemplate = new ImageTextBoxCell();
        }

        /// <summary>
        /// The base Clone copies only the standard column properties, so the image reference is
        /// copied here; the clone shares the same Image object.
        /// </summary>
        public override object Clone()
        {
            ImageTextBoxColumn col = (ImageTextBoxColumn)base.Clone();
            col.image = image;
            return col;
        }

        public Image Image
        {
            get
            {
                return image;
            }
            set
            {
                image = value;
            }
        }
    }
}
